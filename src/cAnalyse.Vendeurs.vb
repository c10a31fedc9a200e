Imports C1.C1Excel
Imports Syvoza.slConnect

Partial Public Class cAnalyse

    ''' <summary>
    ''' For each shop of dvMag, writes its best sellers into the sheet with the same index, one row
    ''' per seller from startRowVendeurs: the seller's name, turnover, average basket and articles
    ''' per sale.
    ''' </summary>
    Private Shared Sub UpdatePerfVendeurs()
        Dim mySheet As XLSheet
        Dim row As Integer
        ' qVendeurs is only a query, and each shop's For Each runs it again with that shop's
        ' filter, so the context must stay open until the loop ends. The grouping includes idMag,
        ' so a seller who worked in two shops is counted separately in each.
        Using c As New selraFenDataClassesDataContext(defs.gDBConfigMgr.cxString)
            'récupération des ventes par vendeur sur la période N
            Dim qVendeurs = From a In c.StatVendeurs Join v In c.Vendeurs On a.idVendeur Equals v.id _
                Where a.idVendeur <> 0 And a.date >= cfg.StartDateN And a.date < cfg.EndDateN.AddDays(1) _
                Group By a.idMag, v.id, v.nom, v.prenom Into ca = Sum(a.totVente), totReel = Sum(a.reelTotVente), _
                       nbrVt = Sum(a.reelNbrVente), pcs = Sum(a.reelNbrArticle)

            For i = 0 To dvMag.Count - 1
                Windows.Forms.Application.DoEvents()
                Dim idMag As Integer = dvMag.Item(i).Item("id")
                ' Sheet i belongs to shop i, so the book needs at least dvMag.Count sheets.
                mySheet = myBook.Sheets.Item(i)
                row = startRowVendeurs
                ' The best sellers of the shop by CA, at most maxRowsVendeur of them.
                For Each vd In (From x In qVendeurs Where x.idMag = idMag Order By x.ca Descending).Take(maxRowsVendeur)
                    mySheet(row, 0).Value = String.Concat(vd.prenom, " ", vd.nom)
                    mySheet(row, 1).Value = vd.ca
                    ' With no sale, both ratios would divide by zero, so both are written as 0.
                    ' Otherwise, a real total of 1200 over 40 sales with 60 articles gives 30 and
                    ' 1.5.
                    If vd.nbrVt = 0 Then
                        mySheet(row, 2).Value = 0
                        mySheet(row, 3).Value = 0
                    Else
                        'panier moyen et indice de vente
                        mySheet(row, 2).Value = vd.totReel / vd.nbrVt
                        mySheet(row, 3).Value = vd.pcs / vd.nbrVt
                    End If
                    row += 1
                Next
            Next
        End Using
    End Sub

End Class
