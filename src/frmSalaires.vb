' Edits the daily wage of each active seller, store by store, for stores of type 2. Choosing a
' store saves pending changes and reloads that store's sellers into the grid. Finishing a cell
' edit copies the typed wage onto the matching tracked Vendeur entity, and OK saves it. The single
' context db holds all unsaved edits between these calls.
Imports Syvoza.slBase
Imports Syvoza.slConnect.defs
Imports System.Data.Linq.SqlClient
Public Class frmSalaires
    Inherits frmBaseDlg

    ''' <summary>
    ''' Kept for the form's lifetime, so wages changed in CellEndEdit stay pending until
    ''' SubmitChanges runs on a store change or on OK.
    ''' </summary>
    Dim db As New selraFenDataClassesDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)

    Public Sub New()
        InitializeComponent()

        ' SelectedValue at the reload below comes from the projected id, through ValueMember.
        Me.MagBindingSource.DataSource = From m In db.FournMags Where m.type = 2 Order By m.raison_sociale Select id = m.id, m.raison_sociale
        Me.cbMag.ValueMember = "id"
        Me.cbMag.DisplayMember = "raison_sociale"

        Me.RequiredAccess = UserAccess.Write

        Me.SetIcon(My.Resources.salaires_16)
    End Sub

    Private Sub cbMag_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMag.SelectedIndexChanged
        If Me.cbMag.SelectedIndex >= 0 Then
            ' Validate runs first so the focused control finishes its input before SubmitChanges
            ' writes the edits made for the previous store.
            Me.Validate()
            db.SubmitChanges()

            ' Rows are anonymous projections, so the unbound "salaire" column reaches the entities
            ' only through CellEndEdit. Back to the first row first: Mono's grid would keep the old
            ' list's position, past the end of a shorter new list.
            Me.VendeurBindingSource.Position = 0
            Me.VendeurBindingSource.DataSource = From v In db.Vendeurs Where v.actif = True And v.idMag = CInt(Me.cbMag.SelectedValue) Order By v.prenom, v.nom Select id = v.id, prenom = v.prenom, nom = v.nom, salaireJ = v.salaireJ
        End If
    End Sub

    Private Sub VendeurGridView_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles VendeurGridView.CellEndEdit
        Try
            Dim idVendeur As Integer = Me.VendeurGridView("id", e.RowIndex).Value
            ' First throws if no seller has this id, and the Catch below reports it.
            Dim vend As Vendeur = db.Vendeurs.First(Function(v) v.id = idVendeur)
            ' An empty cell, left untouched or cleared, keeps the current wage.
            If Convert.ToString(Me.VendeurGridView("salaire", e.RowIndex).Value) = "" Then
                vend.salaireJ = Me.VendeurGridView("salaireJ", e.RowIndex).Value
            Else
                ' Text that is not a number fails this conversion, so the wage stays as it was.
                Dim salaire As Double = Me.VendeurGridView("salaire", e.RowIndex).Value
                vend.salaireJ = salaire
            End If
        Catch ex As Exception
            Syvoza.slTools.SyvozaMessage.Show("Salaire non enregistré:", ex.Message, "Erreur", Syvoza.slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOk.Click
        Me.Validate()

        db.SubmitChanges()
    End Sub

    Private Sub btSiege_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSiege.Click
        ' Using disposes the dialog once it closes.
        Using dlg As New frmSiege
            dlg.ShowDialog()
        End Using
    End Sub
End Class
