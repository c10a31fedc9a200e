' Stand-in for the host's Syvoza.slConnect: the connection settings, and a connection over PostgreSQL
' (Npgsql) that takes the SQL Server syntax of LINQ to SQL and of the module's own SQL, and rewrites
' it for PostgreSQL just before each command runs.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace slConnect

    Public Class cDBConfigMgr
        ''' <summary>From the host's settings (appSettings "cxString" of the program's config file).</summary>
        Public Property cxString As String = If(Configuration.ConfigurationManager.AppSettings("cxString"),
            "Host=localhost;Port=5432;Database=selrafen;Username=selrafen;Password=selrafen")
    End Class

    Public Module defs
        Public gDBConfigMgr As New cDBConfigMgr
    End Module

    ''' <summary>Rewrites SQL Server syntax for PostgreSQL.</summary>
    Public Module SqlServerSyntax
        Private ReadOnly pgTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"Float", "float8"}, {"Real", "float4"}, {"Int", "int4"}, {"BigInt", "int8"}, {"SmallInt", "int2"},
            {"Bit", "boolean"}, {"DateTime", "timestamp"}, {"Money", "numeric"}, {"Decimal", "numeric"},
            {"NVarChar", "text"}, {"VarChar", "text"}, {"NChar", "text"}, {"Char", "text"}}

        Public Function ToPostgres(sql As String) As String
            sql = Regex.Replace(sql, "WITH\s*\(\s*nolock\s*\)", "", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\[dbo\]\.", "", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\[([^\]]+)\]", Function(m) """" & m.Groups(1).Value.ToLowerInvariant() & """")
            sql = Regex.Replace(sql, "\r?\n\s*SELECT\s+CONVERT\((\w+),\s*SCOPE_IDENTITY\(\)\)", ";" & vbLf & "SELECT CONVERT($1, lastval())", RegexOptions.IgnoreCase)
            Dim m2 = Regex.Match(sql, "^\s*EXEC\s+@RETURN_VALUE\s*=\s*(\S+)(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m2.Success Then
                Dim args = Regex.Replace(m2.Groups(2).Value, "@\w+\s*=\s*", "")
                sql = "SELECT " & m2.Groups(1).Value & "(" & args.Trim() & ")"
            End If
            ' CONVERT(type, x) -> CAST(x AS type)
            Dim cm = Regex.Match(sql, "CONVERT\((\w+)(\(\d+(,\s*\d+)?\))?,", RegexOptions.IgnoreCase)
            While cm.Success
                Dim closing = FindScopeEnd(sql, cm.Index + cm.Length)
                Dim pgType As String = Nothing
                If Not pgTypes.TryGetValue(cm.Groups(1).Value, pgType) Then pgType = cm.Groups(1).Value
                If pgType = "numeric" Then pgType &= cm.Groups(2).Value
                sql = sql.Substring(0, cm.Index) & "CAST(" & sql.Substring(cm.Index + cm.Length, closing - cm.Index - cm.Length) &
                      " AS " & pgType & sql.Substring(closing)
                cm = Regex.Match(sql, "CONVERT\((\w+)(\(\d+(,\s*\d+)?\))?,", RegexOptions.IgnoreCase)
            End While
            ' TOP (n) -> LIMIT n at the end of the same query level
            Dim tm = Regex.Match(sql, "TOP\s*\((\d+|@\w+)\)\s*", RegexOptions.IgnoreCase)
            While tm.Success
                Dim scopeEnd = FindScopeEnd(sql, tm.Index + tm.Length)
                sql = sql.Substring(0, tm.Index) & sql.Substring(tm.Index + tm.Length, scopeEnd - tm.Index - tm.Length) &
                      " LIMIT " & tm.Groups(1).Value & sql.Substring(scopeEnd)
                tm = Regex.Match(sql, "TOP\s*\((\d+|@\w+)\)\s*", RegexOptions.IgnoreCase)
            End While
            Return sql
        End Function

        ''' <summary>Position of the parenthesis that closes the level where start lies, or the end of the text.</summary>
        Private Function FindScopeEnd(sql As String, start As Integer) As Integer
            Dim depth = 0
            For i = start To sql.Length - 1
                Select Case sql(i)
                    Case "("c : depth += 1
                    Case ")"c
                        If depth = 0 Then Return i
                        depth -= 1
                    Case ";"c
                        If depth = 0 Then Return i
                End Select
            Next
            Return sql.Length
        End Function
    End Module

    ''' <summary>A DbConnection over Npgsql whose commands speak SQL Server syntax.</summary>
    Public Class cPgConnection
        Inherits DbConnection
        Friend ReadOnly inner As NpgsqlConnection

        Public Sub New(cx As String)
            inner = New NpgsqlConnection(cx)
        End Sub
        Public Overrides Property ConnectionString As String
            Get
                Return inner.ConnectionString
            End Get
            Set(value As String)
                inner.ConnectionString = value
            End Set
        End Property
        Public Overrides ReadOnly Property Database As String
            Get
                Return inner.Database
            End Get
        End Property
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return inner.DataSource
            End Get
        End Property
        ''' <summary>LINQ to SQL reads the version to choose its SQL dialect: SQL Server 2008's.</summary>
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "10.00.1600"
            End Get
        End Property
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return inner.State
            End Get
        End Property
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return New cPgTransaction(Me, inner.BeginTransaction(isolationLevel))
        End Function
        Public Overrides Sub ChangeDatabase(databaseName As String)
            inner.ChangeDatabase(databaseName)
        End Sub
        Public Overrides Sub Close()
            inner.Close()
        End Sub
        Public Overrides Sub Open()
            inner.Open()
        End Sub
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New cPgCommand With {.Connection = Me}
        End Function
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A transaction of the connection above.</summary>
    Public Class cPgTransaction
        Inherits DbTransaction
        Private ReadOnly conn As cPgConnection
        Friend ReadOnly inner As NpgsqlTransaction
        Friend Sub New(conn As cPgConnection, inner As NpgsqlTransaction)
            Me.conn = conn
            Me.inner = inner
        End Sub
        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return conn
            End Get
        End Property
        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return inner.IsolationLevel
            End Get
        End Property
        Public Overrides Sub Commit()
            inner.Commit()
        End Sub
        Public Overrides Sub Rollback()
            inner.Rollback()
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A command that keeps SQL Server parameters and runs on Npgsql.</summary>
    Public Class cPgCommand
        Inherits DbCommand
        Private ReadOnly params As SqlClient.SqlParameterCollection = New SqlClient.SqlCommand().Parameters
        Private conn As cPgConnection
        Private tx As DbTransaction

        Public Overrides Property CommandText As String
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Protected Overrides Property DbConnection As DbConnection
            Get
                Return conn
            End Get
            Set(value As DbConnection)
                conn = CType(value, cPgConnection)
            End Set
        End Property
        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return params
            End Get
        End Property
        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return tx
            End Get
            Set(value As DbTransaction)
                tx = value
            End Set
        End Property
        ''' <summary>
        ''' Cancel does nothing in this stub, whereas NpgsqlCommand.Cancel asks the PostgreSQL
        ''' server to stop a command that is running. Each execution here builds its Npgsql command
        ''' locally, so nothing outside the call can reach it to cancel it.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub
        ''' <summary>
        ''' Prepare does nothing in this stub, whereas NpgsqlCommand.Prepare prepares the statement
        ''' on the server. Every execution here builds and runs a fresh command that has not been
        ''' prepared.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub
        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SqlClient.SqlParameter()
        End Function

        ''' <summary>The Npgsql command to run, with its text rewritten; a stored procedure is called as a function.</summary>
        Private Function Build() As NpgsqlCommand
            Dim sql As String = CommandText
            Dim inputs = params.Cast(Of SqlClient.SqlParameter).Where(Function(p) p.Direction <> ParameterDirection.ReturnValue).ToList()
            If CommandType = CommandType.StoredProcedure Then
                sql = "SELECT * FROM " & sql & "(" & String.Join(", ", inputs.Select(Function(p) "@" & p.ParameterName.TrimStart("@"c))) & ")"
            Else
                sql = ToPostgres(sql)
            End If
            Dim cmd As New NpgsqlCommand(sql, conn.inner, If(tx Is Nothing, Nothing, DirectCast(tx, cPgTransaction).inner)) With {.CommandTimeout = CommandTimeout}
            For Each p In inputs
                cmd.Parameters.AddWithValue(p.ParameterName.TrimStart("@"c), If(p.Value, DBNull.Value))
            Next
            Return cmd
        End Function

        Private Function IsProcCall() As Boolean
            Return Regex.IsMatch(CommandText, "^\s*EXEC\s+@RETURN_VALUE", RegexOptions.IgnoreCase)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using cmd = Build()
                If IsProcCall() Then
                    Dim ret = cmd.ExecuteScalar()
                    For Each p As SqlClient.SqlParameter In params
                        If p.Direction = ParameterDirection.ReturnValue OrElse p.ParameterName.TrimStart("@"c) = "RETURN_VALUE" Then p.Value = ret
                    Next
                    Return -1
                End If
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
        Public Overrides Function ExecuteScalar() As Object
            Using cmd = Build()
                Return cmd.ExecuteScalar()
            End Using
        End Function
        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return Build().ExecuteReader(behavior)
        End Function
    End Class

    ''' <summary>Runs a stored procedure with its parameters.</summary>
    Public Class cProcExec
        Implements IDisposable
        Private ReadOnly cx As New cPgConnection(gDBConfigMgr.cxString)
        Private ReadOnly cmd As DbCommand

        Public Sub New(procName As String)
            cmd = cx.CreateCommand()
            cmd.CommandText = procName
            cmd.CommandType = CommandType.StoredProcedure
        End Sub
        Public Sub AddParam(name As String, value As Object)
            AddParam(name, value, 0, ParameterDirection.Input)
        End Sub
        Public Sub AddParam(name As String, value As Object, size As Integer, direction As ParameterDirection)
            Dim p = cmd.CreateParameter()
            p.ParameterName = name
            p.Value = value
            p.Size = size
            p.Direction = direction
            cmd.Parameters.Add(p)
        End Sub
        Public Sub ChangeParamValue(name As String, value As Object)
            cmd.Parameters(name).Value = value
        End Sub
        Public Function ExecReader() As DbDataReader
            If cx.State <> ConnectionState.Open Then cx.Open()
            Return cmd.ExecuteReader()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            cmd.Dispose()
            cx.Dispose()
        End Sub
    End Class

End Namespace
