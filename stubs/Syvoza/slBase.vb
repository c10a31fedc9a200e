' Stand-in for the host's Syvoza.slBase: the dialogs' base form, the dialog options and the menu types.
Imports System.Xml.Linq

Namespace slBase

    Public Enum UserAccess
        Read
        Write
        Admin
    End Enum

    ''' <summary>The base form of the dialogs.</summary>
    Public Class frmBaseDlg
        Inherits Form
        ''' <summary>Kept for the forms that set it; the stand-in has no user accounts.</summary>
        Public Property RequiredAccess As UserAccess
        Public Sub New()
            StartPosition = FormStartPosition.CenterScreen
        End Sub
        Public Sub SetIcon(image As Image)
            If image IsNot Nothing Then Icon = Icon.FromHandle(New Bitmap(image).GetHicon())
        End Sub
        Protected Overridable Sub LoadDialogOptions()
        End Sub
        Protected Overridable Sub SaveDialogOptions()
        End Sub
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            LoadDialogOptions()
        End Sub
        ' Mono closes a dialog as soon as a button gives it its result, before the button's Click handlers
        ' run. The close waits for them, so that a handler that puts the result back to None keeps the
        ' dialog open, as on Windows.
        Private refused, closeNow As Boolean
        Public Shadows Property DialogResult As DialogResult
            Get
                Return MyBase.DialogResult
            End Get
            Set(value As DialogResult)
                refused = value = DialogResult.None
                MyBase.DialogResult = value
            End Set
        End Property
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If Modal AndAlso Not closeNow AndAlso MyBase.DialogResult <> DialogResult.None Then
                pendingResult = MyBase.DialogResult
                refused = False
                e.Cancel = True
                AddHandler Application.Idle, AddressOf CloseWhenHandled
                Return
            End If
            MyBase.OnFormClosing(e)
        End Sub
        Private pendingResult As DialogResult
        ''' <summary>Closes once the handlers, and any message box they show, are done.</summary>
        Private Sub CloseWhenHandled(sender As Object, e As EventArgs)
            Dim forms = Application.OpenForms.Cast(Of Form).ToList()
            If forms.Skip(forms.IndexOf(Me) + 1).Any(Function(f) f.Modal AndAlso f.Visible) Then Return
            RemoveHandler Application.Idle, AddressOf CloseWhenHandled
            If refused OrElse IsDisposed Then Return
            closeNow = True
            MyBase.DialogResult = pendingResult
            closeNow = False
        End Sub
        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            If DialogResult = DialogResult.OK Then SaveDialogOptions()
            MyBase.OnFormClosed(e)
        End Sub
    End Class

    ''' <summary>Keeps controls' values per form and control in a settings file of the user.</summary>
    Public Class cDialogOptMgr
        Public Property FileName As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Syvoza", "DialogOptions.xml")
        Private Function Load() As XElement
            If IO.File.Exists(FileName) Then Return XElement.Load(FileName)
            Return New XElement("options")
        End Function
        Private Shared Function Key(form As Form, control As Control) As String
            Return form.Name & "." & control.Name
        End Function
        Public Sub SetOption(form As Form, control As Control)
            Dim x = Load()
            x.Elements("option").Where(Function(o) CStr(o.@key) = Key(form, control)).Remove()
            Dim chk = TryCast(control, CheckBox)
            x.Add(New XElement("option", New XAttribute("key", Key(form, control)), If(chk IsNot Nothing, CStr(chk.Checked), control.Text)))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FileName))
            x.Save(FileName)
        End Sub
        Public Sub GetOption(form As Form, control As Control, defaultValue As Object)
            Dim o = Load().Elements("option").FirstOrDefault(Function(e) CStr(e.@key) = Key(form, control))
            Dim value As String = If(o Is Nothing, CStr(defaultValue), o.Value)
            Dim chk = TryCast(control, CheckBox)
            If chk IsNot Nothing Then chk.Checked = CBool(value) Else control.Text = value
        End Sub
    End Class

    Public Module defs
        Public gDialogOptMgr As New cDialogOptMgr
    End Module

    Namespace extDefs
        ''' <summary>A menu entry of a module; (tab, group) alone is a separator.</summary>
        Public Class cMenuDest
            Public tab, group, caption, command, tooltip As String
            Public image, tabImage As Image
            Public Sub New(tab As String, group As String)
                Me.tab = tab
                Me.group = group
            End Sub
            Public Sub New(tab As String, group As String, caption As String, command As String, image As Image, tooltip As String)
                Me.New(tab, group)
                Me.caption = caption
                Me.command = command
                Me.image = image
                Me.tooltip = tooltip
            End Sub
        End Class

        Public Class cExtModuleAssociatedFile
            Public sourceFile As String
            Public destFile As String
        End Class
    End Namespace

End Namespace
