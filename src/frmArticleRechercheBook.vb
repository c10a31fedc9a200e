' Builds a printable catalogue ("book") of the models listed in the inherited search grid and
' writes it as a PDF under the application's data folder. A ribbon button added when the dialog
' loads triggers PrintBook. PrintBook asks the user for options and a file name, copies each
' model's details into a DataTable, lays out a C1Report in code, and renders the report to the
' file. The status window held in frm is shared with the report's StartPage handler, so it must be
' created before rendering begins.
Imports Syvoza.slStock
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports C1.C1Preview
Imports C1.C1Report
Imports C1.Win.C1FlexGrid

Public Class frmArticleRechercheBook
    Inherits frmArticleRecherche

    ''' <summary>
    ''' Ribbon button added in LoadDialog; its Click handler starts the book generation.
    ''' </summary>
    Private WithEvents ri As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' Declared WithEvents so that assigning a new report in PrintBook automatically moves the
    ''' StartPage handler onto that instance.
    ''' </summary>
    Private WithEvents report As C1.C1Report.C1Report
    ''' <summary>
    ''' Progress window created in PrintBook and updated by report_StartPage while rendering runs.
    ''' </summary>
    Dim frm As frmStatus
    ''' <summary>
    ''' Adds the book button to the ribbon before the base dialog finishes loading.
    ''' </summary>
    Protected Overrides Sub LoadDialog()
        ri = stBarMenu.Items.Add("Impression Book")
        ri.SmallImage = My.Resources.book_16

        MyBase.LoadDialog()

    End Sub

    Private Sub PrintBook()
        Dim bName As String = ""
        Dim pdfName As String = ""
        Dim showFourn As Boolean
        Dim i As Integer

        showFourn = SyvozaMessage.Show("Voulez-vous imprimer le nom des fournisseurs dans le book ?", _
                                       "Création Book", SyvozaMessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Question) = DialogResult.Yes

        ' Keeps asking until the user picks a name with no existing file or agrees to overwrite
        ' one. The previous entry is passed back as the default, and a Nothing result (cancel)
        ' aborts the whole operation.
        Do
            bName = cTools.GetInput("Entrez le nom du book", 100, bName)
            If bName Is Nothing Then Exit Sub
            pdfName = String.Format("{0}\data\{1}.pdf", Application.StartupPath, bName)


        Loop While My.Computer.FileSystem.FileExists(pdfName) AndAlso _
                SyvozaMessage.Show("Un fichier du même nom existe déjà. Voulez-vous l'écraser ?", _
                                        "Création Book", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes

        Cursor.Current = Cursors.WaitCursor

        ' All columns are strings, so the price is stored already formatted as currency. The
        ' column names must match the calculated field expressions in the detail section.
        Dim dt As New DataTable()
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Fourn", GetType(String))
        dt.Columns.Add("Categ", GetType(String))
        dt.Columns.Add("Crit", GetType(String))
        dt.Columns.Add("Couls", GetType(String))
        If fgResult.Cols("P.V.").Visible Then dt.Columns.Add("PV", GetType(String))
        dt.Columns.Add("ImageFile", GetType(String))
        dt.Columns.Add("Obs", GetType(String))

        frm = New frmStatus
        frm.Show("Préparation des données ...")
        ' Node rows are group headers and are skipped. Setting gModInfo.Model must come before
        ' reading any Model* property, because those values depend on the current model.
        For i = firstDataRow To lastDataRow
            If Not fgResult.Rows(i).IsNode Then
                gModInfo.Model = CInt(fgResult(i, "idMod"))
                Dim dr As DataRow = dt.NewRow()
                dr("Name") = gModInfo.ModelName()
                dr("Fourn") = gModInfo.ModelFourn
                dr("Categ") = gModInfo.ModelCat
                dr("Crit") = gModInfo.ModelCrit
                dr("Couls") = gModInfo.ModelCoul
                dr("Obs") = gModInfo.ModelObs
                If fgResult.Cols("P.V.").Visible Then
                    dr("PV") = String.Format("{0:c}", fgResult(i, "P.V."))
                End If
                dr("ImageFile") = gModInfo.ModelImageFileName

                dt.Rows.Add(dr)
            End If

        Next

        Try
            frm.Show("Préparation du rapport ...")
            ' Frees any report left from a previous run of this form.
            If report IsNot Nothing Then report.Dispose()
            report = New C1Report
            report.ReportName = bName

            report.Font = New Font("Tahoma", 9)


            report.Layout.MarginLeft = 500
            report.Layout.MarginRight = 500
            report.Layout.MarginTop = 500
            report.Layout.MarginBottom = 300

            ' Subtracts the 500 left and 500 right margins from the page width.
            Dim pageWidth As Integer = CInt(report.Layout.PageSize.Width) - 1000
            Dim colWidth As Integer = 1200
            Dim imgSize As Integer = 1800
            Dim labelHeight As Integer = 310

            Dim xLeft As Integer = 200


            ' Page header showing the book name, right-aligned inside a bordered box across the
            ' full width.
            Dim sec As Section = report.Sections(SectionTypeEnum.Header)
            sec.Height = 500

            sec.Visible = True
            Dim rct As Rectangle = New Rectangle(0, 0, pageWidth, 500)
            With sec.Fields
                Dim fld As Field = .Add("fldTitle", bName, rct)
                fld.Font.Bold = True
                fld.Align = FieldAlignEnum.RightMiddle
                fld.BorderStyle = BorderStyleEnum.Solid
            End With

            sec = report.Sections(SectionTypeEnum.PageFooter)
            sec.Visible = True
            rct = New Rectangle(0, 0, pageWidth, 200)
            With sec.Fields
                ' Builds the script expression "Page " & [Page] & "/" & [Pages]. Because
                ' Calculated is set, it is evaluated on each page as, for example, "Page 3/12".
                Dim fld As Field = .Add("fldFoot", """Page """ & " & [Page] & " & """/""" & " & [Pages]", rct)
                fld.Calculated = True
                fld.Align = FieldAlignEnum.RightBottom
            End With

            ' The detail section prints once per DataTable row and can grow, so long colour or
            ' observation text expands the record.
            sec = report.Sections(SectionTypeEnum.Detail)
            sec.Height = rct.Height
            sec.Visible = True
            sec.CanGrow = True
            sec.CanShrink = True
            With sec.Fields
                ' A thin blank field puts a 10-unit gap above each record. The name bar then
                ' starts at Y=310.
                rct = New Rectangle(0, 0, pageWidth, 10)
                .Add("spacing", " ", rct)
                rct.Height = labelHeight
                rct.Width = pageWidth
                rct.Y += labelHeight
                With .Add("fldName", "Name", rct)
                    .Align = FieldAlignEnum.RightTop
                    .MarginLeft = 250
                    .Font.Bold = True
                    .Calculated = True
                    .BackColor = Color.LightGray
                End With

                rct.Height = 0
                rct.Width = 0

                .Add("fldImageFile", "ImageFile", rct).Calculated = True
                rct.Height = imgSize
                rct.Width = imgSize
                rct.X = xLeft

                ' Image box 1800 square at X=200, starting 50 below the name bar: Y = 310 + 310 +
                ' 50 = 670.
                rct.Y += (labelHeight + 50)
                With .Add("fldImage", "", rct)
                    .PictureScale = PictureScaleEnum.Scale
                    .PictureAlign = PictureAlignEnum.RightMiddle
                End With

                rct.Height = labelHeight
                If fgResult.Cols("P.V.").Visible Then
                    ' The price label is placed at a fixed X of 7500, with its value one column
                    ' further right at 8700, on the image's top line.
                    rct.X = 7500
                    rct.Width = colWidth
                    .Add("pv", "Prix vente:", rct).Font.Bold = True
                    rct.Offset(colWidth, 0)
                    .Add("fldPV", "PV", rct).Calculated = True
                End If

                If showFourn Then
                    ' The text block starts to the right of the image: 200 + 1800 + 200 = 2200.
                    ' Values begin at 3400 and fill the rest of the page width. When the supplier
                    ' is shown, every later line moves down by one label height, so the category
                    ' goes to Y=980 instead of 670.
                    rct.X = xLeft + imgSize + xLeft
                    rct.Width = colWidth
                    .Add("fourn", "Fournisseur:", rct).Font.Bold = True
                    rct.X += colWidth
                    rct.Width = pageWidth - rct.X
                    With .Add("fldFourn", "Fourn", rct)
                        .Align = FieldAlignEnum.LeftTop
                        .Calculated = True
                    End With
                    rct.Y += labelHeight
                End If

                rct.X = xLeft + imgSize + xLeft
                rct.Width = colWidth
                .Add("cat", "Catégorie:", rct).Font.Bold = True
                rct.X += colWidth
                rct.Width = pageWidth - rct.X
                .Add("fldCateg", "Categ", rct).Calculated = True

                rct.X = xLeft + imgSize + xLeft
                rct.Y += labelHeight
                rct.Width = colWidth
                .Add("crit", "Critères:", rct).Font.Bold = True
                rct.X += colWidth
                rct.Width = pageWidth - rct.X
                With .Add("fldCrit", "Crit", rct)
                    .Align = FieldAlignEnum.LeftTop
                    .Calculated = True
                End With

                rct.X = xLeft + imgSize + xLeft
                rct.Y += labelHeight
                rct.Width = colWidth
                .Add("coul", "Couleurs:", rct).Font.Bold = True
                rct.X += colWidth
                rct.Width = pageWidth - rct.X

                With .Add("fldCoul", "Couls", rct)
                    ' Colours and observations can grow with word wrap. Fields placed after them
                    ' in the same record keep their fixed positions.
                    .CanGrow = True
                    .WordWrap = True
                    .Calculated = True
                End With

                rct.X = xLeft + imgSize + xLeft
                rct.Y += labelHeight
                rct.Width = colWidth
                .Add("obs", "Obs.:", rct).Font.Bold = True
                rct.X += colWidth
                rct.Width = pageWidth - rct.X

                With .Add("fldObs", "Obs", rct)
                    .CanGrow = True
                    .WordWrap = True
                    .Calculated = True
                End With

                sec.OnPrint = "fldImage.Picture=fldImageFile"
            End With

            ' Binds the prepared rows. The frm status window must still exist here, because
            ' rendering fires StartPage.
            report.DataSource.Recordset = dt
            frm.Show("Génération du fichier ...")
            report.RenderToFile(pdfName, FileFormatEnum.PDF)
            Cursor.Current = Cursors.Default
            frm.Hide()
            frm.Dispose()
            If SyvozaMessage.Show("Fin de la génération terminée.", _
                    "Voulez-vous ouvrir le book ?", "Création Book", _
                    SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Process.Start(pdfName)
            End If

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            frm.Hide()
            frm.Dispose()
            ' The full exception text is shown to the user.
            SyvozaMessage.Show("Erreur de génération: " & ex.ToString, "")
        End Try
    End Sub
    Private Sub report_StartPage(ByVal sender As System.Object, ByVal e As C1.C1Report.ReportEventArgs) Handles report.StartPage
        ' Shows the page currently being rendered in the status window.
        frm.Show(String.Format("Génération du fichier. page {0} ...", report.Page))
    End Sub

    ''' <summary>
    ''' Places an image file as a centred background in cell (1,0) of a table. It spans every row
    ''' except the first and last; with 5 rows it spans 3. A failure to load the file is ignored.
    ''' </summary>
    Private Sub AddTableImage(ByVal tbl As RenderTable, ByVal fileName As String)
        Try
            Dim bmp As New Bitmap(fileName)
            'add the picture to the first table cell
            Dim cell As TableCell = tbl.Cells(1, 0)
            cell.Style.BackgroundImage = bmp
            'merge rows if needed
            cell.SpanRows = tbl.Rows.Count - 2
            cell.Style.BackgroundImageAlign.AlignVert = ImageAlignVertEnum.Center
            cell.Style.BackgroundImageAlign.AlignHorz = ImageAlignHorzEnum.Center
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The ribbon button starts PrintBook.
    ''' </summary>
    Private Sub ri_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ri.Click
        PrintBook()
    End Sub
End Class
