Imports C1.Win.C1FlexGrid

Public Class StatSalaireTests
    Inherits JobTest

    Private Shared Function RowOf(grid As C1FlexGrid) As List(Of Object())
        ' Skips row 0, the header, and copies every column of each data row. A grid with no rows
        ' at all would give a negative count to Enumerable.Range, which throws.
        Return Enumerable.Range(1, grid.Rows.Count - 1).Select(Function(r) Enumerable.Range(0, grid.Cols.Count).Select(Function(c) grid(r, c)).ToArray()).ToList()
    End Function

    <Test> Public Sub PayrollAgainstSalesPerShopAndHeadOffice()
        Db.Exec("INSERT INTO fournmags (raison_sociale, type) VALUES ('Lyon', 2), ('Nice', 2)")
        ' The 7777 sale falls after the period's last month and is left out, so Lyon's sales total
        ' 10000 + 5000 = 15000.
        Db.Exec("INSERT INTO statmags (idmag, date, totvente) VALUES (1, '2026-03-02', 10000), (1, '2026-04-30', 5000), (1, '2026-05-01', 7777)")
        ' Paul has no daily wage. His days are still counted, but they add nothing to the wage
        ' total.
        Db.Exec("INSERT INTO vendeurs (nom, prenom, idmag, salairej) VALUES ('Martin', 'Léa', 1, 80), ('Roux', 'Paul', 1, NULL), ('Blanc', 'Zoé', 2, 100)")
        ' Five consecutive daily rows give Léa 5 worked days, so 5 × 80 = 400.
        Db.Exec("INSERT INTO statvendeurs (idmag, idvendeur, date) SELECT 1, 1, d FROM generate_series('2026-03-02'::timestamp, '2026-03-06', '1 day') d")
        ' Paul works 2 days, both inside the period. Zoé works 3 days for Nice, so 3 × 100 = 300,
        ' but Nice has no sales rows.
        Db.Exec("INSERT INTO statvendeurs (idmag, idvendeur, date) VALUES (1, 2, '2026-03-02'), (1, 2, '2026-04-02'), (2, 3, '2026-03-02'), (2, 3, '2026-03-03'), (2, 3, '2026-04-03')")
        ' The head office counts the two monthly rows inside the period: sales 20000 + 10000 =
        ' 30000 and days 20 + 22 = 42. The 9999 month is left out.
        Db.Exec("INSERT INTO es_casieges (mois, ca, nbrjours) VALUES ('2026-03-01', 20000, 20), ('2026-04-01', 10000, 22), ('2026-05-01', 9999, 21)")
        ' Durand earns 42 × 100 = 4200. Petit joins in the second month, so 22 × 50 = 1100. Neuf's
        ' whole entry month counts, so 42 × 10 = 420. Ancien left before the period and adds
        ' nothing. Together these make 5720.
        Db.Exec("INSERT INTO es_salaires (nom, prenom, salairej, dateentree, datesortie) VALUES ('Durand', 'Luc', 100, '2011-01-01', '2100-01-01'), " &
                "('Petit', 'Ana', 50, '2026-04-01', '2100-01-01'), ('Ancien', 'Max', 70, '2011-01-01', '2026-02-01'), ('Neuf', 'Eva', 10, '2026-03-15', '2100-01-01')")
        Dim rows As List(Of Object()) = Nothing, detail As List(Of Object()) = Nothing
        Ui.Answer(Of frmStatSalaire)(Sub(f)
                                         Dim dates = Ui.Find(Of Syvoza.slCommun.ucDateRange)(f, "ucDates")
                                         dates.StartDate(#3/1/2026#)
                                         dates.EndDate(#4/1/2026#)
                                         ' The dialogs opened by these clicks take the next queued
                                         ' answers in turn.
                                         Ui.Find(Of Button)(f, "elemSel").PerformClick()
                                         Ui.Find(Of Button)(f, "btSearch").PerformClick()
                                         Dim grid = Ui.Find(Of C1FlexGrid)(f, "fgResult")
                                         rows = RowOf(grid)
                                         Dim zoom = GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                         zoom.Invoke(grid, New Object() {New DataGridViewCellEventArgs(1, 0)})
                                         f.DialogResult = DialogResult.Cancel
                                     End Sub)
        ' The queue is only matched at its head, so these answers must follow the stat form's
        ' answer in the order their dialogs open.
        Ui.Shops("Lyon", "Nice")
        Ui.Answer(Of frmStatSalaireDetail)(Sub(f)
                                               detail = RowOf(Ui.Find(Of C1FlexGrid)(f, "fgResult"))
                                               f.DialogResult = DialogResult.Cancel
                                           End Sub)
        frmDetail.ShowSalaires()
        ' idMag, shop, CA, wages, ratio, days: a seller without wage adds days only; no sales leaves CA and ratio empty
        Assert.That(rows(0), [Is].EqualTo(New Object() {1, "Lyon", 15000D, 400.0, 400 / 15000, 7}))
        ' With no sales, the CA cell and the ratio cell are empty rather than zero.
        Assert.That(rows(1), [Is].EqualTo(New Object() {2, "Nice", Nothing, 300.0, Nothing, 3}))
        ' the head office counts each employee's months of stay only: 42 days at 100, 22 at 50, 42 at 10 from mid-March
        Assert.That(rows(2), [Is].EqualTo(New Object() {0, "Siège", 30000D, 5720.0, 5720 / 30000, 106}))
        ' totals: the ratio is total wages / total CA
        Assert.That(rows(3).Skip(2).Take(3), [Is].EqualTo(New Object() {45000.0, 6420.0, 6420 / 45000}))
        ' Columns are first name, name, days, daily wage and cost, so 5 days × 80 = 400.
        Assert.That(detail.Where(Function(d) CStr(d(0)) = "Léa").Single(), [Is].EqualTo(New Object() {"Léa", "Martin", 5, 80D, 400D}))
        ' A missing wage leaves both the wage cell and the cost cell empty.
        Assert.That(detail.Where(Function(d) CStr(d(0)) = "Paul").Single(), [Is].EqualTo(New Object() {"Paul", "Roux", 2, Nothing, Nothing}))
    End Sub
End Class
