Imports C1.C1Excel
Imports Syvoza.slTools
Imports Syvoza
Imports System.Windows.Forms

Public Class cPoidsAccess
    ''' <summary>
    ''' The book is shared between calls: Load replaces its workbook on each run, and mySheet then
    ''' points at the workbook's first sheet.
    ''' </summary>
    Private Shared myBook As New C1XLBook
    Private Shared mySheet As XLSheet
    ''' <summary>
    ''' Holds the ids of the chosen shops, used by both queries. It is cleared first so that a
    ''' previous call's shops do not remain.
    ''' </summary>
    Private Shared chaineMagList As New List(Of Integer)
    Private Shared startDate, endDate As Date

    'ligne de départ des magasins
    Private Shared rowMags As Integer = 5

    ''' <summary>
    ''' Computes, for the chosen shops and dates, the share of turnover made by models carrying
    ''' criterion idCrit. It writes the result into a timestamped copy of the template beside the
    ''' executable. Nothing is produced if the shop selection or the date dialog is cancelled.
    ''' </summary>
    Public Shared Sub PoidsAccess(ByVal idCrit As Integer)
        chaineMagList.Clear()
        If slCommun.defs.gMagSelector.SelectMultiElem("Magasins à analyser") Then
            Dim dvMag As C1.Data.C1DataView = slCommun.defs.gMagSelector.SelectedElemList
            For i As Integer = 0 To dvMag.Count - 1
                chaineMagList.Add(CInt(dvMag(i)("id")))
            Next

            'période d'analyse
            Using dlg As New frmEnterDates
                dlg.StartDate = Now
                dlg.EndDate = Now
                ' Only Cancel stops here; any other result goes on with the dates shown in the
                ' dialog.
                If dlg.ShowDialog() = DialogResult.Cancel Then
                    Exit Sub
                End If
                startDate = dlg.StartDate
                endDate = dlg.EndDate
            End Using

            Dim myStatus As New frmStatus
            myStatus.Show("Préparation de la feuille Excel ...")
            Try
                ' The name carries the time to the second, so each run gets its own copy and the
                ' template is never written. CopyFile throws if a file with that name already
                ' exists, and the Catch below reports it.
                Dim fName As String = String.Format("{0}\PoidsAccess {1:yyyyMMdd_HHmmss}.xls", Application.StartupPath, Now)
                My.Computer.FileSystem.CopyFile(Application.StartupPath & "\EvvaNia_PoidsAccess.xls", fName)
                myBook.Load(fName)
                mySheet = myBook.Sheets(0)

                mySheet(1, 0).Value = String.Format("Analyse du {0} au {1}", startDate.ToShortDateString, endDate.ToShortDateString)
                mySheet(2, 0).Value = "Magasins: " & slCommun.defs.gMagSelector.Title

                myStatus.Show("Calcul du poids des accessoires ...")
                ' Both queries keep rows whose heure is not "0" and whose date is from startDate
                ' to less than endDate plus one day, which covers the whole end day when endDate
                ' is at midnight. Turnover is price times quantity. The accessory query counts a
                ' sale once per Mod_Crits row of its model with idCrit, and shops with no matching
                ' sale get no key.
                Using cx As New selraFenDataClassesDataContext(slConnect.defs.gDBConfigMgr.cxString)
                    'CA total par magasin
                    Dim qtotCat = (From a In cx.StatVentes Where a.heure <> "0" And a.date >= startDate And a.date < endDate.AddDays(1) _
                                    And chaineMagList.Contains(a.idMag) _
                        Group By a.idMag Into pv = Sum(a.prixVente * a.quantite)).ToDictionary(Function(o) o.idMag, Function(p) Convert.ToDouble(p.pv))

                    'CA des modèles portant le critère des accessoires
                    Dim qtotAcc = (From a In cx.StatVentes _
                                    Join m In cx.Models On a.idMod Equals m.id _
                                    Join c In cx.Mod_Crits On m.id Equals c.idMod _
                                    Where a.heure <> "0" And a.date >= startDate And a.date < endDate.AddDays(1) And c.idCrit = idCrit _
                                    And chaineMagList.Contains(a.idMag) _
                        Group By a.idMag Into pv = Sum(a.prixVente * a.quantite)).ToDictionary(Function(o) o.idMag, Function(p) Convert.ToDouble(p.pv))

                    ' r starts at rowMags, the template's first shop row, and goes down one row
                    ' per shop in selection order.
                    Dim r As Integer = rowMags
                    For i As Integer = 0 To dvMag.Count - 1
                        Dim idMag As Integer = CInt(dvMag(i)("id"))
                        ' A shop missing from a dictionary had no matching sale in the period, so
                        ' it reads as 0.
                        Dim ca As Double = If(qtotCat.ContainsKey(idMag), qtotCat(idMag), 0)
                        Dim caAcc As Double = If(qtotAcc.ContainsKey(idMag), qtotAcc(idMag), 0)
                        mySheet(r, 0).Value = CStr(dvMag(i)("raison_sociale"))
                        mySheet(r, 1).Value = ca
                        mySheet(r, 2).Value = caAcc
                        'poids des accessoires, 0 sans vente
                        mySheet(r, 3).Value = If(ca = 0, 0, caAcc / ca)
                        r += 1
                    Next
                End Using
                ' The workbook is saved over the copy made above.
                myBook.Save(fName)

                ' The status window is hidden before the question so it does not stay on screen
                ' while the user answers. Finally hides it again on the error path.
                myStatus.Hide()
                If SyvozaMessage.Show("Analyse terminée.", _
                    "Voulez-vous ouvrir le fichier " & fName & "?", _
                    "Poids des accessoires", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' Opens the file with the program associated with its extension.
                    System.Diagnostics.Process.Start(fName)
                End If
            Catch ex As Exception
                ' Any failure, from the copy to the save, ends here with the full exception text.
                ' A copy made before the failure stays on disk.
                SyvozaMessage.Show("Erreur dans l'analyse:", ex.ToString(), "Erreur", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                myStatus.Hide()
                myStatus.Dispose()
            End Try
        End If
    End Sub

End Class
