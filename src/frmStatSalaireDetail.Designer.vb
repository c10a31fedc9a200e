<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatSalaireDetail
    Inherits Syvoza.slBaseGrid.frmBaseGrid

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatSalaireDetail))
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbResult
        '
        Me.gbResult.Location = New System.Drawing.Point(11, 11)
        Me.gbResult.Size = New System.Drawing.Size(418, 281)
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Size = New System.Drawing.Size(414, 264)
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = CType(0, C1.Win.C1FlexGrid.TreeStyleFlags)
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        Me.szDialog.Size = New System.Drawing.Size(437, 327)
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(352, 297)
        Me.btClose.Size = New System.Drawing.Size(77, 22)
        '
        'btPrint
        '
        Me.btPrint.Location = New System.Drawing.Point(248, 297)
        Me.btPrint.Size = New System.Drawing.Size(98, 22)
        Me.btPrint.Visible = False
        '
        'frmStatSalaireDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSearch = True
        Me.ClientSize = New System.Drawing.Size(437, 350)
        Me.Name = "frmStatSalaireDetail"
        Me.Text = "frmStatSalaireDetail"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    
End Class
