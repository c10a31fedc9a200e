<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDates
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDates))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.ucDatesN = New Syvoza.slCommun.ucDateRange()
        Me.ucDatesNMoins = New Syvoza.slCommun.ucDateRange()
        Me.LabelCritère = New System.Windows.Forms.Label()
        Me.cbCritHitP = New Syvoza.slCommun.cComboAutoComplete(Me.components)
        Me.ucDatesHitP = New Syvoza.slCommun.ucDateRange()
        Me.cbCritAccessoires = New Syvoza.slCommun.cComboAutoComplete(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.cbCritHitP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbCritAccessoires, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCancel.Location = New System.Drawing.Point(93, 336)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 8
        Me.btCancel.Text = "&Annuler"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btOK.Location = New System.Drawing.Point(12, 336)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 23)
        Me.btOK.TabIndex = 7
        Me.btOK.Text = "&Ok"
        '
        'ucDatesN
        '
        Me.ucDatesN.Location = New System.Drawing.Point(28, 12)
        Me.ucDatesN.Name = "ucDatesN"
        Me.ucDatesN.Size = New System.Drawing.Size(116, 60)
        Me.ucDatesN.TabIndex = 0
        Me.ucDatesN.TitleBold = False
        Me.ucDatesN.TitleText = "&Période année N:"
        '
        'ucDatesNMoins
        '
        Me.ucDatesNMoins.Location = New System.Drawing.Point(28, 78)
        Me.ucDatesNMoins.Name = "ucDatesNMoins"
        Me.ucDatesNMoins.Size = New System.Drawing.Size(116, 60)
        Me.ucDatesNMoins.TabIndex = 1
        Me.ucDatesNMoins.TitleBold = False
        Me.ucDatesNMoins.TitleText = "Pé&riode année N-1:"
        '
        'LabelCritère
        '
        Me.LabelCritère.AutoSize = True
        Me.LabelCritère.Location = New System.Drawing.Point(15, 226)
        Me.LabelCritère.Name = "LabelCritère"
        Me.LabelCritère.Size = New System.Drawing.Size(125, 13)
        Me.LabelCritère.TabIndex = 3
        Me.LabelCritère.Text = "Critère pour le hit-parade:"
        '
        'cbCritHitP
        '
        Me.cbCritHitP.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.cbCritHitP.AutoCompletion = True
        Me.cbCritHitP.Caption = ""
        Me.cbCritHitP.CaptionHeight = 17
        Me.cbCritHitP.CaptionVisible = False
        Me.cbCritHitP.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cbCritHitP.ColumnCaptionHeight = 17
        Me.cbCritHitP.ColumnFooterHeight = 17
        Me.cbCritHitP.ColumnHeaders = False
        Me.cbCritHitP.ContentHeight = 15
        Me.cbCritHitP.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cbCritHitP.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cbCritHitP.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCritHitP.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.cbCritHitP.EditorHeight = 15
        Me.cbCritHitP.ExtendRightColumn = True
        Me.cbCritHitP.Images.Add(CType(resources.GetObject("cbCritHitP.Images"), System.Drawing.Image))
        Me.cbCritHitP.ItemHeight = 15
        Me.cbCritHitP.LimitToList = True
        Me.cbCritHitP.Location = New System.Drawing.Point(15, 242)
        Me.cbCritHitP.MatchEntryTimeout = CType(2000, Long)
        Me.cbCritHitP.MaxDropDownItems = CType(5, Short)
        Me.cbCritHitP.MaxLength = 32767
        Me.cbCritHitP.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cbCritHitP.Name = "cbCritHitP"
        Me.cbCritHitP.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me.cbCritHitP.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cbCritHitP.RowTracking = False
        Me.cbCritHitP.Size = New System.Drawing.Size(137, 21)
        Me.cbCritHitP.SuperBack = True
        Me.cbCritHitP.TabIndex = 4
        Me.cbCritHitP.PropBag = resources.GetString("cbCritHitP.PropBag")
        '
        'ucDatesHitP
        '
        Me.ucDatesHitP.Location = New System.Drawing.Point(28, 154)
        Me.ucDatesHitP.Name = "ucDatesHitP"
        Me.ucDatesHitP.Size = New System.Drawing.Size(116, 60)
        Me.ucDatesHitP.TabIndex = 2
        Me.ucDatesHitP.TitleBold = False
        Me.ucDatesHitP.TitleText = "Période &Hit-parade"
        '
        'cbCritAccessoires
        '
        Me.cbCritAccessoires.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.cbCritAccessoires.AutoCompletion = True
        Me.cbCritAccessoires.Caption = ""
        Me.cbCritAccessoires.CaptionHeight = 17
        Me.cbCritAccessoires.CaptionVisible = False
        Me.cbCritAccessoires.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cbCritAccessoires.ColumnCaptionHeight = 17
        Me.cbCritAccessoires.ColumnFooterHeight = 17
        Me.cbCritAccessoires.ColumnHeaders = False
        Me.cbCritAccessoires.ContentHeight = 15
        Me.cbCritAccessoires.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cbCritAccessoires.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cbCritAccessoires.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCritAccessoires.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.cbCritAccessoires.EditorHeight = 15
        Me.cbCritAccessoires.ExtendRightColumn = True
        Me.cbCritAccessoires.Images.Add(CType(resources.GetObject("cbCritAccessoires.Images"), System.Drawing.Image))
        Me.cbCritAccessoires.ItemHeight = 15
        Me.cbCritAccessoires.LimitToList = True
        Me.cbCritAccessoires.Location = New System.Drawing.Point(15, 294)
        Me.cbCritAccessoires.MatchEntryTimeout = CType(2000, Long)
        Me.cbCritAccessoires.MaxDropDownItems = CType(5, Short)
        Me.cbCritAccessoires.MaxLength = 32767
        Me.cbCritAccessoires.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cbCritAccessoires.Name = "cbCritAccessoires"
        Me.cbCritAccessoires.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me.cbCritAccessoires.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cbCritAccessoires.RowTracking = False
        Me.cbCritAccessoires.Size = New System.Drawing.Size(137, 21)
        Me.cbCritAccessoires.SuperBack = True
        Me.cbCritAccessoires.TabIndex = 6
        Me.cbCritAccessoires.PropBag = resources.GetString("cbCritAccessoires.PropBag")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 278)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Critère pour les accessoires"
        '
        'frmDates
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(180, 365)
        Me.Controls.Add(Me.cbCritAccessoires)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ucDatesHitP)
        Me.Controls.Add(Me.cbCritHitP)
        Me.Controls.Add(Me.LabelCritère)
        Me.Controls.Add(Me.ucDatesNMoins)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.ucDatesN)
        Me.Name = "frmDates"
        Me.Text = "Options de calcul"
        CType(Me.cbCritHitP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbCritAccessoires, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents ucDatesN As Syvoza.slCommun.ucDateRange
    Friend WithEvents ucDatesNMoins As Syvoza.slCommun.ucDateRange
    Friend WithEvents LabelCritère As System.Windows.Forms.Label
    Friend WithEvents cbCritHitP As Syvoza.slCommun.cComboAutoComplete
    Friend WithEvents ucDatesHitP As Syvoza.slCommun.ucDateRange
    Friend WithEvents cbCritAccessoires As Syvoza.slCommun.cComboAutoComplete
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
