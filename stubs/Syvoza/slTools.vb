' Stand-in for the host's Syvoza.slTools: the common dialogs and helpers that selraFen calls.
Namespace slTools

    Public Module cTools
        Public Function FirstDayOfMonth(d As Date) As Date
            Return New Date(d.Year, d.Month, 1)
        End Function
        Public Function LastDayOfMonth(d As Date) As Date
            Return FirstDayOfMonth(d).AddMonths(1).AddDays(-1)
        End Function
        Public Function GetInput(prompt As String, maxLength As Integer, defaultText As String) As String
            Return AskText(prompt, maxLength, defaultText, False)
        End Function
        Public Function GetInput(prompt As String, maxLength As Integer, password As Boolean) As String
            Return AskText(prompt, maxLength, "", password)
        End Function

        ''' <summary>An input dialog; Nothing on Cancel.</summary>
        Private Function AskText(prompt As String, maxLength As Integer, text As String, password As Boolean) As String
            Using f As New Form With {.Text = prompt, .FormBorderStyle = FormBorderStyle.FixedDialog, .ClientSize = New Size(300, 90),
                                      .StartPosition = FormStartPosition.CenterScreen, .MinimizeBox = False, .MaximizeBox = False}
                Dim lbl As New Label With {.Text = prompt, .Location = New Point(10, 8), .AutoSize = True}
                Dim tb As New TextBox With {.Name = "tbInput", .Text = text, .MaxLength = maxLength, .UseSystemPasswordChar = password,
                                            .Location = New Point(10, 28), .Width = 280}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(134, 58)}
                Dim cancel As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel, .Location = New Point(215, 58)}
                f.Controls.AddRange(New Control() {lbl, tb, ok, cancel})
                f.AcceptButton = ok
                f.CancelButton = cancel
                If f.ShowDialog() <> DialogResult.OK Then Return Nothing
                Return tb.Text
            End Using
        End Function
    End Module

    Public Enum SyvozaMessageBoxButtons
        OK
        YesNo
    End Enum

    Public Class SyvozaMessage
        Public Shared Function Show(text As String, caption As String) As DialogResult
            Return MessageBox.Show(text, caption)
        End Function
        Public Shared Function Show(text As String, caption As String, buttons As SyvozaMessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, If(buttons = SyvozaMessageBoxButtons.YesNo, MessageBoxButtons.YesNo, MessageBoxButtons.OK), icon)
        End Function
        Public Shared Function Show(title As String, text As String, caption As String, buttons As SyvozaMessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return Show(title & vbCrLf & vbCrLf & text, caption, buttons, icon)
        End Function
    End Class

    Public Class cStringSeparator
        Private ReadOnly separator As String
        Private ReadOnly elements As New List(Of String)
        Public Sub New(separator As String)
            Me.separator = separator
        End Sub
        Public Sub AddElement(value As Object)
            elements.Add(CStr(value))
        End Sub
        Public Function Build() As String
            Return String.Join(separator, elements)
        End Function
    End Class

    ''' <summary>A small progress window.</summary>
    Public Class frmStatus
        Inherits Form
        Private ReadOnly lbl As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
        Public Sub New()
            Text = "Veuillez patienter"
            ClientSize = New Size(320, 60)
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(lbl)
        End Sub
        Public Overloads Sub Show(message As String)
            lbl.Text = message
            If Not Visible Then MyBase.Show()
            Refresh()
        End Sub
    End Class

    ''' <summary>A dialog with a start and an end date.</summary>
    Public Class frmEnterDates
        Inherits Form
        Private ReadOnly dtStart As New DateTimePicker With {.Name = "dtStart", .Format = DateTimePickerFormat.Short, .Location = New Point(70, 10)}
        Private ReadOnly dtEnd As New DateTimePicker With {.Name = "dtEnd", .Format = DateTimePickerFormat.Short, .Location = New Point(70, 40)}
        Public Sub New()
            Text = "Période"
            ClientSize = New Size(280, 110)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(110, 75)}
            Dim cancel As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel, .Location = New Point(195, 75)}
            Controls.AddRange(New Control() {New Label With {.Text = "Du", .Location = New Point(10, 14), .AutoSize = True}, dtStart,
                                             New Label With {.Text = "Au", .Location = New Point(10, 44), .AutoSize = True}, dtEnd, ok, cancel})
            AcceptButton = ok
            CancelButton = cancel
        End Sub
        Public Property StartDate As Date
            Get
                Return dtStart.Value.Date
            End Get
            Set(value As Date)
                dtStart.Value = value
            End Set
        End Property
        Public Property EndDate As Date
            Get
                Return dtEnd.Value.Date
            End Get
            Set(value As Date)
                dtEnd.Value = value
            End Set
        End Property
    End Class

    ''' <summary>A text box and a browse button choosing a file.</summary>
    Public Class ucFileSelector
        Inherits UserControl
        Public Enum TypeRecherche
            F_OFD
        End Enum
        Public Enum FilterType
            ALL_FILES
        End Enum
        Public Enum RepertoirInitial
            Current
        End Enum
        Private ReadOnly tb As New TextBox With {.Name = "tbFile", .Dock = DockStyle.Fill}
        Private ReadOnly bt As New Button With {.Text = "...", .Dock = DockStyle.Right, .Width = 30}
        Public Property FileSelectionType As TypeRecherche
        Public Property Filter As FilterType
        Public Property CustomFilter As String
        Public Property InitialDir As RepertoirInitial
        Public Property IsOptional As Boolean
        Public Property ShortDesc As String
        Public Property LongDesc As String

        Public Sub New()
            Controls.Add(tb)
            Controls.Add(bt)
            AddHandler bt.Click, Sub()
                                     Using ofd As New OpenFileDialog With {.Title = LongDesc, .Filter = If(CustomFilter, "Tous les fichiers (*.*)|*.*"),
                                                                          .InitialDirectory = IO.Directory.GetCurrentDirectory()}
                                         If ofd.ShowDialog() = DialogResult.OK Then tb.Text = ofd.FileName
                                     End Using
                                 End Sub
        End Sub
        Public Property FileName As String
            Get
                Return tb.Text
            End Get
            Set(value As String)
                tb.Text = value
            End Set
        End Property
        ''' <summary>False, with a message naming the file, when a required file is missing.</summary>
        Public Function Check() As Boolean
            If IsOptional OrElse (FileName <> "" AndAlso IO.File.Exists(FileName)) Then Return True
            MessageBox.Show("Veuillez choisir un fichier valide : " & LongDesc, ShortDesc)
            Return False
        End Function
    End Class

    Public Class ListItem
        Public Property ID As Integer
        Public Property Value As String
    End Class

    Public Class SqlUtils
        ''' <summary>The first two columns of the query's rows.</summary>
        Public Shared Function GetListOfListItemFromDB(sql As String) As List(Of ListItem)
            Dim l As New List(Of ListItem)
            Using cx As New slConnect.cPgConnection(slConnect.gDBConfigMgr.cxString), cmd = cx.CreateCommand()
                cx.Open()
                cmd.CommandText = sql
                Using rd = cmd.ExecuteReader()
                    While rd.Read()
                        l.Add(New ListItem With {.ID = Convert.ToInt32(rd(0)), .Value = Convert.ToString(rd(1))})
                    End While
                End Using
            End Using
            Return l
        End Function
    End Class

End Namespace
