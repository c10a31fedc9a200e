''' <summary>
''' Tests importing delivery notes from a semicolon-separated text file through frmImportBL, reached
''' by frmDetail.Client and frmDetail.Retrocession. Setup adds articles 101 and 102 and a fresh temp
''' file. Answer writes the lines and fills the dialog, and Notes reads the recorded notes joined to
''' their lines, sorted for comparison.
''' </summary>
Public Class ImportTests
    Inherits JobTest

    Private file As String

    <SetUp> Public Sub Articles()
        Db.Exec("INSERT INTO articles (id, idmod, idcoul) VALUES (101, 1, 1), (102, 1, 2)")
        file = IO.Path.GetTempFileName()
        ' "Pointe" starts as the dialog's default, whatever an earlier run left.
        Syvoza.slBase.defs.gDialogOptMgr.FileName = IO.Path.Combine(IO.Path.GetTempPath(), "selrafen-options-" & Guid.NewGuid().ToString() & ".xml")
    End Sub

    ''' <summary>The dialog gets the file, the date, the discount when shown, "Pointe" and observations, then OK or Cancel.</summary>
    Private Sub Answer(lines As String, Optional pointe As Boolean = True, Optional ok As Boolean = True, Optional seen As List(Of Object) = Nothing)
        IO.File.WriteAllText(file, lines)
        Ui.Answer(Of frmImportBL)(Sub(f)
                                      Dim remise = Ui.Find(Of C1.Win.C1Input.C1TextBox)(f, "tbRemise")
                                      Dim chk = Ui.Find(Of CheckBox)(f, "chkPointe")
                                      ' seen records whether the discount box is visible and how
                                      ' Pointe starts, before either is changed.
                                      If seen IsNot Nothing Then seen.AddRange({remise.Visible, chk.Checked})
                                      Ui.Find(Of Syvoza.slTools.ucFileSelector)(f, "ucBonSelector").FileName = file
                                      Ui.Find(Of C1.Win.C1Input.C1DateEdit)(f, "dtpDate").Value = #3/10/2026#
                                      If remise.Visible Then remise.Text = "10"
                                      chk.Checked = pointe
                                      Ui.Find(Of TextBox)(f, "tbObs").Text = "livraison mars"
                                      Ui.Find(Of Button)(f, If(ok, "btOK", "btCancel")).PerformClick()
                                  End Sub)
    End Sub
    Private Shared Function Notes() As List(Of Object())
        Return Db.Rows("SELECT b.numero, b.idclient, b.datelivr, b.remise, b.pointe, b.obs, b.client, l.idart, l.quantite, l.prixunitaire " &
                       "FROM es_bons b JOIN es_bonlignes l ON l.idbon = b.id ORDER BY b.numero, l.idart")
    End Function

    ''' <summary>
    ''' Fields are number;client;article;quantity;unit price. The blank line is skipped, lines
    ''' sharing a number form one note, and 12.50 and 12,50 both give 12.5.
    ''' </summary>
    Private Const TwoNotes As String = "B1;5;101;2;12.50" & vbLf & "B1;5;102;1;20" & vbLf & vbLf & "B2;5;101;3;12,50" & vbLf

    <Test> Public Sub ClientNotesAreRecordedWithTheirLines()
        Dim seen As New List(Of Object)
        Answer(TwoNotes, seen:=seen)
        Ui.Msg(DialogResult.OK)
        frmDetail.Client()
        Assert.That(seen, [Is].EqualTo({True, True}))
        ' B1 with two lines and B2 with one make 2 notes and 3 lines.
        Assert.That(Ui.Messages.Single(), Does.Contain("2 bon(s) et 3 ligne(s)"))
        Dim d As New Date(2026, 3, 10)
        Assert.That(Notes(), [Is].EqualTo({New Object() {"B1", 5, d, 10.0, True, "livraison mars", True, 101L, 2, 12.5D},
                                           New Object() {"B1", 5, d, 10.0, True, "livraison mars", True, 102L, 1, 20D},
                                           New Object() {"B2", 5, d, 10.0, True, "livraison mars", True, 101L, 3, 12.5D}}))
    End Sub

    <Test> Public Sub RetrocessionHasNoDiscountAndKeepsPointe()
        Answer(TwoNotes, pointe:=False)
        Ui.Msg(DialogResult.OK)
        frmDetail.Retrocession()
        Dim seen As New List(Of Object)
        ' The cancelled run adds nothing. Its dialog shows the discount hidden and Pointe
        ' unchecked, as the first run left it.
        Answer(TwoNotes, ok:=False, seen:=seen)
        frmDetail.Retrocession()
        Assert.That(seen, [Is].EqualTo({False, False}))
        Dim n = Notes()
        Assert.That(n.Count, [Is].EqualTo(3))
        Assert.That(n.Select(Function(r) String.Join("|", r(3), r(4), r(6))).Distinct(), [Is].EqualTo({"0|False|False"}))
    End Sub

    <Test> Public Sub ABadLineRecordsNothing()
        Answer(TwoNotes & "B3;5;999;1;1" & vbLf)
        Ui.Msg(DialogResult.OK)
        frmDetail.Client()
        Answer("B1;5;101;2;12.50" & vbLf & "B3;x;101;1;1")
        Ui.Msg(DialogResult.OK)
        frmDetail.Client()
        Assert.That(Ui.Messages(0), Does.Contain("ligne 5").And.Contain("999"))
        Assert.That(Ui.Messages(1), Does.Contain("ligne 2"))
        ' Neither import records anything, not even the valid notes before the bad line.
        Assert.That(Db.Rows("SELECT count(*) FROM es_bons")(0)(0), [Is].EqualTo(0L))
    End Sub
End Class
