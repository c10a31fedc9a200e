' Stand-in for the host's Syvoza.slBaseGrid: forms that show a grid of results (frmBaseGrid) and search it
' with criteria (frmBaseRech), with a totals row and a printed preview.
Imports System.Drawing.Printing
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun

Namespace slBaseGrid

    Public Class cPrintHelper
        Public Function PrepareHeaderTable() As RenderTable
            Return New RenderTable()
        End Function
    End Class

    Public Class frmBaseGrid
        Inherits slBase.frmBaseDlg
        Protected Friend WithEvents szDialog As New C1.Win.C1Sizer.C1Sizer With {.Name = "szDialog", .Dock = DockStyle.Fill}
        Protected Friend WithEvents gbResult As New GroupBox With {.Name = "gbResult", .Text = "Résultats", .Location = New Point(11, 40), .Size = New Size(600, 300)}
        Protected Friend WithEvents fgResult As New C1FlexGrid With {.Name = "fgResult", .Dock = DockStyle.Fill, .AllowEditing = False, .SelectionMode = SelectionModeEnum.Row}
        Protected Friend WithEvents btClose As New Button With {.Name = "btClose", .Text = "&Fermer", .DialogResult = DialogResult.Cancel}
        Protected Friend WithEvents btPrint As New Button With {.Name = "btPrint", .Text = "&Imprimer"}
        Protected Friend WithEvents C1StatusBar1 As New C1.Win.C1Ribbon.C1StatusBar
        Protected cp As New cPrintHelper
        Protected headerTable As RenderTable
        Private ReadOnly lblCount As New ToolStripStatusLabel
        Public Property AutoSearch As Boolean
        Private colDescs As New List(Of cGridColDesc)
        Private ReadOnly averages As New List(Of Integer())
        Private totalRow As Integer = -1
        Private printRow As Integer

        Public Sub New()
            gbResult.Controls.Add(fgResult)
            szDialog.Controls.AddRange(New Control() {gbResult, btClose, btPrint})
            Controls.Add(szDialog)
            Controls.Add(C1StatusBar1)
            DirectCast(C1StatusBar1, StatusStrip).Items.Add(lblCount)
            CancelButton = btClose
        End Sub

        ''' <summary>Makes the grid's columns.</summary>
        Public Property ColList As List(Of cGridColDesc)
            Get
                Return colDescs
            End Get
            Set(value As List(Of cGridColDesc))
                colDescs = value
                fgResult.Cols.Count = value.Count
                For i = 0 To value.Count - 1
                    Dim c = fgResult.Cols(i)
                    c.Caption = value(i).caption
                    c.Visible = value(i).option <> 1
                    Select Case value(i).type
                        Case cGridColDesc.gridColType.tInteger, cGridColDesc.gridColType.gridInteger : c.DataType = GetType(Integer) : c.Format = "N0"
                        Case cGridColDesc.gridColType.tDecimal : c.DataType = GetType(Decimal) : c.Format = "N2"
                        Case cGridColDesc.gridColType.gridMoney : c.DataType = GetType(Decimal) : c.Format = "C2"
                        Case cGridColDesc.gridColType.tDouble : c.DataType = GetType(Double) : c.Format = "N4"
                    End Select
                Next
            End Set
        End Property

        ''' <summary>In the totals row, col is sum(numCol) / sum(denCol).</summary>
        Protected Sub AddAverageCol(col As Integer, numCol As Integer, denCol As Integer)
            averages.Add({col, numCol, denCol})
        End Sub

        Protected Overridable Function FillGrid() As Integer
            Return 0
        End Function
        Protected Overridable Sub ZoomGrid(gridRow As Row)
        End Sub
        Protected Overridable Sub PrepareHeaders()
            headerTable = cp.PrepareHeaderTable()
        End Sub

        ''' <summary>Empties the grid, fills it, adds the totals row and shows the count.</summary>
        Protected Function RunSearch() As Integer
            fgResult.Rows.Count = 1
            totalRow = -1
            Dim n = FillGrid()
            If n > 0 AndAlso colDescs.Any(Function(c) c.option = 2) Then AddTotals()
            lblCount.Text = n & " ligne(s)"
            Return n
        End Function

        Private Function Sum(col As Integer) As Double
            Dim s = 0.0
            For r = 1 To fgResult.Rows.Count - 1
                If r <> totalRow AndAlso fgResult(r, col) IsNot Nothing AndAlso fgResult(r, col) IsNot DBNull.Value Then s += Convert.ToDouble(fgResult(r, col))
            Next
            Return s
        End Function

        Private Sub AddTotals()
            Dim t = fgResult.Rows.Add()
            totalRow = t.Index
            Dim firstText = colDescs.FindIndex(Function(c) c.option <> 1 AndAlso c.type = cGridColDesc.gridColType.tText)
            If firstText >= 0 Then t(firstText) = "Total"
            For i = 0 To colDescs.Count - 1
                If colDescs(i).option = 2 Then t(i) = Sum(i)
            Next
            For Each a In averages
                Dim den = Sum(a(2))
                If den <> 0 Then t(a(0)) = Sum(a(1)) / den
            Next
            DirectCast(fgResult, DataGridView).Rows(totalRow - 1).DefaultCellStyle.Font = New Font(fgResult.Font, FontStyle.Bold)
        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            If AutoSearch Then RunSearch()
        End Sub

        Private Sub fgResult_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles fgResult.CellDoubleClick
            If e.RowIndex >= 0 AndAlso e.RowIndex + 1 <> totalRow Then ZoomGrid(fgResult.Rows(e.RowIndex + 1))
        End Sub

        ''' <summary>The preview of the printed pages: A4 at 100 dpi, drawn as a printer would draw them.</summary>
        Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click
            PrepareHeaders()
            printRow = 1
            Using f As New Form With {.Text = "Aperçu avant impression", .Size = New Size(880, 700), .StartPosition = FormStartPosition.CenterScreen}
                Dim pages As New FlowLayoutPanel With {.Name = "pages", .Dock = DockStyle.Fill, .AutoScroll = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False}
                Dim more = True
                While more
                    Dim bmp As New Bitmap(827, 1169)
                    Using g = Graphics.FromImage(bmp)
                        g.Clear(Color.White)
                        Dim page As New PrintPageEventArgs(g, New Rectangle(60, 60, 707, 1049), New Rectangle(0, 0, 827, 1169), Nothing)
                        PrintPage(Me, page)
                        more = page.HasMorePages
                    End Using
                    pages.Controls.Add(New PictureBox With {.Image = bmp, .Size = bmp.Size, .BorderStyle = BorderStyle.FixedSingle})
                End While
                Dim close As New Button With {.Text = "&Fermer", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.Cancel}
                f.Controls.Add(pages)
                f.Controls.Add(close)
                f.CancelButton = close
                f.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>The header table's lines, then the grid's visible columns, a page at a time.</summary>
        Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
            Dim g = e.Graphics
            Dim y As Single = e.MarginBounds.Top
            Using bold As New Font(fgResult.Font, FontStyle.Bold)
                If headerTable IsNot Nothing Then
                    For Each line In headerTable.RowTexts()
                        g.DrawString(line, bold, Brushes.Black, e.MarginBounds.Left, y)
                        y += bold.GetHeight(g) * 1.5F
                    Next
                End If
                Dim cols = fgResult.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).ToList()
                Dim w = e.MarginBounds.Width / Math.Max(cols.Count, 1)
                Dim drawRow = Sub(texts As IEnumerable(Of String), f As Font)
                                  Dim x As Single = e.MarginBounds.Left
                                  For Each t In texts
                                      g.DrawString(t, f, Brushes.Black, New RectangleF(x, y, w, f.GetHeight(g)))
                                      x += w
                                  Next
                                  y += f.GetHeight(g) + 2
                              End Sub
                drawRow(cols.Select(Function(c) c.HeaderText), bold)
                While printRow < fgResult.Rows.Count
                    If y > e.MarginBounds.Bottom Then e.HasMorePages = True : Return
                    Dim r = printRow
                    drawRow(cols.Select(Function(c) DirectCast(fgResult, DataGridView).Rows(r - 1).Cells(c.Index).FormattedValue.ToString()), fgResult.Font)
                    printRow += 1
                End While
            End Using
            printRow = 1
        End Sub
    End Class

    Public Class frmBaseRech
        Inherits frmBaseGrid
        Protected Friend WithEvents elemSel As New Button With {.Name = "elemSel", .Text = "Magasins : (aucun)", .TextAlign = ContentAlignment.MiddleLeft}
        Protected Friend WithEvents btSearch As New Button With {.Name = "btSearch", .Text = "&Rechercher"}
        Protected Friend WithEvents lblNoResult As New Label With {.Name = "lblNoResult", .Text = "Aucun résultat", .ForeColor = Color.Red, .Visible = False}

        Public Sub New()
            szDialog.Controls.AddRange(New Control() {elemSel, btSearch, lblNoResult})
            AcceptButton = btSearch
        End Sub

        Protected Property frozenCols As Integer
            Get
                Return fgResult.Columns.Cast(Of DataGridViewColumn).Count(Function(c) c.Frozen)
            End Get
            Set(value As Integer)
                For i = 0 To fgResult.Columns.Count - 1
                    fgResult.Columns(i).Frozen = i < value
                Next
            End Set
        End Property

        Protected Sub BeginDatabaseSearch()
            Cursor.Current = Cursors.WaitCursor
        End Sub
        Protected Sub EndDatabaseSearch()
            Cursor.Current = Cursors.Default
        End Sub

        Private Function SelectShops() As Boolean
            If Not gMagSelector.SelectMultiElem("Magasins") Then Return False
            elemSel.Text = "Magasins : " & gMagSelector.Title
            Return True
        End Function

        Private Sub elemSel_Click(sender As Object, e As EventArgs) Handles elemSel.Click
            SelectShops()
        End Sub

        Private Sub btSearch_Click(sender As Object, e As EventArgs) Handles btSearch.Click
            If gMagSelector.SelectedElemList Is Nothing AndAlso Not SelectShops() Then Return
            BeginDatabaseSearch()
            lblNoResult.Visible = RunSearch() = 0
            EndDatabaseSearch()
        End Sub
    End Class

End Namespace
