''' <summary>
''' Holds the state of one action tied to a ValidateGuidance record: the target ItemID, a status
''' code, dates, a parked flag and optional parent entity, system-or-Prelim and keyword IDs.
''' CreateNewValidateAction links a new action to its guidance by ID. ValidateGuidanceLink resolves
''' that ID back to the cached guidance object on every read. Setters store only real changes and
''' report the old value through OnPropertyChanged, and identity rests on ValidateActionID alone.
''' </summary>
Public Class ValidateAction
    Inherits QUAVOVEXSpecObject

    Private m_objValidateActionID As Guid
    Private m_objValidateGuidanceID As Guid
    Private m_objItemID As Guid
    Private m_objDateCreated As DateTime?
    Private m_objDateLastModified As DateTime?
    Private m_intActionStatus As Integer?
    Private m_objParentEntityID As Guid?
    Private m_objParentSystemOrPrelimID As Guid?
    Private m_strParentSystemOrPrelimNotation As String
    Private m_objParentKeywordID As Guid?
    Private m_strAdditionalInfo As String
    Private m_bIsParked As Boolean

    ''' <summary>
    ''' Sets the specification, a new GUID and the guidance ID, while dates and status stay Nothing.
    ''' objValidateGuidance must not be Nothing, because its ID is read here.
    ''' </summary>
    Public Shared Function CreateNewValidateAction(objParent As QUAVOVEXSpecObject, objValidateGuidance As ValidateGuidance) As ValidateAction
        Dim newValidateAction As New ValidateAction
        newValidateAction.ParentSpec = objParent
        newValidateAction.ValidateActionID = Guid.NewGuid
        newValidateAction.ValidateGuidanceID = objValidateGuidance.ValidateGuidanceID
        Return newValidateAction
    End Function

    ''' <summary>
    ''' Pending is 0, Accepted 1 and Rejected 2. Unconfirmed and Incomplete are aliases for 0, so
    ''' once stored they cannot be told apart from Pending.
    ''' </summary>
    Public Enum ValidateActionStatus
        Pending
        Accepted
        Rejected
        Unconfirmed = Pending
        Incomplete = Pending
    End Enum

    Public Property ValidateActionID() As Guid
        Get
            Return m_objValidateActionID
        End Get
        Set(value As Guid)
            If value <> m_objValidateActionID Then
                Dim old_value = m_objValidateActionID
                m_objValidateActionID = value
                Me.OnPropertyChanged("ValidateActionID", old_value)
            End If
        End Set
    End Property

    Public Property ValidateGuidanceID() As Guid
        Get
            Return m_objValidateGuidanceID
        End Get
        Set(value As Guid)
            If value <> m_objValidateGuidanceID Then
                Dim old_value = m_objValidateGuidanceID
                m_objValidateGuidanceID = value
                Me.OnPropertyChanged("ValidateGuidanceID", old_value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from debugger windows, so inspecting an action there does not trigger this cache
    ''' lookup.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property ValidateGuidanceLink() As ValidateGuidance
        Get
            ' The key is rebuilt from the stored guidance ID on every read, and no guidance object
            ' is held here. A changed ValidateGuidanceID is therefore reflected on the very next
            ' read.
            Dim key = GetEntityKey(Of ValidateGuidance)(m_objValidateGuidanceID)
            Return ParentSpec.CacheAccessor.Read(Of ValidateGuidance)(key)
        End Get
    End Property

    Public Property ItemID() As Guid
        Get
            Return m_objItemID
        End Get
        Set(value As Guid)
            If value <> m_objItemID Then
                Dim old_value = m_objItemID
                m_objItemID = value
                Me.OnPropertyChanged("ItemID", old_value)
            End If
        End Set
    End Property

    Public Property DateCreated() As DateTime?
        Get
            Return m_objDateCreated
        End Get
        Set(value As DateTime?)
            If Not m_objDateCreated.Equals(value) Then
                Dim old_value = m_objDateCreated
                m_objDateCreated = value
                Me.OnPropertyChanged("DateCreated", old_value)
            End If
        End Set
    End Property

    Public Property DateLastModified() As DateTime?
        Get
            Return m_objDateLastModified
        End Get
        Set(value As DateTime?)
            If Not m_objDateLastModified.Equals(value) Then
                Dim old_value = m_objDateLastModified
                m_objDateLastModified = value
                Me.OnPropertyChanged("DateLastModified", old_value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as a nullable Integer rather than the enum. Nothing means no status has been set, and
    ''' values outside 0 to 2 are not rejected here.
    ''' </summary>
    Public Property ActionStatus() As Integer?
        Get
            Return m_intActionStatus
        End Get
        Set(value As Integer?)
            ' Nullable Equals treats Nothing against Nothing as equal, so clearing an already
            ' empty status raises nothing.
            If Not m_intActionStatus.Equals(value) Then
                Dim old_value = m_intActionStatus
                m_intActionStatus = value
                Me.OnPropertyChanged("ActionStatus", old_value)
            End If
        End Set
    End Property

    Public Property ParentEntityID() As Guid?
        Get
            Return m_objParentEntityID
        End Get
        Set(value As Guid?)
            If Not m_objParentEntityID.Equals(value) Then
                Dim old_value = m_objParentEntityID
                m_objParentEntityID = value
                Me.OnPropertyChanged("ParentEntityID", old_value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the ID of the parent system or Prelim. The notation below is a separate string and is
    ''' not derived from this ID here.
    ''' </summary>
    Public Property ParentSystemOrPrelimID() As Guid?
        Get
            Return m_objParentSystemOrPrelimID
        End Get
        Set(value As Guid?)
            If Not m_objParentSystemOrPrelimID.Equals(value) Then
                Dim old_value = m_objParentSystemOrPrelimID
                m_objParentSystemOrPrelimID = value
                Me.OnPropertyChanged("ParentSystemOrPrelimID", old_value)
            End If
        End Set
    End Property

    Public Property ParentSystemOrPrelimNotation() As String
        Get
            Return m_strParentSystemOrPrelimNotation
        End Get
        Set(value As String)
            ' VB string <> treats Nothing and an empty string as equal, so setting one over the
            ' other raises no change.
            If value <> m_strParentSystemOrPrelimNotation Then
                Dim old_value = m_strParentSystemOrPrelimNotation
                m_strParentSystemOrPrelimNotation = value
                Me.OnPropertyChanged("ParentSystemOrPrelimNotation", old_value)
            End If
        End Set
    End Property

    Public Property ParentKeywordID() As Guid?
        Get
            Return m_objParentKeywordID
        End Get
        Set(value As Guid?)
            If Not m_objParentKeywordID.Equals(value) Then
                Dim old_value = m_objParentKeywordID
                m_objParentKeywordID = value
                Me.OnPropertyChanged("ParentKeywordID", old_value)
            End If
        End Set
    End Property

    Public Property AdditionalInfo As String
        Get
            Return m_strAdditionalInfo
        End Get
        Set(value As String)
            If value <> m_strAdditionalInfo Then
                Dim old_value = m_strAdditionalInfo
                m_strAdditionalInfo = value
                Me.OnPropertyChanged("AdditionalInfo", old_value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the nullable fields, this is a plain Boolean: a new action starts as False and can
    ''' never be unset.
    ''' </summary>
    Public Property IsParked As Boolean
        Get
            Return m_bIsParked
        End Get
        Set(value As Boolean)
            If value <> m_bIsParked Then
                Dim old_value = m_bIsParked
                m_bIsParked = value
                Me.OnPropertyChanged("IsParked", old_value)
            End If
        End Set
    End Property

#Region "Object identifier overrides - Equals / GetHashCode "

    ''' <summary>
    ''' Compare to other entities or null etc
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        ' Another runtime type, a subclass included, goes to the base comparison.
        If obj.GetType IsNot Me.GetType Then
            Return MyBase.Equals(obj)
        End If

        Dim other = DirectCast(obj, ValidateAction)
        ' For the same type, only ValidateActionID is compared, so two actions with the same ID
        ' but different statuses are equal.
        Return Object.Equals(Me.ValidateActionID, other.ValidateActionID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' The hash uses only the ID, in step with Equals. Changing ValidateActionID after the
        ' object is placed in a hashed collection leaves it under its old hash there.
        Return Me.ValidateActionID.GetHashCode()
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' Joins the type name and the ID string, then hashes the result. A ValidateAction and
            ' a ValidateGuidance sharing a GUID therefore build different strings.
            Dim str As String = Me.GetType().Name & "|" & Me.ValidateActionID.ToString()
            Return str.GetHashCode()
        End Get
    End Property
#End Region

End Class
