Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>Two shops' sales in March 2026 (and March 2025), read back from the workbook that each analysis writes.</summary>
Public Class ExcelTests
    Inherits JobTest

    ''' <summary>
    ''' Column meanings follow from the assertions. For Lyon, statmags gives a CA of 6000 + 6000 =
    ''' 12000, 40 + 20 = 60 tickets, 100 + 50 = 150 articles and 80 + 40 = 120 passages. That makes
    ''' the basket 12000 / 60 = 200, the sales index 150 / 60 = 2.5 and the transformation 60 / 120
    ''' = 0.5. Paris has no rows at all.
    ''' </summary>
    Private Shared Sub Sales()
        Db.Exec("INSERT INTO critere (nom) VALUES ('Accessoires'), ('Nouveautés')")
        Db.Exec("INSERT INTO fournmags (raison_sociale, type) VALUES ('Lyon', 2), ('Nice', 2), ('Paris', 2)")
        Db.Exec("INSERT INTO models (nom, rayon) VALUES ('Ceinture', 'Cuir'), ('Veste', 'Homme')")
        Db.Exec("INSERT INTO mod_crits VALUES (1, 1), (1, 2), (2, 2)")
        Db.Exec("INSERT INTO statmags VALUES (1, '2026-03-02', 6000, 6000, 40, 100, 80), (1, '2026-03-03', 6000, 6000, 20, 50, 40), " &
                "(2, '2026-03-02', 5000, 5000, 50, 75, 200), (1, '2025-03-03', 9000, 9000, 1, 1, 1), (2, '2025-03-03', 4000, 4000, 1, 1, 1)")
        Db.Exec("INSERT INTO objectif (idmag, date, montant) VALUES (1, '2026-03-01', 10000)")
        ' Each sale carries an hour. Nice's Ceinture sale at heure '0' is the one the reports
        ' leave out, so Nice sells only Veste in the hit parade and totals 400 in PoidsAccess.
        Db.Exec("INSERT INTO statventes (idmag, idvendeur, idart, idmod, date, heure, quantite, prixvente) VALUES " &
                "(1, 1, 11, 1, '2026-03-02', '10', 5, 20), (1, 2, 21, 2, '2026-03-02', '11', 2, 100), " &
                "(2, 3, 21, 2, '2026-03-02', '10', 4, 100), (2, 3, 11, 1, '2026-03-02', '0', 1, 20)")
        Db.Exec("INSERT INTO vendeurs (nom, prenom, idmag) VALUES ('Martin', 'Léa', 1), ('Roux', 'Paul', 1), ('Blanc', 'Zoé', 2)")
        ' Seller rows read the same way: Paul Roux's 8000 over 40 tickets gives a basket of 200,
        ' and 100 / 40 = 2.5 articles per ticket.
        Db.Exec("INSERT INTO statvendeurs VALUES (1, 1, '2026-03-02', 4000, 4000, 20, 50), (1, 2, '2026-03-02', 8000, 8000, 40, 100), " &
                "(2, 3, '2026-03-02', 5000, 5000, 50, 75)")
    End Sub

    Private Shared Function Workbooks() As String()
        ' Templates named Modele* and EvvaNia* sit beside the outputs and are left out, so the
        ' list holds only workbooks the tests wrote.
        Return IO.Directory.GetFiles(Application.StartupPath, "*.xls").Where(Function(f) Not IO.Path.GetFileName(f).StartsWith("Modele") AndAlso Not IO.Path.GetFileName(f).StartsWith("EvvaNia")).ToArray()
    End Function
    <SetUp> Public Sub RemoveWorkbooks()
        ' Clearing earlier outputs lets Written pick the one new workbook with Single, which
        ' throws if there are none or several.
        For Each f In Workbooks()
            IO.File.Delete(f)
        Next
    End Sub
    ''' <summary>The one workbook written, its cells as text by sheet, row and column.</summary>
    Private Shared Function Written() As HSSFWorkbook
        Using fs As New IO.FileStream(Workbooks().Single(), IO.FileMode.Open, IO.FileAccess.Read)
            ' The HSSFWorkbook constructor reads the whole stream, so the workbook stays usable
            ' after the file is closed.
            Return New HSSFWorkbook(fs)
        End Using
    End Function
    Private Shared Function Cell(sheet As ISheet, r As Integer, c As Integer) As Object
        ' Numbers come back as Double rounded to four places, so 17000 / 13000 - 1 compares as
        ' 0.3077. A missing row, a missing cell and a blank cell all give Nothing.
        Dim cl = sheet.GetRow(r)?.GetCell(c)
        If cl Is Nothing OrElse cl.CellType = CellType.Blank Then Return Nothing
        If cl.CellType = CellType.Numeric Then Return Math.Round(cl.NumericCellValue, 4)
        Return cl.StringCellValue
    End Function

    <Test> Public Sub AnalyseWritesASheetPerShop()
        Sales()
        frmDetail.InitModule()
        Ui.Answer(Of frmDates)(Sub(f)
                                   f.StartDateN = #3/1/2026# : f.EndDateN = #3/31/2026#
                                   f.StartDateNMoins1 = #3/1/2025# : f.EndDateNMoins1 = #3/31/2025#
                                   f.StartDateHitParade = #3/1/2026# : f.EndDateHitParade = #3/31/2026#
                                   f.CritHitParade = 2 : f.CritAccessoires = 1
                                   Ui.Find(Of Button)(f, "btOK").PerformClick()
                               End Sub)
        ' Two shop selections are answered. The sheets follow the second one, one sheet per shop,
        ' in that order.
        Ui.Shops("Lyon", "Nice")
        Ui.Shops("Lyon", "Nice", "Paris")
        Ui.Msg(DialogResult.No)
        frmDetail.Analyse()
        ' Single also proves the end message is the only one shown.
        Assert.That(Ui.Messages.Single(), Does.Contain("Analyse terminée"))
        Dim wb = Written()
        Assert.That(Enumerable.Range(0, wb.NumberOfSheets).Select(Function(i) wb.GetSheetName(i)), [Is].EqualTo({"Lyon", "Nice", "Paris"}))
        Dim lyon = wb.GetSheet("Lyon"), nice = wb.GetSheet("Nice"), paris = wb.GetSheet("Paris")
        Assert.That(Cell(lyon, 0, 0), [Is].EqualTo("Mois: mars 2026"))
        ' CA: real N-1, objective, real N, gap and ratio; no objective leaves the ratio as in the template
        Assert.That(Enumerable.Range(0, 6).Select(Function(c) Cell(lyon, 6, c)), [Is].EqualTo(New Object() {"Lyon", 9000, 10000, 12000, -2000, 1.2}))
        ' Nice has no objective, so the objective shows 0, the gap is 0 - 5000 and the ratio cell
        ' stays blank. Lyon's gap is 10000 - 12000 = -2000 and its ratio is 12000 / 10000 = 1.2.
        Assert.That(Enumerable.Range(0, 6).Select(Function(c) Cell(nice, 6, c)), [Is].EqualTo(New Object() {"Nice", 4000, 0, 5000, -5000, Nothing}))
        ' indices: chain 17000 / 13000 - 1, shop 12000 / 9000 - 1
        Assert.That({Cell(lyon, 11, 0), Cell(lyon, 11, 1)}, [Is].EqualTo({0.3077, 0.3333}))
        ' performance: basket, sales index, transformation; a shop with no sales gets 0s
        Assert.That({Cell(lyon, 16, 0), Cell(lyon, 16, 2), Cell(lyon, 30, 4)}, [Is].EqualTo({200, 2.5, 0.5}))
        ' Paris has no statistics, so its basket, indices and transformation all come out as 0.
        Assert.That({Cell(paris, 16, 0), Cell(paris, 16, 2), Cell(paris, 16, 3), Cell(paris, 30, 4), Cell(paris, 21, 1)}, [Is].EqualTo({0, 0, 0, 0, 0}))
        ' hit parade of criterion 2: the chain's (heure "0" left out) then the shop's
        Assert.That({Cell(lyon, 36, 0), Cell(lyon, 36, 1), Cell(lyon, 37, 0), Cell(lyon, 38, 0)}, [Is].EqualTo({"Veste", "Homme", "Ceinture", Nothing}))
        ' Ranking is by quantity. In the chain, Veste's 2 + 4 = 6 units beat Ceinture's 5. In
        ' Lyon, Ceinture's 5 units for 100 come before Veste's 2 for 200.
        Assert.That({Cell(lyon, 36, 3), Cell(lyon, 37, 3), Cell(nice, 36, 3), Cell(nice, 37, 3)}, [Is].EqualTo({"Ceinture", "Veste", "Veste", Nothing}))
        ' sellers from row 62, best CA first: name, CA, basket, sales index
        Assert.That(Enumerable.Range(0, 4).Select(Function(c) Cell(lyon, 62, c)), [Is].EqualTo(New Object() {"Paul Roux", 8000, 200, 2.5}))
        ' Léa Martin has 4000 over 20 tickets, which also gives a basket of 200, but she sorts
        ' after Paul Roux's 8000. Paris has no sellers, so its row 62 stays empty.
        Assert.That(Enumerable.Range(0, 4).Select(Function(c) Cell(lyon, 63, c)), [Is].EqualTo(New Object() {"Léa Martin", 4000, 200, 2.5}))
        Assert.That({Cell(nice, 62, 0), Cell(nice, 63, 0), Cell(paris, 62, 0)}, [Is].EqualTo({"Zoé Blanc", Nothing, Nothing}))
    End Sub

    <Test> Public Sub HitParadeRanksShopsAndSellers()
        Sales()
        ' A second objective, dated mid-month, gives Nice 6000 for March.
        Db.Exec("INSERT INTO objectif (idmag, date, montant) VALUES (2, '2026-03-10', 6000)")
        Ui.Shops("Lyon", "Nice")
        ' The 2025 rows fall on Monday 3 March, the same weekday as the Monday 2 March 2026 sales,
        ' and the N-1 column counts them.
        Ui.Dates(#3/1/2026#, #3/31/2026#)
        Ui.Msg(DialogResult.No)
        frmDetail.HitParade()
        Dim wb = Written()
        Dim s = wb.GetSheetAt(0)
        Assert.That(Cell(s, 1, 0), [Is].EqualTo("Analyse du 01/03/2026 au 31/03/2026"))
        Assert.That(Cell(s, 2, 0), [Is].EqualTo("Magasins: Lyon, Nice"))
        ' shops by CA: CA, N-1 on the same weekdays, objective; below its objective, the CA cell is coloured
        Assert.That(Enumerable.Range(0, 4).Select(Function(c) Cell(s, 8, c)), [Is].EqualTo(New Object() {"Lyon", 12000, 9000, 10000}))
        Assert.That(Enumerable.Range(0, 4).Select(Function(c) Cell(s, 9, c)), [Is].EqualTo(New Object() {"Nice", 5000, 4000, 6000}))
        ' Nice's 5000 is under its 6000 objective, so its CA cell has a solid fill. Lyon's 12000
        ' beats 10000 and has none.
        Assert.That(s.GetRow(9).GetCell(1).CellStyle.FillPattern, [Is].EqualTo(FillPattern.SolidForeground))
        Assert.That(s.GetRow(8).GetCell(1).CellStyle.FillPattern, [Is].Not.EqualTo(FillPattern.SolidForeground))
        ' sellers by CA, by basket and by sales index; shops by passage rate
        Assert.That({Cell(s, 8, 6), Cell(s, 8, 7), Cell(s, 9, 6), Cell(s, 10, 6)}, [Is].EqualTo(New Object() {"Paul Roux", 8000, "Zoé Blanc", "Léa Martin"}))
        ' Zoé Blanc ranks third by basket, with 5000 / 50 = 100, after the two Lyon sellers at
        ' 200.
        Assert.That({Cell(s, 10, 9), Cell(s, 10, 10)}, [Is].EqualTo(New Object() {"Zoé Blanc", 100}))
        ' By sales index she is also third, with 75 / 50 = 1.5.
        Assert.That({Cell(s, 19, 6), Cell(s, 19, 7)}, [Is].EqualTo(New Object() {"Zoé Blanc", 1.5}))
        ' Passage rate: Lyon has 60 tickets over 120 passages = 0.5, and Nice has 50 / 200 = 0.25.
        Assert.That({Cell(s, 17, 9), Cell(s, 17, 10), Cell(s, 18, 9), Cell(s, 18, 10)}, [Is].EqualTo(New Object() {"Lyon", 0.5, "Nice", 0.25}))
    End Sub

    <Test> Public Sub PoidsAccessGivesTheShareOfEachShop()
        Sales()
        Dim configFile = IO.Path.Combine(Application.StartupPath, "SelraFen.config.xml")
        ' The accessories criterion is read from the config file, so the file is written before
        ' InitModule. Criterion 1 tags only Ceinture.
        Dim xml = New XElement("cCysaZoConfig", New XElement("idCritAccessoires", 1))
        xml.Save(configFile)
        frmDetail.InitModule()
        Ui.Shops("Lyon", "Nice", "Paris")
        Ui.Dates(#3/1/2026#, #3/31/2026#)
        Ui.Msg(DialogResult.No)
        frmDetail.PoidsAccess()
        Dim s = Written().GetSheetAt(0)
        ' Lyon's total is 5 x 20 + 2 x 100 = 300, with 100 of accessories, a share of 0.3333.
        Assert.That(Enumerable.Range(0, 4).Select(Function(c) Cell(s, 5, c)), [Is].EqualTo(New Object() {"Lyon", 300, 100, 0.3333}))
        ' Nice's only counted sale is Veste at 400, because the Ceinture sale at heure '0' is left
        ' out.
        Assert.That(Enumerable.Range(0, 4).Select(Function(c) Cell(s, 6, c)), [Is].EqualTo(New Object() {"Nice", 400, 0, 0}))
        ' Paris, with no sales, gets 0 in every column.
        Assert.That(Enumerable.Range(0, 4).Select(Function(c) Cell(s, 7, c)), [Is].EqualTo(New Object() {"Paris", 0, 0, 0}))
    End Sub

    <Test> Public Sub CancelAtShopsOrDatesWritesNoFile()
        Sales()
        ' An empty shop answer cancels the hit parade.
        Ui.Shops()
        frmDetail.HitParade()
        Ui.Shops("Lyon")
        ' Cancelled dates stop PoidsAccess.
        Ui.Dates(Today, Today, ok:=False)
        frmDetail.PoidsAccess()
        frmDetail.InitModule()
        Ui.Answer(Of frmDates)(Sub(f)
                                   f.CritHitParade = 2 : f.CritAccessoires = 1
                                   Ui.Find(Of Button)(f, "btOK").PerformClick()
                               End Sub)
        ' Analyse passes the dates dialog and the first shop selection, then is cancelled at the
        ' second.
        Ui.Shops("Lyon")
        Ui.Shops()
        frmDetail.Analyse()
        Assert.That(Workbooks(), [Is].Empty)
    End Sub
End Class
