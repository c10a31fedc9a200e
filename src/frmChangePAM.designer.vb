<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangePAM
    Inherits Syvoza.slBase.frmBaseDlg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChangePAM))
        Me.lblPA = New System.Windows.Forms.Label
        Me.Label = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbNewPAM = New C1.Win.C1Input.C1NumericEdit
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.fgPAM = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblMod = New System.Windows.Forms.Label
        Me.lblCoul = New System.Windows.Forms.Label
        CType(Me.tbNewPAM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgPAM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPA
        '
        Me.lblPA.AutoSize = True
        Me.lblPA.Location = New System.Drawing.Point(96, 51)
        Me.lblPA.Name = "lblPA"
        Me.lblPA.Size = New System.Drawing.Size(21, 13)
        Me.lblPA.TabIndex = 5
        Me.lblPA.Text = "PA"
        '
        'Label
        '
        Me.Label.AutoSize = True
        Me.Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label.Location = New System.Drawing.Point(12, 51)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(78, 13)
        Me.Label.TabIndex = 4
        Me.Label.Text = "Prix d'achat:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 284)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Nouveau P.A.M:"
        '
        'tbNewPAM
        '
        Me.tbNewPAM.FormatType = C1.Win.C1Input.FormatTypeEnum.[Standard]
        Me.tbNewPAM.Location = New System.Drawing.Point(118, 281)
        Me.tbNewPAM.Name = "tbNewPAM"
        Me.tbNewPAM.PostValidation.Inherit = CType((C1.Win.C1Input.PostValidationInheritFlags.DataType Or C1.Win.C1Input.PostValidationInheritFlags.Standard), C1.Win.C1Input.PostValidationInheritFlags)
        Me.tbNewPAM.Size = New System.Drawing.Size(105, 20)
        Me.tbNewPAM.TabIndex = 8
        Me.tbNewPAM.Tag = Nothing
        Me.tbNewPAM.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.None
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCancel.Location = New System.Drawing.Point(219, 317)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 11
        Me.btCancel.Text = "&Annuler"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btOK.Location = New System.Drawing.Point(138, 317)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 23)
        Me.btOK.TabIndex = 10
        Me.btOK.Text = "&Ok"
        '
        'fgPAM
        '
        Me.fgPAM.AllowEditing = False
        Me.fgPAM.ColumnInfo = "2,0,0,0,0,95,Columns:0{Caption:""P.A.M"";Style:""Format:""""c"""";DataType:System.Doubl" & _
            "e;TextAlign:GeneralCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Caption:""Nbr. articles"";Style:""DataType:System.Int32;TextAlign:GeneralCe" & _
            "nter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.fgPAM.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgPAM.Location = New System.Drawing.Point(12, 77)
        Me.fgPAM.Name = "fgPAM"
        Me.fgPAM.Rows.Count = 3
        Me.fgPAM.Rows.DefaultSize = 19
        Me.fgPAM.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgPAM.Size = New System.Drawing.Size(282, 193)
        Me.fgPAM.StyleInfo = resources.GetString("fgPAM.StyleInfo")
        Me.fgPAM.TabIndex = 6
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(12, 317)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 23)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Stopper la procédure"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Modèle:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Couleur:"
        '
        'lblMod
        '
        Me.lblMod.AutoSize = True
        Me.lblMod.Location = New System.Drawing.Point(96, 4)
        Me.lblMod.Name = "lblMod"
        Me.lblMod.Size = New System.Drawing.Size(32, 13)
        Me.lblMod.TabIndex = 1
        Me.lblMod.Text = "MOD"
        '
        'lblCoul
        '
        Me.lblCoul.AutoSize = True
        Me.lblCoul.Location = New System.Drawing.Point(96, 28)
        Me.lblCoul.Name = "lblCoul"
        Me.lblCoul.Size = New System.Drawing.Size(36, 13)
        Me.lblCoul.TabIndex = 3
        Me.lblCoul.Text = "COUL"
        '
        'frmChangePAM
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(306, 350)
        Me.Controls.Add(Me.lblCoul)
        Me.Controls.Add(Me.lblMod)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.tbNewPAM)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.lblPA)
        Me.Controls.Add(Me.fgPAM)
        Me.Name = "frmChangePAM"
        Me.Text = "Changement du PAM"
        CType(Me.tbNewPAM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgPAM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fgPAM As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblPA As System.Windows.Forms.Label
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbNewPAM As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblMod As System.Windows.Forms.Label
    Friend WithEvents lblCoul As System.Windows.Forms.Label
End Class
