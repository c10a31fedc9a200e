' Stand-in for ComponentOne's C1.Win.C1FlexGrid: a grid on a DataGridView whose row 0 is the header row;
' data rows start at 1.
Imports System.Text.RegularExpressions

Namespace C1.Win.C1FlexGrid

    Public Enum KeyActionEnum
        None
        MoveDown
        MoveAcross
    End Enum
    Public Enum SelectionModeEnum
        [Default]
        Cell
        Row
    End Enum
    <Flags> Public Enum TreeStyleFlags
        None = 0
        Lines = 1
        Symbols = 2
    End Enum

    Public Class GridTree
        Public Property Column As Integer
        Public Property Style As TreeStyleFlags
    End Class

    Public Class C1FlexGrid
        Inherits DataGridView
        Public ReadOnly Property Rows As RowCollection
        Public ReadOnly Property Cols As ColumnCollection
        ''' <summary>
        ''' Tree and StyleInfo are only stored in this stub, so no outline lines, symbols or styles
        ''' are drawn, unlike C1FlexGrid.
        ''' </summary>
        Public ReadOnly Property Tree As New GridTree
        ''' <summary>
        ''' This is stored only: Enter keeps the DataGridView behaviour whatever the value, while
        ''' C1FlexGrid moves across with MoveAcross and does nothing with None.
        ''' </summary>
        Public Property KeyActionEnter As KeyActionEnum
        Public Property StyleInfo As String
        Public Event RowColChange As EventHandler

        Public Sub New()
            _Rows = New RowCollection(Me)
            _Cols = New ColumnCollection(Me)
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            RowHeadersVisible = False
            SetSelectionMode(SelectionModeEnum.Default)
        End Sub

        Public Property AllowEditing As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        ''' <summary>
        ''' Default is kept as cell selection, so it reads back as Cell, while C1FlexGrid returns
        ''' the mode that was set.
        ''' </summary>
        Public Shadows Property SelectionMode As SelectionModeEnum
            Get
                Return If(MyBase.SelectionMode = DataGridViewSelectionMode.FullRowSelect, SelectionModeEnum.Row, SelectionModeEnum.Cell)
            End Get
            Set(value As SelectionModeEnum)
                SetSelectionMode(value)
            End Set
        End Property
        Private Sub SetSelectionMode(value As SelectionModeEnum)
            MyBase.SelectionMode = If(value = SelectionModeEnum.Row, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
        End Sub

        ''' <summary>Column count, captions, data types and formats, as C1's ColumnInfo string gives them.</summary>
        Public Property ColumnInfo As String
            Get
                Return String.Join(vbTab, Cols.All.Select(Function(c) c.Caption))
            End Get
            Set(value As String)
                Cols.Count = CInt(value.Split(","c)(0))
                Dim colsPart = value.Substring(value.IndexOf("Columns:") + 8)
                For Each part In colsPart.Split(ChrW(9))
                    Dim m = Regex.Match(part, "^(\d+)\{(.*)\}$")
                    If Not m.Success Then Continue For
                    Dim col = Cols(CInt(m.Groups(1).Value))
                    Dim body = m.Groups(2).Value
                    Dim cap = Regex.Match(body, "Caption:""([^""]*)""")
                    If cap.Success Then col.Caption = cap.Groups(1).Value
                    Dim fmt = Regex.Match(body, "Format:""""([^""]*)""""")
                    If fmt.Success Then col.Format = fmt.Groups(1).Value
                    Dim dt = Regex.Match(body, "DataType:([\w.]+)")
                    If dt.Success Then col.DataType = Type.GetType(dt.Groups(1).Value)
                Next
            End Set
        End Property

        ''' <summary>Current row in C1 numbering (1 for the first data row), -1 when none.</summary>
        Public Shadows Property Row As Integer
            Get
                Return If(CurrentCell Is Nothing, -1, CurrentCell.RowIndex + 1)
            End Get
            Set(value As Integer)
                If value < 1 OrElse value > MyBase.Rows.Count Then Return
                Dim firstVisible = Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.Visible)
                If firstVisible IsNot Nothing Then CurrentCell = MyBase.Rows(value - 1).Cells(firstVisible.Index)
            End Set
        End Property

        Default Public Overloads Property Item(r As Integer, c As Integer) As Object
            Get
                If r = 0 Then Return Columns(c).HeaderText
                Return MyBase.Rows(r - 1).Cells(c).Value
            End Get
            Set(value As Object)
                If r = 0 Then Columns(c).HeaderText = CStr(value) Else MyBase.Rows(r - 1).Cells(c).Value = value
            End Set
        End Property
        Default Public Overloads Property Item(r As Integer, colName As String) As Object
            Get
                Return Me(r, Cols(colName).Index)
            End Get
            Set(value As Object)
                Me(r, Cols(colName).Index) = value
            End Set
        End Property

        Protected Overrides Sub OnCurrentCellChanged(e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            RaiseEvent RowColChange(Me, e)
        End Sub
    End Class

    Public Class Row
        Private ReadOnly grid As C1FlexGrid
        Public ReadOnly Property Index As Integer
        Friend Sub New(grid As C1FlexGrid, index As Integer)
            Me.grid = grid
            _Index = index
        End Sub
        Default Public Property Item(col As Integer) As Object
            Get
                Return grid(Index, col)
            End Get
            Set(value As Object)
                grid(Index, col) = value
            End Set
        End Property
        ''' <summary>The grid has no outline nodes: every row is a data row.</summary>
        Public ReadOnly Property IsNode As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    Public Class RowCollection
        Private ReadOnly grid As C1FlexGrid
        Private ReadOnly Property dgvRows As DataGridViewRowCollection
            Get
                Return DirectCast(grid, DataGridView).Rows
            End Get
        End Property
        Friend Sub New(grid As C1FlexGrid)
            Me.grid = grid
        End Sub
        ''' <summary>Counts the header row too.</summary>
        Public Property Count As Integer
            Get
                Return dgvRows.Count + 1
            End Get
            Set(value As Integer)
                ' Rows are only changed while there are columns, since DataGridView refuses to add
                ' rows without columns, whereas C1FlexGrid keeps a row count with no columns.
                If grid.Columns.Count = 0 Then Return
                While dgvRows.Count > Math.Max(value - 1, 0)
                    dgvRows.RemoveAt(dgvRows.Count - 1)
                End While
                While dgvRows.Count < value - 1
                    dgvRows.Add()
                End While
            End Set
        End Property
        Public Property DefaultSize As Integer
            Get
                Return grid.RowTemplate.Height
            End Get
            Set(value As Integer)
                ' Mono's grid draws no text in a row lower than the font and the cell's padding.
                grid.RowTemplate.Height = Math.Max(value, grid.Font.Height + 6)
            End Set
        End Property
        Public Function Add() As Row
            Return New Row(grid, dgvRows.Add() + 1)
        End Function
        Default Public ReadOnly Property Item(i As Integer) As Row
            Get
                Return New Row(grid, i)
            End Get
        End Property
    End Class

    Public Class Column
        Private ReadOnly dgvCol As DataGridViewColumn
        Friend Sub New(c As DataGridViewColumn)
            dgvCol = c
        End Sub
        Public ReadOnly Property Index As Integer
            Get
                Return dgvCol.Index
            End Get
        End Property
        Public Property Name As String
            Get
                Return dgvCol.Name
            End Get
            Set(value As String)
                dgvCol.Name = value
            End Set
        End Property
        Public Property Caption As String
            Get
                Return dgvCol.HeaderText
            End Get
            Set(value As String)
                dgvCol.HeaderText = value
                If dgvCol.Name = "" OrElse dgvCol.Name.StartsWith("col") Then dgvCol.Name = value
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return dgvCol.Visible
            End Get
            Set(value As Boolean)
                dgvCol.Visible = value
            End Set
        End Property
        Public Property Format As String
            Get
                Return dgvCol.DefaultCellStyle.Format
            End Get
            Set(value As String)
                dgvCol.DefaultCellStyle.Format = value
            End Set
        End Property
        Public Property DataType As Type
            Get
                Return dgvCol.ValueType
            End Get
            Set(value As Type)
                dgvCol.ValueType = value
                If value IsNot Nothing AndAlso value IsNot GetType(String) Then dgvCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End Set
        End Property
    End Class

    Public Class ColumnCollection
        Private ReadOnly grid As C1FlexGrid
        Friend Sub New(grid As C1FlexGrid)
            Me.grid = grid
        End Sub
        Public Property Count As Integer
            Get
                Return grid.Columns.Count
            End Get
            Set(value As Integer)
                While grid.Columns.Count > value
                    grid.Columns.RemoveAt(grid.Columns.Count - 1)
                End While
                While grid.Columns.Count < value
                    grid.Columns.Add("col" & grid.Columns.Count, "")
                End While
            End Set
        End Property
        Default Public ReadOnly Property Item(i As Integer) As Column
            Get
                Return New Column(grid.Columns(i))
            End Get
        End Property
        Default Public ReadOnly Property Item(name As String) As Column
            Get
                Return New Column(grid.Columns(name))
            End Get
        End Property
        Friend Function All() As IEnumerable(Of Column)
            Return grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) New Column(c))
        End Function
    End Class

End Namespace
