Imports C1.Win.C1FlexGrid

''' <summary>
''' Each test seeds stock with Stock and queues its dialog answers through Ui before it calls
''' frmDetail.PAM, which then runs against those answers.
''' </summary>
Public Class PamTests
    Inherits JobTest

    Private Const Password As String = "<mot_de_passe>"

    ''' <summary>Model 1 (Veste, Rouge) is priced 45.50 on three stock rows and 47.00 on one; model 2 (Pull, Bleu) has one price.</summary>
    Private Shared Sub Stock(Optional pullPrice2 As Decimal = 30D)
        Db.Exec("INSERT INTO fournmags (raison_sociale, type) VALUES ('Lyon', 2), ('Nice', 2)")
        Db.Exec("INSERT INTO models (nom) VALUES ('Veste'), ('Pull')")
        Db.Exec("INSERT INTO couleurs (nom) VALUES ('Rouge'), ('Bleu')")
        Db.Exec("INSERT INTO articles (id, idmod, idcoul, idtaille, dernierpa) VALUES (101, 1, 1, 1, 44), (102, 1, 1, 2, 44), (201, 2, 2, 1, 29)")
        ' Model 1 has four stock rows. Three of them cost 45.50 and one costs 47.00, so the grid
        ' offers two prices. Model 2's second row takes pullPrice2: at 30 both rows agree, and at
        ' 31 they differ.
        Db.Exec("INSERT INTO stockmags VALUES (1, 101, 2, 45.50), (1, 102, 1, 45.50), (2, 101, 1, 45.50), (2, 102, 3, 47.00), (1, 201, 1, 30), (2, 201, 1, @p0)", pullPrice2)
    End Sub
    Private Shared Function Prices() As List(Of Decimal)
        ' Model-1 rows only (idart < 200), ordered by shop then article. With the default stock
        ' this gives 45.5, 45.5, 45.5, 47.
        Return Db.Rows("SELECT prixachatmoy FROM stockmags WHERE idart < 200 ORDER BY idmag, idart").Select(Function(r) CDec(r(0))).ToList()
    End Function

    <Test> Public Sub DifferingPricesAreOfferedAndTheChosenOneWritten()
        Stock()
        Dim shown As New List(Of String)
        Ui.Input(Password)
        Ui.Shops("Lyon", "Nice")
        Ui.Answer(Of frmChangePAM)(Sub(f)
                                       Dim grid = Ui.Find(Of C1FlexGrid)(f, "fgPAM")
                                       shown.Add(Ui.Find(Of Label)(f, "lblMod").Text & "/" & Ui.Find(Of Label)(f, "lblCoul").Text)
                                       Assert.That(grid.Rows.Count, [Is].EqualTo(3))
                                       ' The second column counts stock rows per price, not
                                       ' quantities. 45.50 appears on three rows, although the
                                       ' quantities on those rows add up to 4.
                                       Assert.That({grid(1, 0), grid(1, 1), grid(2, 0), grid(2, 1)}, [Is].EqualTo(New Object() {45.5, 3, 47.0, 1}))
                                       ' Before any row is chosen, Result is the price on the
                                       ' first data row.
                                       Assert.That(f.Result, [Is].EqualTo(45.5))
                                       grid.Row = 2
                                       Assert.That(f.Result, [Is].EqualTo(47.0))
                                       Ui.Find(Of Button)(f, "btOK").PerformClick()
                                   End Sub)
        frmDetail.PAM()
        ' Only Veste is shown, because Pull has a single price with the default stock.
        Assert.That(shown, [Is].EqualTo({"Veste/Rouge"}))
        ' OK writes the chosen 47.00 to all four model-1 rows.
        Assert.That(Prices(), [Is].EqualTo({47D, 47D, 47D, 47D}))
    End Sub

    <Test> Public Sub WrongPasswordOrStopWritesNothing()
        Stock(31D)
        ' A wrong password is given with no other answer queued. Any dialog opened after it would
        ' be reported as unexpected, and the test would fail at teardown.
        Ui.Input("faux")
        frmDetail.PAM()

        Dim shown As New List(Of String)
        ' The test expects the upper-cased password to be accepted.
        Ui.Input(Password.ToUpper())
        Ui.Shops("Lyon", "Nice")
        Ui.Answer(Of frmChangePAM)(Sub(f)
                                       shown.Add(Ui.Find(Of Label)(f, "lblMod").Text)
                                       Ui.Find(Of C1FlexGrid)(f, "fgPAM").Row = 2
                                       ' Button1 stops the run. No other frmChangePAM answer is
                                       ' queued, so the Veste dialog must never open.
                                       Ui.Find(Of Button)(f, "Button1").PerformClick()
                                   End Sub)
        frmDetail.PAM()
        Assert.That(shown, [Is].EqualTo({"Pull"}))
        Assert.That(Prices(), [Is].EqualTo({45.5D, 45.5D, 45.5D, 47D}))
        ' Pull keeps its two differing prices, 30 and 31.
        Assert.That(Db.Rows("SELECT prixachatmoy FROM stockmags WHERE idart = 201 ORDER BY idmag").Select(Function(r) CDec(r(0))), [Is].EqualTo({30D, 31D}))
    End Sub
End Class
