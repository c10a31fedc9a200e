' Stand-ins for ComponentOne's input, list, ribbon, sizer, data and preview types: plain Windows Forms
' controls and classes with the members that selraFen and the host stand-in use.
Imports System.ComponentModel

Namespace C1.Win.C1Input

    Public Enum FormatTypeEnum
        DefaultFormat = 0
        Standard = 4
        ShortDate = 18
    End Enum
    <Flags> Public Enum PostValidationInheritFlags
        None = 0
        DataType = 1
        Standard = 2
    End Enum
    <Flags> Public Enum DropDownControlButtonFlags
        None = 0
        DropDown = 1
        UpDown = 2
    End Enum

    Public Class PostValidation
        Public Property Inherit As PostValidationInheritFlags
    End Class
    Public Class DateEditCalendar
        Public Property ImeMode As ImeMode
        Public Property ShowClearButton As Boolean
        Public Property ShowToday As Boolean
    End Class

    ''' <summary>A text box whose Value is its text converted to DataType (empty: DBNull).</summary>
    Public Class C1TextBox
        Inherits TextBox
        Implements ISupportInitialize
        Public Property DataType As Type = GetType(String)
        Public Property FormatType As FormatTypeEnum
        Public Property Value As Object
            Get
                If Text.Trim() = "" Then Return DBNull.Value
                Return Convert.ChangeType(Text, DataType)
            End Get
            Set(value As Object)
                Text = If(value Is Nothing OrElse value Is DBNull.Value, "", Convert.ToString(value))
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1NumericEdit
        Inherits C1TextBox
        Public ReadOnly Property PostValidation As New PostValidation
        Public Property VisibleButtons As DropDownControlButtonFlags
        ''' <summary>
        ''' VisibleButtons and PostValidation are only stored in this stub, so no up-down buttons
        ''' appear, unlike C1NumericEdit, which draws them from VisibleButtons.
        ''' </summary>
        Public Sub New()
            DataType = GetType(Double)
            TextAlign = HorizontalAlignment.Right
        End Sub
    End Class

    Public Class C1DateEdit
        Inherits DateTimePicker
        Implements ISupportInitialize
        Public ReadOnly Property Calendar As New DateEditCalendar
        Public Property FormatType As FormatTypeEnum
        Public Property VisibleButtons As DropDownControlButtonFlags
        Public Sub New()
            Format = DateTimePickerFormat.Short
        End Sub
        ''' <summary>
        ''' This getter always returns a Date, and the setter converts with CDate, so DBNull throws
        ''' here, while C1DateEdit accepts DBNull as an empty value.
        ''' </summary>
        Public Shadows Property Value As Object
            Get
                Return MyBase.Value
            End Get
            Set(value As Object)
                MyBase.Value = CDate(value)
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace C1.Win.C1List

    Public Enum LineStyleEnum
        None
        [Single]
        Raised
        Inset
    End Enum
    Public Class RowDivider
        Public Property Style As LineStyleEnum
    End Class

    ''' <summary>A bound combo box with the designer properties of C1's combo.</summary>
    Public Class C1Combo
        Inherits ComboBox
        Implements ISupportInitialize
        Public ReadOnly Property Images As New List(Of Image)
        Public ReadOnly Property RowDivider As New RowDivider
        Public Property PropBag As String
        Public Property AddItemSeparator As Char
        Public Property AutoCompletion As Boolean
        Public Property Caption As String
        Public Property CaptionHeight As Integer
        Public Property CaptionVisible As Boolean
        Public Property CharacterCasing As CharacterCasing
        Public Property ColumnCaptionHeight As Integer
        Public Property ColumnFooterHeight As Integer
        Public Property ColumnHeaders As Boolean
        Public Property ContentHeight As Integer
        Public Property DeadAreaBackColor As Color
        Public Property EditorBackColor As Color
        Public Property EditorFont As Font
        Public Property EditorForeColor As Color
        Public Property EditorHeight As Integer
        Public Property ExtendRightColumn As Boolean
        ''' <summary>
        ''' LimitToList, AutoCompletion and the other designer properties are only stored in this
        ''' stub, so any typed text is accepted, whereas C1Combo with LimitToList set rejects text
        ''' that is not in its list.
        ''' </summary>
        Public Property LimitToList As Boolean
        Public Property MatchEntryTimeout As Long
        Public Property MouseCursor As Cursor
        Public Property RowSubDividerColor As Color
        Public Property RowTracking As Boolean
        Public Property SuperBack As Boolean
        Public Shadows Property MaxDropDownItems As Short
            Get
                Return CShort(MyBase.MaxDropDownItems)
            End Get
            Set(value As Short)
                MyBase.MaxDropDownItems = value
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace C1.Win.C1Ribbon

    ''' <summary>A button of a status bar, shown as a ToolStripButton.</summary>
    Public Class RibbonButton
        Friend ReadOnly item As New ToolStripButton With {.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText}
        Public Event Click As EventHandler
        Public Sub New()
            AddHandler item.Click, Sub(s, e) RaiseEvent Click(Me, e)
        End Sub
        Public Property Text As String
            Get
                Return item.Text
            End Get
            Set(value As String)
                item.Text = value
            End Set
        End Property
        Public Property SmallImage As Image
            Get
                Return item.Image
            End Get
            Set(value As Image)
                item.Image = value
            End Set
        End Property
    End Class

    Public Class RibbonItemCollection
        Private ReadOnly bar As C1StatusBar
        Friend Sub New(bar As C1StatusBar)
            Me.bar = bar
        End Sub
        Public Function Add(text As String) As RibbonButton
            Dim b As New RibbonButton With {.Text = text}
            DirectCast(bar, StatusStrip).Items.Add(b.item)
            Return b
        End Function
    End Class

    Public Class C1StatusBar
        Inherits StatusStrip
        Implements ISupportInitialize
        Public Shadows ReadOnly Property Items As RibbonItemCollection
        Public Sub New()
            _Items = New RibbonItemCollection(Me)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace C1.Win.C1Sizer

    Public Enum AutoSizeEnum
        None
        Grid
        AutoAdjust
    End Enum

    ''' <summary>A panel holding its child controls; the grid definition is kept as given.</summary>
    Public Class C1Sizer
        Inherits Panel
        Implements ISupportInitialize
        ''' <summary>
        ''' AutoSizeMode and GridDefinition are only stored in this stub, so the children keep their
        ''' own bounds, while C1Sizer lays them out on its grid.
        ''' </summary>
        Public Shadows Property AutoSizeMode As AutoSizeEnum
        Public Property GridDefinition As String
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace C1.Data

    ''' <summary>The rows of a table, in order.</summary>
    Public Class C1DataView
        Private ReadOnly view As DataView
        Public Sub New(table As DataTable)
            view = New DataView(table)
        End Sub
        Default Public ReadOnly Property Item(i As Integer) As DataRowView
            Get
                Return view(i)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return view.Count
            End Get
        End Property
    End Class

