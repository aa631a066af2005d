Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Where a queued object is saved: with its editor, or with the structure of the specification.
''' </summary>
Public Enum SaveListItemType
    Editor = 0
    Structural = 1
End Enum

''' <summary>
''' Base class of every record of a specification. It keeps the parent specification, the cache
''' key and type, the changed properties (name and previous value, which the update query writes)
''' and the state flags, and it queues itself in the save list on Add, Update and Remove.
''' </summary>
Public MustInherit Class QUAVOVEXSpecObject
    Implements INotifyPropertyChanged

    Protected m_objParentSpec As Specification
    Protected m_bIsExcluded As Boolean

    Private ReadOnly m_objChanges As New Dictionary(Of String, Object)
    Private m_bIsPersisted As Boolean
    Private m_bIsDirty As Boolean
    Private m_bIsProvisional As Boolean

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Properties"

    Public Overridable Property ParentSpec As Specification
        Get
            Return m_objParentSpec
        End Get
        Set(ByVal value As Specification)
            m_objParentSpec = value
        End Set
    End Property

    ''' <summary>
    ''' The key of this object in the cache and the save list. Record classes key on their type
    ''' and ID; the default is the identity of the object.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property EntityKey As Integer
        Get
            Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Me)
        End Get
    End Property

    ''' <summary>
    ''' The type under which the cache and the repositories file this object.
    ''' </summary>
    Public Function GetEntityKey() As Integer
        Return EntityKey
    End Function

    ''' <summary>
    ''' The cache key of the record of type T with that ID: the hash of "TypeName|ID", as the
    ''' record classes build their EntityKey.
    ''' </summary>
    Public Shared Function GetEntityKey(Of T)(ByVal id As Object) As Integer
        Return (GetType(T).Name & "|" & If(id Is Nothing, String.Empty, id.ToString())).GetHashCode()
    End Function

    Protected Friend Overridable ReadOnly Property EntityType As Type
        Get
            Return Me.GetType()
        End Get
    End Property

    Public Overridable Property IsExcluded As Boolean
        Get
            Return m_bIsExcluded
        End Get
        Set(ByVal value As Boolean)
            m_bIsExcluded = value
        End Set
    End Property

    Public Overridable ReadOnly Property UsedByCount As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' While True, property setters record no change and raise no PropertyChanged (loading).
    ''' </summary>
    Public Property SuppressPropertyChanged As Boolean

    ''' <summary>
    ''' The changed properties since the last Clean, each with the value it had before its first change.
    ''' </summary>
    Public ReadOnly Property Changes As Dictionary(Of String, Object)
        Get
            Return m_objChanges
        End Get
    End Property

    Public Property IsPersisted As Boolean
        Get
            Return m_bIsPersisted
        End Get
        Set(ByVal value As Boolean)
            m_bIsPersisted = value
        End Set
    End Property

    Public Property IsDirty As Boolean
        Get
            Return m_bIsDirty
        End Get
        Set(ByVal value As Boolean)
            If m_bIsDirty <> value Then
                m_bIsDirty = value
                If Not SuppressPropertyChanged Then RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsDirty"))
            End If
        End Set
    End Property

    Public ReadOnly Property IsInSaveQueue As Boolean
        Get
            Return ParentSpec IsNot Nothing AndAlso ParentSpec.SaveListManager.IsInSaveList(Me)
        End Get
    End Property

    ''' <summary>
    ''' A provisional object is loaded for a look only: the cache commit drops it and a save removes it.
    ''' </summary>
    Public ReadOnly Property IsProvisional As Boolean
        Get
            Return m_bIsProvisional
        End Get
    End Property

    Public Sub MarkAsProvisional()
        m_bIsProvisional = True
    End Sub

#End Region

#Region "Change tracking"

    ''' <summary>
    ''' Records that a property changed (keeping its value before the first change), marks the
    ''' object dirty and raises PropertyChanged.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal propertyName As String, ByVal previousValue As Object)
        If SuppressPropertyChanged Then Exit Sub
        If Not m_objChanges.ContainsKey(propertyName) Then m_objChanges.Add(propertyName, previousValue)
        m_bIsDirty = True
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' The value a changed property had before, and the value it has now. The current value is
    ''' read from the property of that name, or from the field that holds it (m_strLabel for "Label").
    ''' </summary>
    Public Sub GetChange(ByVal propertyName As String, ByRef previousValue As Object, ByRef currentValue As Object)
        previousValue = Nothing
        m_objChanges.TryGetValue(propertyName, previousValue)
        currentValue = ReadMember(propertyName)
    End Sub

    Private Function ReadMember(ByVal name As String) As Object
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase
        Dim objType As Type = Me.GetType()
        Dim objProperty As PropertyInfo = Nothing
        Try
            objProperty = objType.GetProperty(name, flags)
        Catch ex As AmbiguousMatchException
            objProperty = objType.GetProperties(flags).FirstOrDefault(Function(p) p.Name = name AndAlso p.GetIndexParameters().Length = 0)
        End Try
        If objProperty IsNot Nothing AndAlso objProperty.CanRead AndAlso objProperty.GetIndexParameters().Length = 0 Then
            Return objProperty.GetValue(Me, Nothing)
        End If
        While objType IsNot Nothing
            For Each objField As FieldInfo In objType.GetFields(flags Or BindingFlags.DeclaredOnly)
                If objField.Name.StartsWith("m_", StringComparison.Ordinal) AndAlso
                    objField.Name.EndsWith(name, StringComparison.OrdinalIgnoreCase) AndAlso
                    objField.Name.Length - name.Length <= 6 Then
                    Return objField.GetValue(Me)
                End If
            Next
            objType = objType.BaseType
        End While
        Throw New DorvaBexException(String.Format("No value for the changed field {0} of {1}", name, Me.GetType().Name))
    End Function

