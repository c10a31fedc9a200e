' Shows one store's payroll broken down by salesperson in a grid form. The caller passes the store
' name and a list to ShowDialog, which keeps the list in a field. FillGrid then turns each entry
' into a grid row and computes its payroll amount.
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun

Public Class frmStatSalaireDetail
    Inherits frmBaseGrid

    Private myColList As New List(Of cGridColDesc) From { _
                      New cGridColDesc("Prénom"), _
                      New cGridColDesc("Nom"), _
                      New cGridColDesc("Nbr. jours", cGridColDesc.gridColType.gridInteger, 2), _
                      New cGridColDesc("Salaire", cGridColDesc.gridColType.gridMoney), _
                      New cGridColDesc("Masse salariale", cGridColDesc.gridColType.gridMoney, 2) _
                      }

    ''' <summary>
    ''' Positions follow the order of myColList, so the two must change together; lastCol marks the
    ''' end.
    ''' </summary>
    Private Enum colDef
        prenom
        nom
        nbrJours
        salaireJ
        salaire
        lastCol
    End Enum
    Private lst As List(Of frmStatSalaire.cVendeurSalaire)

    Public Sub New()
        InitializeComponent()

        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.AutoAdjust
        Me.ColList = myColList
        Me.SetIcon(My.Resources.statsalaire_16)

    End Sub
    Public Overloads Function ShowDialog(ByVal magName As String, ByVal lst As List(Of frmStatSalaire.cVendeurSalaire)) As DialogResult
        Me.Text = "Masse salariale de " & magName
        ' FillGrid reads this field, so it is stored before the dialog opens.
        Me.lst = lst
        Return MyBase.ShowDialog()
    End Function
    Protected Overrides Function FillGrid() As Integer
        Dim r As C1.Win.C1FlexGrid.Row
        For Each v As frmStatSalaire.cVendeurSalaire In lst
            r = fgResult.Rows.Add
            r(colDef.prenom) = v.prenom
            r(colDef.nom) = v.nom
            r(colDef.nbrJours) = v.nbrJours
            r(colDef.salaireJ) = v.salaireJ
            ' Payroll is days times daily rate: 20 days at 150 gives 3000. With no rate, the cell
            ' stays empty.
            If v.salaireJ.HasValue Then r(colDef.salaire) = v.nbrJours * v.salaireJ
        Next
        Return lst.Count
    End Function

End Class
