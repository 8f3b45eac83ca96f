' Maps a LINQ to SQL entity for the dbo.Caisse table and holds shared lookup data in the defs
' module. Caisse raises PropertyChanging before and PropertyChanged after each real value change,
' so a tracking DataContext can record original values. Its Ticket set keeps each Ticket's Caisse
' reference in step through attach and detach callbacks. The defs dictionaries, connection string
' and gOpt stay empty or Nothing until InitLengowData runs, and that call must happen once before
' GetMarketInfo or the Sizes and SCat lookups are used.
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
Imports System.Data.Linq

<Table(Name:="dbo.Caisse")> _
Public Class Caisse
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Private _id As Integer

    Private _idMag As Integer

    Private _date As Date

    Private _fondCaisse As Decimal

    Private _closed As Boolean

    Private _closedTime As System.Nullable(Of Date)

    Private _commentaire As String

    Private _Ticket As EntitySet(Of Ticket)

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' One shared args instance with an empty property name serves every PropertyChanging raise, so
    ''' no allocation happens per change, and listeners are not told which property is changing.
    ''' </summary>
    Shared emptyChangingEventArgs As New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Public Sub New()
        MyBase.New()
        ' The callbacks make adding or removing a Ticket through this set assign or clear that
        ' Ticket's Caisse reference.
        Me._Ticket = New EntitySet(Of Ticket)(AddressOf Me.attach_Ticket, AddressOf Me.detach_Ticket)

    End Sub

    ''' <summary>
    ''' The database generates this identity, and AutoSync.OnInsert copies the value back after
    ''' insert, so a new object keeps the Integer default of 0 until it is submitted.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' The setter notifies only on a real change, so assigning the current value raises no
            ' events and does not mark the entity changed.
            If ((Me._id = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idMag", DbType:="Int NOT NULL")> _
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer)
            If ((Me._idMag = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idMag = value
                Me.SendPropertyChanged("idMag")
            End If
        End Set
    End Property

    <Column(Name:="date", Storage:="_date", DbType:="DateTime NOT NULL")> _
    Public Property [date]() As Date
        Get
            Return Me._date
        End Get
        Set(ByVal value As Date)
            If (Me._date <> value) Then
                Me.SendPropertyChanging()
                Me._date = value
                Me.SendPropertyChanged("date")
            End If
        End Set
    End Property

    <Column(Storage:="_fondCaisse", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property fondCaisse() As Decimal
        Get
            Return Me._fondCaisse
        End Get
        Set(ByVal value As Decimal)
            If (Me._fondCaisse <> value) Then
                Me.SendPropertyChanging()
                Me._fondCaisse = value
                Me.SendPropertyChanged("fondCaisse")
            End If
        End Set
    End Property

    <Column(Storage:="_closed", DbType:="Bit NOT NULL")> _
    Public Property closed() As Boolean
        Get
            Return Me._closed
        End Get
        Set(ByVal value As Boolean)
            If ((Me._closed = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._closed = value
                Me.SendPropertyChanged("closed")
            End If
        End Set
    End Property

    <Column(Storage:="_closedTime", DbType:="DateTime")> _
    Public Property closedTime() As System.Nullable(Of Date)
        Get
            Return Me._closedTime
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            ' Nullable Equals treats two Nothing values as equal and Nothing versus a date as
            ' different, so both setting and clearing closedTime notify.
            If (Me._closedTime.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._closedTime = value
                Me.SendPropertyChanged("closedTime")
            End If
        End Set
    End Property

    <Column(Storage:="_commentaire", DbType:="VarChar(250)")> _
    Public Property commentaire() As String
        Get
            Return Me._commentaire
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side without throwing, and
            ' Nothing and an empty string count as different values.
            If (String.Equals(Me._commentaire, value) = False) Then
                Me.SendPropertyChanging()
                Me._commentaire = value
                Me.SendPropertyChanged("commentaire")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links Caisse.id to Ticket.idCaisse, so this set holds the Tickets whose idCaisse equals this
    ''' id.
    ''' </summary>
    <Association(Name:="Caisse_Ticket", Storage:="_Ticket", ThisKey:="id", OtherKey:="idCaisse")> _
    Public Property Ticket() As EntitySet(Of Ticket)
        Get
            Return Me._Ticket
        End Get
        Set(ByVal value As EntitySet(Of Ticket))
            ' Assign replaces the contents of the existing set instead of swapping the instance,
            ' so the attach and detach callbacks stay wired.
            Me._Ticket.Assign(value)
        End Set
    End Property

    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the event's backing delegate, which is Nothing while no handler
        ' is attached.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

    Private Sub attach_Ticket(ByVal entity As Ticket)
        ' Raising PropertyChanging first lets a tracker record this Caisse as changing before the
        ' relation is altered.
        Me.SendPropertyChanging()
        entity.Caisse = Me
    End Sub

    Private Sub detach_Ticket(ByVal entity As Ticket)
        Me.SendPropertyChanging()
        entity.Caisse = Nothing
    End Sub
End Class

Public Module defs

    ''' <summary>
    ''' Values are explicit so they map to fixed integers, with two negative values outside the 0 to
    ''' 13 range.
    ''' </summary>
    Public Enum StatusEnum
        NoStatus = -1
        NoMarketPlace = -2
        NoAction = 0
        ToCreate = 1
        Created = 2
        ReadyToPrepare = 3
        Refused = 4
        ToShip = 5
        ShipPrepare = 6
        Shipped = 7
        NotShipped = 8
        ToCancel = 9
        Canceled = 10
        AskRefund = 11
        Refunded = 12
        NotRefunded = 13
    End Enum

    Public Enum MarketEnum
        LaRedoute
        cDiscount
        Amazon
        PriceMinister
        RueDuCommerce
    End Enum

    Public Class cMarketInfo
        Public marketId As MarketEnum
        Public marketName As String
        Public marketURL As String
    End Class

    ''' <summary>
    ''' Filled only by InitLengowData, so GetMarketInfo finds nothing before that call.
    ''' </summary>
    Public Markets As New Dictionary(Of MarketEnum, cMarketInfo)

    Public Const cstIdMag As Integer = 48
    Public Const cstIdClient As Integer = 2955
    Public Const cstIdArtSpecial As Int64 = 26759

    Public Sizes As New Dictionary(Of String, String)
    Public SCat As New Dictionary(Of String, String)
    Public cxString As String
    Public gOpt As cLengowOptions

    Public Function GetDec(str As String) As Decimal
        ' Dots become commas before CDec, which parses with the current culture; under a
        ' comma-decimal culture, "12.50" becomes "12,50" and gives 12.5. Empty or non-numeric text
        ' throws.
        Return CDec(str.Replace(".", ","))
    End Function

    Public Sub InitLengowData(cxStr As String)

        cxString = cxStr
        ' Dictionary.Add throws on a duplicate key, so a second InitLengowData call fails here.
        Sizes.Add("37/38", "S-37/38")
        Sizes.Add("39/40", "M-39/40")
        Sizes.Add("41/42", "L-41/42")
        Sizes.Add("43/44", "XL-43/44")
        Sizes.Add("45/46", "XXL-45/46")
        Sizes.Add("47/48", "XXXL-47/48")

        ' Several keys may map to the same value, as with both SLIM keys.
        SCat.Add("CLAS POL/COTON", "COUPE REGULAR (DROITE)")
        SCat.Add("CLAS 100%COTON", "COUPE REGULAR (DROITE)")
        SCat.Add("SLIM", "COUPE SLIM FIT (CINTREE)")
        SCat.Add("SLIM 100%COTON", "COUPE SLIM FIT (CINTREE)")


        ' Markets

        ' Laredoute
        Markets.Add(MarketEnum.LaRedoute, New cMarketInfo With {.marketId = MarketEnum.LaRedoute, .marketName = "Laredoute", .marketURL = "laredoute"})

        ' Cdiscount
        Markets.Add(MarketEnum.cDiscount, New cMarketInfo With {.marketId = MarketEnum.cDiscount, .marketName = "Cdiscount", .marketURL = "cdiscount"})

        ' Amazon
        Markets.Add(MarketEnum.Amazon, New cMarketInfo With {.marketId = MarketEnum.Amazon, .marketName = "Amazon", .marketURL = "amazon"})

        ' PriceMinister
        Markets.Add(MarketEnum.PriceMinister, New cMarketInfo With {.marketId = MarketEnum.PriceMinister, .marketName = "PriceMinister", .marketURL = "priceminister"})

        ' Rueducommerce
        Markets.Add(MarketEnum.RueDuCommerce, New cMarketInfo With {.marketId = MarketEnum.RueDuCommerce, .marketName = "Rueducommerce", .marketURL = "rdc"})

        ' A new options object replaces any previous one.
        gOpt = New cLengowOptions

    End Sub

    Public Function GetMarketInfo(marketName As String) As cMarketInfo

        Try
            ' Matches case-insensitively on marketName only, so "AMAZON" finds the Amazon entry
            ' but "rdc", a marketURL, finds nothing. First throws when there is no match and a
            ' Nothing argument throws on ToLower; the Catch turns either into a Nothing result.
            Return Markets.First(Function(k) k.Value.marketName.ToLower = marketName.ToLower).Value
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

End Module
