''' <summary>
''' Boite de dialogue qui se lance lors de la réception des bons de l'espace client.
''' </summary>
Public Class frmImportBL
    Inherits Syvoza.slBase.frmBaseDlg

    Public ReadOnly Property fileName As String
        Get
            Return ucBonSelector.FileName
        End Get
    End Property

    Public ReadOnly Property obs As String
        Get
            Return tbObs.Text
        End Get
    End Property

    Public ReadOnly Property remise As Double
        Get
            Return CDbl(tbRemise.Value)
        End Get
    End Property

    Public ReadOnly Property dateLivr As Date
        Get
            Return CDate(dtpDate.Value)
        End Get
    End Property

    Public ReadOnly Property pointe As Boolean
        Get
            Return chkPointe.Checked
        End Get
    End Property

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Pass False for a store client to hide the discount; the caller then reads remise as 0.
    ''' </summary>
    Public Sub New(ByVal isClient As Boolean) ' si false le client est un magasin euro
        Me.New()
        ' désactive l'application de la remise aux magasins euro
        tbRemise.Visible = isClient
        lblRemise.Visible = isClient
    End Sub


    Private Sub frmImportBL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dtpDate.Value = Now
        ' Starts at zero so remise still returns 0 when the discount field is hidden for store
        ' clients.
        tbRemise.Value = 0
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        If Not ucBonSelector.Check() Then
            ' Cancels the close that btOK's DialogResult would otherwise trigger, so the dialog
            ' stays open until a valid file is chosen.
            DialogResult = DialogResult.None
        End If
    End Sub

    Protected Overrides Sub SaveDialogOptions()
        Syvoza.slBase.defs.gDialogOptMgr.SetOption(Me, Me.chkPointe)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        Syvoza.slBase.defs.gDialogOptMgr.GetOption(Me, Me.chkPointe, True)
    End Sub

End Class
