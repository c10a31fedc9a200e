' Stand-in for the host's Syvoza.slCommun: the shop selector, the date range, the combo and the grid helpers.
Namespace slCommun

    ''' <summary>Selects elements (the shops) in a dialog with ticks.</summary>
    Public Class cBaseElemSel
        Private ReadOnly sql As String
        Public ReadOnly Property SelectedElemList As C1.Data.C1DataView
        Public ReadOnly Property Title As String

        Public Sub New(sql As String)
            Me.sql = sql
        End Sub

        Public Function SelectMultiElem(title As String) As Boolean
            Dim table As New DataTable()
            table.Columns.Add("id", GetType(Integer))
            table.Columns.Add("raison_sociale", GetType(String))
            For Each it In slTools.SqlUtils.GetListOfListItemFromDB(sql)
                table.Rows.Add(it.ID, it.Value)
            Next
            Using f As New Form With {.Text = title, .ClientSize = New Size(300, 330), .FormBorderStyle = FormBorderStyle.FixedDialog,
                                      .StartPosition = FormStartPosition.CenterScreen}
                Dim lst As New CheckedListBox With {.Name = "lstElem", .Location = New Point(10, 10), .Size = New Size(280, 270), .CheckOnClick = True}
                For Each r As DataRow In table.Rows
                    lst.Items.Add(r("raison_sociale"))
                Next
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(134, 295)}
                Dim cancel As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel, .Location = New Point(215, 295)}
                f.Controls.AddRange(New Control() {lst, ok, cancel})
                f.AcceptButton = ok
                f.CancelButton = cancel
                If f.ShowDialog() <> DialogResult.OK OrElse lst.CheckedIndices.Count = 0 Then Return False
                Dim chosen = table.Clone()
                For Each i As Integer In lst.CheckedIndices
                    chosen.ImportRow(table.Rows(i))
                Next
                _SelectedElemList = New C1.Data.C1DataView(chosen)
                _Title = String.Join(", ", chosen.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("raison_sociale"))))
                Return True
            End Using
        End Function
    End Class

    Public Module defs
        Public gMagSelector As New cBaseElemSel("SELECT id, raison_sociale FROM fournmags WHERE type = 2 ORDER BY raison_sociale")
    End Module

    ''' <summary>A title and two dates.</summary>
    Public Class ucDateRange
        Inherits UserControl
        Private ReadOnly lbl As New Label With {.Location = New Point(0, 0), .AutoSize = True}
        Private ReadOnly dtStart As New DateTimePicker With {.Name = "dtStart", .Format = DateTimePickerFormat.Short, .Location = New Point(0, 16), .Width = 116}
        Private ReadOnly dtEnd As New DateTimePicker With {.Name = "dtEnd", .Format = DateTimePickerFormat.Short, .Location = New Point(0, 38), .Width = 116}
        Public Sub New()
            Controls.AddRange(New Control() {lbl, dtStart, dtEnd})
        End Sub
        Public Property TitleText As String
            Get
                Return lbl.Text
            End Get
            Set(value As String)
                lbl.Text = value
            End Set
        End Property
        Public Property TitleBold As Boolean
            Get
                Return lbl.Font.Bold
            End Get
            Set(value As Boolean)
                lbl.Font = New Font(lbl.Font, If(value, FontStyle.Bold, FontStyle.Regular))
            End Set
        End Property
        Public Function StartDate() As Date
            Return dtStart.Value
        End Function
        Public Sub StartDate(d As Date)
            dtStart.Value = d
        End Sub
        Public Function EndDate() As Date
            Return dtEnd.Value
        End Function
        Public Sub EndDate(d As Date)
            dtEnd.Value = d
        End Sub
        Public Sub SetMonthSelector()
            For Each dt In {dtStart, dtEnd}
                dt.Format = DateTimePickerFormat.Custom
                dt.CustomFormat = "MMMM yyyy"
            Next
        End Sub
        Public ReadOnly Property StartDateStr As String
            Get
                Return dtStart.Text
            End Get
        End Property
        Public ReadOnly Property EndDateStr As String
            Get
                Return dtEnd.Text
            End Get
        End Property
    End Class

    ''' <summary>A bound combo whose typing completes from its list.</summary>
    Public Class cComboAutoComplete
        Inherits C1.Win.C1List.C1Combo
        Public Sub New(container As System.ComponentModel.IContainer)
            container.Add(Me)
            AutoCompleteMode = AutoCompleteMode.SuggestAppend
            AutoCompleteSource = AutoCompleteSource.ListItems
        End Sub
        Public Sub RefreshCols()
            RefreshItems()
        End Sub
    End Class

    ''' <summary>A column of a result grid; option 1 hides it, option 2 sums it in the totals row.</summary>
    Public Class cGridColDesc
        Public Enum gridColType
            tText
            tInteger
            tDecimal
            tDouble
            gridInteger
            gridMoney
        End Enum
        Public ReadOnly caption As String
        Public ReadOnly type As gridColType
        Public ReadOnly [option] As Integer
        Public Sub New(caption As String, Optional type As gridColType = gridColType.tText, Optional [option] As Integer = 0)
            Me.caption = caption
            Me.type = type
            Me.option = [option]
        End Sub
    End Class

    Public Class Utils
        Public Shared Sub SetGridVisualStyle(grid As C1.Win.C1FlexGrid.C1FlexGrid)
            grid.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(224, 224, 224)
            grid.RowHeadersVisible = False
        End Sub
    End Class

End Namespace
