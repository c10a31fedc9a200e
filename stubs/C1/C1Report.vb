' Stand-in for ComponentOne's C1.C1Report: a banded report over a DataTable (header, page footer and one
' detail section per row, laid out in twips), rendered to PDF by PDFsharp.
Imports System.Text.RegularExpressions
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace C1.C1Report

    Public Enum SectionTypeEnum
        Detail = 0
        Header = 1
        Footer = 2
        PageHeader = 3
        PageFooter = 4
    End Enum
    Public Enum FileFormatEnum
        PDF
    End Enum
    Public Enum FieldAlignEnum
        LeftTop
        LeftMiddle
        LeftBottom
        CenterTop
        CenterMiddle
        CenterBottom
        RightTop
        RightMiddle
        RightBottom
    End Enum
    Public Enum BorderStyleEnum
        Transparent
        Solid
    End Enum
    Public Enum PictureScaleEnum
        Clip
        Stretch
        Scale
    End Enum
    Public Enum PictureAlignEnum
        LeftTop
        CenterMiddle
        RightMiddle
    End Enum

    Public Class ReportEventArgs
        Inherits EventArgs
    End Class

    Public Class FieldFont
        Public Property Name As String
        Public Property Size As Single
        Public Property Bold As Boolean
    End Class

    Public Class Field
        Public Property Name As String
        Public Property Text As String
        Public Property Bounds As Rectangle
        Public Property Font As FieldFont
        Public Property Align As FieldAlignEnum = FieldAlignEnum.LeftTop
        Public Property BorderStyle As BorderStyleEnum
        Public Property Calculated As Boolean
        Public Property MarginLeft As Integer
        Public Property BackColor As Color = Color.Transparent
        Public Property PictureScale As PictureScaleEnum
        Public Property PictureAlign As PictureAlignEnum
        Public Property CanGrow As Boolean
        Public Property WordWrap As Boolean
        ''' <summary>An Image, or the name of an image file.</summary>
        Public Property Picture As Object
    End Class

    Public Class FieldCollection
        Inherits List(Of Field)
        Private ReadOnly report As C1Report
        Friend Sub New(report As C1Report)
            Me.report = report
        End Sub
        Public Overloads Function Add(name As String, text As String, rect As Rectangle) As Field
            Dim f As New Field With {.Name = name, .Text = text, .Bounds = rect,
                .Font = New FieldFont With {.Name = report.Font.Name, .Size = report.Font.Size, .Bold = report.Font.Bold}}
            MyBase.Add(f)
            Return f
        End Function
    End Class

    Public Class Section
        Public Property Height As Integer
        Public Property Visible As Boolean
        Public Property CanGrow As Boolean
        Public Property CanShrink As Boolean
        Public Property OnPrint As String
        Public ReadOnly Property Fields As FieldCollection
        Friend Sub New(report As C1Report)
            _Fields = New FieldCollection(report)
        End Sub
    End Class

    Public Class Layout
        Public Property MarginLeft As Integer = 1440
        Public Property MarginRight As Integer = 1440
        Public Property MarginTop As Integer = 1440
        Public Property MarginBottom As Integer = 1440
        ''' <summary>A4, in twips.</summary>
        Public Property PageSize As New SizeF(11906, 16838)
    End Class

    Public Class DataSource
        Public Property Recordset As Object
    End Class

    ''' <summary>Reads the machine's DejaVu TrueType fonts for every family asked.</summary>
    Friend Class MachineFontResolver
        Implements IFontResolver
        Private Shared ReadOnly dirs As String() = {"/usr/share/fonts/truetype/dejavu", "C:\Windows\Fonts"}
        Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            ' Every family asked resolves to DejaVu Sans, bold or regular, and italic is ignored,
            ' so fields print in DejaVu Sans whatever font they name, such as the default Tahoma,
            ' unlike C1Report, which uses the named font.
            Return New FontResolverInfo(If(isBold, "DejaVuSans-Bold", "DejaVuSans"))
        End Function
        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            For Each d In dirs
                Dim f = System.IO.Path.Combine(d, faceName & ".ttf")
                If System.IO.File.Exists(f) Then Return System.IO.File.ReadAllBytes(f)
            Next
            Throw New System.IO.FileNotFoundException("Police introuvable", faceName)
        End Function
    End Class

    Public Class C1Report
        Inherits System.ComponentModel.Component
        Public Property ReportName As String
        Public Property Font As Font = New Font("Tahoma", 9)
        Public ReadOnly Property Layout As New Layout
        Public ReadOnly Property DataSource As New DataSource
        Public ReadOnly Property Page As Integer
        Public Event StartPage(sender As Object, e As ReportEventArgs)
        Private ReadOnly sectionMap As New Dictionary(Of SectionTypeEnum, Section)
        Private pages As Integer
        Private row As DataRow

        Public ReadOnly Property Sections(type As SectionTypeEnum) As Section
            Get
                If Not sectionMap.ContainsKey(type) Then sectionMap(type) = New Section(Me)
                Return sectionMap(type)
            End Get
        End Property

        Private Shared Function Pt(twips As Double) As Double
            Return twips / 20.0
        End Function

        Private Function XFontOf(f As FieldFont) As XFont
            Return New XFont(f.Name, f.Size, If(f.Bold, XFontStyle.Bold, XFontStyle.Regular), New XPdfFontOptions(PdfFontEncoding.Unicode))
        End Function

        ''' <summary>A report expression: "text" &amp; [Page] &amp; [Pages] &amp; column names.</summary>
        Private Function Evaluate(expr As String) As String
            Dim sb As New Text.StringBuilder
            ' Only quoted strings, [Page], [Pages] and bare column names are understood here;
            ' operators such as & are skipped and any other name gives nothing, unlike C1Report,
            ' which evaluates these expressions as VBScript.
            For Each m As Match In Regex.Matches(expr, """((?:[^""]|"""")*)""|\[(\w+)\]|([\w.]+)")
                If m.Groups(1).Success Then
                    sb.Append(m.Groups(1).Value.Replace("""""", """"))
                Else
                    Dim name = If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value)
                    If name = "Page" Then
                        sb.Append(Page)
                    ElseIf name = "Pages" Then
                        sb.Append(pages)
                    ElseIf row IsNot Nothing AndAlso row.Table.Columns.Contains(name) Then
                        sb.Append(Convert.ToString(row(name)))
                    End If
                End If
            Next
            Return sb.ToString()
        End Function

        Private Function TextOf(f As Field) As String
            Return If(f.Calculated, Evaluate(f.Text), f.Text)
        End Function

        ''' <summary>The text's lines within the width (points), wrapped on words when asked.</summary>
        Private Function Lines(gfx As XGraphics, f As Field, text As String, width As Double) As List(Of String)
            Dim result As New List(Of String)
            Dim font = XFontOf(f.Font)
            For Each para In text.Replace(vbCr, "").Split(ChrW(10))
                If Not f.WordWrap Then result.Add(para) : Continue For
                Dim line = ""
                For Each word In para.Split(" "c)
                    Dim attempt = If(line = "", word, line & " " & word)
                    If line <> "" AndAlso gfx.MeasureString(attempt, font).Width > width Then
                        result.Add(line)
                        line = word
                    Else
                        line = attempt
                    End If
                Next
                result.Add(line)
            Next
            Return result
        End Function

        ''' <summary>The section's fields with their heights in twips after growing, and the section's height.</summary>
        Private Function Measure(gfx As XGraphics, sec As Section) As Tuple(Of Dictionary(Of Field, Rectangle), Integer)
            Dim rects As New Dictionary(Of Field, Rectangle)
            For Each f In sec.Fields
                rects(f) = f.Bounds
            Next
            If sec.CanGrow Then
                For Each f In sec.Fields.Where(Function(x) x.CanGrow).OrderBy(Function(x) x.Bounds.Y).ToList()
                    Dim r = rects(f)
                    Dim lineCount = Lines(gfx, f, TextOf(f), Pt(r.Width - f.MarginLeft)).Count
                    Dim needed = CInt(Math.Ceiling(lineCount * XFontOf(f.Font).GetHeight() * 20))
                    If needed > r.Height Then
                        Dim delta = needed - r.Height
                        For Each other In sec.Fields
                            If other IsNot f AndAlso rects(other).Y >= r.Bottom Then rects(other) = New Rectangle(rects(other).X, rects(other).Y + delta, rects(other).Width, rects(other).Height)
                        Next
                        rects(f) = New Rectangle(r.X, r.Y, r.Width, needed)
                    End If
                Next
            End If
            Dim h = If(sec.CanShrink OrElse sec.Height = 0, 0, sec.Height)
            For Each r In rects.Values
                h = Math.Max(h, r.Bottom)
            Next
            Return Tuple.Create(rects, h)
        End Function

        Private Sub ApplyOnPrint(sec As Section)
            ' Only a script of the exact form target.Picture = source is run, setting the target's
            ' picture to the source field's text; any other OnPrint text does nothing in this
            ' stub, unlike C1Report, which runs the section's OnPrint script as VBScript.
            Dim m = Regex.Match(If(sec.OnPrint, ""), "^\s*(\w+)\.Picture\s*=\s*(\w+)\s*$")
            If Not m.Success Then Return
            Dim target = sec.Fields.FirstOrDefault(Function(f) f.Name = m.Groups(1).Value)
            Dim source = sec.Fields.FirstOrDefault(Function(f) f.Name = m.Groups(2).Value)
            If target IsNot Nothing AndAlso source IsNot Nothing Then target.Picture = TextOf(source)
        End Sub

        Private Sub DrawSection(gfx As XGraphics, sec As Section, rects As Dictionary(Of Field, Rectangle), top As Double)
            Dim left = Layout.MarginLeft
            For Each f In sec.Fields
                Dim r = rects(f)
                If r.Width <= 0 OrElse r.Height <= 0 Then Continue For
                Dim box As New XRect(Pt(left + r.X), Pt(top + r.Y), Pt(r.Width), Pt(r.Height))
                If f.BackColor.A > 0 Then gfx.DrawRectangle(New XSolidBrush(XColor.FromArgb(f.BackColor.ToArgb())), box)
                If f.BorderStyle = BorderStyleEnum.Solid Then gfx.DrawRectangle(XPens.Black, box)
                DrawPicture(gfx, f, box)
                Dim text = TextOf(f)
                If text.Trim() = "" Then Continue For
                Dim font = XFontOf(f.Font)
                Dim inner As New XRect(box.X + Pt(f.MarginLeft), box.Y, Math.Max(box.Width - Pt(f.MarginLeft), 1), box.Height)
                Dim ls = Lines(gfx, f, text, inner.Width)
                Dim lineH = font.GetHeight()
                Dim blockH = lineH * ls.Count
                Dim alignName = f.Align.ToString()
                Dim y = inner.Y
                If alignName.EndsWith("Middle") Then y = inner.Y + (inner.Height - blockH) / 2
                If alignName.EndsWith("Bottom") Then y = inner.Bottom - blockH
                For Each l In ls
                    Dim w = gfx.MeasureString(l, font).Width
                    Dim x = inner.X
                    If alignName.StartsWith("Right") Then x = inner.Right - w
                    If alignName.StartsWith("Center") Then x = inner.X + (inner.Width - w) / 2
                    gfx.DrawString(l, font, XBrushes.Black, New XRect(x, y, w + 1, lineH), XStringFormats.TopLeft)
                    y += lineH
                Next
            Next
        End Sub

        Private Sub DrawPicture(gfx As XGraphics, f As Field, box As XRect)
            If f.Picture Is Nothing Then Return
            Dim source As Image
            If TypeOf f.Picture Is Image Then
                source = DirectCast(f.Picture, Image)
            ElseIf CStr(f.Picture) <> "" AndAlso System.IO.File.Exists(CStr(f.Picture)) Then
                source = Image.FromFile(CStr(f.Picture))
            Else
                Return
            End If
            ' PDFsharp reads 32-bit pictures whatever the file's own format (palette PNGs are refused).
            Dim ms As New System.IO.MemoryStream()
            Using bmp As New Bitmap(source.Width, source.Height, Imaging.PixelFormat.Format32bppArgb), g = Graphics.FromImage(bmp)
                g.DrawImage(source, 0, 0, source.Width, source.Height)
                bmp.Save(ms, Imaging.ImageFormat.Png)
            End Using
            Dim img = XImage.FromStream(ms)
            Dim w = box.Width, h = box.Height
            If f.PictureScale = PictureScaleEnum.Scale Then
                Dim ratio = Math.Min(box.Width / img.PointWidth, box.Height / img.PointHeight)
                w = img.PointWidth * ratio
                h = img.PointHeight * ratio
            End If
            Dim x = box.X, y = box.Y + (box.Height - h) / 2
            If f.PictureAlign = PictureAlignEnum.RightMiddle Then x = box.Right - w
            If f.PictureAlign = PictureAlignEnum.CenterMiddle Then x = box.X + (box.Width - w) / 2
            If f.PictureAlign = PictureAlignEnum.LeftTop Then y = box.Y
            gfx.DrawImage(img, x, y, w, h)
        End Sub

        ''' <summary>Lays the report out (twice: the first pass counts the pages) and writes the file.</summary>
        Public Sub RenderToFile(fileName As String, format As FileFormatEnum)
            ' The format argument is ignored and the file is always written as PDF, unlike
            ' C1Report, which can also render to other formats.
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New MachineFontResolver()
            Dim dir = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(fileName))
            System.IO.Directory.CreateDirectory(dir)
            Dim table = TryCast(DataSource.Recordset, DataTable)
            Dim rows As IEnumerable(Of DataRow) = If(table Is Nothing, New DataRow() {}, table.Rows.Cast(Of DataRow)())
            Render(Nothing, rows)
            Dim doc As New PdfDocument
            doc.Info.Title = If(ReportName, "")
            Render(doc, rows)
            doc.Save(fileName)
        End Sub

        Private Sub Render(doc As PdfDocument, rows As IEnumerable(Of DataRow))
            Dim measureDoc As New PdfDocument
            Dim gfx As XGraphics = Nothing
            ' The Header section is drawn at the top of every page in this stub, unlike C1Report,
            ' which prints the report header once at the start; PageHeader and Footer sections are
            ' never drawn here, whereas C1Report prints them.
            Dim header = If(sectionMap.ContainsKey(SectionTypeEnum.Header) AndAlso sectionMap(SectionTypeEnum.Header).Visible, sectionMap(SectionTypeEnum.Header), Nothing)
            Dim footer = If(sectionMap.ContainsKey(SectionTypeEnum.PageFooter) AndAlso sectionMap(SectionTypeEnum.PageFooter).Visible, sectionMap(SectionTypeEnum.PageFooter), Nothing)
            Dim detail = If(sectionMap.ContainsKey(SectionTypeEnum.Detail) AndAlso sectionMap(SectionTypeEnum.Detail).Visible, sectionMap(SectionTypeEnum.Detail), Nothing)
            Dim pageH = CInt(Layout.PageSize.Height)
            Dim y = 0
            Dim footerH = 0
            _Page = 0

            Dim newPage = Sub()
                              If gfx IsNot Nothing Then
                                  If footer IsNot Nothing Then
                                      row = Nothing
                                      Dim fm = Measure(gfx, footer)
                                      If doc IsNot Nothing Then DrawSection(gfx, footer, fm.Item1, pageH - Layout.MarginBottom - fm.Item2)
                                  End If
                                  gfx.Dispose()
                              End If
                              _Page += 1
                              Dim p = If(doc, measureDoc).AddPage()
                              p.Width = XUnit.FromPoint(Pt(Layout.PageSize.Width))
                              p.Height = XUnit.FromPoint(Pt(pageH))
                              gfx = XGraphics.FromPdfPage(p)
                              If doc IsNot Nothing Then RaiseEvent StartPage(Me, New ReportEventArgs())
                              y = Layout.MarginTop
                              row = Nothing
                              If footer IsNot Nothing Then footerH = Measure(gfx, footer).Item2
                              If header IsNot Nothing Then
                                  Dim hm = Measure(gfx, header)
                                  If doc IsNot Nothing Then DrawSection(gfx, header, hm.Item1, y)
                                  y += hm.Item2
                              End If
                          End Sub
            newPage()
            If detail IsNot Nothing Then
                For Each r In rows
                    row = r
                    ApplyOnPrint(detail)
                    Dim dm = Measure(gfx, detail)
                    If y + dm.Item2 > pageH - Layout.MarginBottom - footerH AndAlso y > Layout.MarginTop + 1 Then
                        newPage()
                        row = r
                    End If
                    If doc IsNot Nothing Then DrawSection(gfx, detail, dm.Item1, y)
                    y += dm.Item2
                Next
            End If
            row = Nothing
            If footer IsNot Nothing Then
                Dim fm = Measure(gfx, footer)
                If doc IsNot Nothing Then DrawSection(gfx, footer, fm.Item1, pageH - Layout.MarginBottom - fm.Item2)
            End If
            gfx.Dispose()
            pages = _Page
        End Sub
    End Class

End Namespace
