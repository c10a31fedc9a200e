<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportBL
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
    'requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucBonSelector = New Syvoza.slTools.ucFileSelector()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpDate = New C1.Win.C1Input.C1DateEdit()
        Me.lblRemise = New System.Windows.Forms.Label()
        Me.tbRemise = New C1.Win.C1Input.C1TextBox()
        Me.chkPointe = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbObs = New System.Windows.Forms.TextBox()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        CType(Me.dtpDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbRemise, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ucBonSelector
        '
        Me.ucBonSelector.CustomFilter = Nothing
        Me.ucBonSelector.FileName = ""
        Me.ucBonSelector.FileSelectionType = Syvoza.slTools.ucFileSelector.TypeRecherche.F_OFD
        Me.ucBonSelector.Filter = Syvoza.slTools.ucFileSelector.FilterType.ALL_FILES
        Me.ucBonSelector.InitialDir = Syvoza.slTools.ucFileSelector.RepertoirInitial.Current
        Me.ucBonSelector.IsOptional = False
        Me.ucBonSelector.Location = New System.Drawing.Point(11, 11)
        Me.ucBonSelector.LongDesc = "Fichier contenant les bons"
        Me.ucBonSelector.Margin = New System.Windows.Forms.Padding(2)
        Me.ucBonSelector.MinimumSize = New System.Drawing.Size(350, 22)
        Me.ucBonSelector.Name = "ucBonSelector"
        Me.ucBonSelector.ShortDesc = "Fichier de bons"
        Me.ucBonSelector.Size = New System.Drawing.Size(432, 22)
        Me.ucBonSelector.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Date de livraison"
        '
        'dtpDate
        '
        Me.dtpDate.Calendar.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dtpDate.Calendar.ShowClearButton = False
        Me.dtpDate.Calendar.ShowToday = True
        Me.dtpDate.FormatType = CType(18, C1.Win.C1Input.FormatTypeEnum)
        Me.dtpDate.Location = New System.Drawing.Point(154, 42)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(96, 20)
        Me.dtpDate.TabIndex = 5
        Me.dtpDate.Tag = Nothing
        Me.dtpDate.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.DropDown
        '
        'lblRemise
        '
        Me.lblRemise.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRemise.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRemise.Location = New System.Drawing.Point(13, 75)
        Me.lblRemise.Name = "lblRemise"
        Me.lblRemise.Size = New System.Drawing.Size(52, 16)
        Me.lblRemise.TabIndex = 6
        Me.lblRemise.Text = "Remise"
        '
        'tbRemise
        '
        Me.tbRemise.DataType = GetType(Double)
        Me.tbRemise.FormatType = CType(7, C1.Win.C1Input.FormatTypeEnum)
        Me.tbRemise.Location = New System.Drawing.Point(154, 71)
        Me.tbRemise.MaxLength = 5
        Me.tbRemise.Name = "tbRemise"
        Me.tbRemise.Size = New System.Drawing.Size(96, 20)
        Me.tbRemise.TabIndex = 7
        Me.tbRemise.Tag = Nothing
        '
        'chkPointe
        '
        Me.chkPointe.AutoSize = True
        Me.chkPointe.Location = New System.Drawing.Point(329, 73)
        Me.chkPointe.Name = "chkPointe"
        Me.chkPointe.Size = New System.Drawing.Size(56, 17)
        Me.chkPointe.TabIndex = 8
        Me.chkPointe.Text = "Pointe"
        Me.chkPointe.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Observations"
        '
        'tbObs
        '
        Me.tbObs.Location = New System.Drawing.Point(154, 102)
        Me.tbObs.Multiline = True
        Me.tbObs.Name = "tbObs"
        Me.tbObs.Size = New System.Drawing.Size(289, 78)
        Me.tbObs.TabIndex = 10
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.Location = New System.Drawing.Point(367, 187)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 23)
        Me.btOK.TabIndex = 11
        Me.btOK.Text = "Valider"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(286, 186)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 12
        Me.btCancel.Text = "Annuler"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'frmImportBL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(449, 216)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.tbObs)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkPointe)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.lblRemise)
        Me.Controls.Add(Me.tbRemise)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ucBonSelector)
        Me.Name = "frmImportBL"
        Me.Text = "Données des bons de livraison"
        CType(Me.dtpDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbRemise, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ucBonSelector As Syvoza.slTools.ucFileSelector
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents dtpDate As C1.Win.C1Input.C1DateEdit
    Protected Friend WithEvents lblRemise As System.Windows.Forms.Label
    Protected Friend WithEvents tbRemise As C1.Win.C1Input.C1TextBox
    Friend WithEvents chkPointe As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbObs As System.Windows.Forms.TextBox
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
End Class
