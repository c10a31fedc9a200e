' Stand-in for the host's Syvoza.slStock: the stock search form and the model information it reads.
Imports C1.Win.C1FlexGrid

Namespace slStock

    ''' <summary>The models in stock whose name holds the searched text: one row per model.</summary>
    Public Class frmArticleRecherche
        Inherits slBase.frmBaseDlg
        Protected Friend WithEvents stBarMenu As New C1.Win.C1Ribbon.C1StatusBar With {.Name = "stBarMenu"}
        Protected Friend WithEvents fgResult As New C1FlexGrid With {.Name = "fgResult", .Dock = DockStyle.Fill, .AllowEditing = False, .SelectionMode = SelectionModeEnum.Row}
        Protected Friend WithEvents tbSearch As New TextBox With {.Name = "tbSearch", .Location = New Point(60, 8), .Width = 250}
        Protected Friend WithEvents btSearch As New Button With {.Name = "btSearch", .Text = "&Rechercher", .Location = New Point(320, 6), .Width = 90}

        Public Sub New()
            Text = "Consultation détaillée des stocks"
            ClientSize = New Size(700, 450)
            Dim top As New Panel With {.Dock = DockStyle.Top, .Height = 36}
            top.Controls.AddRange(New Control() {New Label With {.Text = "Modèle", .Location = New Point(8, 11), .AutoSize = True}, tbSearch, btSearch})
            Controls.Add(fgResult)
            Controls.Add(top)
            Controls.Add(stBarMenu)
            AcceptButton = btSearch
            fgResult.ColumnInfo = "5,0,0,0,0,95,Columns:0{Caption:""idMod"";}" & vbTab & "1{Caption:""Modèle"";}" & vbTab & "2{Caption:""Fournisseur"";}" & vbTab &
                "3{Caption:""Stock"";Style:""DataType:System.Int32;"";}" & vbTab & "4{Caption:""P.V."";Style:""Format:""""c"""";DataType:System.Decimal;"";}" & vbTab
            fgResult.Cols("idMod").Visible = False
        End Sub

        Protected Overridable Sub LoadDialog()
        End Sub
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            LoadDialog()
        End Sub

        Protected ReadOnly Property firstDataRow As Integer
            Get
                Return 1
            End Get
        End Property
        Protected ReadOnly Property lastDataRow As Integer
            Get
                Return fgResult.Rows.Count - 1
            End Get
        End Property

        Private Sub btSearch_Click(sender As Object, e As EventArgs) Handles btSearch.Click
            fgResult.Rows.Count = 1
            Using cx As New slConnect.cPgConnection(slConnect.gDBConfigMgr.cxString), cmd = cx.CreateCommand()
                cx.Open()
                cmd.CommandText = "SELECT m.id, m.nom, f.raison_sociale, SUM(s.quantite), m.prixvente FROM models m " &
                    "JOIN articles a ON a.idmod = m.id JOIN stockmags s ON s.idart = a.id LEFT JOIN fournmags f ON f.id = m.idfourn " &
                    "WHERE LOWER(m.nom) LIKE LOWER(@nom) GROUP BY m.id, m.nom, f.raison_sociale, m.prixvente HAVING SUM(s.quantite) > 0 ORDER BY m.nom"
                Dim p = cmd.CreateParameter()
                p.ParameterName = "@nom"
                p.Value = "%" & tbSearch.Text & "%"
                cmd.Parameters.Add(p)
                Using rd = cmd.ExecuteReader()
                    While rd.Read()
                        Dim r = fgResult.Rows.Add()
                        For c = 0 To 4
                            r(c) = rd(c)
                        Next
                    End While
                End Using
            End Using
        End Sub
    End Class

    ''' <summary>A model's details, read from the database once Model is set.</summary>
    Public Class cModInfo
        Public Property Model As Integer

        Private Function Read(sql As String) As List(Of String)
            Dim l As New List(Of String)
            Using cx As New slConnect.cPgConnection(slConnect.gDBConfigMgr.cxString), cmd = cx.CreateCommand()
                cx.Open()
                cmd.CommandText = sql
                Dim p = cmd.CreateParameter()
                p.ParameterName = "@id"
                p.Value = Model
                cmd.Parameters.Add(p)
                Using rd = cmd.ExecuteReader()
                    While rd.Read()
                        l.Add(If(rd.IsDBNull(0), "", Convert.ToString(rd(0))))
                    End While
                End Using
            End Using
            Return l
        End Function

        Public Function ModelName() As String
            Return String.Join("", Read("SELECT nom FROM models WHERE id = @id"))
        End Function
        Public ReadOnly Property ModelFourn As String
            Get
                Return String.Join("", Read("SELECT f.raison_sociale FROM models m JOIN fournmags f ON f.id = m.idfourn WHERE m.id = @id"))
            End Get
        End Property
        Public ReadOnly Property ModelCat As String
            Get
                Return String.Join("", Read("SELECT c.nom FROM models m JOIN categories c ON c.id = m.idcateg WHERE m.id = @id"))
            End Get
        End Property
        Public ReadOnly Property ModelCrit As String
            Get
                Return String.Join(", ", Read("SELECT c.nom FROM mod_crits mc JOIN critere c ON c.id = mc.idcrit WHERE mc.idmod = @id ORDER BY c.nom"))
            End Get
        End Property
        Public ReadOnly Property ModelCoul As String
            Get
                Return String.Join(", ", Read("SELECT DISTINCT c.nom FROM articles a JOIN couleurs c ON c.id = a.idcoul JOIN stockmags s ON s.idart = a.id " &
                                              "WHERE a.idmod = @id AND s.quantite > 0 ORDER BY c.nom"))
            End Get
        End Property
        Public ReadOnly Property ModelObs As String
            Get
                Return String.Join("", Read("SELECT obs FROM models WHERE id = @id"))
            End Get
        End Property
        ''' <summary>The picture's file, beside the program; empty when the model has none.</summary>
        Public ReadOnly Property ModelImageFileName As String
            Get
                Dim img = String.Join("", Read("SELECT image FROM models WHERE id = @id"))
                Return If(img = "", "", IO.Path.Combine(Application.StartupPath, img))
            End Get
        End Property
    End Class

    Public Module defs
        Public gModInfo As New cModInfo
    End Module

End Namespace