End Namespace

Namespace C1.C1Preview

    Public Enum ImageAlignVertEnum
        Top
        Center
        Bottom
    End Enum
    Public Enum ImageAlignHorzEnum
        Left
        Center
        Right
    End Enum
    Public Class ImageAlign
        Public Property AlignVert As ImageAlignVertEnum
        Public Property AlignHorz As ImageAlignHorzEnum
    End Class
    Public Class CellStyle
        Public Property BackgroundImage As Image
        Public ReadOnly Property BackgroundImageAlign As New ImageAlign
    End Class
    Public Class TableCell
        Public Property Text As String = ""
        Public Property SpanRows As Integer = 1
        Public ReadOnly Property Style As New CellStyle
    End Class
    Public Class TableRows
        Public Property Count As Integer
    End Class

    ''' <summary>A table of cells for a printed header.</summary>
    Public Class RenderTable
        Private ReadOnly cellMap As New Dictionary(Of Point, TableCell)
        Public ReadOnly Property Rows As New TableRows
        Public ReadOnly Property Cells(r As Integer, c As Integer) As TableCell
            Get
                Dim key As New Point(c, r)
                If Not cellMap.ContainsKey(key) Then cellMap(key) = New TableCell
                Rows.Count = Math.Max(Rows.Count, r + 1)
                Return cellMap(key)
            End Get
        End Property
        ''' <summary>The cells' texts, a line per row.</summary>
        Public Function RowTexts() As IEnumerable(Of String)
            Return Enumerable.Range(0, Rows.Count).Select(Function(r) String.Join("  ", cellMap.Where(Function(kv) kv.Key.Y = r).OrderBy(Function(kv) kv.Key.X).Select(Function(kv) kv.Value.Text)))
        End Function
    End Class

End Namespace
