''' <summary>
''' Maps dbo.FournMag, the supplier that Model rows point to through idFourn.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.FournMag")> _
Public Class FournMag
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	''' <summary>
	''' One shared PropertyChangingEventArgs with an empty name serves every change notification.
	''' </summary>
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Private _id As Integer
	
	''' <summary>
	''' This holds the Model rows whose idFourn equals this id, through the FournMag_Model
	''' association.
	''' </summary>
	Private _Models As System.Data.Linq.EntitySet(Of Model)
	
	Public Sub New()
		MyBase.New
		' The callbacks keep each Model's FournMag reference in step with membership in Models.
		Me._Models = New System.Data.Linq.EntitySet(Of Model)(AddressOf Me.attach_Models, AddressOf Me.detach_Models)
	End Sub
	
	''' <summary>
	''' The database does not generate this key, so it must be set before an insert; it defaults to
	''' 0.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			' Events are raised only when the value really changes.
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="FournMag_Model", Storage:="_Models", ThisKey:="id", OtherKey:="idFourn")>  _
	Public Property Models() As System.Data.Linq.EntitySet(Of Model)
		Get
			Return Me._Models
		End Get
		Set
			' Assign replaces the set's contents, running attach_Models or detach_Models for each
			' Model that enters or leaves.
			Me._Models.Assign(value)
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
	
	''' <summary>
	''' PropertyChanging is raised on this supplier, then the Model is pointed at it; detach_Models
	''' clears the Model's FournMag the same way.
	''' </summary>
	Private Sub attach_Models(ByVal entity As Model)
		Me.SendPropertyChanging
		entity.FournMag = Me
	End Sub
	
	Private Sub detach_Models(ByVal entity As Model)
		Me.SendPropertyChanging
		entity.FournMag = Nothing
	End Sub
End Class
