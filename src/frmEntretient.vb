' Form whose lstProduits property reads and writes the tbEntretient text.
Imports Syvoza

Public Class frmEntretient

    Public Property lstProduits() As String
        Get
            Return tbEntretient.Text
        End Get
        Set(ByVal value As String)
            tbEntretient.Text = value
        End Set
    End Property
End Class
