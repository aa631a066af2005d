' Holds one guidance note meant to hang under a single parent: a classification item, an entity or
' a keyword. SetParent records the parent's ID in the matching nullable field and derives Notation
' from the parent. ParentId reads that ID back only while exactly one of the three fields is set.
' Each property setter writes only on a real change and passes the old value to OnPropertyChanged.
' Identity rests on UserGuidanceID, since Equals, GetHashCode and EntityKey all derive from it.
Imports System.Data.SQLite

Public Class UserGuidance
    Inherits QUAVOVEXSpecObject

    ''' <summary>
    ''' Identity of the note; every comparison and the cache key use it.
    ''' </summary>
    Private m_objUserGuidanceID As Guid
    Private m_intType As Integer?
    Private m_strExternalURL As String
    Private m_strBodyXml As String
    Private m_intPriority As Integer?
    Private m_strAddedBy As String
    Private m_objDateAdded As DateTime?
    Private m_strTitle As String
    Private m_bPrivate As Boolean?
    Private m_strUpdatedBy As String
    Private m_objDateUpdated As DateTime?
    Private m_bImportant As Boolean?
    Private m_strNotation As String
    Private m_strAddedByDID As String
    Private m_strUpdatedByDID As String

    '(only one of these should be filled in (and be a valid entityid (not null or zero))
    Private m_objClassificationItemID As Guid?
    Private m_objEntityID As Guid?
    Private m_objKeywordID As Guid?


    ''' <summary>
    ''' Gives the note a new GUID and its specification. No parent is set yet, so ParentId yields
    ''' Guid.Empty until SetParent runs.
    ''' </summary>
    Public Shared Function CreateUserGuidance(objParentSpec As Specification) As UserGuidance
        Dim newUserGuidance As New UserGuidance
        newUserGuidance.UserGuidanceID = Guid.NewGuid
        newUserGuidance.ParentSpec = objParentSpec
        Return newUserGuidance
    End Function


    ''' <summary>
    ''' Checks the three IDs in a fixed order, but each branch also requires exactly one ID to be
    ''' set. With none set, or with two or more, no Return runs and the property yields Guid.Empty,
    ''' the default for Guid. For example, having both an entity and a keyword set gives Guid.Empty.
    ''' </summary>
    Public ReadOnly Property ParentId As Guid
        Get
            If HasExactlyOneParentId() AndAlso m_objClassificationItemID.HasValue Then
                ' HasValue was checked, so the Guid? to Guid conversion has a value to unwrap.
                Return m_objClassificationItemID
            Else
                If HasExactlyOneParentId() AndAlso m_objEntityID.HasValue Then
                    Return m_objEntityID
                Else
                    If HasExactlyOneParentId() AndAlso m_objKeywordID.HasValue Then
                        Return m_objKeywordID
                    End If
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' The three TypeOf tests are separate Ifs, so a parent matching more than one type sets more
    ''' than one ID. IDs from an earlier call are not cleared: calling with a keyword and then an
    ''' entity leaves two set, and ParentId then returns Guid.Empty. The fields are written
    ''' directly, so no change notification is raised for the IDs.
    ''' </summary>
    Public Sub SetParent(parent As IHasUserGuidance, strClassificationId As String)
        If TypeOf parent Is Keyword Then
            m_objKeywordID = parent.GenericId
        End If
        If TypeOf parent Is Entity Then
            m_objEntityID = parent.GenericId
        End If
        If TypeOf parent Is ClassificationItem Then
            m_objClassificationItemID = parent.GenericId
        End If

        ' A parent of none of the three types sets no ID and leaves Notation unchanged.
        SetNotation(parent, strClassificationId)
    End Sub

    ''' <summary>
    ''' Tests ClassificationItem first, then Entity, then Keyword. A classification item supplies
    ''' its own Notation and an entity supplies its GuidanceID. Only a keyword uses
    ''' strClassificationId, which is ignored otherwise.
    ''' </summary>
    Private Sub SetNotation(parent As IHasUserGuidance, strClassificationId As String)
        If TypeOf parent Is ClassificationItem Then
            Notation = DirectCast(parent, ClassificationItem).Notation
        Else
            If TypeOf parent Is Entity Then
                Notation = DirectCast(parent, Entity).GuidanceID
            Else
                If TypeOf parent Is Keyword Then
                    Notation = strClassificationId
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Guards ParentId so that an empty or ambiguous set of parent IDs returns no ID.
    ''' </summary>
    Private Function HasExactlyOneParentId() As Boolean
        Return CountParentIds() = 1
    End Function

    ''' <summary>
    ''' Counts how many of the three nullable parent IDs hold a value, from 0 to 3. A stored
    ''' Guid.Empty still counts, because HasValue is True for it.
    ''' </summary>
    Private Function CountParentIds() As Integer
        Dim iCount As Integer = 0

        If m_objClassificationItemID.HasValue Then
            iCount += 1
        End If
        If m_objEntityID.HasValue Then
            iCount += 1
        End If
        If m_objKeywordID.HasValue Then
            iCount += 1
        End If

        Return iCount
    End Function

