' Builds an Excel workbook analysing shop sales over a configured period, and edits the list of
' articles held in ES_Accessoires. Analyse asks for the chain's shops (kept in chaineMagList) and
' the shops to analyse (kept in dvMag), copies Modele.xls to a timestamped file, then clones the
' first sheet once per analysed shop so that sheet i matches dvMag row i. The Update methods then
' fill fixed rows of every sheet from database queries, in a fixed order, because later steps read
' values left by earlier ones: caTotalN from UpdateIndices and the Réel N cell from UpdateCA. The
' workbook is then saved and can be opened.
Imports System.IO
Imports C1.C1Excel
Imports Syvoza.slConnect
Imports Syvoza.slTools

Partial Public Class cAnalyse

    ''' <summary>
    ''' Period and criteria settings for the current run; Analyse sets this before any other method
    ''' reads it.
    ''' </summary>
    Private Shared cfg As cCysaZoConfig
    ''' <summary>
    ''' Created once for the class; Analyse loads each run's copy of the template into it, and every
    ''' Update method writes into its sheets.
    ''' </summary>
    Private Shared myBook As New C1XLBook()
    ''' <summary>
    ''' Ids of the shops that make up the chain; chain-wide totals only add rows whose idMag is in
    ''' this list. It is cleared and refilled on each run.
    ''' </summary>
    Private Shared chaineMagList As New List(Of Integer)
    ''' <summary>
    ''' Shops to analyse, in sheet order: row i feeds sheet i of myBook, and its id and
    ''' raison_sociale columns are read.
    ''' </summary>
    Private Shared dvMag As C1.Data.C1DataView
    ''' <summary>
    ''' Chain revenue for the analysed period, summed by UpdateIndices and read later by
    ''' UpdateProductivite.
    ''' </summary>
    Private Shared caTotalN As Double
    ''' <summary>
    ''' Zero-based row indexes of each block in the template sheet; every shop sheet is a clone of
    ''' that sheet, so these values must match its layout.
    ''' </summary>
    Private Shared rowCA As Integer = 6
    Private Shared rowIndice As Integer = 11
    Private Shared rowPerf As Integer = 16
    Private Shared rowAccessoires As Integer = 26
    Private Shared rowTransformation As Integer = 30
    ''' <summary>
    ''' First row of the hit-parade lists; each returned record goes one row further down.
    ''' </summary>
    Private Shared startRowHitParade As Integer = 36
    Private Shared startRowVendeurs As Integer = 62
    Private Shared maxRowsVendeur As Integer = 20

#Region " Produits d'entretien "

    ''' <summary>
    ''' Shows the ES_Accessoires article ids as text, one idArt per line, lets the user edit them,
    ''' and replaces the whole table with the edited list. Cancelling the dialog exits before any
    ''' change is queued, so the table stays as it was.
    ''' </summary>
    Public Shared Sub Entretient()
        Dim strLst As String = ""
        Try
            Using dbContext As New selraFenDataClassesDataContext(defs.gDBConfigMgr.cxString)
                ' ToList takes a snapshot, so the text is built before the table is touched.
                Dim EntretientList As List(Of ES_Accessoires) = dbContext.ES_Accessoires.ToList()
                For Each accessoire As ES_Accessoires In EntretientList
                    strLst &= accessoire.idArt & vbCrLf
                Next
                Using frm As New frmEntretient
                    frm.lstProduits = strLst
                    If frm.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    strLst = frm.lstProduits
                End Using
                ' The deletes and inserts are only queued; nothing reaches the database until
                ' SubmitChanges, so if an exception occurs before that, the old list remains.
                dbContext.ES_Accessoires.DeleteAllOnSubmit(dbContext.ES_Accessoires)
                Using rd As New StringReader(strLst)
                    Dim s As String = rd.ReadLine()
                    Do Until s Is Nothing
                        ' Blank or whitespace-only lines are skipped. Any other line must convert
                        ' with CLng, otherwise the exception ends in the Catch below.
                        If s.Trim.Length <> 0 Then
                            Dim nouvelAccessoire As New ES_Accessoires() With {.idArt = CLng(s)}
                            dbContext.ES_Accessoires.InsertOnSubmit(nouvelAccessoire)
                        End If
                        s = rd.ReadLine()
                    Loop
                    rd.Close()
                End Using
                dbContext.SubmitChanges()
            End Using
        Catch ex As Exception
            ' Every error from reading, parsing or saving is reported here, and the method returns
            ' normally.
            Windows.Forms.MessageBox.Show("une erreur s'est produite lors du traitement de la liste des produits d'entretient: " & ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Runs the whole analysis for config. Both shop selections come first, and cancelling either
    ''' one exits before any file is created.
    ''' </summary>
    Public Shared Sub Analyse(ByVal config As cCysaZoConfig)
        Dim i As Integer
        cfg = config

        'récupération de la liste des magasins de la chaîne
        With Syvoza.slCommun.defs.gMagSelector
            If Not .SelectMultiElem("Magasins de la chaine") Then Exit Sub
            chaineMagList.Clear()
            For i = 0 To .SelectedElemList.Count - 1
                ' Only the id column is kept; these ids filter the chain totals in the later
                ' steps.
                chaineMagList.Add(.SelectedElemList.Item(i).Item("id"))
            Next
        End With

        'récupération de la liste des magasins à analyser
        With Syvoza.slCommun.defs.gMagSelector
            If Not .SelectMultiElem("Magasins à analyser") Then Exit Sub
            ' The selected view is kept as it is; its row order fixes the sheet order for every
            ' later step.
            dvMag = .SelectedElemList
        End With

        Dim wait As New frmStatus

        wait.Show("Préparation de la feuille Excel ...")

        Try
            ' Each run writes a new file in the startup folder. CopyFile is called without
            ' overwrite, so an existing file of that name raises an error, which the Catch
            ' reports.
            Dim nomFichier As String = String.Format("{0}\{1:yyyyMMdd_HHmmss}.xls", Application.StartupPath, Now)

            My.Computer.FileSystem.CopyFile(Application.StartupPath & "\Modele.xls", nomFichier)
            ' The copy is loaded and later saved, so Modele.xls itself stays unchanged.
            myBook.Load(nomFichier)
            ' SetTitles must run before CreateSheets. Titles are written on the first sheet only,
            ' and cloning then carries them onto each shop's sheet.
            SetTitles()
            CreateSheets()

            ' These calls depend on their order: UpdateIndices sets caTotalN for
            ' UpdateProductivite, and UpdateAccessoires reads the Réel N cell that UpdateCA
            ' writes.
            wait.Show("Calcul du CA ...")
            UpdateCA()

            wait.Show("Calcul des indices ...")
            UpdateIndices()

            wait.Show("Calcul des indicateurs de performance ...")
            UpdatePerf()

            wait.Show("Calcul de la productivité ...")
            UpdateProductivite()

            wait.Show("Calcul des hit parades ...")
            UpdateHitParade()

            wait.Show("Calcul des accessoires ...")
            UpdateAccessoires()

            wait.Show("Calcul des indicateurs par vendeur ...")
            UpdatePerfVendeurs()

            wait.Show("Sauvegarde des résultats ...")
            myBook.Save(nomFichier)

            wait.Hide()

            ' Process.Start on the .xls path opens it with the program the system associates with
            ' that extension.
            If SyvozaMessage.Show("Analyse terminée.", "Voulez-vous ouvrir le fichier " & nomFichier & "?", "Analyse CysaZo", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Process.Start(nomFichier)
            End If

        Catch ex As Exception
            SyvozaMessage.Show("Erreur dans l'analyse:", ex.ToString, "Erreur", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally runs on success and on error, so the status window is hidden and released in
            ' both cases.
            wait.Hide()
            wait.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Writes the month label, the analysed date range and the headers of the N-1 and objective
    ''' columns. Subtraction binds tighter than &amp;, so a start date in year Y gives "Réalisé en
    ''' Y-1" and "Objectif Y".
    ''' </summary>
    Private Shared Sub SetTitles()
        Dim mySheet As XLSheet = myBook.Sheets.Item(0)
        mySheet(0, 0).Value = "Mois: " & MonthName(cfg.StartDateN.Month) & " " & cfg.StartDateN.Year
        mySheet(1, 0).Value = "Analyse du " & cfg.StartDateN.ToShortDateString() & " au " & cfg.EndDateN.ToShortDateString()
        mySheet(5, 1).Value = "Réalisé en " & cfg.StartDateN.Year - 1
        mySheet(5, 2).Value = "Objectif " & cfg.StartDateN.Year
    End Sub

    ''' <summary>
    ''' Names the template sheet after the first analysed shop, then appends one clone per further
    ''' shop. With three shops the book holds the original sheet plus two clones, in dvMag order.
    ''' </summary>
    Private Shared Sub CreateSheets()
        Dim mySheet As XLSheet = myBook.Sheets.Item(0)
        Dim newSheet As XLSheet
        Dim i As Integer
        mySheet.Name = dvMag.Item(0).Item("raison_sociale")

        For i = 1 To dvMag.Count - 1
            newSheet = mySheet.Clone()
            newSheet.Name = dvMag.Item(i).Item("raison_sociale")
            myBook.Sheets.Add(newSheet)
        Next
    End Sub

    ''' <summary>
    ''' For each shop, fills the revenue row with the previous year's revenue, the objective, the
    ''' revenue for the analysed period, the gap and the achievement rate.
    ''' </summary>
    Private Shared Sub UpdateCA()
        Dim mySheet As XLSheet
        Dim caReelN, objectif, caReelNMoins1 As Double
        Dim idMagasin As Integer
        ' Every upper bound is the day after the last date and is exclusive, so rows dated on the
        ' last day are included even if they carry a time. The objective and N-1 figures cover the
        ' whole calendar month of the start date, while N uses the exact configured range.
        Using c As New selraFenDataClassesDataContext(defs.gDBConfigMgr.cxString)
            'récupération des objectifs
            Dim qObjectif = From a In c.Objectif _
                Where a.date >= cTools.FirstDayOfMonth(cfg.StartDateN) And a.date < cTools.LastDayOfMonth(cfg.StartDateN).AddDays(1) _
                Group By a.idMag Into tot = Sum(a.montant)

            'récupération des réèls N-1
            Dim qReelN_1 = From a In c.StatMags _
                Where a.date >= cTools.FirstDayOfMonth(cfg.StartDateN.AddYears(-1)) And a.date < cTools.LastDayOfMonth(cfg.StartDateN.AddYears(-1)).AddDays(1) _
                Group By a.idmag Into tot = Sum(a.totVente)

            'récupération des réèls N
            Dim qReelN = From a In c.StatMags _
                Where a.date >= cfg.StartDateN And a.date < cfg.EndDateN.AddDays(1) _
                Group By a.idmag Into tot = Sum(a.totVente)
            For i = 0 To dvMag.Count - 1
                ' DoEvents lets the status window repaint between shops; the other loops do the
                ' same.
                Windows.Forms.Application.DoEvents()
                mySheet = myBook.Sheets.Item(i)
                idMagasin = dvMag.Item(i).Item("id")
                ' qObjectif and the other queries are IQueryable, so each FirstOrDefault sends its
                ' own database query. That means three round trips per shop.
                Dim Data = qObjectif.FirstOrDefault(Function(a) a.idMag = idMagasin)
                If Data Is Nothing Then
                    objectif = 0
                Else
                    objectif = Data.tot
                End If
                Dim DataReelN = qReelN.FirstOrDefault(Function(a) a.idMag = idMagasin)
                If DataReelN Is Nothing Then
                    caReelN = 0
                Else
                    caReelN = DataReelN.tot
                End If
                Dim DataReelN_1 = qReelN_1.FirstOrDefault(Function(a) a.idMag = idMagasin)
                If DataReelN_1 Is Nothing Then
                    caReelNMoins1 = 0
                Else
                    caReelNMoins1 = DataReelN_1.tot
                End If
                mySheet(rowCA, 0).Value = CStr(dvMag.Item(i).Item("raison_sociale"))  'nom du magasin
                mySheet(rowCA, 1).Value = caReelNMoins1   ' Réel N-1
                mySheet(rowCA, 2).Value = objectif        ' Objectif
                mySheet(rowCA, 3).Value = caReelN         ' Réel N

                'calcul de l'écart 
                mySheet(rowCA, 4).Value = objectif - caReelN

                ' The gap is objective minus actual, so a positive gap means the target was
                ' missed. Example: objective 50000 and actual 40000 give a gap of 10000 and a rate
                ' of 0.8. With no objective the rate cell keeps its template content.
                If objectif <> 0.0 Then
                    mySheet(rowCA, 5).Value = caReelN / objectif
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Writes the chain growth index, the shop's own index and their difference. Unlike UpdateCA,
    ''' N-1 here uses the configured StartDateNMoins1 to EndDateNMoins1 range.
    ''' </summary>
    Private Shared Sub UpdateIndices()
        'création et initialisation des requètes en dehors de la boucle
        Dim mySheet As XLSheet
        Dim caN, caNMoins1, caTotalNMoins1 As Double
        Dim indiceMagasin As Double
        Using c As New selraFenDataClassesDataContext(defs.gDBConfigMgr.cxString)
            'récupération des réèls N
            Dim qReelN = From a In c.StatMags _
                Where a.date >= cfg.StartDateN And a.date < cfg.EndDateN.AddDays(1) _
                Group By a.idmag Into tot = Sum(a.totVente)


            'récupération des réèls N-1
            Dim qReelN_1 = From a In c.StatMags _
                Where a.date >= cfg.StartDateNMoins1 And a.date < cfg.EndDateNMoins1.AddDays(1) _
                Group By a.idmag Into tot = Sum(a.totVente)

            ' Reset so that a second run in the same session does not add onto the previous total.
            ' caTotalNMoins1 is a local and starts at zero.
            caTotalN = 0
            For Each Item In qReelN
                If chaineMagList.Contains(Item.idMag) Then caTotalN += Item.tot
            Next
            For Each Item In qReelN_1
                If chaineMagList.Contains(Item.idMag) Then caTotalNMoins1 += Item.tot
            Next
            ' caTotalN must stay set because UpdateProductivite reads it later.
            Dim indiceChaine As Double = GetRatio(caTotalN, caTotalNMoins1)
            Dim idMagasin As Integer


            'remplissage de la feuille de resultats pour chacun des magasins 
            For i = 0 To dvMag.Count - 1
                Windows.Forms.Application.DoEvents()
                mySheet = myBook.Sheets.Item(i)
                idMagasin = dvMag.Item(i).Item("id")
                Dim Data = qReelN.FirstOrDefault(Function(a) a.idMag = idMagasin)
                If Data Is Nothing Then
                    caN = 0
                Else
                    caN = Data.tot
                End If
                Data = qReelN_1.FirstOrDefault(Function(a) a.idMag = idMagasin)
                If Data Is Nothing Then
                    caNMoins1 = 0
                Else
                    caNMoins1 = Data.tot
                End If
                indiceMagasin = GetRatio(caN, caNMoins1)
                ' Every sheet gets the same chain index. Example: a chain index of 0.05 and a shop
                ' index of 0.1 give a difference of 0.05.
                mySheet(rowIndice, 0).Value = indiceChaine
                mySheet(rowIndice, 1).Value = indiceMagasin
                mySheet(rowIndice, 2).Value = indiceMagasin - indiceChaine
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Growth index: 0 when either side is zero, otherwise caN / caNMoins1 - 1. Example: 110000
    ''' against 100000 gives 0.1.
    ''' </summary>
    Private Shared Function GetRatio(ByVal caN As Double, ByVal caNMoins1 As Double) As Double
        ' Multiplying tests both values at once, and it keeps a zero N-1 out of the division
        ' below.
        If caN * caNMoins1 = 0 Then
            Return 0
        Else
            Return (caN / caNMoins1) - 1
        End If
    End Function

    ''' <summary>
    ''' For each shop, fills these cells from the real sales figures: average basket, pieces per
    ''' sale, pieces per sale excluding listed articles, sales per group holding listed articles,
    ''' share of loyalty tickets, and sales per store passage.
    ''' </summary>
    Private Shared Sub UpdatePerf()
        'création et initialisation des requètes en dehors de la boucle

        Dim mySheet As XLSheet
        Dim qttAccessoires As Decimal
        ' qQttAccessoires joins sales to ES_Accessoires and groups them by shop, date, hour and
        ' seller, skipping rows whose hour is "0". Each group is one such combination with its
        ' summed quantity.
        Using c As New selraFenDataClassesDataContext(defs.gDBConfigMgr.cxString)

            'RECUPERATION DU RECAP JOUR PAR JOUR POUR LA PERIODE UTILISEE POUR L'ANALYSE
            Dim qReelN = From a In c.StatMags _
                Where a.date >= cfg.StartDateN And a.date < cfg.EndDateN.AddDays(1) _
                Group By a.idmag Into tot = Sum(a.reelTotVente), _
                       nbrVt = Sum(a.reelNbrVente), pcs = Sum(a.reelNbrArticle), [pass] = Sum(a.nbrPassage)

            'REQUETE POUR LA RECUPERATION DU NOMBRE DE PRODUIT DEFINI COMME ACCESSOIRE
            Dim qQttAccessoires = From a In c.StatVentes Join b In c.ES_Accessoires On a.idArt Equals b.idArt _
                        Where a.heure <> "0" And a.date >= cfg.StartDateN And a.date < cfg.EndDateN.AddDays(1) _
                        Group By a.idMag, a.date, a.heure, a.idVendeur Into qtt = Sum(a.quantite)

            'RECUPERATION DU NOMBRE DE PASSAGES FIDELES
            Dim qReelN_PassagesFidels = From t In c.Tickets Join cc In c.Caisse On t.idCaisse Equals cc.id _
                        Where t.idFidel <> 0 And cc.date >= cfg.StartDateN And cc.date < cfg.EndDateN.AddDays(1) _
                        Group By cc.idMag Into nbrVtFidel = Count()

            'remplissage des données par magasin
            For i = 0 To dvMag.Count - 1
                Windows.Forms.Application.DoEvents()
                Dim idMag As Integer = dvMag.Item(i).Item("id")
                mySheet = myBook.Sheets.Item(i)
                ' Columns 5 and 3 are zeroed first, so they read 0 whenever the branch below does
                ' not overwrite them.
                mySheet(rowPerf, 5).Value = 0
                mySheet(rowPerf, 3).Value = 0
                Dim DataN = qReelN.FirstOrDefault(Function(a) a.idmag = idMag)
                ' A shop with no rows or no sales gets zeros here instead of a division by zero.
                If DataN Is Nothing OrElse DataN.nbrVt = 0 Then
                    mySheet(rowPerf, 0).Value = 0
                    mySheet(rowPerf, 2).Value = 0
                    qttAccessoires = 0
                Else
                    mySheet(rowPerf, 0).Value = DataN.tot / DataN.nbrVt
                    mySheet(rowPerf, 2).Value = DataN.pcs / DataN.nbrVt

                    Dim ventesAccessoires = From a In qQttAccessoires Where a.idMag = idMag

                    If ventesAccessoires IsNot Nothing AndAlso ventesAccessoires.Count <> 0 Then
                        qttAccessoires = ventesAccessoires.Sum(Function(a) a.qtt)
                        ' Count is the number of groups, not of pieces. Example: 400 sales and 80
                        ' groups give 5.
                        mySheet(rowPerf, 5).Value = DataN.nbrVt / ventesAccessoires.Count()
                    Else
                        'pas de vente enregistrés pour ces produits
                        qttAccessoires = 0
                    End If
                    ' Example: 1000 pieces, of which 150 are listed articles, over 400 sales give
                    ' (1000 - 150) / 400 = 2.125.
                    mySheet(rowPerf, 3).Value = (DataN.pcs - qttAccessoires) / DataN.nbrVt
                End If

                ' Sales per passage goes in the transformation row. Example: 400 sales and 2000
                ' passages give 0.2.
                If DataN Is Nothing OrElse DataN.pass = 0 Then
                    mySheet(rowTransformation, 4).Value = 0
                Else
                    mySheet(rowTransformation, 4).Value = DataN.nbrVt / DataN.pass
                End If
                'pourcentage de passage client fidèle / nombre de passage total 
                Dim DataNClientsFidel = qReelN_PassagesFidels.FirstOrDefault(Function(a) a.idMag = idMag)
                ' Loyalty tickets are tickets with a non-zero idFidel, tied to a shop and date
                ' through Caisse. Example: 120 such tickets over 400 sales give 0.3.
                If DataNClientsFidel Is Nothing OrElse DataN Is Nothing OrElse DataN.nbrVt = 0 Then
                    mySheet(rowPerf, 6).Value = 0
                Else
                    mySheet(rowPerf, 6).Value = DataNClientsFidel.nbrVtFidel / DataN.nbrVt
                End If

            Next
        End Using
    End Sub

    ''' <summary>
    ''' Compares the chain's average revenue per StatMags row with the same figure for each analysed
    ''' shop. caTotalN comes from UpdateIndices, over the same table and date range as nbrJours
    ''' here.
    ''' </summary>
    Private Shared Sub UpdateProductivite()
        'création et initialisation des requètes en dehors de la boucle
        Dim mySheet As XLSheet
        Dim nbrJours As Integer
        Dim prod As Double

        ' The row index of this block is local, unlike the shared row fields.
        Dim rowPerformance As Integer = 21

        Using c As New selraFenDataClassesDataContext(defs.gDBConfigMgr.cxString)
            'on recupère le total cumulé des ventes des magasins de cette enseigne et le nombre de jour d'ouverture effectif
            Dim qtotCa = From a In c.StatMags Where (a.date >= cfg.StartDateN And a.date < cfg.EndDateN.AddDays(1)) _
                            Group By a.idmag Into tot = Sum(a.totVente), cnt = Count()
            For Each m In qtotCa
                If chaineMagList.Contains(m.idmag) Then nbrJours += m.cnt
            Next
            ' Example: caTotalN 300000 over 60 chain rows gives prod 5000. prod stays 0 when the
            ' chain has no rows.
            If nbrJours <> 0 Then
                'prod =CA / (nombre de magasins * nombre de jour d'ouvertures) soit le CA moyen par magasin par jour
                prod = caTotalN / nbrJours
            End If

            'methode: on calcul le ca par magasin de l'enseigne (cam) et on divise par le nombre de jours d'ouverture pour avoir 
            ' la productivité du magasin, (on divise par le nombre de jours d'ouverture pour arriver au même résultat que la moyenne des 
            ' ca des magasins divisé par le nombre de magasins)
            For i = 0 To dvMag.Count - 1
                Windows.Forms.Application.DoEvents()
                mySheet = myBook.Sheets.Item(i)
                Dim idMag As Integer = dvMag.Item(i).Item("id")
                mySheet(rowPerformance, 0).Value = prod
                Dim Data = qtotCa.FirstOrDefault(Function(a) a.idmag = idMag)
                ' Example: 45000 of shop revenue over 9 rows gives 5000, the same as the chain
                ' figure above.
                If Data Is Nothing OrElse Data.tot = 0 Then
                    mySheet(rowPerformance, 1).Value = 0
                Else
                    mySheet(rowPerformance, 1).Value = Data.tot / Data.cnt
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Runs stored procedure ES_HitParade for the whole chain and writes each returned label and
    ''' department into columns 0 and 1 of every sheet. It then runs the procedure again for each
    ''' analysed shop and writes that shop's results into columns 3 and 4 of its own sheet, starting
    ''' each time at startRowHitParade.
    ''' </summary>
    Private Shared Sub UpdateHitParade()
        Dim row As Integer
        Dim mySheet As XLSheet
        Dim i As Integer
        Using aProc As New cProcExec("ES_HitParade")
            With aProc
                .AddParam("idCrit", cfg.idCritHitParade)
                .AddParam("dateDebut", cfg.StartDateHitParade.ToShortDateString())
                ' The end date is moved one day forward, as in the queries above. Dates are passed
                ' as short date strings in the current culture.
                .AddParam("dateFin", cfg.EndDateHitParade.AddDays(1).ToShortDateString())
                ' A one-shop chain passes its id in idMag with an empty magList. Otherwise idMag
                ' is 0 and magList holds the ids joined by commas, for example 3,7,12.
                If chaineMagList.Count = 1 Then
                    .AddParam("idMag", chaineMagList(0))
                    .AddParam("magList", "", 1000, ParameterDirection.Input)
                Else
                    Dim sep As New cStringSeparator(",")
                    For Each j As Integer In chaineMagList
                        sep.AddElement(j)
                    Next
                    .AddParam("idMag", 0)
                    .AddParam("magList", sep.Build())
                End If

                row = startRowHitParade
                Dim rd As Data.Common.DbDataReader = .ExecReader
                Do While rd.Read()
                    ' Each chain record is copied onto every sheet, so each shop's ranking sits
                    ' beside the same chain ranking.
                    For i = 0 To dvMag.Count - 1
                        Windows.Forms.Application.DoEvents()
                        mySheet = myBook.Sheets.Item(i)
                        mySheet(row, 0).Value = rd.GetString(0) 'libArt
                        mySheet(row, 1).Value = rd.GetString(1) 'rayon
                    Next
                    row += 1
                Loop
                rd.Close()

                For i = 0 To dvMag.Count - 1
                    Windows.Forms.Application.DoEvents()
                    mySheet = myBook.Sheets.Item(i)
                    row = startRowHitParade
                    ' The same command is reused: only idMag and magList change, so the per-shop
                    ' calls keep the chain call's criterion and dates.
                    .ChangeParamValue("idMag", CInt(dvMag.Item(i).Item("id")))
                    .ChangeParamValue("magList", "")
                    rd = .ExecReader
                    Do While rd.Read()
                        mySheet(row, 3).Value = rd.GetString(0)
                        mySheet(row, 4).Value = rd.GetString(1)
                        row += 1
                    Loop
                    rd.Close()
                Next
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Writes the share of revenue from articles with criterion idCritAccessoires, for the chain
    ''' and for each shop. Revenue here is price times quantity from StatVentes, skipping rows whose
    ''' hour is "0".
    ''' </summary>
    Private Shared Sub UpdateAccessoires()

        ' poids des accessoires dans le CA, de la chaîne et de chaque magasin

        Using dbContext As New selraFenDataClassesDataContext(defs.gDBConfigMgr.cxString)
            Dim mySheet As XLSheet

            'récupération des données du CA total réalisé par magasin
            Dim qtotCat = From a In dbContext.StatVentes Where a.heure <> "0" And a.date >= cfg.StartDateN And a.date < cfg.EndDateN.AddDays(1) _
                Group By a.idMag Into pv = Sum(a.prixVente * a.quantite)

            'récupération du CA réalisé pour la catégorie spécifiée par magasin
            Dim qtotAcc = From a In dbContext.StatVentes _
                            Join m In dbContext.Models On a.idMod Equals m.id _
                            Join c In dbContext.Mod_Crits On m.id Equals c.idMod _
                            Where a.heure <> "0" And a.date >= cfg.StartDateN And a.date < cfg.EndDateN.AddDays(1) And c.idCrit = cfg.idCritAccessoires _
                            Group By a.idMag Into pv = Sum(a.prixVente * a.quantite)


            Dim caAccessoiresChaine As Double = 0
            Dim caChaine As Double = 0
            For Each c In qtotCat
                If chaineMagList.Contains(c.idMag) Then caChaine += c.pv
            Next

            For Each c In qtotAcc
                If chaineMagList.Contains(c.idMag) Then caAccessoiresChaine += c.pv
            Next


            For i = 0 To dvMag.Count - 1
                Windows.Forms.Application.DoEvents()
                Dim idMag As Integer = dvMag.Item(i).Item("id")
                mySheet = myBook.Sheets.Item(i)
                ' The chain share is written only when the chain sold such articles. Example:
                ' 30000 out of 600000 gives 0.05.
                If caAccessoiresChaine <> 0 Then mySheet(rowAccessoires, 0).Value = caAccessoiresChaine / caChaine
                Dim cc = qtotAcc.FirstOrDefault(Function(a) a.idMag = idMag)
                If cc Is Nothing OrElse cc.pv = 0 Then
                    mySheet(rowAccessoires, 1).Value = 0
                Else
                    ' The denominator is the Réel N cell that UpdateCA wrote, which CInt rounds to
                    ' a whole number, so UpdateCA must run first. Example: 4500 over 90000 gives
                    ' 0.05.
                    mySheet(rowAccessoires, 1).Value = cc.pv / CInt(mySheet(rowCA, 3).Value)
                End If
            Next
        End Using
    End Sub

End Class
