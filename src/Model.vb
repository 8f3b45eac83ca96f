''' <summary>
''' Maps one row of dbo.Model for LINQ to SQL: its own columns, two child collections (MS_Model and
''' Article rows whose idMod equals id) and two parent references (SousCategorie through idSCat,
''' FournMag through idFourn). Each column setter raises PropertyChanging and PropertyChanged only
''' when the value differs. The parent-reference setters keep three things in step: the reference,
''' the parent's Models collection and the foreign-key field. Once a parent reference is loaded or
''' assigned, its foreign-key id property can no longer be set directly.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Model")> _
Public Class Model
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Private _id As Integer
	
	Private _nom As String
	
	Private _idSCat As Integer
	
	Private _idFourn As Integer
	
	Private _imageFile As String
	
	Private _idGri1 As Integer
	
	Private _idGri2 As System.Nullable(Of Integer)
	
	Private _observations As String
	
	Private _visible As Boolean
	
	Private _compteNat As String
	
	Private _compteExport As String
	
	Private _compteCE As String
	
	Private _compteFRExo As String
	
	Private _MS_Models As System.Data.Linq.EntitySet(Of MS_Model)
	
	Private _Articles As System.Data.Linq.EntitySet(Of Article)
	
	Private _SousCategorie As System.Data.Linq.EntityRef(Of SousCategorie)
	
	Private _FournMag As System.Data.Linq.EntityRef(Of FournMag)
	
	Public Sub New()
		MyBase.New
		' The sets call the attach and detach methods at the bottom whenever a child is added or
		' removed, which points the child's Model back at this object or clears it.
		Me._MS_Models = New System.Data.Linq.EntitySet(Of MS_Model)(AddressOf Me.attach_MS_Models, AddressOf Me.detach_MS_Models)
		Me._Articles = New System.Data.Linq.EntitySet(Of Article)(AddressOf Me.attach_Articles, AddressOf Me.detach_Articles)
		' Both references start with no loaded or assigned value. Because of this, the idSCat and
		' idFourn setters accept a new key until a parent is loaded or set.
		Me._SousCategorie = Nothing
		Me._FournMag = Nothing
	End Sub
	
	''' <summary>
	''' The database generates the id on insert, and AutoSync writes it back into _id once the
	''' insert completes.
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(25) NOT NULL", CanBeNull:=false)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idSCat", DbType:="Int NOT NULL")>  _
	Public Property idSCat() As Integer
		Get
			Return Me._idSCat
		End Get
		Set
			If ((Me._idSCat = value)  _
						= false) Then
				' After SousCategorie has been loaded or assigned, changing only the key would
				' leave the reference pointing at a different row. So this throws, and the caller
				' must set SousCategorie instead.
				If Me._SousCategorie.HasLoadedOrAssignedValue Then
					Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._idSCat = value
				Me.SendPropertyChanged("idSCat")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idFourn", DbType:="Int NOT NULL")>  _
	Public Property idFourn() As Integer
		Get
			Return Me._idFourn
		End Get
		Set
			If ((Me._idFourn = value)  _
						= false) Then
				' The same rule applies to FournMag: once it is loaded or assigned, the key can
				' only change through that property.
				If Me._FournMag.HasLoadedOrAssignedValue Then
					Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._idFourn = value
				Me.SendPropertyChanged("idFourn")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_imageFile", DbType:="VarChar(256)")>  _
	Public Property imageFile() As String
		Get
			Return Me._imageFile
		End Get
		Set
			If (String.Equals(Me._imageFile, value) = false) Then
				Me.SendPropertyChanging
				Me._imageFile = value
				Me.SendPropertyChanged("imageFile")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idGri1", DbType:="Int NOT NULL")>  _
	Public Property idGri1() As Integer
		Get
			Return Me._idGri1
		End Get
		Set
			If ((Me._idGri1 = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idGri1 = value
				Me.SendPropertyChanged("idGri1")
			End If
		End Set
	End Property
	
	''' <summary>
	''' This is the only nullable integer column. Setting Nothing leaves the column empty rather
	''' than storing 0.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idGri2", DbType:="Int")>  _
	Public Property idGri2() As System.Nullable(Of Integer)
		Get
			Return Me._idGri2
		End Get
		Set
			' Nullable Equals treats two empty values as equal. Setting Nothing twice therefore
			' raises events only the first time.
			If (Me._idGri2.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._idGri2 = value
				Me.SendPropertyChanged("idGri2")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_observations", DbType:="VarChar(255)")>  _
	Public Property observations() As String
		Get
			Return Me._observations
		End Get
		Set
			If (String.Equals(Me._observations, value) = false) Then
				Me.SendPropertyChanging
				Me._observations = value
				Me.SendPropertyChanged("observations")
			End If
		End Set
	End Property
	
	''' <summary>
	''' The column is Bit NOT NULL, so visible always holds True or False and is never empty.
	''' </summary>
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
	
	''' <summary>
	''' compteNat, compteExport, compteCE and compteFRExo are each limited to 13 characters and may
	''' be null.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_compteNat", DbType:="VarChar(13)")>  _
	Public Property compteNat() As String
		Get
			Return Me._compteNat
		End Get
		Set
			If (String.Equals(Me._compteNat, value) = false) Then
				Me.SendPropertyChanging
				Me._compteNat = value
				Me.SendPropertyChanged("compteNat")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_compteExport", DbType:="VarChar(13)")>  _
	Public Property compteExport() As String
		Get
			Return Me._compteExport
		End Get
		Set
			If (String.Equals(Me._compteExport, value) = false) Then
				Me.SendPropertyChanging
				Me._compteExport = value
				Me.SendPropertyChanged("compteExport")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_compteCE", DbType:="VarChar(13)")>  _
	Public Property compteCE() As String
		Get
			Return Me._compteCE
		End Get
		Set
			If (String.Equals(Me._compteCE, value) = false) Then
				Me.SendPropertyChanging
				Me._compteCE = value
				Me.SendPropertyChanged("compteCE")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_compteFRExo", DbType:="VarChar(13)")>  _
	Public Property compteFRExo() As String
		Get
			Return Me._compteFRExo
		End Get
		Set
			If (String.Equals(Me._compteFRExo, value) = false) Then
				Me.SendPropertyChanging
				Me._compteFRExo = value
				Me.SendPropertyChanged("compteFRExo")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Model_MS_Model", Storage:="_MS_Models", ThisKey:="id", OtherKey:="idMod")>  _
	Public Property MS_Models() As System.Data.Linq.EntitySet(Of MS_Model)
		Get
			Return Me._MS_Models
		End Get
		Set
			Me._MS_Models.Assign(value)
		End Set
	End Property
	
	''' <summary>
	''' Articles join on the same id and idMod pair as MS_Models but are a separate collection with
	''' their own callbacks.
	''' </summary>
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Model_Article", Storage:="_Articles", ThisKey:="id", OtherKey:="idMod")>  _
	Public Property Articles() As System.Data.Linq.EntitySet(Of Article)
		Get
			Return Me._Articles
		End Get
		Set
			Me._Articles.Assign(value)
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="SousCategorie_Model", Storage:="_SousCategorie", ThisKey:="idSCat", OtherKey:="id", IsForeignKey:=true)>  _
	Public Property SousCategorie() As SousCategorie
		Get
			Return Me._SousCategorie.Entity
		End Get
		Set
			Dim previousValue As SousCategorie = Me._SousCategorie.Entity
			' The second test forces the first assignment through even when the value equals the
			' current one. For example, setting Nothing on a reference never loaded still marks it
			' as assigned and resets _idSCat to 0.
			If ((Object.Equals(previousValue, value)  _
						= false)  _
						OrElse (Me._SousCategorie.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					' The reference is cleared before calling Remove. If removal from the old
					' parent's Models sets this property back to Nothing, the setter then finds no
					' previous value and changes nothing further.
					Me._SousCategorie.Entity = Nothing
					previousValue.Models.Remove(Me)
				End If
				Me._SousCategorie.Entity = value
				If (Not (value) Is Nothing) Then
					' With a new parent whose id is 7, this adds the object to that parent's
					' Models and sets _idSCat to 7. Setting Nothing instead sets _idSCat to 0.
					value.Models.Add(Me)
					' The key is written to the field, not the idSCat property. That property
					' would throw here because the reference now has an assigned value.
					Me._idSCat = value.id
				Else
					Me._idSCat = 0
				End If
				Me.SendPropertyChanged("SousCategorie")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="FournMag_Model", Storage:="_FournMag", ThisKey:="idFourn", OtherKey:="id", IsForeignKey:=true)>  _
	Public Property FournMag() As FournMag
		Get
			Return Me._FournMag.Entity
		End Get
		Set
			Dim previousValue As FournMag = Me._FournMag.Entity
			' Same sequence as SousCategorie: detach from the old parent, attach to the new one,
			' then copy its id into _idFourn (0 when Nothing), bypassing the throwing idFourn
			' setter.
			If ((Object.Equals(previousValue, value)  _
						= false)  _
						OrElse (Me._FournMag.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					Me._FournMag.Entity = Nothing
					previousValue.Models.Remove(Me)
				End If
				Me._FournMag.Entity = value
				If (Not (value) Is Nothing) Then
					value.Models.Add(Me)
					Me._idFourn = value.id
				Else
					Me._idFourn = 0
				End If
				Me.SendPropertyChanged("FournMag")
			End If
		End Set
	End Property
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	''' <summary>
	''' Notifications are raised only when a handler is attached. The shared empty-name argument
	''' tells listeners that something is about to change, without naming the property.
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
	''' When an MS_Model enters MS_Models, this raises PropertyChanging on the parent and then sets
	''' the child's Model to this object.
	''' </summary>
	Private Sub attach_MS_Models(ByVal entity As MS_Model)
		Me.SendPropertyChanging
		entity.Model = Me
	End Sub
	
	''' <summary>
	''' When an MS_Model leaves MS_Models, its Model is cleared after this parent raises
	''' PropertyChanging.
	''' </summary>
	Private Sub detach_MS_Models(ByVal entity As MS_Model)
		Me.SendPropertyChanging
		entity.Model = Nothing
	End Sub
	
	''' <summary>
	''' Articles follow the same rule: adding one to the set points its Model at this object.
	''' </summary>
	Private Sub attach_Articles(ByVal entity As Article)
		Me.SendPropertyChanging
		entity.Model = Me
	End Sub
	
	''' <summary>
	''' Removing an Article from the set clears its Model after this parent raises PropertyChanging.
	''' </summary>
	Private Sub detach_Articles(ByVal entity As Article)
		Me.SendPropertyChanging
		entity.Model = Nothing
	End Sub
End Class
