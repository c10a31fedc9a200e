' Shows ES_CASieges and ES_Salaires rows in two grids bound through one shared data context, so
' edits in either grid are tracked together and all pending changes are written in a single submit
' when OK is clicked.
Imports Syvoza

Public Class frmSiege

    ' base de données
    Private db As New selraFenDataClassesDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' Both queries come from the same db context, so any row edited, added or deleted through
        ' these binding sources is tracked for the one SubmitChanges call.
        CABindingSource.DataSource = From c In db.ES_CASieges Order By c.mois
        SalairesBindingSource.DataSource = From s In db.ES_Salaires Order By s.nom
        Me.SetIcon(My.Resources.salaires_16)
    End Sub

    Private Sub btOk_Click(sender As System.Object, e As System.EventArgs) Handles btOk.Click
        Try
            ' Validate pushes the cell still being edited into the binding source first; otherwise
            ' that last edit would be missing from the submit.
            Me.Validate()
            db.SubmitChanges()
        Catch ex As Exception
            ' A failed save shows the full exception text, and the form stays open.
            Syvoza.slTools.SyvozaMessage.Show("Erreur de sauvegarde", ex.ToString())
        End Try
    End Sub

    Private Sub gvSalaries_DefaultValuesNeeded(sender As System.Object, e As System.Windows.Forms.DataGridViewRowEventArgs) Handles gvSalaries.DefaultValuesNeeded
        e.Row.Cells("dateE").Value = New System.DateTime(2011, 1, 1)
        e.Row.Cells("dateS").Value = New System.DateTime(2100, 1, 1)
    End Sub

    Private Sub gfCASiege_DefaultValuesNeeded(sender As System.Object, e As System.Windows.Forms.DataGridViewRowEventArgs) Handles gfCASiege.DefaultValuesNeeded
        e.Row.Cells("mois").Value = New System.DateTime(2011, 1, 1)
    End Sub
End Class
