''' <summary>
''' Tests the book PDF printed from the article search, reached through frmDetail.StockDetail. Setup
''' fills one shop with three models, their articles, criteria, colours and stock, and saves a GIF
''' for the one model that has an image. Each test queues its answers before the action runs: the
''' search form's handling, then the yes/no questions and the book name. The test then reads the PDF
''' back through the poppler command-line tools.
''' </summary>
Public Class BookTests
    Inherits JobTest

    Private ReadOnly dataDir As String = IO.Path.Combine(Application.StartupPath, "data")

    <SetUp> Public Sub Models()
        ' Deleting the folder first means each test starts with no earlier book; the file count at
        ' the end of the second test relies on this.
        If IO.Directory.Exists(dataDir) Then IO.Directory.Delete(dataDir, True)
        ' Veste's image column names veste.gif, so a real 40 by 60 GIF is saved beside the
        ' application; the other models have no image.
        Using bmp As New Drawing.Bitmap(40, 60)
            bmp.Save(IO.Path.Combine(Application.StartupPath, "veste.gif"), Drawing.Imaging.ImageFormat.Gif)
        End Using
        ' The data counts on ids following insert order: supplier 1 is what models.idfourn points
        ' to, and shop 2 is what stockmags.idmag points to.
        Db.Exec("INSERT INTO fournmags (raison_sociale, type) VALUES ('Textiles SA', 1), ('Lyon', 2)")
        Db.Exec("INSERT INTO categories (nom) VALUES ('Manteaux'), ('Mailles')")
        Db.Exec("INSERT INTO critere (nom) VALUES ('Hiver'), ('Laine')")
        Db.Exec("INSERT INTO couleurs (nom) VALUES ('Rouge'), ('Noir'), ('Gris')")
        Db.Exec("INSERT INTO models (nom, idfourn, idcateg, obs, image, prixvente) VALUES ('Veste', 1, 1, 'Doublée', 'veste.gif', 120), " &
                "('Pull', 1, 2, 'Col roulé', NULL, 45), ('Gants', 1, 2, '', NULL, 15)")
        Db.Exec("INSERT INTO mod_crits VALUES (1, 1), (1, 2), (2, 2)")
        ' Veste has articles in Rouge and Noir, Pull in Gris, and Gants in Noir and Gris; article
        ' 32 has a stock of 0.
        Db.Exec("INSERT INTO articles (id, idmod, idcoul) VALUES (11, 1, 1), (12, 1, 2), (21, 2, 3), (31, 3, 2), (32, 3, 3)")
        Db.Exec("INSERT INTO stockmags (idmag, idart, quantite) VALUES (2, 11, 2), (2, 12, 1), (2, 21, 4), (2, 31, 1), (2, 32, 0)")
    End Sub

    ''' <summary>Searches all models, then clicks "Impression Book" on the status bar.</summary>
    Private Shared Sub PrintFromSearch(Optional priceVisible As Boolean = True)
        Ui.Answer(Of frmArticleRechercheBook)(Sub(f)
                                                  Ui.Find(Of Button)(f, "btSearch").PerformClick()
                                                  Dim grid = Ui.Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")
                                                  ' Four rows are the three models plus the grid's
                                                  ' fixed header row.
                                                  Assert.That(grid.Rows.Count, [Is].EqualTo(4))
                                                  ' Hiding the P.V. column before printing is how the
                                                  ' second test keeps prices out of the book.
                                                  grid.Cols("P.V.").Visible = priceVisible
                                                  Dim bar As ToolStrip = Ui.Find(Of C1.Win.C1Ribbon.C1StatusBar)(f, "stBarMenu")
                                                  bar.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Impression Book").PerformClick()
                                                  ' Cancelling closes the search form once the print
                                                  ' has been started.
                                                  f.DialogResult = DialogResult.Cancel
                                              End Sub)
    End Sub
    ''' <summary>What a poppler tool prints of the book.</summary>
    Private Function PdfText(name As String, Optional tool As String = "pdftotext", Optional args As String = "-layout {0} -") As String
        Dim pdf = IO.Path.Combine(dataDir, name & ".pdf")
        ' The path is quoted in case it has spaces. The default arguments make pdftotext write the
        ' layout text to standard output, and UTF-8 decoding keeps accented words such as
        ' Catégorie intact.
        Dim p = Process.Start(New ProcessStartInfo(tool, String.Format(args, """" & pdf & """")) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = System.Text.Encoding.UTF8})
        ' Standard output is read to the end before waiting, so a large output cannot fill the
        ' pipe and leave the tool blocked.
        Dim output = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return output
    End Function

    <Test> Public Sub BookListsTheModelsWithSuppliersAndPrices()
        PrintFromSearch()
        ' Answers follow the order the book asks them: a yes/no question, the book name, then a
        ' last question answered No.
        Ui.Msg(DialogResult.Yes)
        Ui.Input("hiver")
        Ui.Msg(DialogResult.No)
        frmDetail.StockDetail()
        Dim text = PdfText("hiver")
        ' 120,00 is the price with a French decimal comma, and the colours are sorted by name,
        ' Noir before Rouge, not by id.
        For Each expected In {"hiver", "Veste", "Pull", "Gants", "Fournisseur:", "Textiles SA", "Catégorie:", "Manteaux", "Mailles",
                              "Critères:", "Hiver, Laine", "Couleurs:", "Noir, Rouge", "Gris", "Obs.:", "Doublée", "Col roulé", "Prix vente:", "120,00", "Page 1/1"}
            Assert.That(text, Does.Contain(expected))
        Next
        ' Pull is printed before Veste, so the book does not follow insert order. Below, pdfimages
        ' -list prints two header lines and then one line per image, so 3 lines means a single
        ' image.
        Assert.That(text.IndexOf("Veste"), [Is].GreaterThan(text.IndexOf("Pull")))
        ' one picture, a palette GIF: the models without one print none
        Assert.That(PdfText("hiver", "pdfimages", "-list {0}").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length, [Is].EqualTo(3))
    End Sub

    <Test> Public Sub ExistingNameIsAskedAgainAndHiddenColumnsStayOut()
        IO.Directory.CreateDirectory(dataDir)
        ' An empty hiver.pdf makes that name taken, so the first name is refused and asked for
        ' again.
        IO.File.WriteAllText(IO.Path.Combine(dataDir, "hiver.pdf"), "")
        PrintFromSearch(priceVisible:=False)
        Ui.Msg(DialogResult.No)
        Ui.Input("hiver")
        Ui.Msg(DialogResult.No)
        Ui.Input("hiver2")
        Ui.Msg(DialogResult.No)
        frmDetail.StockDetail()
        ' Messages(1) is the question shown after the taken name.
        Assert.That(Ui.Messages(1), Does.Contain("existe déjà"))
        Dim text = PdfText("hiver2")
        Assert.That(text, Does.Contain("Veste").And.Contain("Manteaux"))
        Assert.That(text, Does.Not.Contain("Textiles SA").And.Not.Contain("Prix vente"))
        ' The refused name's file is still empty, so it was not overwritten.
        Assert.That(New IO.FileInfo(IO.Path.Combine(dataDir, "hiver.pdf")).Length, [Is].EqualTo(0))

        PrintFromSearch()
        Ui.Msg(DialogResult.No)
        ' Cancelling the name prompt prints nothing, which leaves only hiver.pdf and hiver2.pdf.
        Ui.Input(Nothing)
        frmDetail.StockDetail()
        Assert.That(IO.Directory.GetFiles(dataDir).Length, [Is].EqualTo(2))
    End Sub
End Class
