' Stand-in for SQL Server, which cannot run here (see README). LINQ to SQL takes a connection
' string whose database ends in ".sdf" to a provider registered in the running program's .config
' under the invariant name "System.Data.SqlServerCe.3.5"; this provider is registered there. It
' hands the connection on to MySqlConnector and a MariaDB server, and its commands turn the SQL
' Server statements that LINQ to SQL sends into MariaDB's (see SqlCeCommand.vb).
Imports System.Data
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace Global.System.Data.SqlServerCe

    Public NotInheritable Class SqlCeProviderFactory
        Inherits DbProviderFactory

        Public Shared ReadOnly Instance As New SqlCeProviderFactory()

        Public Overrides Function CreateConnection() As DbConnection
            Return New SqlCeConnection()
        End Function
    End Class

    ''' <summary>
    ''' Takes MySqlConnector's connection string keys; the database is named with ".sdf" appended
    ''' (Initial Catalog=Detail.sdf) so that LINQ to SQL chooses this provider, and goes without it.
    ''' </summary>
    Public Class SqlCeConnection
        Inherits DbConnection

        Friend ReadOnly Inner As New MySqlConnection()
        Private _connectionString As String

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                _connectionString = value
                Inner.ConnectionString = Regex.Replace(value, "\.sdf\b", "", RegexOptions.IgnoreCase)
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return Inner.Database
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return Inner.DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Inner.ChangeDatabase(databaseName)
        End Sub

        Public Overrides Sub Open()
            Inner.Open()
        End Sub

        Public Overrides Sub Close()
            Inner.Close()
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return New SqlCeTransaction(Me, Inner.BeginTransaction(isolationLevel))
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SqlCeCommand() With {.Connection = Me}
        End Function
    End Class

    Public Class SqlCeTransaction
        Inherits DbTransaction

        Private ReadOnly _connection As SqlCeConnection
        Friend ReadOnly Inner As MySqlTransaction

        Friend Sub New(connection As SqlCeConnection, inner As MySqlTransaction)
            _connection = connection
            Me.Inner = inner
        End Sub

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return Inner.IsolationLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            Inner.Commit()
        End Sub

        Public Overrides Sub Rollback()
            Inner.Rollback()
        End Sub
    End Class

End Namespace
