<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSiege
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.gfCASiege = New System.Windows.Forms.DataGridView()
        Me.mois = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ca = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.nbrJours = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CABindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.gvSalaries = New System.Windows.Forms.DataGridView()
        Me.SalairesBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOk = New System.Windows.Forms.Button()
        Me.Label = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.nom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.prenom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.salaireJ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dateE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dateS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.gfCASiege, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CABindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvSalaries, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SalairesBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gfCASiege
        '
        Me.gfCASiege.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.gfCASiege.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.gfCASiege.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gfCASiege.AutoGenerateColumns = False
        Me.gfCASiege.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gfCASiege.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.mois, Me.ca, Me.nbrJours})
        Me.gfCASiege.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.gfCASiege.DataSource = Me.CABindingSource
        Me.gfCASiege.Location = New System.Drawing.Point(15, 25)
        Me.gfCASiege.Name = "gfCASiege"
        Me.gfCASiege.Size = New System.Drawing.Size(281, 309)
        Me.gfCASiege.TabIndex = 2
        '
        'mois
        '
        Me.mois.DataPropertyName = "mois"
        DataGridViewCellStyle2.Format = "y"
        Me.mois.DefaultCellStyle = DataGridViewCellStyle2
        Me.mois.HeaderText = "Mois"
        Me.mois.Name = "mois"
        Me.mois.Width = 54
        '
        'ca
        '
        Me.ca.DataPropertyName = "ca"
        DataGridViewCellStyle4.Format = "c"
        Me.ca.DefaultCellStyle = DataGridViewCellStyle4
        Me.ca.HeaderText = "C.A."
        Me.ca.Name = "ca"
        Me.ca.Width = 52
        '
        'nbrJours
        '
        Me.nbrJours.DataPropertyName = "nbrJours"
        Me.nbrJours.HeaderText = "Nbr. jours"
        Me.nbrJours.Name = "nbrJours"
        Me.nbrJours.Width = 77
        '
        'CABindingSource
        '
        '
        'gvSalaries
        '
        Me.gvSalaries.AllowUserToResizeRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.gvSalaries.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.gvSalaries.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gvSalaries.AutoGenerateColumns = False
        Me.gvSalaries.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gvSalaries.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.id, Me.nom, Me.prenom, Me.salaireJ, Me.dateE, Me.dateS})
        Me.gvSalaries.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.gvSalaries.DataSource = Me.SalairesBindingSource
        Me.gvSalaries.Location = New System.Drawing.Point(315, 25)
        Me.gvSalaries.Name = "gvSalaries"
        Me.gvSalaries.Size = New System.Drawing.Size(497, 309)
        Me.gvSalaries.TabIndex = 3
        '
        'SalairesBindingSource
        '
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(658, 340)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(74, 22)
        Me.btCancel.TabIndex = 4
        Me.btCancel.Text = "Annuler"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btOk
        '
        Me.btOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOk.Location = New System.Drawing.Point(738, 340)
        Me.btOk.Name = "btOk"
        Me.btOk.Size = New System.Drawing.Size(74, 22)
        Me.btOk.TabIndex = 5
        Me.btOk.Text = "Valider"
        Me.btOk.UseVisualStyleBackColor = True
        '
        'Label
        '
        Me.Label.AutoSize = True
        Me.Label.Location = New System.Drawing.Point(12, 9)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(112, 13)
        Me.Label.TabIndex = 0
        Me.Label.Text = "C.A. mensuel du siège"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(312, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Salariés"
        '
        'id
        '
        Me.id.DataPropertyName = "id"
        Me.id.HeaderText = "id"
        Me.id.Name = "id"
        Me.id.Visible = False
        Me.id.Width = 40
        '
        'nom
        '
        Me.nom.DataPropertyName = "nom"
        Me.nom.HeaderText = "Nom"
        Me.nom.Name = "nom"
        Me.nom.Width = 54
        '
        'prenom
        '
        Me.prenom.DataPropertyName = "prenom"
        Me.prenom.HeaderText = "Prénom"
        Me.prenom.Name = "prenom"
        Me.prenom.Width = 68
        '
        'salaireJ
        '
        Me.salaireJ.DataPropertyName = "salaireJ"
        DataGridViewCellStyle6.Format = "c"
        Me.salaireJ.DefaultCellStyle = DataGridViewCellStyle6
        Me.salaireJ.HeaderText = "Salaire jour"
        Me.salaireJ.Name = "salaireJ"
        Me.salaireJ.Width = 84
        '
        'dateE
        '
        Me.dateE.DataPropertyName = "dateEntree"
        DataGridViewCellStyle10.Format = "y"
        DataGridViewCellStyle10.NullValue = Nothing
        Me.dateE.DefaultCellStyle = DataGridViewCellStyle10
        Me.dateE.HeaderText = "Date entrée"
        Me.dateE.Name = "dateE"
        Me.dateE.Width = 88
        '
        'dateS
        '
        Me.dateS.DataPropertyName = "dateSortie"
        DataGridViewCellStyle11.Format = "y"
        Me.dateS.DefaultCellStyle = DataGridViewCellStyle11
        Me.dateS.HeaderText = "Date sortie"
        Me.dateS.Name = "dateS"
        Me.dateS.Width = 83
        '
        'frmSiege
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(824, 369)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOk)
        Me.Controls.Add(Me.gvSalaries)
        Me.Controls.Add(Me.gfCASiege)
        Me.MinimumSize = New System.Drawing.Size(832, 400)
        Me.Name = "frmSiege"
        Me.Text = "Gestion du siège"
        CType(Me.gfCASiege, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CABindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvSalaries, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SalairesBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gfCASiege As System.Windows.Forms.DataGridView
    Friend WithEvents gvSalaries As System.Windows.Forms.DataGridView
    Friend WithEvents CABindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents SalairesBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOk As System.Windows.Forms.Button
    Friend WithEvents mois As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ca As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents nbrJours As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents nom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents prenom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents salaireJ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dateE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dateS As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
