''' <summary>
''' Maps dbo.Article, one sellable article of a Model; TicketLigne rows point to it through idArticle.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Article")> _
Public Class Article
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	''' <summary>
	''' One shared PropertyChangingEventArgs with an empty property name is reused for every change,
	''' because SendPropertyChanging never says which property is changing.
	''' </summary>
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Private _id As Long
	
	Private _idMod As Integer
	
	Private _TicketLignes As System.Data.Linq.EntitySet(Of TicketLigne)
	
	''' <summary>
	''' This holds the loaded or assigned Model; idMod is the column value behind it.
	''' </summary>
	Private _Model As System.Data.Linq.EntityRef(Of Model)
	
	Public Sub New()
		MyBase.New
		' The attach and detach callbacks keep each TicketLigne's Article in step when lines are
		' added to or removed from TicketLignes.
		Me._TicketLignes = New System.Data.Linq.EntitySet(Of TicketLigne)(AddressOf Me.attach_TicketLignes, AddressOf Me.detach_TicketLignes)
		Me._Model = Nothing
	End Sub
	
	''' <summary>
	''' The database generates this key, and AutoSync.OnInsert reads the new value back after the
	''' insert. A new Article therefore keeps 0 here until its insert has been submitted.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", DbType:="BigInt NOT NULL IDENTITY", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, IsPrimaryKey:=true, IsDbGenerated:=true)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMod", DbType:="Int NOT NULL")>  _
	Public Property idMod() As Integer
		Get
			Return Me._idMod
		End Get
		Set
			If ((Me._idMod = value)  _
						= false) Then
				' Once Model is loaded or assigned, idMod can no longer be set directly, so the
				' key and the reference cannot disagree. Change Model instead.
				If Me._Model.HasLoadedOrAssignedValue Then
					Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._idMod = value
				Me.SendPropertyChanged("idMod")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Model_Article", Storage:="_Model", ThisKey:="idMod", OtherKey:="id", IsForeignKey:=true)>  _
	Public Property Model() As Model
		Get
			Return Me._Model.Entity
		End Get
		Set
			Dim previousValue As Model = Me._Model.Entity
			' The setter also runs when nothing has been loaded or assigned yet, so assigning
			' Nothing to an unloaded reference still counts as a change.
			If ((Object.Equals(previousValue, value)  _
						= false)  _
						OrElse (Me._Model.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					' The reference is cleared before the old Model's Articles is touched. If that
					' removal sets this property to Nothing again, the setter finds Nothing equal
					' to Nothing with a value already assigned, and does nothing.
					Me._Model.Entity = Nothing
					previousValue.Articles.Remove(Me)
				End If
				Me._Model.Entity = value
				If (Not (value) Is Nothing) Then
					value.Articles.Add(Me)
					' The foreign key follows the new Model, for example a Model with id 7 gives
					' idMod 7. Setting Model to Nothing resets idMod to 0.
					Me._idMod = value.id
				Else
					Me._idMod = 0
				End If
				Me.SendPropertyChanged("Model")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Article_TicketLigne", Storage:="_TicketLignes", ThisKey:="id", OtherKey:="idArticle")>  _
	Public Property TicketLignes() As System.Data.Linq.EntitySet(Of TicketLigne)
		Get
			Return Me._TicketLignes
		End Get
		Set
			' Assign replaces the whole contents of the set, so the attach and detach callbacks
			' run for the lines that are added and removed.
			Me._TicketLignes.Assign(value)
		End Set
	End Property
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	''' <summary>
	''' The event is raised only when a handler is attached, and it always carries the shared
	''' empty-name args.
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
	
	''' <summary>
	''' PropertyChanging is raised on this Article before the added line is pointed at it;
	''' detach_TicketLignes does the same before clearing the line's Article.
	''' </summary>
	Private Sub attach_TicketLignes(ByVal entity As TicketLigne)
		Me.SendPropertyChanging
		entity.Article = Me
	End Sub
	
	Private Sub detach_TicketLignes(ByVal entity As TicketLigne)
		Me.SendPropertyChanging
		entity.Article = Nothing
	End Sub
End Class