#Region "Properties "

    ''' <summary>
    ''' Every setter below follows one pattern: compare, store, then call OnPropertyChanged with the
    ''' property name and the previous value. Nothing is raised when the value is unchanged.
    ''' </summary>
    Public Property UserGuidanceID() As Guid
        Get
            Return m_objUserGuidanceID
        End Get
        Set(value As Guid)
            ' Changing the ID also changes the results of Equals, GetHashCode and EntityKey. An
            ' instance already stored under its old key in a hashed collection or cache will no
            ' longer match that entry.
            If value <> m_objUserGuidanceID Then
                Dim old_value = m_objUserGuidanceID
                m_objUserGuidanceID = value
                Me.OnPropertyChanged("UserGuidanceID", old_value)
            End If
        End Set
    End Property

    Public Property ClassificationItemID() As Guid?
        Get
            Return m_objClassificationItemID
        End Get
        Set(value As Guid?)
            ' Nullable Equals copes with an empty field without throwing. Nothing compared with
            ' Nothing counts as equal, so no change is raised.
            If Not m_objClassificationItemID.Equals(value) Then
                Dim old_value = m_objClassificationItemID
                m_objClassificationItemID = value
                Me.OnPropertyChanged("ClassificationItemID", old_value)
            End If
        End Set
    End Property

    Public Property EntityID() As Guid?
        Get
            Return m_objEntityID
        End Get
        Set(value As Guid?)
            If Not m_objEntityID.Equals(value) Then
                Dim old_value = m_objEntityID
                m_objEntityID = value
                Me.OnPropertyChanged("EntityID", old_value)
            End If
        End Set
    End Property

    Public Property KeywordID() As Guid?
        Get
            Return m_objKeywordID
        End Get
        Set(value As Guid?)
            If Not m_objKeywordID.Equals(value) Then
                Dim old_value = m_objKeywordID
                m_objKeywordID = value
                Me.OnPropertyChanged("KeywordID", old_value)
            End If
        End Set
    End Property

    Public Property Type() As Integer?
        Get
            Return m_intType
        End Get
        Set(value As Integer?)
            If Not m_intType.Equals(value) Then
                Dim old_value = m_intType
                m_intType = value
                Me.OnPropertyChanged("Type", old_value)
            End If
        End Set
    End Property

    Public Property ExternalURL() As String
        Get
            Return m_strExternalURL
        End Get
        Set(value As String)
            ' VB's string <> treats Nothing and an empty string as equal, so switching between
            ' them raises no change. The same holds for every string setter here.
            If value <> m_strExternalURL Then
                Dim old_value = m_strExternalURL
                m_strExternalURL = value
                Me.OnPropertyChanged("ExternalURL", old_value)
            End If
        End Set
    End Property

    Public Property BodyXml() As String
        Get
            Return m_strBodyXml
        End Get
        Set(value As String)
            If value <> m_strBodyXml Then
                Dim old_value = m_strBodyXml
                m_strBodyXml = value
                Me.OnPropertyChanged("BodyXml", old_value)
            End If
        End Set
    End Property

    Public Property Priority() As Integer?
        Get
            Return m_intPriority
        End Get
        Set(value As Integer?)
            If Not m_intPriority.Equals(value) Then
                Dim old_value = m_intPriority
                m_intPriority = value
                Me.OnPropertyChanged("Priority", old_value)
            End If
        End Set
    End Property

    Public Property AddedBy() As String
        Get
            Return m_strAddedBy
        End Get
        Set(value As String)
            If value <> m_strAddedBy Then
                Dim old_value = m_strAddedBy
                m_strAddedBy = value
                Me.OnPropertyChanged("AddedBy", old_value)
            End If
        End Set
    End Property

    Public Property DateAdded() As DateTime?
        Get
            Return m_objDateAdded
        End Get
        Set(value As DateTime?)
            If Not m_objDateAdded.Equals(value) Then
                Dim old_value = m_objDateAdded
                m_objDateAdded = value
                Me.OnPropertyChanged("DateAdded", old_value)
            End If
        End Set
    End Property

    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(value As String)
            If value <> m_strTitle Then
                Dim old_value = m_strTitle
                m_strTitle = value
                Me.OnPropertyChanged("Title", old_value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Private is a VB keyword; the change is reported under the plain name
    ''' Private.
    ''' </summary>
    Public Property [Private]() As Boolean?
        Get
            Return m_bPrivate
        End Get
        Set(value As Boolean?)
            If Not m_bPrivate.Equals(value) Then
                Dim old_value = m_bPrivate
                m_bPrivate = value
                Me.OnPropertyChanged("Private", old_value)
            End If
        End Set
    End Property

    Public Property UpdatedBy() As String
        Get
            Return m_strUpdatedBy
        End Get
        Set(value As String)
            If value <> m_strUpdatedBy Then
                Dim old_value = m_strUpdatedBy
                m_strUpdatedBy = value
                Me.OnPropertyChanged("UpdatedBy", old_value)
            End If
        End Set
    End Property

    Public Property DateUpdated() As DateTime?
        Get
            Return m_objDateUpdated
        End Get
        Set(value As DateTime?)
            If Not m_objDateUpdated.Equals(value) Then
                Dim old_value = m_objDateUpdated
                m_objDateUpdated = value
                Me.OnPropertyChanged("DateUpdated", old_value)
            End If
        End Set
    End Property

    Public Property Important() As Boolean?
        Get
            Return m_bImportant
        End Get
        Set(value As Boolean?)
            If Not m_bImportant.Equals(value) Then
                Dim old_value = m_bImportant
                m_bImportant = value
                Me.OnPropertyChanged("Important", old_value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' SetNotation writes through this setter, so SetParent does raise a change for Notation
    ''' whenever the new value differs.
    ''' </summary>
    Public Property Notation() As String
        Get
            Return m_strNotation
        End Get
        Set(value As String)
            If value <> m_strNotation Then
                Dim old_value = m_strNotation
                m_strNotation = value
                Me.OnPropertyChanged("Notation", old_value)
            End If
        End Set
    End Property

    Public Property AddedByDID() As String
        Get
            Return m_strAddedByDID
        End Get
        Set(value As String)
            If value <> m_strAddedByDID Then
                Dim old_value = m_strAddedByDID
                m_strAddedByDID = value
                Me.OnPropertyChanged("AddedByDID", old_value)
            End If
        End Set
    End Property

    Public Property UpdatedByDID() As String
        Get
            Return m_strUpdatedByDID
        End Get
        Set(value As String)
            If value <> m_strUpdatedByDID Then
                Dim old_value = m_strUpdatedByDID
                m_strUpdatedByDID = value
                Me.OnPropertyChanged("UpdatedByDID", old_value)
            End If
        End Set
    End Property

#End Region

#Region "Object identifier overrides - Equals / GetHashCode "

    ''' <summary>
    ''' Compare to other entities or null etc
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        ' A note is never equal to Nothing.
        If obj Is Nothing Then
            Return False
        End If

        ' Objects of another runtime type, subclasses included, fall back to the base comparison
        ' rather than returning False.
        If obj.GetType IsNot Me.GetType Then
            Return MyBase.Equals(obj)
        End If

        Dim other = DirectCast(obj, UserGuidance)
        ' For the same type, two notes are equal exactly when their IDs match, whatever their
        ' other fields hold.
        Return Object.Equals(Me.UserGuidanceID, other.UserGuidanceID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Hashes only the ID, so notes that are equal under Equals hash alike.
        Return Me.UserGuidanceID.GetHashCode()
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' Prefixes the type name, so a note and an object of another type with the same GUID
            ' build different key strings. That string is then hashed to an Integer.
            Dim str As String = Me.GetType().Name & "|" & Me.UserGuidanceID.ToString()
            Return str.GetHashCode()
        End Get
    End Property
#End Region

End Class
