<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSalaires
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cbMag = New System.Windows.Forms.ComboBox()
        Me.MagBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblMag = New System.Windows.Forms.Label()
        Me.VendeurBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.VendeurGridView = New System.Windows.Forms.DataGridView()
        Me.id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.prenom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.nom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.salaireJ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.salaire = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOk = New System.Windows.Forms.Button()
        Me.Label = New System.Windows.Forms.Label()
        Me.btSiege = New System.Windows.Forms.Button()
        CType(Me.MagBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VendeurBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VendeurGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbMag
        '
        Me.cbMag.DataSource = Me.MagBindingSource
        Me.cbMag.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMag.FormattingEnabled = True
        Me.cbMag.Location = New System.Drawing.Point(65, 12)
        Me.cbMag.Name = "cbMag"
        Me.cbMag.Size = New System.Drawing.Size(197, 21)
        Me.cbMag.TabIndex = 1
        '
        'lblMag
        '
        Me.lblMag.AutoSize = True
        Me.lblMag.Location = New System.Drawing.Point(12, 15)
        Me.lblMag.Name = "lblMag"
        Me.lblMag.Size = New System.Drawing.Size(47, 13)
        Me.lblMag.TabIndex = 0
        Me.lblMag.Text = "Magasin"
        '
        'VendeurGridView
        '
        Me.VendeurGridView.AllowUserToAddRows = False
        Me.VendeurGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.VendeurGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.VendeurGridView.AutoGenerateColumns = False
        Me.VendeurGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.VendeurGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.VendeurGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.id, Me.prenom, Me.nom, Me.salaireJ, Me.salaire})
        Me.VendeurGridView.DataSource = Me.VendeurBindingSource
        Me.VendeurGridView.Location = New System.Drawing.Point(15, 79)
        Me.VendeurGridView.Name = "VendeurGridView"
        Me.VendeurGridView.Size = New System.Drawing.Size(353, 391)
        Me.VendeurGridView.TabIndex = 3
        '
        'id
        '
        Me.id.DataPropertyName = "id"
        Me.id.HeaderText = "id"
        Me.id.Name = "id"
        Me.id.Visible = False
        Me.id.Width = 40
        '
        'prenom
        '
        Me.prenom.DataPropertyName = "prenom"
        Me.prenom.HeaderText = "Prénom"
        Me.prenom.Name = "prenom"
        Me.prenom.ReadOnly = True
        Me.prenom.Width = 68
        '
        'nom
        '
        Me.nom.DataPropertyName = "nom"
        Me.nom.HeaderText = "Nom"
        Me.nom.Name = "nom"
        Me.nom.ReadOnly = True
        Me.nom.Width = 54
        '
        'salaireJ
        '
        Me.salaireJ.DataPropertyName = "salaireJ"
        DataGridViewCellStyle2.Format = "C2"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.salaireJ.DefaultCellStyle = DataGridViewCellStyle2
        Me.salaireJ.HeaderText = "Salaire actuel"
        Me.salaireJ.Name = "salaireJ"
        Me.salaireJ.ReadOnly = True
        Me.salaireJ.Width = 96
        '
        'salaire
        '
        DataGridViewCellStyle3.Format = "C2"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.salaire.DefaultCellStyle = DataGridViewCellStyle3
        Me.salaire.HeaderText = "Salaire"
        Me.salaire.Name = "salaire"
        Me.salaire.Width = 64
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(214, 477)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(74, 22)
        Me.btCancel.TabIndex = 5
        Me.btCancel.Text = "Annuler"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btOk
        '
        Me.btOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOk.Location = New System.Drawing.Point(294, 477)
        Me.btOk.Name = "btOk"
        Me.btOk.Size = New System.Drawing.Size(74, 22)
        Me.btOk.TabIndex = 6
        Me.btOk.Text = "Valider"
        Me.btOk.UseVisualStyleBackColor = True
        '
        'Label
        '
        Me.Label.AutoSize = True
        Me.Label.Location = New System.Drawing.Point(12, 53)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(264, 13)
        Me.Label.TabIndex = 2
        Me.Label.Text = "Entrez les salaires journaliers dans la colonne ""Salaire"""
        '
        'btSiege
        '
        Me.btSiege.Location = New System.Drawing.Point(12, 477)
        Me.btSiege.Name = "btSiege"
        Me.btSiege.Size = New System.Drawing.Size(124, 22)
        Me.btSiege.TabIndex = 4
        Me.btSiege.Text = "Informations Siège ..."
        Me.btSiege.UseVisualStyleBackColor = True
        '
        'frmSalaires
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 511)
        Me.Controls.Add(Me.btSiege)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOk)
        Me.Controls.Add(Me.VendeurGridView)
        Me.Controls.Add(Me.lblMag)
        Me.Controls.Add(Me.cbMag)
        Me.Name = "frmSalaires"
        Me.Text = "Salaires"
        CType(Me.MagBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VendeurBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VendeurGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbMag As System.Windows.Forms.ComboBox
    Friend WithEvents lblMag As System.Windows.Forms.Label
    Friend WithEvents MagBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents VendeurBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents VendeurGridView As System.Windows.Forms.DataGridView
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOk As System.Windows.Forms.Button
    Friend WithEvents id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents prenom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents nom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents salaireJ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents salaire As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents btSiege As System.Windows.Forms.Button
End Class
