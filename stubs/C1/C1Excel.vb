' Stand-in for ComponentOne's C1.C1Excel: .xls workbooks, handed on to NPOI. Row and column numbers are
' zero-based.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace C1.C1Excel

    Public Class C1XLBook
        Friend wb As HSSFWorkbook = New HSSFWorkbook()
        Public ReadOnly Property Sheets As XLSheetCollection

        Public Sub New()
            _Sheets = New XLSheetCollection(Me)
        End Sub
        ''' <summary>
        ''' Only .xls is read here, through HSSFWorkbook, while C1XLBook.Load also reads .xlsx
        ''' files.
        ''' </summary>
        Public Sub Load(fileName As String)
            Using fs As New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                wb = New HSSFWorkbook(fs)
            End Using
        End Sub
        Public Sub Save(fileName As String)
            Using fs As New IO.FileStream(fileName, IO.FileMode.Create)
                wb.Write(fs)
            End Using
        End Sub
    End Class

    Public Class XLSheetCollection
        Private ReadOnly book As C1XLBook
        Friend Sub New(book As C1XLBook)
            Me.book = book
        End Sub
        Default Public ReadOnly Property Item(i As Integer) As XLSheet
            Get
                Return New XLSheet(book, book.wb.GetSheetAt(i))
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return book.wb.NumberOfSheets
            End Get
        End Property
        ''' <summary>Appends a sheet; a clone of this book's sheet is already there, last.</summary>
        Public Sub Add(sheet As XLSheet)
            If book.wb.GetSheetIndex(sheet.sheet) < 0 Then Throw New ArgumentException("La feuille n'appartient pas à ce classeur.")
        End Sub
    End Class

    Public Class XLSheet
        Private ReadOnly book As C1XLBook
        Friend ReadOnly sheet As ISheet
        Friend Sub New(book As C1XLBook, sheet As ISheet)
            Me.book = book
            Me.sheet = sheet
        End Sub
        Public Property Name As String
            Get
                Return sheet.SheetName
            End Get
            Set(value As String)
                book.wb.SetSheetName(book.wb.GetSheetIndex(sheet), value)
            End Set
        End Property
        ''' <summary>A copy of the sheet, placed last in the book.</summary>
        Public Function Clone() As XLSheet
            Return New XLSheet(book, book.wb.CloneSheet(book.wb.GetSheetIndex(sheet)))
        End Function
        Default Public ReadOnly Property Item(row As Integer, col As Integer) As XLCell
            Get
                Dim r = If(sheet.GetRow(row), sheet.CreateRow(row))
                Return New XLCell(book, If(r.GetCell(col), r.CreateCell(col)))
            End Get
        End Property
    End Class

    Public Class XLCell
        Private ReadOnly book As C1XLBook
        Private ReadOnly cell As ICell
        Friend Sub New(book As C1XLBook, cell As ICell)
            Me.book = book
            Me.cell = cell
        End Sub
        ''' <summary>Numbers stay numbers, text stays text.</summary>
        Public Property Value As Object
            Get
                Select Case If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
                    Case CellType.Numeric : Return cell.NumericCellValue
                    Case CellType.String : Return cell.StringCellValue
                    Case CellType.Boolean : Return cell.BooleanCellValue
                    Case Else : Return Nothing
                End Select
            End Get
            Set(value As Object)
                If value Is Nothing OrElse value Is DBNull.Value Then
                    cell.SetCellType(CellType.Blank)
                ElseIf TypeOf value Is Date Then
                    cell.SetCellValue(CDate(value))
                ElseIf TypeOf value Is Boolean Then
                    cell.SetCellValue(CBool(value))
                ElseIf TypeOf value Is String Then
                    cell.SetCellValue(CStr(value))
                Else
                    cell.SetCellValue(Convert.ToDouble(value))
                End If
            End Set
        End Property
        Public Property Style As XLStyle
            Get
                Return New XLStyle(book, cell.CellStyle)
            End Get
            Set(value As XLStyle)
                cell.CellStyle = value.style
            End Set
        End Property
    End Class

    Public Class XLStyle
        Private ReadOnly book As C1XLBook
        Friend ReadOnly style As ICellStyle
        Friend Sub New(book As C1XLBook, style As ICellStyle)
            Me.book = book
            Me.style = style
        End Sub
        Public Function Clone() As XLStyle
            Dim s = book.wb.CreateCellStyle()
            s.CloneStyleFrom(style)
            Return New XLStyle(book, s)
        End Function
        ''' <summary>
        ''' Unlike C1Excel's XLStyle, whose BackColor can also be read, this stub only sets it and
        ''' replaces the colour with the nearest one in the .xls palette.
        ''' </summary>
        Public WriteOnly Property BackColor As Color
            Set(value As Color)
                Dim c = book.wb.GetCustomPalette().FindSimilarColor(value.R, value.G, value.B)
                style.FillForegroundColor = c.Indexed
                style.FillPattern = FillPattern.SolidForeground
            End Set
        End Property
    End Class

End Namespace
