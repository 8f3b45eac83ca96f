<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.MS_Options")> _
Public Class MS_Option
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	''' <summary>
	''' Maps one row of dbo.MS_Options, a name and value pair keyed by nom, for LINQ to SQL change
	''' tracking. It has no associations, so the constructor has nothing to wire. Each setter raises
	''' PropertyChanging before storing and PropertyChanged after, and only when the value differs.
	''' </summary>
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Private _nom As String
	
	Private _valeur As String
	
	Public Sub New()
		MyBase.New
	End Sub
	
	''' <summary>
	''' nom is the primary key column, limited to 50 characters and never null.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=false, IsPrimaryKey:=true)>  _
	Public Property nom() As String
		Get
			Return Me._nom
		End Get
		Set
			' String.Equals compares ordinally and with case, so renaming "abc" to "ABC" counts as
			' a change and raises both events; two Nothing values are equal and raise none.
			If (String.Equals(Me._nom, value) = false) Then
				Me.SendPropertyChanging
				Me._nom = value
				Me.SendPropertyChanged("nom")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_valeur", DbType:="VarChar(500) NOT NULL", CanBeNull:=false)>  _
	Public Property valeur() As String
		Get
			Return Me._valeur
		End Get
		Set
			' valeur is limited to 500 characters; the same ordinal comparison decides whether the
			' events are raised.
			If (String.Equals(Me._valeur, value) = false) Then
				Me.SendPropertyChanging
				Me._valeur = value
				Me.SendPropertyChanged("valeur")
			End If
		End Set
	End Property
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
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
