' Stand-in for the store-management host program: loads the selraFen module, installs its associated
' files, shows its menu (a tab per tab, a group per group, a button per entry) and runs a clicked entry's
' command, the Public Shared method of frmDetail of that name. "UpdateExtModule" is the host's own.
Imports System.Reflection
Imports Syvoza.slBase.extDefs

Public Class Program
    Private ReadOnly moduleType As Type

    Public Sub New(modulePath As String)
        moduleType = Assembly.LoadFrom(modulePath).GetType("selraFen.frmDetail", True)
    End Sub

    <STAThread> Public Shared Sub Main()
        Application.EnableVisualStyles()
        Dim host As New Program(IO.Path.Combine(Application.StartupPath, "selraFen.dll"))
        host.StartModule()
        Application.Run(host.MainForm())
    End Sub

    Public Sub StartModule()
        moduleType.GetMethod("InitModule").Invoke(Nothing, Nothing)
        UpdateExtModule()
    End Sub

    ''' <summary>Copies the module's associated files beside the program.</summary>
    Public Sub UpdateExtModule()
        Dim files As New List(Of cExtModuleAssociatedFile)
        moduleType.GetMethod("AddModuleAssociatedFiles").Invoke(Nothing, New Object() {files})
        For Each f In files
            IO.File.Copy(IO.Path.Combine(Application.StartupPath, "module", f.sourceFile), IO.Path.Combine(Application.StartupPath, f.destFile), True)
        Next
    End Sub

    Public Function MenuItems() As List(Of cMenuDest)
        Dim buttons As New List(Of cMenuDest)
        moduleType.GetMethod("AddMenuItems").Invoke(Nothing, New Object() {buttons})
        Return buttons
    End Function

    Public Sub RunCommand(command As String)
        Try
            If command = "UpdateExtModule" Then
                UpdateExtModule()
                MessageBox.Show("Le module est à jour.", "Mise à jour du module")
            Else
                moduleType.GetMethod(command, BindingFlags.Public Or BindingFlags.Static).Invoke(Nothing, Nothing)
            End If
        Catch ex As TargetInvocationException
            MessageBox.Show(ex.InnerException.ToString(), command)
        End Try
    End Sub

    Public Function MainForm() As Form
        Dim f As New Form With {.Text = "Gestion des magasins", .ClientSize = New Size(900, 260)}
        Dim tabs As New TabControl With {.Dock = DockStyle.Fill, .ImageList = New ImageList With {.ImageSize = New Size(16, 16)}}
        Dim tips As New ToolTip
        For Each m In MenuItems()
            Dim page = tabs.TabPages.Cast(Of TabPage).FirstOrDefault(Function(p) p.Text = m.tab)
            If page Is Nothing Then
                page = New TabPage(m.tab)
                tabs.TabPages.Add(page)
                page.Controls.Add(New FlowLayoutPanel With {.Dock = DockStyle.Fill})
            End If
            If m.tabImage IsNot Nothing Then
                tabs.ImageList.Images.Add(m.tabImage)
                page.ImageIndex = tabs.ImageList.Images.Count - 1
            End If
            Dim groups = page.Controls(0)
            Dim grp = groups.Controls.Cast(Of Control).FirstOrDefault(Function(g) g.Text = m.group)
            If grp Is Nothing Then
                grp = New GroupBox With {.Text = m.group, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
                grp.Controls.Add(New FlowLayoutPanel With {.AutoSize = True, .Location = New Point(3, 16), .WrapContents = False})
                groups.Controls.Add(grp)
            End If
            If m.command Is Nothing Then
                grp.Controls(0).Controls.Add(New Label With {.BorderStyle = BorderStyle.Fixed3D, .Width = 2, .Height = 60})
            Else
                Dim command = m.command
                Dim b As New Button With {.Name = command, .Text = m.caption, .Image = m.image, .TextImageRelation = TextImageRelation.ImageAboveText,
                                          .Size = New Size(110, 60)}
                tips.SetToolTip(b, m.tooltip)
                AddHandler b.Click, Sub() RunCommand(command)
                grp.Controls(0).Controls.Add(b)
            End If
        Next
        f.Controls.Add(tabs)
        Return f
    End Function
End Class
