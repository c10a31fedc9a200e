Imports System.Globalization
Imports Syvoza.slConnect
Imports Syvoza.slTools

''' <summary>
''' Import des bons de livraison reçus de l'espace client: une ligne par article,
''' "numéro;client ou magasin;article;quantité;prix unitaire", un bon par numéro.
''' </summary>
Public Class cImportBL
    Implements IDisposable

    ''' <summary>
    ''' The dialog is kept in a field so that Dispose can release it after ImportBL has returned.
    ''' </summary>
    Private dlg As frmImportBL

    Public Sub ImportBL(ByVal isClient As Boolean)
        dlg = New frmImportBL(isClient)
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub

        Using dc As New selraFenDataClassesDataContext(gDBConfigMgr.cxString)
            Dim bons As New Dictionary(Of String, ES_Bon)
            Dim lignes As New List(Of KeyValuePair(Of String, ES_BonLigne))
            Dim numLigne As Integer = 0

            ' Every line is read and checked before anything is recorded.
            For Each s As String In IO.File.ReadAllLines(dlg.fileName)
                ' numLigne counts every line, blank ones included, so the messages give the line's
                ' real position in the file.
                numLigne += 1
                If s.Trim.Length = 0 Then Continue For
                Dim champs() As String = s.Split(";"c)
                Dim idClient As Integer, idArt As Long, quantite As Integer, prix As Decimal
                ' A line needs exactly five fields and a non-empty number. The price may use a
                ' comma or a dot: "12,50" becomes "12.50" and parses invariantly to 12.5. Any
                ' failure stops the whole import before anything is written.
                If champs.Length <> 5 OrElse champs(0).Trim.Length = 0 _
                        OrElse Not Integer.TryParse(champs(1).Trim, idClient) _
                        OrElse Not Long.TryParse(champs(2).Trim, idArt) _
                        OrElse Not Integer.TryParse(champs(3).Trim, quantite) _
                        OrElse Not Decimal.TryParse(champs(4).Trim.Replace(",", "."), NumberStyles.Number, CultureInfo.InvariantCulture, prix) Then
                    SyvozaMessage.Show(String.Format("La ligne {0} est illisible : {1}" & vbCrLf & "Aucun bon n'a été enregistré.", numLigne, s), "Import des bons")
                    Exit Sub
                End If
                ' This runs one query per line; an unknown article also stops the import with
                ' nothing recorded.
                If Not dc.Articles.Any(Function(a) a.id = idArt) Then
                    SyvozaMessage.Show(String.Format("La ligne {0} désigne un article inconnu : {1}" & vbCrLf & "Aucun bon n'a été enregistré.", numLigne, idArt), "Import des bons")
                    Exit Sub
                End If
                Dim numero As String = champs(0).Trim
                ' The first line with a given number creates its note and fixes its client. Later
                ' lines with that number only add lines: their client field is checked for format
                ' but not compared.
                If Not bons.ContainsKey(numero) Then
                    ' The discount applies to client notes only. The delivery date keeps no time
                    ' part. Pointe and observations come from the dialog and are the same for
                    ' every note in the file.
                    bons.Add(numero, New ES_Bon With {.numero = numero, .idClient = idClient, .dateLivr = dlg.dateLivr.Date, _
                                                      .remise = If(isClient, dlg.remise, 0), .pointe = dlg.pointe, .obs = dlg.obs, .client = isClient})
                End If
                lignes.Add(New KeyValuePair(Of String, ES_BonLigne)(numero, New ES_BonLigne With {.idArt = idArt, .quantite = quantite, .prixUnitaire = prix}))
            Next

            ' The notes get their ids from the database before their lines are recorded, in one transaction.
            dc.Connection.Open()
            ' Setting dc.Transaction makes both SubmitChanges calls run inside it. There is no
            ' Catch here, so an exception before Commit goes to the caller with nothing committed.
            dc.Transaction = dc.Connection.BeginTransaction()
            dc.ES_Bons.InsertAllOnSubmit(bons.Values)
            dc.SubmitChanges()
            For Each l In lignes
                ' bons(l.Key).id holds the id the database gave at the first SubmitChanges, and
                ' this is what links each line to its note.
                l.Value.idBon = bons(l.Key).id
                dc.ES_BonLignes.InsertOnSubmit(l.Value)
            Next
            dc.SubmitChanges()
            dc.Transaction.Commit()

            SyvozaMessage.Show(String.Format("{0} bon(s) et {1} ligne(s) enregistrés.", bons.Count, lignes.Count), "Import des bons")
        End Using
    End Sub

    ''' <summary>
    ''' Only the dialog is released here; the data context was already released by its Using block.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If dlg IsNot Nothing Then dlg.Dispose()
    End Sub
End Class
