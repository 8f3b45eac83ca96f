''' <summary>
''' Maps dbo.StockMag, the stock of one article in one shop, kept by the procedure UpdateStockFromTicket.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.StockMag")> _
Public Class StockMag
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	''' <summary>
	''' One shared PropertyChangingEventArgs with an empty name serves every change notification.
	''' </summary>
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Private _idMag As Integer
	
	''' <summary>
	''' This column is part of the key together with idMag. No association is mapped, so there is no
	''' Article reference here, only the raw id.
	''' </summary>
	Private _idArticle As Long
	
	Private _stock As Decimal
	
	Public Sub New()
		MyBase.New
	End Sub
	
	''' <summary>
	''' idMag and idArticle together form the primary key, so each pair of shop and article has one
	''' row. Neither is generated by the database.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMag", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property idMag() As Integer
		Get
			Return Me._idMag
		End Get
		Set
			If ((Me._idMag = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idArticle", DbType:="BigInt NOT NULL", IsPrimaryKey:=true)>  _
	Public Property idArticle() As Long
		Get
			Return Me._idArticle
		End Get
		Set
			If ((Me._idArticle = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idArticle = value
				Me.SendPropertyChanged("idArticle")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Decimal(9,2) holds at most seven integer digits and two decimals, for example 1234567.89.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_stock", DbType:="Decimal(9,2) NOT NULL")>  _
	Public Property stock() As Decimal
		Get
			Return Me._stock
		End Get
		Set
			' Events are raised only on a real change, so writing the same stock leaves the row
			' unmarked for update.
			If ((Me._stock = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._stock = value
				Me.SendPropertyChanged("stock")
			End If
		End Set
	End Property
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	''' <summary>
	''' The event is raised only when a handler is attached.
	''' </summary>
	Protected Overridable Sub SendPropertyChanging()
		If ((Me.PropertyChangingEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If ((Me.PropertyChangedEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
