''' <summary>
''' Records one polling run, identified by a Guid, with who started it, when, on which server and
''' whether it has finished. Setters raise OnPropertyChanged with the previous value only when the
''' value really changes. Equality, hashing and EntityKey all rest on ValidatePollingID.
''' CreateNewValidatePolling sets the parent first and then a fresh ID.
''' </summary>
Public Class ValidatePolling
    Inherits QUAVOVEXSpecObject
    Private m_objValidatePollingID As Guid
    Private m_strStartedByUserID As String
    Private m_objStartDate As Date?
    Private m_bComplete As Boolean?
    Private m_strServerID As String

    Public Shared Function CreateNewValidatePolling(objParent As QUAVOVEXSpecObject) As ValidatePolling
        Dim objValidatePolling As New ValidatePolling
        objValidatePolling.ParentSpec = objParent
        objValidatePolling.ValidatePollingID = Guid.NewGuid()
        Return objValidatePolling
    End Function

    Public Property ValidatePollingID() As Guid
        Get
            Return m_objValidatePollingID
        End Get
        Set(value As Guid)
            If value <> m_objValidatePollingID Then
                Dim objOldValidatePollingID As Guid = m_objValidatePollingID
                m_objValidatePollingID = value
                OnPropertyChanged("ValidatePollingID", objOldValidatePollingID)
            End If
        End Set
    End Property

    Public Property StartedByUserID() As String
        Get
            Return m_strStartedByUserID
        End Get
        Set(value As String)
            ' VB's string <> treats Nothing and "" as equal, so switching between them neither
            ' stores nor notifies.
            If value <> m_strStartedByUserID Then
                Dim strOldStartedByUserID As String = m_strStartedByUserID
                m_strStartedByUserID = value
                OnPropertyChanged("StartedByUserID", strOldStartedByUserID)
            End If
        End Set
    End Property

    Public Property StartDate() As Date?
        Get
            Return m_objStartDate
        End Get
        Set(value As Date?)
            If Not m_objStartDate.Equals(value) Then
                Dim objOldStartDate As Date? = m_objStartDate
                m_objStartDate = value
                OnPropertyChanged("StartDate", objOldStartDate)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Three states: Nothing means completion has not been recorded, which is distinct from False.
    ''' Nullable Equals therefore notifies when moving from Nothing to False.
    ''' </summary>
    Public Property Complete() As Boolean?
        Get
            Return m_bComplete
        End Get
        Set(value As Boolean?)
            If Not m_bComplete.Equals(value) Then
                Dim bOldComplete As Boolean? = m_bComplete
                m_bComplete = value
                OnPropertyChanged("Complete", bOldComplete)
            End If
        End Set
    End Property

    Public Property ServerID() As String
        Get
            Return m_strServerID
        End Get
        Set(value As String)
            If value <> m_strServerID Then
                Dim strOldServerID As String = m_strServerID
                m_strServerID = value
                OnPropertyChanged("ServerID", strOldServerID)
            End If
        End Set
    End Property

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' An exact runtime type match is required, so subclass instances with the same ID are
        ' compared by the base rule instead.
        If obj.[GetType]() IsNot Me.[GetType]() Then Return MyBase.Equals(obj)
        If Not TypeOf obj Is ValidatePolling Then Return MyBase.Equals(obj)
        ' obj is typed Object, so ValidatePollingId is resolved late at run time. VB's name lookup
        ' ignores case, so it reaches ValidatePollingID, and the Guids are then compared by value.
        Return Object.Equals(Me.ValidatePollingID, obj.ValidatePollingId)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return ValidatePollingID.GetHashCode()
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' Prefixing the runtime type name keeps this key apart from a ValidateGuidance key
            ' built from the same Guid.
            Dim strResult As String = [GetType]().Name & "|" & ValidatePollingID.ToString()
            Return strResult.GetHashCode()
        End Get
    End Property


End Class
