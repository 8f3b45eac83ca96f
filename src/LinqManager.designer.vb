Option Strict On
Option Explicit On

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Ticket")>  _
Public Class Ticket
    Implements Global.System.ComponentModel.INotifyPropertyChanging, Global.System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As Global.System.ComponentModel.PropertyChangingEventArgs = New Global.System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _id As Integer
    
    Private _idCaisse As Integer
    
    Private _idVendeur As Integer
    
    Private _montant As Decimal
    
    Private _nomClient As String
    
    Private _optionTicket As Global.System.Nullable(Of Integer)
    
    Private _heure As Date
    
    Private _idFidel As Global.System.Nullable(Of Integer)
    
    Private _TicketReglements As Global.System.Data.Linq.EntitySet(Of TicketReglement)
    
    Private _MS_TicketCmdInfo As Global.System.Data.Linq.EntityRef(Of MS_TicketCmdInfo)
    
    Private _TicketLignes As Global.System.Data.Linq.EntitySet(Of TicketLigne)
    
    Private _Caisse As Global.System.Data.Linq.EntityRef(Of Caisse)
    
    Public Sub New()
        MyBase.New
        Me._TicketReglements = New Global.System.Data.Linq.EntitySet(Of TicketReglement)(AddressOf Me.attach_TicketReglements, AddressOf Me.detach_TicketReglements)
        Me._MS_TicketCmdInfo = Nothing
        Me._TicketLignes = New Global.System.Data.Linq.EntitySet(Of TicketLigne)(AddressOf Me.attach_TicketLignes, AddressOf Me.detach_TicketLignes)
        Me._Caisse = Nothing
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set
            If ((Me._id = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idCaisse", DbType:="Int NOT NULL")>  _
    Public Property idCaisse() As Integer
        Get
            Return Me._idCaisse
        End Get
        Set
            If ((Me._idCaisse = value)  _
                        = false) Then
                If Me._Caisse.HasLoadedOrAssignedValue Then
                    Throw New Global.System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._idCaisse = value
                Me.SendPropertyChanged("idCaisse")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idVendeur", DbType:="Int NOT NULL")>  _
    Public Property idVendeur() As Integer
        Get
            Return Me._idVendeur
        End Get
        Set
            If ((Me._idVendeur = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._idVendeur = value
                Me.SendPropertyChanged("idVendeur")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montant", DbType:="Decimal(19,2) NOT NULL")>  _
    Public Property montant() As Decimal
        Get
            Return Me._montant
        End Get
        Set
            If ((Me._montant = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._montant = value
                Me.SendPropertyChanged("montant")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nomClient", DbType:="VarChar(30)")>  _
    Public Property nomClient() As String
        Get
            Return Me._nomClient
        End Get
        Set
            If (String.Equals(Me._nomClient, value) = false) Then
                Me.SendPropertyChanging
                Me._nomClient = value
                Me.SendPropertyChanged("nomClient")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_optionTicket", DbType:="Int")>  _
    Public Property optionTicket() As Global.System.Nullable(Of Integer)
        Get
            Return Me._optionTicket
        End Get
        Set
            If (Me._optionTicket.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._optionTicket = value
                Me.SendPropertyChanged("optionTicket")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_heure", DbType:="DateTime NOT NULL")>  _
    Public Property heure() As Date
        Get
            Return Me._heure
        End Get
        Set
            If ((Me._heure = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._heure = value
                Me.SendPropertyChanged("heure")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idFidel", DbType:="Int")>  _
    Public Property idFidel() As Global.System.Nullable(Of Integer)
        Get
            Return Me._idFidel
        End Get
        Set
            If (Me._idFidel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._idFidel = value
                Me.SendPropertyChanged("idFidel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Ticket_TicketReglement", Storage:="_TicketReglements", ThisKey:="id", OtherKey:="idTicket")>  _
    Public Property TicketReglements() As Global.System.Data.Linq.EntitySet(Of TicketReglement)
        Get
            Return Me._TicketReglements
        End Get
        Set
            Me._TicketReglements.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Ticket_MS_TicketCmdInfo", Storage:="_MS_TicketCmdInfo", ThisKey:="id", OtherKey:="idTicket", IsUnique:=true, IsForeignKey:=false)>  _
    Public Property MS_TicketCmdInfo() As MS_TicketCmdInfo
        Get
            Return Me._MS_TicketCmdInfo.Entity
        End Get
        Set
            Dim previousValue As MS_TicketCmdInfo = Me._MS_TicketCmdInfo.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._MS_TicketCmdInfo.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    Me._MS_TicketCmdInfo.Entity = Nothing
                    previousValue.Ticket = Nothing
                End If
                Me._MS_TicketCmdInfo.Entity = value
                If (Not (value) Is Nothing) Then
                    value.Ticket = Me
                End If
                Me.SendPropertyChanged("MS_TicketCmdInfo")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Ticket_TicketLigne", Storage:="_TicketLignes", ThisKey:="id", OtherKey:="idTicket")>  _
    Public Property TicketLignes() As Global.System.Data.Linq.EntitySet(Of TicketLigne)
        Get
            Return Me._TicketLignes
        End Get
        Set
            Me._TicketLignes.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Caisse_Ticket", Storage:="_Caisse", ThisKey:="idCaisse", OtherKey:="id", IsForeignKey:=true)>  _
    Public Property Caisse() As Caisse
        Get
            Return Me._Caisse.Entity
        End Get
        Set
            Dim previousValue As Caisse = Me._Caisse.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Caisse.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    Me._Caisse.Entity = Nothing
                    previousValue.Ticket.Remove(Me)
                End If
                Me._Caisse.Entity = value
                If (Not (value) Is Nothing) Then
                    value.Ticket.Add(Me)
                    Me._idCaisse = value.id
                Else
                    Me._idCaisse = 0
                End If
                Me.SendPropertyChanged("Caisse")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As Global.System.ComponentModel.PropertyChangingEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    Private Sub attach_TicketReglements(ByVal entity As TicketReglement)
        Me.SendPropertyChanging
        entity.Ticket = Me
    End Sub
    
    Private Sub detach_TicketReglements(ByVal entity As TicketReglement)
        Me.SendPropertyChanging
        entity.Ticket = Nothing
    End Sub
    
    Private Sub attach_TicketLignes(ByVal entity As TicketLigne)
        Me.SendPropertyChanging
        entity.Ticket = Me
    End Sub
    
    Private Sub detach_TicketLignes(ByVal entity As TicketLigne)
        Me.SendPropertyChanging
        entity.Ticket = Nothing
    End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.TicketReglement")>  _
Public Class TicketReglement
    Implements Global.System.ComponentModel.INotifyPropertyChanging, Global.System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As Global.System.ComponentModel.PropertyChangingEventArgs = New Global.System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _id As Long
    
    Private _idTicket As Integer
    
    Private _libelle As String
    
    Private _idTypeRegl As Byte
    
    Private _montant As Decimal
    
    Private _montantDevise As Global.System.Nullable(Of Decimal)
    
    Private _date As Global.System.Nullable(Of Date)
    
    Private _Ticket As Global.System.Data.Linq.EntityRef(Of Ticket)
    
    Public Sub New()
        MyBase.New
        Me._Ticket = Nothing
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property id() As Long
        Get
            Return Me._id
        End Get
        Set
            If ((Me._id = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idTicket", DbType:="Int NOT NULL")>  _
    Public Property idTicket() As Integer
        Get
            Return Me._idTicket
        End Get
        Set
            If ((Me._idTicket = value)  _
                        = false) Then
                If Me._Ticket.HasLoadedOrAssignedValue Then
                    Throw New Global.System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._idTicket = value
                Me.SendPropertyChanged("idTicket")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_libelle", DbType:="VarChar(30) NOT NULL", CanBeNull:=false)>  _
    Public Property libelle() As String
        Get
            Return Me._libelle
        End Get
        Set
            If (String.Equals(Me._libelle, value) = false) Then
                Me.SendPropertyChanging
                Me._libelle = value
                Me.SendPropertyChanged("libelle")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idTypeRegl", DbType:="TinyInt NOT NULL")>  _
    Public Property idTypeRegl() As Byte
        Get
            Return Me._idTypeRegl
        End Get
        Set
            If ((Me._idTypeRegl = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._idTypeRegl = value
                Me.SendPropertyChanged("idTypeRegl")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montant", DbType:="Decimal(19,2) NOT NULL")>  _
    Public Property montant() As Decimal
        Get
            Return Me._montant
        End Get
        Set
            If ((Me._montant = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._montant = value
                Me.SendPropertyChanged("montant")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montantDevise", DbType:="Decimal(19,2)")>  _
    Public Property montantDevise() As Global.System.Nullable(Of Decimal)
        Get
            Return Me._montantDevise
        End Get
        Set
            If (Me._montantDevise.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._montantDevise = value
                Me.SendPropertyChanged("montantDevise")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="date", Storage:="_date", DbType:="DateTime")>  _
    Public Property [date]() As Global.System.Nullable(Of Date)
        Get
            Return Me._date
        End Get
        Set
            If (Me._date.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._date = value
                Me.SendPropertyChanged("date")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Ticket_TicketReglement", Storage:="_Ticket", ThisKey:="idTicket", OtherKey:="id", IsForeignKey:=true, DeleteOnNull:=true, DeleteRule:="CASCADE")>  _
    Public Property Ticket() As Ticket
        Get
            Return Me._Ticket.Entity
        End Get
        Set
            Dim previousValue As Ticket = Me._Ticket.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Ticket.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    Me._Ticket.Entity = Nothing
                    previousValue.TicketReglements.Remove(Me)
                End If
                Me._Ticket.Entity = value
                If (Not (value) Is Nothing) Then
                    value.TicketReglements.Add(Me)
                    Me._idTicket = value.id
                Else
                    Me._idTicket = 0
                End If
                Me.SendPropertyChanged("Ticket")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As Global.System.ComponentModel.PropertyChangingEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.TypeRemise")>  _
Public Class TypeRemise
    Implements Global.System.ComponentModel.INotifyPropertyChanging, Global.System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As Global.System.ComponentModel.PropertyChangingEventArgs = New Global.System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _id As Short
    
    Private _nom As String
    
    Private _visible As Boolean
    
    Private _TicketLignes As Global.System.Data.Linq.EntitySet(Of TicketLigne)
    
    Public Sub New()
        MyBase.New
        Me._TicketLignes = New Global.System.Data.Linq.EntitySet(Of TicketLigne)(AddressOf Me.attach_TicketLignes, AddressOf Me.detach_TicketLignes)
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", DbType:="SmallInt NOT NULL", IsPrimaryKey:=true)>  _
    Public Property id() As Short
        Get
            Return Me._id
        End Get
        Set
            If ((Me._id = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(30) NOT NULL", CanBeNull:=false)>  _
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set
            If (String.Equals(Me._nom, value) = false) Then
                Me.SendPropertyChanging
                Me._nom = value
                Me.SendPropertyChanged("nom")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_visible", DbType:="Bit NOT NULL")>  _
    Public Property visible() As Boolean
        Get
            Return Me._visible
        End Get
        Set
            If ((Me._visible = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._visible = value
                Me.SendPropertyChanged("visible")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="TypeRemise_TicketLigne", Storage:="_TicketLignes", ThisKey:="id", OtherKey:="idTypeRemise")>  _
    Public Property TicketLignes() As Global.System.Data.Linq.EntitySet(Of TicketLigne)
        Get
            Return Me._TicketLignes
        End Get
        Set
            Me._TicketLignes.Assign(value)
        End Set
    End Property
    
    Public Event PropertyChanging As Global.System.ComponentModel.PropertyChangingEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    Private Sub attach_TicketLignes(ByVal entity As TicketLigne)
        Me.SendPropertyChanging
        entity.TypeRemise = Me
    End Sub
    
    Private Sub detach_TicketLignes(ByVal entity As TicketLigne)
        Me.SendPropertyChanging
        entity.TypeRemise = Nothing
    End Sub
End Class
