' Builds a "hit parade" Excel report for a user-chosen set of shops and date range. HitParade
' collects the shop ids and dates into shared fields, copies a template workbook to a timestamped
' file and points mySheet at its first sheet. It then calls SetTitles, UpdateCA, Vendeurs and
' Passages in turn, each running LINQ to SQL queries and writing into fixed cells. The helpers
' rely on HitParade having set these shared fields first, so they must not run on their own.
' Finally it saves the workbook and offers to open it.
Imports System.Data.Linq.SqlClient
Imports C1.C1Excel
Imports Syvoza.slTools
Imports Syvoza
Imports System.Windows.Forms

Public Class cHitParade
    Private Shared myBook As New C1XLBook
    Private Shared mySheet As XLSheet
    ''' <summary>
    ''' Holds the shop ids chosen in HitParade and is cleared at the start of each run; every query
    ''' filters on it with Contains.
    ''' </summary>
    Private Shared chaineMagList As New List(Of Integer)
    ''' <summary>
    ''' Queries keep rows with date &gt;= startDate and date &lt; endDate plus one day, so the whole
    ''' end day is included.
    ''' </summary>
    Private Shared startDate, endDate As Date

    'ligne de départ
    Private Shared rowPalmares As Integer = 8
    ''' <summary>
    ''' Each block starts at its own row. Vendeurs and Passages write a name at a column and the
    ''' value at the next column, so the blocks fill separate areas of the sheet.
    ''' </summary>
    Private Shared rowCA As Integer = 8
    Private Shared rowPanier As Integer = 8
    Private Shared rowIndice As Integer = 17
    Private Shared rowPassage As Integer = 17

    'numéro de colonne
    Private Shared col2 As Integer = 6
    Private Shared col3 As Integer = 9

    ''' <summary>
    ''' Does nothing unless the shop selector is confirmed, and stops before any file exists if the
    ''' date dialog is cancelled.
    ''' </summary>
    Public Shared Sub HitParade()
        chaineMagList.Clear()
        If slCommun.defs.gMagSelector.SelectMultiElem("Magasins à analyser") Then
            'récupérer la liste des id magasin à analyser
            For i As Integer = 0 To slCommun.defs.gMagSelector.SelectedElemList.Count - 1
                ' Each selected element's "id" value goes through CInt, so a value that cannot
                ' convert throws here, before any file is created.
                chaineMagList.Add(CInt(slCommun.defs.gMagSelector.SelectedElemList()(i)("id")))
            Next

            'période d'analyse
            Using dlg As New frmEnterDates
                dlg.StartDate = Now
                dlg.EndDate = Now
                If dlg.ShowDialog() = DialogResult.Cancel Then
                    Exit Sub
                End If
                startDate = dlg.StartDate
                endDate = dlg.EndDate
            End Using

            Dim myStatus As New frmStatus
            myStatus.Show("Préparation de la feuille Excel ...")
            Try
                ' The name carries the time down to the second. CopyFile does not overwrite, so
                ' two runs in the same second would throw and land in the Catch.
                Dim fName As String = String.Format("{0}\HitP {1:yyyyMMdd_HHmmss}.xls", Application.StartupPath, Now)
                ' The template is copied, then the copy is loaded and saved back, so the template
                ' itself is never changed.
                My.Computer.FileSystem.CopyFile(Application.StartupPath & "\EvvaNia_HitP.xls", fName)
                myBook.Load(fName)

                mySheet = myBook.Sheets(0)

                ' SetTitles fills rows 1 and 2, which sit above the blocks that start at row 8.
                SetTitles()

                'Palmarès magasin
                myStatus.Show("Palmarès magasins ...")
                UpdateCA()

                'palmares vendeurs
                myStatus.Show("Palmarès vendeurs ...")
                Vendeurs()

                'taux de passages
                myStatus.Show("Taux de passages ...")
                Passages()
                myBook.Save(fName)

                myStatus.Hide()
                If SyvozaMessage.Show("Analyse terminée.", _
                    "Voulez-vous ouvrir le fichier " & fName & "?", _
                    "Hit parade Boutique Exemple", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    System.Diagnostics.Process.Start(fName)
                End If
            Catch ex As Exception
                ' The report shows the full exception text. The copied file stays on disk even if
                ' it was never saved.
                SyvozaMessage.Show("Erreur dans l'analyse:", ex.ToString(), "Erreur", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Hides and releases the status even when an error stops the analysis.
                myStatus.Hide()
                myStatus.Dispose()
            End Try
        End If
    End Sub

    Private Shared Sub SetTitles()
        mySheet(1, 0).Value = String.Format("Analyse du {0} au {1}", startDate.ToShortDateString, endDate.ToShortDateString)
        mySheet(2, 0).Value = "Magasins: " & slCommun.defs.gMagSelector.Title
    End Sub

    ''' <summary>
    ''' Lists every selected shop by total sales, highest first, with its objective and prior-year
    ''' sales for the matching weekdays.
    ''' </summary>
    Private Shared Sub UpdateCA()
        Using cx As New selraFenDataClassesDataContext(slConnect.defs.gDBConfigMgr.cxString)
            Dim qCA = From a In cx.StatMags _
                        Join f In cx.FournMags _
                        On a.idmag Equals f.id _
                        Where a.date >= startDate _
                        And a.date < endDate.AddDays(1) _
                        And chaineMagList.Contains(a.idmag) _
                    Group By a.idmag, f.raison_sociale _
                        Into tot = Sum(a.totVente) _
                    Order By tot Descending

            'stat obj
            Dim objectifs As Dictionary(Of Integer, Double) = (From a In cx.Objectif _
                Where a.date >= startDate _
                        And a.date < endDate.AddDays(1) _
                        And chaineMagList.Contains(a.idMag) _
                Group By idMag = a.idMag Into tot = Sum(a.montant)).ToDictionary(Function(o) o.idMag, Function(p) Convert.ToDouble(p.tot))

            'stat N-1
            Dim d1 As Date = startDate.AddYears(-1).AddDays(-3)
            ' Moves the prior-year date to the same weekday. It starts three days before the
            ' anniversary and moves forward, so it lands within three days of it. Example: if
            ' startDate is a Monday and its anniversary a Sunday, d1 starts on Thursday and
            ' advances four days to the Monday after the anniversary.
            While d1.DayOfWeek <> startDate.DayOfWeek
                d1 = d1.AddDays(1)
            End While
            Dim d2 As Date = endDate.AddYears(-1).AddDays(-3)
            While d2.DayOfWeek <> endDate.DayOfWeek
                d2 = d2.AddDays(1)
            End While
            Dim caNMoins1 As Dictionary(Of Integer, Double) = (From a In cx.StatMags _
                                                        Where a.date >= d1 _
                                                        And a.date < d2.AddDays(1) _
                                                        And chaineMagList.Contains(a.idmag) _
                                                    Group By idmag = a.idmag Into tot = Sum(a.totVente)).ToDictionary(Function(o) o.idmag, Function(p) Convert.ToDouble(p.tot))


            'ajout des résultats dans le book
            Dim r As Integer = rowPalmares
            'style de cellule pour les stat magasins
            Dim styCaMag As C1.C1Excel.XLStyle = mySheet(r + 1, 1).Style.Clone
            ' The style is a clone of the cell below the first data row, so turning it red leaves
            ' that template cell's own style unchanged.
            styCaMag.BackColor = Drawing.Color.Red
            For Each rec In qCA
                mySheet(r, 0).Value = rec.raison_sociale
                mySheet(r, 1).Value = rec.tot
                'objectif
                If objectifs.ContainsKey(rec.idmag) Then
                    mySheet(r, 3).Value = objectifs.Item(rec.idmag)
                    'colorer la case si analyse < obj
                    If Convert.ToDouble(rec.tot) < objectifs.Item(rec.idmag) Then
                        mySheet(r, 1).Style = styCaMag
                    End If
                End If

                'N-1
                If caNMoins1.ContainsKey(rec.idmag) Then
                    mySheet(r, 2).Value = caNMoins1(rec.idmag)
                End If

                ' One row per shop, with no limit, so a long shop list runs further down the
                ' sheet.
                r += 1
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Fills three top-five seller rankings: by sales, by average basket and by items per sale.
    ''' Records with idVendeur 0 are left out of all three.
    ''' </summary>
    Private Shared Sub Vendeurs()
        Dim r As Integer
        Using cx As New selraFenDataClassesDataContext(slConnect.defs.gDBConfigMgr.cxString)

            'par CA
            Dim qParCA = From a In cx.StatVendeurs _
                        Join v In cx.Vendeurs _
                        On a.idVendeur Equals v.id _
                        Where a.idVendeur <> 0 _
                        And a.date >= startDate _
                            And a.date < endDate.AddDays(1) _
                            And chaineMagList.Contains(a.idMag) _
                        Group By v.nom, v.prenom _
                            Into tot = Sum(a.totVente) _
                        Order By tot Descending

            r = rowCA
            ' Take(5) keeps the five highest totals, so rows rowCA to rowCA+4 are written.
            For Each rec In qParCA.Take(5)
                mySheet(r, col2).Value = String.Concat(rec.prenom, " ", rec.nom)
                mySheet(r, col2 + 1).Value = rec.tot
                r += 1
            Next

            'par panier
            Dim qParPanier = From a In cx.StatVendeurs _
                        Join v In cx.Vendeurs _
                        On a.idVendeur Equals v.id _
                        Where a.idVendeur <> 0 _
                        And a.date >= startDate _
                            And a.date < endDate.AddDays(1) _
                            And chaineMagList.Contains(a.idMag) _
                        Group By v.nom, v.prenom _
                            Into totReel = Sum(a.reelTotVente), nbrVtReel = Sum(a.reelNbrVente) _
                        Where nbrVtReel <> 0 _
                        Order By totReel / nbrVtReel Descending

            r = rowPanier
            For Each rec In qParPanier.Take(5)
                mySheet(r, col3).Value = String.Concat(rec.prenom, " ", rec.nom)
                ' Average basket, for example 1500 of real sales over 20 real sales gives 75.
                mySheet(r, col3 + 1).Value = rec.totReel / rec.nbrVtReel
                r += 1
            Next

            'par indice de vente
            Dim qParIndice = From a In cx.StatVendeurs _
                        Join v In cx.Vendeurs _
                        On a.idVendeur Equals v.id _
                        Where a.idVendeur <> 0 _
                        And a.date >= startDate _
                            And a.date < endDate.AddDays(1) _
                            And chaineMagList.Contains(a.idMag) _
                        Group By v.id, v.nom, v.prenom _
                            Into nbrVtReel = Sum(a.reelNbrVente), pcsReel = Sum(a.reelNbrArticle) _
                        Where nbrVtReel <> 0 _
                        Order By pcsReel / nbrVtReel Descending

            r = rowIndice
            ' No Take here; the loop writes row rowIndice+4, then exits, so it writes at most five
            ' rows (17 to 21).
            For Each rec In qParIndice
                mySheet(r, col2).Value = String.Concat(rec.prenom, " ", rec.nom)
                ' Items per sale, for example 90 items over 30 sales gives 3.
                mySheet(r, col2 + 1).Value = rec.pcsReel / rec.nbrVtReel
                If r = rowIndice + 4 Then Exit For
                r += 1
            Next
        End Using
    End Sub

    Private Shared Sub Passages()
        Dim r As Integer = rowPassage
        Using cx As New selraFenDataClassesDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' Ranks shops by real sales per passage, grouped by shop name only. Shops with zero
            ' passages are dropped so the ratio is never divided by zero.
            Dim qPassages = From a In cx.StatMags _
                        Join f In cx.FournMags _
                        On a.idmag Equals f.id _
                        Where a.date >= startDate _
                        And a.date < endDate.AddDays(1) _
                        And chaineMagList.Contains(a.idmag) _
                    Group By f.raison_sociale Into nbrVt = Sum(a.reelNbrVente), pass = Sum(a.nbrPassage) _
                    Where pass <> 0 _
                    Order By nbrVt / pass Descending

            For Each rec In qPassages.Take(5)
                mySheet(r, col3).Value = rec.raison_sociale
                ' For example 30 sales over 120 passages writes 0.25.
                mySheet(r, col3 + 1).Value = rec.nbrVt / rec.pass
                r += 1
            Next
        End Using
    End Sub

End Class
