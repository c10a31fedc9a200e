Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Reflection

<Database(Name:="selrafen")> _
Partial Public Class selraFenDataClassesDataContext
    Inherits System.Data.Linq.DataContext

    Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New AttributeMappingSource()

    ''' <summary>
    ''' The shops' server is reached through the host's connection, which runs the SQL Server syntax of
    ''' LINQ to SQL on the database.
    ''' </summary>
    Public Sub New(ByVal connection As String)
        MyBase.New(New Syvoza.slConnect.cPgConnection(connection), mappingSource)
    End Sub

    Public Sub New(ByVal connection As System.Data.IDbConnection)
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property ES_Accessoires() As Table(Of ES_Accessoires)
        Get
            Return Me.GetTable(Of ES_Accessoires)()
        End Get
    End Property
    Public ReadOnly Property Objectif() As Table(Of Objectif)
        Get
            Return Me.GetTable(Of Objectif)()
        End Get
    End Property
    Public ReadOnly Property StatMags() As Table(Of StatMag)
        Get
            Return Me.GetTable(Of StatMag)()
        End Get
    End Property
    Public ReadOnly Property StatVentes() As Table(Of StatVente)
        Get
            Return Me.GetTable(Of StatVente)()
        End Get
    End Property
    Public ReadOnly Property Tickets() As Table(Of Ticket)
        Get
            Return Me.GetTable(Of Ticket)()
        End Get
    End Property
    Public ReadOnly Property Caisse() As Table(Of Caisse)
        Get
            Return Me.GetTable(Of Caisse)()
        End Get
    End Property
    Public ReadOnly Property Models() As Table(Of Model)
        Get
            Return Me.GetTable(Of Model)()
        End Get
    End Property
    Public ReadOnly Property Mod_Crits() As Table(Of Mod_Crit)
        Get
            Return Me.GetTable(Of Mod_Crit)()
        End Get
    End Property
    Public ReadOnly Property FournMags() As Table(Of FournMag)
        Get
            Return Me.GetTable(Of FournMag)()
        End Get
    End Property
    Public ReadOnly Property StatVendeurs() As Table(Of StatVendeur)
        Get
            Return Me.GetTable(Of StatVendeur)()
        End Get
    End Property
    Public ReadOnly Property Vendeurs() As Table(Of Vendeur)
        Get
            Return Me.GetTable(Of Vendeur)()
        End Get
    End Property
    Public ReadOnly Property ES_CASieges() As Table(Of ES_CASiege)
        Get
            Return Me.GetTable(Of ES_CASiege)()
        End Get
    End Property
    Public ReadOnly Property ES_Salaires() As Table(Of ES_Salaire)
        Get
            Return Me.GetTable(Of ES_Salaire)()
        End Get
    End Property
    Public ReadOnly Property StockMags() As Table(Of StockMag)
        Get
            Return Me.GetTable(Of StockMag)()
        End Get
    End Property
    Public ReadOnly Property Articles() As Table(Of Article)
        Get
            Return Me.GetTable(Of Article)()
        End Get
    End Property
    Public ReadOnly Property Couleurs() As Table(Of Couleur)
        Get
            Return Me.GetTable(Of Couleur)()
        End Get
    End Property
    Public ReadOnly Property ES_Bons() As Table(Of ES_Bon)
        Get
            Return Me.GetTable(Of ES_Bon)()
        End Get
    End Property
    Public ReadOnly Property ES_BonLignes() As Table(Of ES_BonLigne)
        Get
            Return Me.GetTable(Of ES_BonLigne)()
        End Get
    End Property

    <FunctionAttribute(Name:="dbo.UpdateStockPA")> _
    Public Function UpdateStockPA(<Parameter(DbType:="Int")> ByVal idMod As System.Nullable(Of Integer), <Parameter(DbType:="Int")> ByVal idTaille As System.Nullable(Of Integer), <Parameter(DbType:="Int")> ByVal idCoul As System.Nullable(Of Integer), <Parameter(DbType:="Money")> ByVal pa As System.Nullable(Of Decimal)) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idMod, idTaille, idCoul, pa)
        Return CType(result.ReturnValue, Integer)
    End Function
End Class

<Table(Name:="dbo.ES_Accessoires")> _
Partial Public Class ES_Accessoires
    <Column(IsPrimaryKey:=True)> Public Property idArt As Long
End Class

<Table(Name:="dbo.Objectif")> _
Partial Public Class Objectif
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column()> Public Property idMag As Integer
    <Column()> Public Property [date] As Date
    <Column()> Public Property montant As Decimal
End Class

<Table(Name:="dbo.StatMags")> _
Partial Public Class StatMag
    <Column(IsPrimaryKey:=True)> Public Property idmag As Integer
    <Column(IsPrimaryKey:=True)> Public Property [date] As Date
    <Column()> Public Property totVente As Decimal
    <Column()> Public Property reelTotVente As Decimal
    <Column()> Public Property reelNbrVente As Integer
    <Column()> Public Property reelNbrArticle As Integer
    <Column()> Public Property nbrPassage As Integer
End Class

<Table(Name:="dbo.StatVentes")> _
Partial Public Class StatVente
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column()> Public Property idMag As Integer
    <Column()> Public Property idVendeur As Integer
    <Column()> Public Property idArt As Long
    <Column()> Public Property idMod As Integer
    <Column()> Public Property [date] As Date
    <Column()> Public Property heure As String
    <Column()> Public Property quantite As Integer
    <Column()> Public Property prixVente As Decimal
