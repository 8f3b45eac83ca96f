' Defines the LINQ to SQL data context for the database named by the attribute, plus one mapped
' entity. The context exposes one Table property per entity type through GetTable, and wraps a
' stored procedure whose output parameter is copied back to the caller. MS_Model maps its columns
' through attributes and keeps two foreign-key references in EntityRef fields. Its property
' setters raise PropertyChanging before and PropertyChanged after each change, which is how the
' context's change tracking sees edits before SubmitChanges.
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
Imports System.Data.Linq

<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")> _
Public Class dcLengowDataContext
    Inherits System.Data.Linq.DataContext

    ''' <summary>
    ''' A single shared AttributeMappingSource is reused by every instance, so mapping metadata read
    ''' from the attributes is built once per type instead of per context.
    ''' </summary>
    Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New AttributeMappingSource()

    ''' <summary>
    ''' Without arguments, the connection string comes from the application settings.
    ''' </summary>
    Public Sub New()
        MyBase.New(My.MySettings.Default.DetailConnectionString, mappingSource)
    End Sub

    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As System.Data.IDbConnection)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' The mappingSource parameter shadows the shared field, so this overload uses the caller's
    ''' mapping instead of the attribute mapping.
    ''' </summary>
    Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' Each Table property returns the context's table for that entity type; queries on it run only
    ''' when enumerated, and inserts or deletes on it take effect at SubmitChanges.
    ''' </summary>
    Public ReadOnly Property MS_Models() As System.Data.Linq.Table(Of MS_Model)
        Get
            Return Me.GetTable(Of MS_Model)()
        End Get
    End Property

    Public ReadOnly Property MS_Matieres() As System.Data.Linq.Table(Of MS_Matiere)
        Get
            Return Me.GetTable(Of MS_Matiere)()
        End Get
    End Property

    Public ReadOnly Property MS_Options() As System.Data.Linq.Table(Of MS_Option)
        Get
            Return Me.GetTable(Of MS_Option)()
        End Get
    End Property

    Public ReadOnly Property Models() As System.Data.Linq.Table(Of Model)
        Get
            Return Me.GetTable(Of Model)()
        End Get
    End Property

    Public ReadOnly Property SousCategories() As System.Data.Linq.Table(Of SousCategorie)
        Get
            Return Me.GetTable(Of SousCategorie)()
        End Get
    End Property

    Public ReadOnly Property Categories() As System.Data.Linq.Table(Of Categorie)
        Get
            Return Me.GetTable(Of Categorie)()
        End Get
    End Property

    Public ReadOnly Property couleurs() As System.Data.Linq.Table(Of couleur)
        Get
            Return Me.GetTable(Of couleur)()
        End Get
    End Property

    Public ReadOnly Property Articles() As System.Data.Linq.Table(Of Article)
        Get
            Return Me.GetTable(Of Article)()
        End Get
    End Property

    Public ReadOnly Property Tailles() As System.Data.Linq.Table(Of Taille)
        Get
            Return Me.GetTable(Of Taille)()
        End Get
    End Property

    Public ReadOnly Property StockMags() As System.Data.Linq.Table(Of StockMag)
        Get
            Return Me.GetTable(Of StockMag)()
        End Get
    End Property

    Public ReadOnly Property FournMags() As System.Data.Linq.Table(Of FournMag)
        Get
            Return Me.GetTable(Of FournMag)()
        End Get
    End Property

    Public ReadOnly Property Tickets() As System.Data.Linq.Table(Of Ticket)
        Get
            Return Me.GetTable(Of Ticket)()
        End Get
    End Property

    Public ReadOnly Property TicketReglements() As System.Data.Linq.Table(Of TicketReglement)
        Get
            Return Me.GetTable(Of TicketReglement)()
        End Get
    End Property

    Public ReadOnly Property TypeRemises() As System.Data.Linq.Table(Of TypeRemise)
        Get
            Return Me.GetTable(Of TypeRemise)()
        End Get
    End Property

    Public ReadOnly Property TypeReglements() As System.Data.Linq.Table(Of TypeReglement)
        Get
            Return Me.GetTable(Of TypeReglement)()
        End Get
    End Property

    Public ReadOnly Property MS_TicketCmdInfos() As System.Data.Linq.Table(Of MS_TicketCmdInfo)
        Get
            Return Me.GetTable(Of MS_TicketCmdInfo)()
        End Get
    End Property

    Public ReadOnly Property TicketLignes() As System.Data.Linq.Table(Of TicketLigne)
        Get
            Return Me.GetTable(Of TicketLigne)()
        End Get
    End Property

    Public ReadOnly Property Caisse() As System.Data.Linq.Table(Of Caisse)
        Get
            Return Me.GetTable(Of Caisse)()
        End Get
    End Property

    ''' <summary>
    ''' Maps to the named stored procedure. ExecuteMethodCall reads the parameter attributes of this
    ''' method by reflection and passes the three arguments in order.
    ''' </summary>
    <FunctionAttribute(Name:="dbo.UpdateStockFromTicket")> _
    Public Function UpdateStockFromTicket(<Parameter(DbType:="Int")> ByVal idTicket As System.Nullable(Of Integer), <Parameter(DbType:="Bit")> ByVal annulation As System.Nullable(Of Boolean), <Parameter(DbType:="Int")> ByRef checkStockNeg As System.Nullable(Of Integer)) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(System.Reflection.MethodInfo.GetCurrentMethod, System.Reflection.MethodInfo), idTicket, annulation, checkStockNeg)
        ' Index 2 is checkStockNeg, the third parameter, so the procedure's output value is copied
        ' back into the caller's ByRef variable.
        checkStockNeg = CType(result.GetParameterValue(2), System.Nullable(Of Integer))
        ' The procedure's return value becomes the Integer result.
        Return CType(result.ReturnValue, Integer)
    End Function

End Class

<Table(Name:="dbo.MS_Model")> _
Public Class MS_Model
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' One shared args object with an empty property name is reused for every PropertyChanging
    ''' event, which signals a change without naming the property.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _idMod As Integer
    
    Private _idMatiere As Integer
    
    Private _description As String
    
    ''' <summary>
    ''' EntityRef holds the related Model row, which is loaded on first access or assigned through
    ''' the Model property.
    ''' </summary>
    Private _Model As System.Data.Linq.EntityRef(Of Model)
    
    Private _MS_Matiere As System.Data.Linq.EntityRef(Of MS_Matiere)
    
    Public Sub New()
        MyBase.New
        ' Both references must exist before any property is read or set, because the key setters
        ' and association setters query them.
        Me._Model = New System.Data.Linq.EntityRef(Of Model)
        Me._MS_Matiere = New System.Data.Linq.EntityRef(Of MS_Matiere)
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMod", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
    Public Property idMod() As Integer
        Get
            Return Me._idMod
        End Get
        Set
            ' The setter only acts when the value differs, and throws once the Model reference has
            ' been loaded or assigned; after that the key can only change through the Model
            ' property, so key and reference cannot disagree.
            If ((Me._idMod = value)  _
                        = false) Then
                If Me._Model.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._idMod = value
                Me.SendPropertyChanged("idMod")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMatiere", DbType:="Int NOT NULL")>  _
    Public Property idMatiere() As Integer
        Get
            Return Me._idMatiere
        End Get
        Set
            If ((Me._idMatiere = value)  _
                        = false) Then
                If Me._MS_Matiere.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._idMatiere = value
                Me.SendPropertyChanged("idMatiere")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_description", DbType:="VarChar(500)")>  _
    Public Property description() As String
        Get
            Return Me._description
        End Get
        Set
            ' String.Equals treats Nothing and "" as different, so switching between them counts
            ' as a change and is tracked.
            If (String.Equals(Me._description, value) = false) Then
                Me.SendPropertyChanging
                Me._description = value
                Me.SendPropertyChanged("description")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Model_MS_Model", Storage:="_Model", ThisKey:="idMod", OtherKey:="id", IsForeignKey:=true)>  _
    Public Property Model() As Model
        Get
            Return Me._Model.Entity
        End Get
        Set
            Dim previousValue As Model = Me._Model.Entity
            ' The setter also runs when the reference has never been loaded or assigned, even if
            ' both old and new values are Nothing, so a first assignment is always recorded.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Model.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    Me._Model.Entity = Nothing
                    ' The entity leaves the old parent's child collection before joining the new
                    ' one, keeping both sides of the association in step.
                    previousValue.MS_Models.Remove(Me)
                End If
                Me._Model.Entity = value
                If (Not (value) Is Nothing) Then
                    value.MS_Models.Add(Me)
                    ' The key field is written directly, skipping the idMod setter and its
                    ' already-has-value check; clearing the reference sets the key to 0.
                    Me._idMod = value.id
                Else
                    Me._idMod = 0
                End If
                Me.SendPropertyChanged("Model")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="MS_Matiere_MS_Model", Storage:="_MS_Matiere", ThisKey:="idMatiere", OtherKey:="id", IsForeignKey:=true)>  _
    Public Property MS_Matiere() As MS_Matiere
        Get
            Return Me._MS_Matiere.Entity
        End Get
        Set
            Dim previousValue As MS_Matiere = Me._MS_Matiere.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._MS_Matiere.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    Me._MS_Matiere.Entity = Nothing
                    previousValue.MS_Models.Remove(Me)
                End If
                Me._MS_Matiere.Entity = value
                If (Not (value) Is Nothing) Then
                    value.MS_Models.Add(Me)
                    ' The same pattern as Model: the key follows the new parent's id, or becomes 0
                    ' when the reference is cleared.
                    Me._idMatiere = value.id
                Else
                    Me._idMatiere = 0
                End If
                Me.SendPropertyChanged("MS_Matiere")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Raised before a field changes so the context can capture original values.
    ''' PropertyChangingEvent is the hidden backing field Visual Basic creates for the event, and it
    ''' is Nothing when there are no handlers.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    ''' <summary>
    ''' Raised after the field changes, with the property's name, so bound listeners can refresh
    ''' only that property.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
End Class
