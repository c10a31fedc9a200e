' Dialog that shows a model, a coul string and a last price in currency format, lists price/count
' pairs in a grid and returns the chosen price through Result. ShowDialog fills the grid before
' opening. Selecting a row copies its first column into tbNewPAM, which Result reads after
' closing.
Imports Syvoza
Imports System.Collections.Generic


Public Class frmChangePAM

    Public ReadOnly Property Result() As Double
        Get
            Return tbNewPAM.Value
        End Get
    End Property

    Public Overloads Function ShowDialog(ByVal model As String, ByVal coul As String, _
                                         ByVal dernierPA As Double, _
                                         ByVal PAMList As Dictionary(Of Double, Integer)) As DialogResult

        slCommun.Utils.SetGridVisualStyle(fgPAM)

        lblMod.Text = model
        lblCoul.Text = coul
        lblPA.Text = dernierPA.ToString("c")

        ' Keeping only the header row clears any earlier rows, so data rows start at index 1.
        fgPAM.Rows.Count = 1
        For Each PA As KeyValuePair(Of Double, Integer) In PAMList
            With fgPAM.Rows.Add
                .Item(0) = PA.Key
                .Item(1) = PA.Value
            End With
        Next
        fgPAM.Row = 1
        ' Reading row 1 requires PAMList to hold at least one entry.
        tbNewPAM.Value = fgPAM(1, 0)

        Me.ActiveControl = fgPAM

        Return MyBase.ShowDialog()
    End Function

    Private Sub fgPAM_RowColChange(ByVal sender As Object, ByVal e As EventArgs) Handles fgPAM.RowColChange
        ' Row 0 is the header, so it is skipped.
        If fgPAM.Row > 0 Then
            tbNewPAM.Value = fgPAM(fgPAM.Row, 0)
        End If
    End Sub
End Class