End Class

<Table(Name:="dbo.Tickets")> _
Partial Public Class Ticket
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column()> Public Property idCaisse As Integer
    <Column()> Public Property idFidel As Integer
End Class

<Table(Name:="dbo.Caisse")> _
Partial Public Class Caisse
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column()> Public Property idMag As Integer
    <Column()> Public Property [date] As Date
End Class

<Table(Name:="dbo.Models")> _
Partial Public Class Model
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column()> Public Property nom As String
End Class

<Table(Name:="dbo.Mod_Crits")> _
Partial Public Class Mod_Crit
    <Column(IsPrimaryKey:=True)> Public Property idMod As Integer
    <Column(IsPrimaryKey:=True)> Public Property idCrit As Integer
End Class

<Table(Name:="dbo.FournMags")> _
Partial Public Class FournMag
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column()> Public Property raison_sociale As String
    <Column()> Public Property type As Integer
End Class

<Table(Name:="dbo.StatVendeurs")> _
Partial Public Class StatVendeur
    <Column(IsPrimaryKey:=True)> Public Property idMag As Integer
    <Column(IsPrimaryKey:=True)> Public Property idVendeur As Integer
    <Column(IsPrimaryKey:=True)> Public Property [date] As Date
    <Column()> Public Property totVente As Decimal
    <Column()> Public Property reelTotVente As Decimal
    <Column()> Public Property reelNbrVente As Integer
    <Column()> Public Property reelNbrArticle As Integer
End Class

<Table(Name:="dbo.Vendeurs")> _
Partial Public Class Vendeur
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column()> Public Property nom As String
    <Column()> Public Property prenom As String
    <Column()> Public Property actif As Boolean
    <Column()> Public Property idMag As Integer
    <Column(UpdateCheck:=UpdateCheck.Never)> Public Property salaireJ As System.Nullable(Of Decimal)
End Class

<Table(Name:="dbo.ES_CASieges")> _
Partial Public Class ES_CASiege
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column(UpdateCheck:=UpdateCheck.Never)> Public Property mois As Date
    <Column(UpdateCheck:=UpdateCheck.Never)> Public Property ca As Decimal
    <Column(UpdateCheck:=UpdateCheck.Never)> Public Property nbrJours As Integer
End Class

<Table(Name:="dbo.ES_Salaires")> _
Partial Public Class ES_Salaire
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column(UpdateCheck:=UpdateCheck.Never)> Public Property nom As String
    <Column(UpdateCheck:=UpdateCheck.Never)> Public Property prenom As String
    <Column(UpdateCheck:=UpdateCheck.Never)> Public Property salaireJ As Decimal
    <Column(UpdateCheck:=UpdateCheck.Never)> Public Property dateEntree As Date
    <Column(UpdateCheck:=UpdateCheck.Never)> Public Property dateSortie As Date
End Class

<Table(Name:="dbo.StockMags")> _
Partial Public Class StockMag
    <Column(IsPrimaryKey:=True)> Public Property idMag As Integer
    <Column(IsPrimaryKey:=True)> Public Property idArt As Long
    <Column()> Public Property quantite As Integer
    <Column()> Public Property prixAchatMoy As Decimal
End Class

<Table(Name:="dbo.Articles")> _
Partial Public Class Article
    Private _Model As EntityRef(Of Model)
    Private _couleur As EntityRef(Of Couleur)
    <Column(IsPrimaryKey:=True)> Public Property id As Long
    <Column()> Public Property idMod As Integer
    <Column()> Public Property idCoul As Integer
    <Column()> Public Property idTaille As Integer
    <Column()> Public Property dernierPA As Decimal

    <Association(Name:="Model_Article", Storage:="_Model", ThisKey:="idMod", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Model() As Model
        Get
            Return Me._Model.Entity
        End Get
        Set(ByVal value As Model)
            Me._Model.Entity = value
        End Set
    End Property

    <Association(Name:="Couleur_Article", Storage:="_couleur", ThisKey:="idCoul", OtherKey:="id", IsForeignKey:=True)> _
    Public Property couleur() As Couleur
        Get
            Return Me._couleur.Entity
        End Get
        Set(ByVal value As Couleur)
            Me._couleur.Entity = value
        End Set
    End Property
End Class

<Table(Name:="dbo.Couleurs")> _
Partial Public Class Couleur
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column()> Public Property nom As String
End Class

<Table(Name:="dbo.ES_Bons")> _
Partial Public Class ES_Bon
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column()> Public Property numero As String
    <Column()> Public Property idClient As Integer
    <Column()> Public Property dateLivr As Date
    <Column()> Public Property remise As Double
    <Column()> Public Property pointe As Boolean
    <Column()> Public Property obs As String
    <Column()> Public Property client As Boolean
End Class

<Table(Name:="dbo.ES_BonLignes")> _
Partial Public Class ES_BonLigne
    <Column(IsPrimaryKey:=True, IsDbGenerated:=True)> Public Property id As Integer
    <Column()> Public Property idBon As Integer
    <Column()> Public Property idArt As Long
    <Column()> Public Property quantite As Integer
    <Column()> Public Property prixUnitaire As Decimal
End Class
