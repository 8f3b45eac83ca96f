' Part of the SQL Server stand-in (see SqlCeConnection.vb): a command that takes the SQL Server
' statements LINQ to SQL sends for this project, turns them into MariaDB's and runs them
' through MySqlConnector. Values are sent as SQL Server keeps them (DATETIME to the millisecond
' here, DECIMAL at the parameter's scale), so that the old values an UPDATE compares still match.
Imports System.Data
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace Global.System.Data.SqlServerCe

    Public Class SqlCeCommand
        Inherits DbCommand

        Private ReadOnly Inner As New MySqlCommand()
        Private _connection As SqlCeConnection
        Private _transaction As SqlCeTransaction

        Public Overrides Property CommandText As String
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource

        Public Overrides Property CommandTimeout As Integer
            Get
                Return Inner.CommandTimeout
            End Get
            Set(value As Integer)
                Inner.CommandTimeout = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(value As DbConnection)
                _connection = CType(value, SqlCeConnection)
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return _transaction
            End Get
            Set(value As DbTransaction)
                _transaction = CType(value, SqlCeTransaction)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return Inner.Parameters
            End Get
        End Property

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return Inner.CreateParameter()
        End Function

        Public Overrides Sub Cancel()
            Inner.Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Run(Function(c) c.ExecuteNonQuery())
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return Run(Function(c) c.ExecuteScalar())
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return Run(Function(c) New SqlCeDataReader(c.ExecuteReader(behavior)))
        End Function

        ''' <summary>
        ''' The statement LINQ to SQL calls a stored procedure with,
        ''' EXEC @RETURN_VALUE = [dbo].[Name] @arg = @p0, @arg2 = @p1 OUTPUT, becomes a call of the
        ''' MariaDB procedure by name; its arguments and output values are handed across by name.
        ''' </summary>
        Private Function Run(Of T)(execute As Func(Of MySqlCommand, T)) As T
            For Each p As MySqlParameter In Inner.Parameters
                If TypeOf p.Value Is Date Then
                    Dim d As Date = CDate(p.Value)
                    p.Value = New Date(d.Ticks - d.Ticks Mod TimeSpan.TicksPerMillisecond, d.Kind)
                ElseIf TypeOf p.Value Is Decimal AndAlso p.Scale > 0 Then
                    p.Value = Math.Round(CDec(p.Value), p.Scale, MidpointRounding.AwayFromZero)
                End If
            Next
            Dim tx As MySqlTransaction = If(_transaction Is Nothing, Nothing, _transaction.Inner)
            Dim exec As Match = Regex.Match(CommandText, "^EXEC @RETURN_VALUE = \[dbo\]\.\[(\w+)\](.*)$", RegexOptions.Singleline)
            If Not exec.Success Then
                Inner.Connection = _connection.Inner
                Inner.Transaction = tx
                Inner.CommandText = Translate(CommandText)
                Return execute(Inner)
            End If
            Using proc As New MySqlCommand(exec.Groups(1).Value, _connection.Inner, tx) With {.CommandType = CommandType.StoredProcedure}
                Dim args As MatchCollection = Regex.Matches(exec.Groups(2).Value, "@(\w+) = (@\w+)")
                For Each arg As Match In args
                    Dim given As MySqlParameter = Inner.Parameters(arg.Groups(2).Value)
                    proc.Parameters.Add(New MySqlParameter("@" & arg.Groups(1).Value, given.Value) With {.Direction = given.Direction})
                Next
                Dim result As T = execute(proc)
                For Each arg As Match In args
                    Inner.Parameters(arg.Groups(2).Value).Value = proc.Parameters("@" & arg.Groups(1).Value).Value
                Next
                ' A SQL Server procedure that returns no value of its own returns 0.
                Inner.Parameters("@RETURN_VALUE").Value = 0
                Return result
            End Using
        End Function

        ''' <summary>
        ''' [dbo].[Table] is table Table of the connection's database, [name] is `name`,
        ''' SELECT TOP (n) … is SELECT … LIMIT n, and CONVERT(Int,@@IDENTITY) is LAST_INSERT_ID().
        ''' </summary>
        Friend Shared Function Translate(sql As String) As String
            sql = Regex.Replace(sql.Replace("[dbo].", ""), "\[([^\]]*)\]", "`$1`")
            sql = Regex.Replace(sql, "CONVERT\(\w+,\s*@@IDENTITY\)", "LAST_INSERT_ID()")
            Dim top As Match = Regex.Match(sql, "^SELECT TOP \((\d+)\) ")
            If top.Success Then sql = "SELECT " & sql.Substring(top.Length) & " LIMIT " & top.Groups(1).Value
            Return sql
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
