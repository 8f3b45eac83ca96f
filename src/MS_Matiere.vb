''' <summary>
''' Maps one row of dbo.MS_Matiere for LINQ to SQL: a database-generated id, a required matiere text
''' of up to 250 characters, and the MS_Model rows whose idMatiere equals this id. Each column
''' setter does nothing when the value is unchanged. Otherwise it raises PropertyChanging before
''' storing and PropertyChanged after, so a change tracker sees the old value first.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.MS_Matiere")> _
Public Class MS_Matiere
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	''' <summary>
	''' One shared argument with an empty property name serves every PropertyChanging call, so no
	''' argument object is allocated per change.
	''' </summary>
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Private _id As Integer
	
	Private _matiere As String
	
	Private _MS_Models As System.Data.Linq.EntitySet(Of MS_Model)
	
	Public Sub New()
		MyBase.New
		' The set calls attach_MS_Models when an MS_Model is added and detach_MS_Models when one
		' is removed, so each child's MS_Matiere link follows the collection.
		Me._MS_Models = New System.Data.Linq.EntitySet(Of MS_Model)(AddressOf Me.attach_MS_Models, AddressOf Me.detach_MS_Models)
	End Sub
	
	''' <summary>
	''' The database fills in this value on insert, and AutoSync copies it back afterwards.
	''' </summary>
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_matiere", DbType:="VarChar(250) NOT NULL", CanBeNull:=false)>  _
	Public Property matiere() As String
		Get
			Return Me._matiere
		End Get
		Set
			If (String.Equals(Me._matiere, value) = false) Then
				Me.SendPropertyChanging
				Me._matiere = value
				Me.SendPropertyChanged("matiere")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="MS_Matiere_MS_Model", Storage:="_MS_Models", ThisKey:="id", OtherKey:="idMatiere")>  _
	Public Property MS_Models() As System.Data.Linq.EntitySet(Of MS_Model)
		Get
			Return Me._MS_Models
		End Get
		Set
			' Assign replaces the contents rather than the set object, so the callbacks wired in
			' the constructor stay attached.
			Me._MS_Models.Assign(value)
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
	''' PropertyChanging is raised on this parent before the child is pointed back at it.
	''' </summary>
	Private Sub attach_MS_Models(ByVal entity As MS_Model)
		Me.SendPropertyChanging
		entity.MS_Matiere = Me
	End Sub
	
	Private Sub detach_MS_Models(ByVal entity As MS_Model)
		Me.SendPropertyChanging
		entity.MS_Matiere = Nothing
	End Sub
End Class
