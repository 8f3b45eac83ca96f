' Maps one row of dbo.MS_TicketCmdInfo to a LINQ to SQL entity whose key idTicket is also its
' foreign key to a Ticket, so there is at most one such row per ticket id. Each scalar setter
' compares the new value with the stored field, raises PropertyChanging before writing and
' PropertyChanged after, and skips both when nothing changed. The Ticket property keeps both sides
' of the link in step: it detaches the old ticket, attaches the new one and copies its id into the
' key field. Once a Ticket is loaded or assigned, the key can change only through that property.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

<Table(Name:="dbo.MS_TicketCmdInfo")> _
Public Class MS_TicketCmdInfo
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' One shared instance, built once, is passed on every PropertyChanging raise from any
    ''' MS_TicketCmdInfo, so handlers get an empty property name and cannot tell which property is
    ''' about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _idTicket As Integer

    Private _cmdId As String

    Private _marketplace As Integer

    Private _status As Integer

    Private _tracking As String

    Private _idFlux As String

    Private _statusStr As String

    ''' <summary>
    ''' HasLoadedOrAssignedValue on this reference decides whether idTicket may still be set
    ''' directly.
    ''' </summary>
    Private _Ticket As EntityRef(Of Ticket)

    Public Sub New()
        MyBase.New()
        Me._Ticket = New EntityRef(Of Ticket)()
    End Sub

    <Column(Storage:="_idTicket", DbType:="Int NOT NULL", IsPrimaryKey:=true)> _
    Public Property idTicket() As Integer
        Get
            Return Me._idTicket
        End Get
        Set(ByVal value As Integer)
            If ((Me._idTicket = value)  _
                        = false) Then
                ' Once the Ticket reference is loaded or assigned, a new raw key would point at a
                ' different ticket than the entity holds, so the setter throws and the key must be
                ' changed through the Ticket property.
                If Me._Ticket.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idTicket = value
                Me.SendPropertyChanged("idTicket")
            End If
        End Set
    End Property

    <Column(Storage:="_cmdId", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)> _
    Public Property cmdId() As String
        Get
            Return Me._cmdId
        End Get
        Set(ByVal value As String)
            ' String.Equals treats two Nothing values as equal and compares case-sensitively, so
            ' going from "ABC" to "abc" counts as a change and raises both events.
            If (String.Equals(Me._cmdId, value) = false) Then
                Me.SendPropertyChanging()
                Me._cmdId = value
                Me.SendPropertyChanged("cmdId")
            End If
        End Set
    End Property

    <Column(Storage:="_marketplace", DbType:="Int NOT NULL")> _
    Public Property marketplace() As Integer
        Get
            Return Me._marketplace
        End Get
        Set(ByVal value As Integer)
            If ((Me._marketplace = value)  _
                        = false) Then
                Me.SendPropertyChanging()
                Me._marketplace = value
                Me.SendPropertyChanged("marketplace")
            End If
        End Set
    End Property

    <Column(Storage:="_status", DbType:="Int NOT NULL")> _
    Public Property status() As Integer
        Get
            Return Me._status
        End Get
        Set(ByVal value As Integer)
            If ((Me._status = value)  _
                        = false) Then
                Me.SendPropertyChanging()
                Me._status = value
                Me.SendPropertyChanged("status")
            End If
        End Set
    End Property

    <Column(Storage:="_tracking", DbType:="VarChar(50)")> _
    Public Property tracking() As String
        Get
            Return Me._tracking
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._tracking, value) = false) Then
                Me.SendPropertyChanging()
                Me._tracking = value
                Me.SendPropertyChanged("tracking")
            End If
        End Set
    End Property

    <Column(Storage:="_idFlux", DbType:="VarChar(50)")> _
    Public Property idFlux() As String
        Get
            Return Me._idFlux
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._idFlux, value) = false) Then
                Me.SendPropertyChanging()
                Me._idFlux = value
                Me.SendPropertyChanged("idFlux")
            End If
        End Set
    End Property

    <Column(Storage:="_statusStr", DbType:="VarChar(50)")> _
    Public Property statusStr() As String
        Get
            Return Me._statusStr
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._statusStr, value) = false) Then
                Me.SendPropertyChanging()
                Me._statusStr = value
                Me.SendPropertyChanged("statusStr")
            End If
        End Set
    End Property

    <Association(Name:="Ticket_MS_TicketCmdInfo", Storage:="_Ticket", ThisKey:="idTicket", OtherKey:="id", IsForeignKey:=true)> _
    Public Property Ticket() As Ticket
        Get
            Return Me._Ticket.Entity
        End Get
        Set(ByVal value As Ticket)
            Dim previousValue As Ticket = Me._Ticket.Entity
            ' The second test lets the first assignment run even when the value equals the current
            ' Entity, e.g. assigning Nothing to a fresh row, so the key is written and the
            ' reference is marked as assigned.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Ticket.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging()
                ' The old entity is cleared before the old ticket is told, so a call from that
                ' ticket back into this setter finds Entity already Nothing and makes no second
                ' change.
                If (Not (previousValue) Is Nothing) Then
                    Me._Ticket.Entity = Nothing
                    previousValue.MS_TicketCmdInfo = Nothing
                End If
                Me._Ticket.Entity = value
                If (Not (value) Is Nothing) Then
                    value.MS_TicketCmdInfo = Me
                    ' The key field is written directly, skipping the idTicket setter, which would
                    ' throw now that Entity is assigned; linking a ticket with id 42 sets idTicket
                    ' to 42, and only "Ticket" is announced, not "idTicket".
                    Me._idTicket = value.id
                Else
                    ' An unlinked row carries idTicket 0.
                    Me._idTicket = 0
                End If
                Me.SendPropertyChanged("Ticket")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Called by every setter before its field is written, while handlers can still read the old
    ''' value.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If

    End Sub

    ''' <summary>
    ''' Called after the field is written, with the name each setter passes; a new args object is
    ''' built for each raise.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If

    End Sub

End Class
