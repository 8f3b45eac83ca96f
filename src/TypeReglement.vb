' Maps dbo.TypeReglement, a table of an integer id and a required name, to a LINQ to SQL entity
' with no associations. Each setter raises PropertyChanging before writing and PropertyChanged
' after, and skips both when the value is unchanged.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

<Table(Name:="dbo.TypeReglement")> _
Public Class TypeReglement
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _idTypeRegl As Integer

    Private _NameTypeRegl As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The key is not database-generated, so the caller must set idTypeRegl before inserting; a new
    ''' object otherwise carries 0.
    ''' </summary>
    <Column(Storage:="_idTypeRegl", DbType:="Int NOT NULL", IsPrimaryKey:=true)> _
    Public Property idTypeRegl() As Integer
        Get
            Return Me._idTypeRegl
        End Get
        Set(ByVal value As Integer)
            If ((Me._idTypeRegl = value)  _
                        = false) Then
                Me.SendPropertyChanging()
                Me._idTypeRegl = value
                Me.SendPropertyChanged("idTypeRegl")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column is NOT NULL, so a row saved with Nothing here is rejected by the database; a
    ''' String.Equals comparison that is case-sensitive decides whether a change is raised.
    ''' </summary>
    <Column(Storage:="_NameTypeRegl", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)> _
    Public Property NameTypeRegl() As String
        Get
            Return Me._NameTypeRegl
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._NameTypeRegl, value) = false) Then
                Me.SendPropertyChanging()
                Me._NameTypeRegl = value
                Me.SendPropertyChanged("NameTypeRegl")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised before the field write with the shared empty-name args, so handlers cannot tell which
    ''' property is changing.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If

    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If

    End Sub

End Class
