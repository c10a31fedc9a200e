' Plain holder of three start/end date pairs and two integer ids that callers set directly.
Imports System.Data.SqlClient
Imports System.Xml.XPath
Public Class cCysaZoConfig
    ''' <summary>
    ''' Each date starts as today at midnight.
    ''' </summary>
    Public StartDateN As Date = Now.Date
    Public EndDateN As Date = Now.Date
    Public StartDateNMoins1 As Date = Now.Date
    Public EndDateNMoins1 As Date = Now.Date
    Public StartDateHitParade As Date = Now.Date
    Public EndDateHitParade As Date = Now.Date

    ''' <summary>
    ''' Both ids start at -1 until assigned.
    ''' </summary>
    Public idCritHitParade As Integer = -1
    Public idCritAccessoires As Integer = -1
    Public Sub New()
    End Sub

End Class
