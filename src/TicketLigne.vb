' Maps one line of a ticket in dbo.TicketLigne to a LINQ to SQL entity with three parent links:
' Article, Ticket and TypeRemise. Each scalar setter raises PropertyChanging and PropertyChanged
' around the write and does nothing when the value is unchanged; the three foreign-key setters
' also throw once their parent reference is loaded or assigned. Each association setter removes
' this line from the old parent's TicketLignes collection, adds it to the new parent's and copies
' the parent's id into the key field, so reference, collection and key agree. The line's own id is
' produced by the database on insert.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

<Table(Name:="dbo.TicketLigne")> _
Public Class TicketLigne
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' One shared args object with an empty property name serves every PropertyChanging raise from
    ''' any TicketLigne, so handlers cannot tell which property is changing.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _id As Long

    Private _idTicket As Integer

    Private _idArticle As Long

    Private _pVente As Decimal

    Private _remise As System.Nullable(Of Decimal)

    Private _idTypeRemise As System.Nullable(Of Short)

    Private _TVA As Decimal

    Private _pAchat As Decimal

    Private _idAncienArticle As System.Nullable(Of Long)

    Private _quantite As Decimal

    Private _Article As EntityRef(Of Article)

    Private _Ticket As EntityRef(Of Ticket)

    Private _TypeRemise As EntityRef(Of TypeRemise)

    Public Sub New()
        MyBase.New()
        Me._Article = New EntityRef(Of Article)()
        Me._Ticket = New EntityRef(Of Ticket)()
        Me._TypeRemise = New EntityRef(Of TypeRemise)()
    End Sub

    ''' <summary>
    ''' IsDbGenerated with AutoSync.OnInsert makes the database assign the identity value and LINQ
    ''' to SQL read it back into _id after the insert, so a line built in code keeps id 0 until it
    ''' is submitted unless set by hand.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)> _
    Public Property id() As Long
        Get
            Return Me._id
        End Get
        Set(ByVal value As Long)
            If ((Me._id = value)  _
                        = false) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idTicket", DbType:="Int NOT NULL")> _
    Public Property idTicket() As Integer
        Get
            Return Me._idTicket
        End Get
        Set(ByVal value As Integer)
            If ((Me._idTicket = value)  _
                        = false) Then
                ' Same rule as idArticle and idTypeRemise: with the parent reference loaded or
                ' assigned, a raw key change would disagree with the entity, so it throws and the
                ' Ticket property must be used.
                If Me._Ticket.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idTicket = value
                Me.SendPropertyChanged("idTicket")
            End If
        End Set
    End Property

    <Column(Storage:="_idArticle", DbType:="BigInt NOT NULL")> _
    Public Property idArticle() As Long
        Get
            Return Me._idArticle
        End Get
        Set(ByVal value As Long)
            If ((Me._idArticle = value)  _
                        = false) Then
                If Me._Article.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idArticle = value
                Me.SendPropertyChanged("idArticle")
            End If
        End Set
    End Property

    <Column(Storage:="_pVente", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property pVente() As Decimal
        Get
            Return Me._pVente
        End Get
        Set(ByVal value As Decimal)
            ' The value is stored as given, e.g. 12.345 keeps three places in memory even though
            ' the column has scale 2.
            If ((Me._pVente = value)  _
                        = false) Then
                Me.SendPropertyChanging()
                Me._pVente = value
                Me.SendPropertyChanged("pVente")
            End If
        End Set
    End Property

    <Column(Storage:="_remise", DbType:="Decimal(19,2)")> _
    Public Property remise() As System.Nullable(Of Decimal)
        Get
            Return Me._remise
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            ' Nullable.Equals treats Nothing and 0 as different, so going from no discount to a
            ' discount of 0 raises both events.
            If (Me._remise.Equals(value) = false) Then
                Me.SendPropertyChanging()
                Me._remise = value
                Me.SendPropertyChanged("remise")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so a line may have no discount type at all; the TypeRemise setter stores Nothing
    ''' here when the type is removed.
    ''' </summary>
    <Column(Storage:="_idTypeRemise", DbType:="SmallInt")> _
    Public Property idTypeRemise() As System.Nullable(Of Short)
        Get
            Return Me._idTypeRemise
        End Get
        Set(ByVal value As System.Nullable(Of Short))
            If (Me._idTypeRemise.Equals(value) = false) Then
                If Me._TypeRemise.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idTypeRemise = value
                Me.SendPropertyChanged("idTypeRemise")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal(5,2) holds at most 999.99 in the column.
    ''' </summary>
    <Column(Storage:="_TVA", DbType:="Decimal(5,2) NOT NULL")> _
    Public Property TVA() As Decimal
        Get
            Return Me._TVA
        End Get
        Set(ByVal value As Decimal)
            If ((Me._TVA = value)  _
                        = false) Then
                Me.SendPropertyChanging()
                Me._TVA = value
                Me.SendPropertyChanged("TVA")
            End If
        End Set
    End Property

    <Column(Storage:="_pAchat", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property pAchat() As Decimal
        Get
            Return Me._pAchat
        End Get
        Set(ByVal value As Decimal)
            If ((Me._pAchat = value)  _
                        = false) Then
                Me.SendPropertyChanging()
                Me._pAchat = value
                Me.SendPropertyChanged("pAchat")
            End If
        End Set
    End Property

    <Column(Storage:="_idAncienArticle", DbType:="BigInt")> _
    Public Property idAncienArticle() As System.Nullable(Of Long)
        Get
            Return Me._idAncienArticle
        End Get
        Set(ByVal value As System.Nullable(Of Long))
            If (Me._idAncienArticle.Equals(value) = false) Then
                Me.SendPropertyChanging()
                Me._idAncienArticle = value
                Me.SendPropertyChanged("idAncienArticle")
            End If
        End Set
    End Property

    ''' <summary>
    ''' decimal(9,2) holds at most 9999999.99 and allows fractional quantities such as 1.5.
    ''' </summary>
    <Column(Storage:="_quantite", DbType:="decimal(9,2) NOT NULL")> _
    Public Property quantite() As Decimal
        Get
            Return Me._quantite
        End Get
        Set(ByVal value As Decimal)
            If ((Me._quantite = value)  _
                        = false) Then
                Me.SendPropertyChanging()
                Me._quantite = value
                Me.SendPropertyChanged("quantite")
            End If
        End Set
    End Property

    <Association(Name:="Article_TicketLigne", Storage:="_Article", ThisKey:="idArticle", OtherKey:="id", IsForeignKey:=true)> _
    Public Property Article() As Article
        Get
            Return Me._Article.Entity
        End Get
        Set(ByVal value As Article)
            Dim previousValue As Article = Me._Article.Entity
            ' The second test lets the first assignment run even when the value equals the current
            ' Entity, so the key is written and the reference marked as assigned.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Article.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging()
                ' Entity is cleared before the old article's collection is changed, so any call
                ' back into this setter from that removal finds Entity already Nothing and does no
                ' further work.
                If (Not (previousValue) Is Nothing) Then
                    Me._Article.Entity = Nothing
                    previousValue.TicketLignes.Remove(Me)
                End If
                Me._Article.Entity = value
                If (Not (value) Is Nothing) Then
                    value.TicketLignes.Add(Me)
                    ' The key is written straight to the field because the idArticle setter would
                    ' throw now that Entity is assigned; linking an article with id 1234 sets
                    ' idArticle to 1234 and raises only "Article".
                    Me._idArticle = value.id
                Else
                    ' A detached line carries idArticle 0.
                    Me._idArticle = 0
                End If
                Me.SendPropertyChanged("Article")
            End If
        End Set
    End Property

    <Association(Name:="Ticket_TicketLigne", Storage:="_Ticket", ThisKey:="idTicket", OtherKey:="id", IsForeignKey:=true, DeleteOnNull:=true, DeleteRule:="CASCADE")> _
    Public Property Ticket() As Ticket
        Get
            Return Me._Ticket.Entity
        End Get
        Set(ByVal value As Ticket)
            Dim previousValue As Ticket = Me._Ticket.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Ticket.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging()
                If (Not (previousValue) Is Nothing) Then
                    Me._Ticket.Entity = Nothing
                    previousValue.TicketLignes.Remove(Me)
                End If
                Me._Ticket.Entity = value
                If (Not (value) Is Nothing) Then
                    ' Entity is set before the line joins the new ticket's collection, so any call
                    ' back from that Add sees the line already pointing at this ticket and changes
                    ' nothing.
                    value.TicketLignes.Add(Me)
                    Me._idTicket = value.id
                Else
                    ' The key becomes 0 here; with DeleteOnNull the line is deleted on submit
                    ' rather than saved with ticket 0.
                    Me._idTicket = 0
                End If
                Me.SendPropertyChanged("Ticket")
            End If
        End Set
    End Property

    <Association(Name:="TypeRemise_TicketLigne", Storage:="_TypeRemise", ThisKey:="idTypeRemise", OtherKey:="id", IsForeignKey:=true)> _
    Public Property TypeRemise() As TypeRemise
        Get
            Return Me._TypeRemise.Entity
        End Get
        Set(ByVal value As TypeRemise)
            Dim previousValue As TypeRemise = Me._TypeRemise.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._TypeRemise.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging()
                If (Not (previousValue) Is Nothing) Then
                    Me._TypeRemise.Entity = Nothing
                    previousValue.TicketLignes.Remove(Me)
                End If
                Me._TypeRemise.Entity = value
                If (Not (value) Is Nothing) Then
                    value.TicketLignes.Add(Me)
                    Me._idTypeRemise = value.id
                Else
                    ' Unlike the Article and Ticket links, this key is nullable, so removing the
                    ' type stores Nothing rather than 0 and the row is saved with no discount
                    ' type.
                    Me._idTypeRemise = Nothing
                End If
                Me.SendPropertyChanged("TypeRemise")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Called before each field write, while handlers can still read the old value.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If

    End Sub

    ''' <summary>
    ''' Called after each write with the name the setter passes; a new args object is built for each
    ''' raise.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If

    End Sub

End Class
