<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatSalaire
    Inherits Syvoza.slBaseGrid.frmBaseRech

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatSalaire))
        Me.ucDates = New Syvoza.slCommun.ucDateRange()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        Me.elemSel.Location = New System.Drawing.Point(13, 12)
        Me.elemSel.Size = New System.Drawing.Size(398, 20)
        '
        'lblNoResult
        '
        Me.lblNoResult.Location = New System.Drawing.Point(539, 53)
        Me.lblNoResult.Size = New System.Drawing.Size(93, 14)
        Me.lblNoResult.TabIndex = 3
        '
        'btSearch
        '
        Me.btSearch.Location = New System.Drawing.Point(542, 25)
        Me.btSearch.Size = New System.Drawing.Size(90, 25)
        Me.btSearch.TabIndex = 2
        '
        'gbResult
        '
        Me.gbResult.Location = New System.Drawing.Point(11, 77)
        Me.gbResult.Size = New System.Drawing.Size(621, 295)
        Me.gbResult.TabIndex = 4
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Size = New System.Drawing.Size(617, 278)
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.ucDates)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDates, 0)
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(557, 377)
        Me.btClose.Size = New System.Drawing.Size(75, 23)
        Me.btClose.TabIndex = 6
        '
        'btPrint
        '
        Me.btPrint.Location = New System.Drawing.Point(467, 377)
        Me.btPrint.Size = New System.Drawing.Size(84, 23)
        Me.btPrint.TabIndex = 5
        '
        'ucDates
        '
        Me.ucDates.Location = New System.Drawing.Point(417, 12)
        Me.ucDates.Name = "ucDates"
        Me.ucDates.Size = New System.Drawing.Size(116, 60)
        Me.ucDates.TabIndex = 1
        Me.ucDates.TitleBold = False
        Me.ucDates.TitleText = "&Période"
        '
        'frmStatSalaire
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 443)
        Me.Name = "frmStatSalaire"
        Me.Text = "Statistiques masse salariale"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ucDates As Syvoza.slCommun.ucDateRange
End Class
