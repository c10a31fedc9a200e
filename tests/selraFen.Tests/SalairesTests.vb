Public Class SalairesTests
    Inherits JobTest

    ''' <summary>Types a value into a cell as a user does, so that the grid's end-of-edit runs.</summary>
    Public Shared Sub TypeCell(grid As DataGridView, row As Integer, col As String, text As String)
        grid.CurrentCell = grid.Rows(row).Cells(col)
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        grid.EndEdit()
    End Sub

    Private Shared Function Wage(id As Integer) As Object
        Return Db.Rows("SELECT salairej FROM vendeurs WHERE id = " & id)(0)(0)
    End Function

    <Test> Public Sub WagesAreSavedOnShopChangeAndOnValider()
        Db.Exec("INSERT INTO fournmags (raison_sociale, type) VALUES ('Lyon', 2), ('Nice', 2), ('Fournisseur', 1)")
        Db.Exec("INSERT INTO vendeurs (nom, prenom, actif, idmag) VALUES ('Martin', 'Léa', true, 1), ('Roux', 'Paul', true, 2), ('Vieux', 'Jean', false, 1), ('Blanc', 'Zoé', true, 1)")
        Dim shops As List(Of String) = Nothing
        Ui.Answer(Of frmSalaires)(Sub(f)
                                      Dim cb = Ui.Find(Of ComboBox)(f, "cbMag")
                                      shops = cb.Items.Cast(Of Object).Select(Function(o) cb.GetItemText(o)).ToList()
                                      cb.SelectedIndex = 0
                                      Dim grid = Ui.Find(Of DataGridView)(f, "VendeurGridView")
                                      Assert.That(grid.Rows.Count, [Is].EqualTo(2))
                                      TypeCell(grid, 0, "salaire", "95")
                                      ' The current row is past the next shop's sellers, as after Enter in the cell.
                                      grid.CurrentCell = grid.Rows(1).Cells("salaire")
                                      cb.SelectedIndex = 1
                                      Assert.That(Wage(1), [Is].EqualTo(95D))
                                      Assert.That(grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("prenom").Value), [Is].EqualTo({"Paul"}))
                                      TypeCell(grid, 0, "salaire", "80")
                                      Ui.Find(Of Button)(f, "btOk").PerformClick()
                                  End Sub)
        frmDetail.Salaires()
        Assert.That(shops, [Is].EqualTo({"Lyon", "Nice"}))
        Assert.That(Wage(2), [Is].EqualTo(80D))
        Assert.That(Wage(3), [Is].EqualTo(DBNull.Value))
    End Sub

    ''' <summary>
    ''' A row added to a grid of frmSiege, with the defaults of its DefaultValuesNeeded handler. Mono's
    ''' DataGridView never raises that event and fails on its new row, so the row is added through the
    ''' grid's binding, as the grid does, and the form's handler is called as Windows calls it.
    ''' </summary>
    Private Shared Sub AddRow(f As frmSiege, gridName As String, sourceName As String, values As Dictionary(Of String, Object))
        Dim gv = Ui.Find(Of DataGridView)(f, gridName)
        gv.AllowUserToAddRows = False
        Ui.Field(Of BindingSource)(f, sourceName).AddNew()
        Dim row = gv.Rows(gv.Rows.Count - 1)
        Dim handler = GetType(frmSiege).GetMethod(gridName & "_DefaultValuesNeeded", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        handler.Invoke(f, New Object() {gv, New DataGridViewRowEventArgs(row)})
        For Each v In values
            row.Cells(v.Key).Value = v.Value
        Next
        ' The row is committed, as the grid does when the user leaves it.
        Dim bs = Ui.Field(Of BindingSource)(f, sourceName)
        DirectCast(bs.List, System.ComponentModel.ICancelAddNew).EndNew(bs.Position)
    End Sub

    <Test> Public Sub HeadOfficeRowsGetDefaultsAndAreSaved()
        Db.Exec("INSERT INTO fournmags (raison_sociale, type) VALUES ('Lyon', 2)")
        Ui.Answer(Of frmSalaires)(Sub(f) Ui.Find(Of Button)(f, "btSiege").PerformClick())
        Ui.Answer(Of frmSiege)(Sub(f)
                                   AddRow(f, "gvSalaries", "SalairesBindingSource", New Dictionary(Of String, Object) From {{"nom", "Durand"}, {"salaireJ", 120D}})
                                   AddRow(f, "gfCASiege", "CABindingSource", New Dictionary(Of String, Object) From {{"ca", 5000D}, {"nbrJours", 20}})
                                   Ui.Find(Of Button)(f, "btOk").PerformClick()
                               End Sub)
        Ui.Answer(Of frmSalaires)(Sub(f) f.DialogResult = DialogResult.Cancel)
        frmDetail.Salaires()
        Dim s = Db.Rows("SELECT nom, salairej, dateentree, datesortie FROM es_salaires").Single()
        Assert.That(s, [Is].EqualTo(New Object() {"Durand", 120D, New Date(2011, 1, 1), New Date(2100, 1, 1)}))
        Dim mois = Db.Rows("SELECT mois, ca, nbrjours FROM es_casieges").Single()
        Assert.That(mois, [Is].EqualTo(New Object() {New Date(2011, 1, 1), 5000D, 20}))
    End Sub
End Class
