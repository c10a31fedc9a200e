' Collects three date ranges (current period, previous period and hit-parade period) and two
' criteria picked from the critere table, exposing each as a read/write property. The constructor
' loads the criteria once and binds both combo boxes to them. The date getters strip the time of
' day. The OK handler refuses to close while either criterion is missing.
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slBase

Public Class frmDates

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        Dim lstCrit As List(Of ListItem) = SqlUtils.GetListOfListItemFromDB( _
            "select id, nom from critere  WITH (nolock) ORDER BY nom")

        ' A separate list copy is needed because two combo boxes bound to one list instance would
        ' share a binding position, so choosing in one would change the other.
        Dim lstCritAcc As New List(Of ListItem)()
        lstCritAcc.AddRange(lstCrit)
        With cbCritHitP
            .DisplayMember = "Value"
            .ValueMember = "ID"
            .DataSource = lstCrit
            .RefreshCols()
        End With

        With cbCritAccessoires
            .DisplayMember = "Value"
            .ValueMember = "ID"
            .DataSource = lstCritAcc
            .RefreshCols()
        End With
    End Sub

    Public Property StartDateN() As Date
        Get
            ' Date drops the time portion, so a value of 14:30 on a given day comes back as
            ' midnight of that day; the other date getters do the same.
            Return ucDatesN.StartDate().Date
        End Get
        Set(ByVal value As Date)
            ucDatesN.StartDate(value)
        End Set
    End Property

    Public Property EndDateN() As Date
        Get
            Return ucDatesN.EndDate().Date
        End Get
        Set(ByVal value As Date)
            ucDatesN.EndDate(value)
        End Set
    End Property

    Public Property StartDateNMoins1() As Date
        Get
            Return ucDatesNMoins.StartDate().Date
        End Get
        Set(ByVal value As Date)
            ucDatesNMoins.StartDate(value)
        End Set
    End Property

    Public Property EndDateNMoins1() As Date
        Get
            Return ucDatesNMoins.EndDate().Date
        End Get
        Set(ByVal value As Date)
            ucDatesNMoins.EndDate(value)
        End Set
    End Property

    Public Property StartDateHitParade() As Date
        Get
            Return ucDatesHitP.StartDate().Date
        End Get
        Set(ByVal value As Date)
            ucDatesHitP.StartDate(value)
        End Set
    End Property

    Public Property EndDateHitParade() As Date
        Get
            Return ucDatesHitP.EndDate().Date
        End Get
        Set(ByVal value As Date)
            ucDatesHitP.EndDate(value)
        End Set
    End Property

    Public Property CritHitParade() As Integer
        Get
            ' With nothing selected, SelectedValue is Nothing and CInt turns it into 0, which the
            ' OK check treats as a missing criterion.
            Return CInt(cbCritHitP.SelectedValue)
        End Get
        Set(ByVal value As Integer)
            cbCritHitP.SelectedValue = value
        End Set
    End Property

    Public Property CritAccessoires() As Integer
        Get
            Return CInt(cbCritAccessoires.SelectedValue)
        End Get
        Set(ByVal value As Integer)
            cbCritAccessoires.SelectedValue = value
        End Set
    End Property

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        If CritAccessoires = 0 OrElse CritHitParade = 0 Then
            SyvozaMessage.Show("La saisie des critères est obligatoire", "")
            ' Resetting DialogResult to None keeps the modal dialog open so the user can pick the
            ' missing criterion.
            Me.DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub

End Class
