Imports System.Reflection
Imports Syvoza.slBase.extDefs

Public Class ModuleTests
    Inherits JobTest

    Private ReadOnly configFile As String = IO.Path.Combine(Application.StartupPath, "SelraFen.config.xml")

    <Test> Public Sub InitModuleWritesDefaultsThenReadsTheFile()
        ' With no config file, InitModule writes one holding defaults: -1 for the criterion and
        ' today as StartDateN.
        IO.File.Delete(configFile)
        frmDetail.InitModule()
        Dim xml = XDocument.Load(configFile)
        Assert.That(xml.Root.Element("idCritHitParade").Value, [Is].EqualTo("-1"))
        Assert.That(CDate(xml.Root.Element("StartDateN").Value), [Is].EqualTo(Today))

        ' The next InitModule reads the edited value back, and the dates dialog shows it.
        xml.Root.Element("StartDateN").Value = "2020-03-01T00:00:00"
        xml.Save(configFile)
        frmDetail.InitModule()
        Dim shown As Date
        Ui.Answer(Of frmDates)(Sub(f)
                                   shown = f.StartDateN
                                   ' Cancelling the dates dialog ends Analyse there.
                                   f.DialogResult = DialogResult.Cancel
                               End Sub)
        frmDetail.Analyse()
        Assert.That(shown, [Is].EqualTo(New Date(2020, 3, 1)))
    End Sub

    <Test> Public Sub MenuHasTwelveEntriesRunByFrmDetail()
        Dim buttons As New List(Of cMenuDest)
        frmDetail.AddMenuItems(buttons)
        ' Twelve entries spread over two tabs, with exactly one that has no command.
        Assert.That(buttons.Count, [Is].EqualTo(12))
        Assert.That(buttons.Select(Function(b) b.tab).Distinct(), [Is].EquivalentTo({"rbTabStocks", "Drasario"}))
        Assert.That(buttons.Where(Function(b) b.command Is Nothing).Count(), [Is].EqualTo(1))
        ' Each command except UpdateExtModule must name a public Shared method of frmDetail taking
        ' no arguments, found by reflection. The command is passed as the assertion message, so a
        ' failure names the entry.
        For Each b In buttons.Where(Function(x) x.command IsNot Nothing AndAlso x.command <> "UpdateExtModule")
            Dim m = GetType(frmDetail).GetMethod(b.command, BindingFlags.Public Or BindingFlags.Static)
            Assert.That(m, [Is].Not.Null, b.command)
            Assert.That(m.GetParameters(), [Is].Empty, b.command)
        Next
        Dim files As New List(Of cExtModuleAssociatedFile)
        frmDetail.AddModuleAssociatedFiles(files)
        ' These are the three templates that ExcelTests' Workbooks leaves out.
        Assert.That(files.Select(Function(f) f.destFile), [Is].EquivalentTo({"Modele.xls", "EvvaNia_HitP.xls", "EvvaNia_PoidsAccess.xls"}))
    End Sub
End Class

Public Class EntretientTests
    Inherits JobTest

    Private Shared Function Codes() As List(Of Long)
        ' Reads the saved accessory article ids in ascending order.
        Return Db.Rows("SELECT idart FROM es_accessoires ORDER BY idart").Select(Function(r) CLng(r(0))).ToList()
    End Function
    Private Shared Sub Answer(text As String, result As DialogResult)
        Ui.Answer(Of frmEntretient)(Sub(f)
                                        ' The list is given as one text, with one code per line.
                                        f.lstProduits = text
                                        f.DialogResult = result
                                    End Sub)
    End Sub

    <Test> Public Sub CodesAreSavedBlankLinesSkipped()
        Answer("12" & vbLf & vbLf & "34" & vbLf, DialogResult.OK)
        frmDetail.Entretient()
        Assert.That(Codes(), [Is].EqualTo({12L, 34L}))

        Dim shown As String = Nothing
        Ui.Answer(Of frmEntretient)(Sub(f)
                                        shown = f.lstProduits
                                        f.DialogResult = DialogResult.Cancel
                                    End Sub)
        frmDetail.Entretient()
        ' Reopening the dialog shows the saved codes; the split accepts both CR and LF line ends.
        Assert.That(shown.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries), [Is].EqualTo({"12", "34"}))
    End Sub

    <Test> Public Sub NonNumericLineOrCancelKeepsTheList()
        Db.Exec("INSERT INTO es_accessoires VALUES (7)")
        ' A line that is not a number rejects the whole list: 56 is not added and 7 stays.
        Answer("56" & vbLf & "abc", DialogResult.OK)
        Ui.Msg(DialogResult.OK)
        frmDetail.Entretient()
        Assert.That(Codes(), [Is].EqualTo({7L}))
        Assert.That(Ui.Messages.Single(), Does.Contain("entretient"))

        ' Cancel leaves the table as it was.
        Answer("78", DialogResult.Cancel)
        frmDetail.Entretient()
        Assert.That(Codes(), [Is].EqualTo({7L}))
    End Sub
End Class

Public Class DatesDialogTests
    Inherits JobTest

    <Test> Public Sub OkNeedsBothCriteriaAndSavesTheChoices()
        Db.Exec("INSERT INTO critere (nom) VALUES ('Accessoires'), ('Nouveautés')")
        Dim configFile = IO.Path.Combine(Application.StartupPath, "SelraFen.config.xml")
        IO.File.Delete(configFile)
        frmDetail.InitModule()
        Ui.Answer(Of frmDates)(Sub(f)
                                   ' The combo lists both criteria inserted above.
                                   Assert.That(Ui.Find(Of ComboBox)(f, "cbCritHitP").Items.Count, [Is].EqualTo(2))
                                   f.CritAccessoires = 1
                                   f.StartDateN = #2/1/2026#
                                   ' OK with only the accessories criterion is refused with a
                                   ' message, answered OK, and the dialog is shown again.
                                   Ui.Find(Of Button)(f, "btOK").PerformClick()
                               End Sub)
        Ui.Msg(DialogResult.OK)
        Ui.Answer(Of frmDates)(Sub(f)
                                   ' The second attempt only adds the hit parade criterion, yet
                                   ' the start date from the first attempt is still saved.
                                   f.CritHitParade = 2
                                   Ui.Find(Of Button)(f, "btOK").PerformClick()
                               End Sub)
        ' Cancelling the shop choice ends Analyse, after the choices have been saved.
        Ui.Shops()
        frmDetail.Analyse()
        Assert.That(Ui.Messages.Single(), Does.Contain("La saisie des critères est obligatoire"))
        Dim xml = XDocument.Load(configFile).Root
        Assert.That({xml.Element("idCritHitParade").Value, xml.Element("idCritAccessoires").Value, xml.Element("StartDateN").Value},
                    [Is].EqualTo({"2", "1", "2026-02-01T00:00:00"}))
    End Sub
End Class
