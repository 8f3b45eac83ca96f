' Part of the SQL Server stand-in (see SqlCeConnection.vb): LINQ to SQL reads rows through the type
' of this exact name in the connection's assembly. It wraps MySqlConnector's reader and converts
' each value to the type LINQ to SQL asks for, as SQL Server's types would give it (MariaDB gives
' COUNT(*) and LAST_INSERT_ID() as 64-bit numbers, bits as TINYINT).
Imports System.Collections
Imports System.Data
Imports System.Data.Common
Imports MySqlConnector

Namespace Global.System.Data.SqlServerCe

    Public Class SqlCeDataReader
        Inherits DbDataReader

        Private ReadOnly Inner As MySqlDataReader

        Friend Sub New(inner As MySqlDataReader)
            Me.Inner = inner
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return Inner.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return Inner.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return Inner.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return Inner.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return Inner.RecordsAffected
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return Inner.GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return Inner.GetValue(Inner.GetOrdinal(name))
            End Get
        End Property

        Public Overrides Sub Close()
            Inner.Close()
        End Sub

        Public Overrides Function GetSchemaTable() As DataTable
            Return Inner.GetSchemaTable()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return Inner.NextResult()
        End Function

        Public Overrides Function Read() As Boolean
            Return Inner.Read()
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return Inner.GetEnumerator()
        End Function

        ''' <summary>
        ''' Any value that Convert accepts is turned into a Boolean here, so a TINYINT 0 gives False
        ''' and 2 gives True. The real SqlCeDataReader refuses a column that is not a bit with
        ''' InvalidCastException.
        ''' </summary>
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Convert.ToBoolean(Inner.GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(Inner.GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return Inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Convert.ToChar(Inner.GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return Inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return Inner.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return Convert.ToDateTime(Inner.GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Convert.ToDecimal(Inner.GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Convert.ToDouble(Inner.GetValue(ordinal))
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return Inner.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Convert.ToSingle(Inner.GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return Inner.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Convert.ToInt16(Inner.GetValue(ordinal))
        End Function

        ''' <summary>
        ''' A 64-bit COUNT(*) above Int32.MaxValue makes Convert.ToInt32 throw OverflowException.
        ''' </summary>
        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Convert.ToInt32(Inner.GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Convert.ToInt64(Inner.GetValue(ordinal))
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return Inner.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Return Inner.GetOrdinal(name)
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return Inner.GetString(ordinal)
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Return Inner.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Return Inner.GetValues(values)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return Inner.IsDBNull(ordinal)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