#End Region

#Region "Unit of work"

    ''' <summary>
    ''' Puts the object in the cache and queues it to be created.
    ''' </summary>
    Public Overridable Sub Add(Optional ByVal suppressNotification As Boolean = False,
                               Optional ByVal objEditorIDs As List(Of Guid) = Nothing,
                               Optional ByVal saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        ParentSpec.CacheAccessor.Add(EntityType, EntityKey, Me, True)
        ParentSpec.SaveListManager.AddToSaveList(Me, SaveListManager.ActionTypes.Create, objEditorIDs, saveQueueItemType)
        IsDirty = True
        If Not suppressNotification Then RaiseAddNotification()
    End Sub

    ''' <summary>
    ''' Queues the changes of the object to be written.
    ''' </summary>
    Public Overridable Sub Update(Optional ByVal objEditorIDs As List(Of Guid) = Nothing,
                                  Optional ByVal saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        ParentSpec.SaveListManager.AddToSaveList(Me, SaveListManager.ActionTypes.Update, objEditorIDs, saveQueueItemType)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Queues the removal of the object (a structural save when isStructural), and takes it out of
    ''' the cache when removeFromCache is set. A hard removal deletes the row. Otherwise the object
    ''' is excluded and the exclusion is saved (a soft delete), where the record keeps one (its
    ''' IsExcluded is a column); a record without one is deleted.
    ''' </summary>
    Public Overridable Sub Remove(ByVal objEditorIDs As List(Of Guid), ByVal isStructural As Boolean,
                                  Optional ByVal hardRemove As Boolean = False,
                                  Optional ByVal removeFromCache As Boolean = False)
        Dim saveType As SaveListItemType = If(isStructural, SaveListItemType.Structural, SaveListItemType.Editor)
        Dim action As SaveListManager.ActionTypes = SaveListManager.ActionTypes.HardDelete
        If Not hardRemove AndAlso IsPersisted Then
            Dim intChangesBefore As Integer = Changes.Count
            IsExcluded = True
            If Changes.Count > intChangesBefore OrElse Changes.ContainsKey("Excluded") OrElse Changes.ContainsKey("IsExcluded") Then action = SaveListManager.ActionTypes.SoftDelete
        End If
        ParentSpec.SaveListManager.AddToSaveList(Me, action, objEditorIDs, saveType)
        If removeFromCache Then ParentSpec.CacheAccessor.Remove(EntityType, EntityKey)
        RaiseDeleteNotification()
    End Sub

    ''' <summary>
    ''' Forgets the recorded changes once they are saved.
    ''' </summary>
    Public Overridable Sub Clean()
        m_objChanges.Clear()
        m_bIsDirty = False
    End Sub

#End Region

#Region "Notifications"

    Private Sub Post(ByVal action As String, Optional ByVal removedIds() As Guid = Nothing)
        Dim objHash As New Hashtable
        objHash.Add("Specification", ParentSpec)
        If removedIds IsNot Nothing Then objHash.Add("ChildEntitiesRemoved", removedIds)
        NotificationCentre.DefaultCentre.PostNotification("QUAVOVEXSpecObject." & action, Me, objHash)
    End Sub

    Public Overridable Sub RaiseAddNotification()
        Post("Add")
    End Sub

    Public Overridable Sub RaiseUpdateNotification()
        Post("Update")
    End Sub

    Public Overridable Sub RaiseDeleteNotification()
        Post("Remove")
    End Sub

    Public Overridable Sub RaiseDeleteNotification(ByVal specObjectsToDelete() As Guid)
        Post("Remove", specObjectsToDelete)
    End Sub

#End Region

End Class
