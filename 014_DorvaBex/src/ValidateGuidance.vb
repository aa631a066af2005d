''' <summary>
''' Holds one guidance record, identified by a Guid, that links a source item to a document item and
''' carries its title, guidance XML, authorship and polling references. Each setter writes its field
''' and calls OnPropertyChanged with the property name and previous value only when the value really
''' changes, so repeated assignments raise nothing. Identity rests on ValidateGuidanceID alone:
''' Equals, GetHashCode and EntityKey all derive from it, and CreateNewValidateGuidance assigns a
''' fresh one. GetValidateActions reads every ValidateAction in the parent's cache and keeps those
''' that point back at this guidance.
''' </summary>
Public Class ValidateGuidance
    Inherits QUAVOVEXSpecObject
    Private m_objValidateGuidanceID As Guid
    Private m_objSourceItemID As Guid
    Private m_objDocumentItemID As Guid
    Private m_intValidateFlagType As Integer?
    Private m_intTechnicalChangeType As Integer?
    Private m_strTitle As String
    Private m_strGuidanceXML As String
    Private m_strAuthorID As String
    Private m_strEditorID As String
    Private m_objLastModifiedDate As Date?
    Private m_objValidatePollingID As Guid?
    Private m_objUpdateID As Guid?
    Private m_intSourceType As Integer?

    Public Shared Function CreateNewValidateGuidance(objParent As QUAVOVEXSpecObject) As ValidateGuidance
        Dim objValidateGuidance As New ValidateGuidance
        ' The parent is set before the ID, so it is in place when the ID setter raises its change
        ' notification. The old value passed there is Guid.Empty.
        objValidateGuidance.ParentSpec = objParent
        objValidateGuidance.ValidateGuidanceID = Guid.NewGuid()
        Return objValidateGuidance
    End Function

    Public Property ValidateGuidanceID() As Guid
        Get
            Return m_objValidateGuidanceID
        End Get
        Set(value As Guid)
            ' Guids compare by value, so assigning an equal Guid from another source raises no
            ' notification.
            If value <> m_objValidateGuidanceID Then
                Dim objOldValidateGuidanceID As Guid = m_objValidateGuidanceID
                m_objValidateGuidanceID = value
                OnPropertyChanged("ValidateGuidanceID", objOldValidateGuidanceID)
            End If
        End Set
    End Property

    Public Property SourceItemID() As Guid
        Get
            Return m_objSourceItemID
        End Get
        Set(value As Guid)
            If value <> m_objSourceItemID Then
                Dim objOldSourceItemID As Guid = m_objSourceItemID
                m_objSourceItemID = value
                OnPropertyChanged("SourceItemID", objOldSourceItemID)
            End If
        End Set
    End Property

    Public Property DocumentItemID() As Guid
        Get
            Return m_objDocumentItemID
        End Get
        Set(value As Guid)
            If value <> m_objDocumentItemID Then
                Dim objOldDocumentItemID As Guid = m_objDocumentItemID
                m_objDocumentItemID = value
                OnPropertyChanged("DocumentItemID", objOldDocumentItemID)
            End If
        End Set
    End Property

    Public Property ValidateFlagType() As Integer?
        Get
            Return m_intValidateFlagType
        End Get
        Set(value As Integer?)
            ' Nullable Equals counts two empty values as equal but an empty value as different
            ' from 0, so clearing a type of 0 does raise a notification.
            If Not m_intValidateFlagType.Equals(value) Then
                Dim intOldValidateFlagType As Integer? = m_intValidateFlagType
                m_intValidateFlagType = value
                OnPropertyChanged("ValidateFlagType", intOldValidateFlagType)
            End If
        End Set
    End Property

    Public Property TechnicalChangeType() As Integer?
        Get
            Return m_intTechnicalChangeType
        End Get
        Set(value As Integer?)
            If Not m_intTechnicalChangeType.Equals(value) Then
                Dim intOldTechnicalChangeType As Integer? = m_intTechnicalChangeType
                m_intTechnicalChangeType = value
                OnPropertyChanged("TechnicalChangeType", intOldTechnicalChangeType)
            End If
        End Set
    End Property

    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(value As String)
            ' VB's string <> treats Nothing and "" as equal, so setting "" over Nothing raises
            ' nothing and Nothing stays stored. The other string properties behave the same way.
            If value <> m_strTitle Then
                Dim strOldTitle As String = m_strTitle
                m_strTitle = value
                OnPropertyChanged("Title", strOldTitle)
            End If
        End Set
    End Property

    Public Property GuidanceXML() As String
        Get
            Return m_strGuidanceXML
        End Get
        Set(value As String)
            If value <> m_strGuidanceXML Then
                Dim strOldGuidanceXML As String = m_strGuidanceXML
                m_strGuidanceXML = value
                OnPropertyChanged("GuidanceXML", strOldGuidanceXML)
            End If
        End Set
    End Property

    Public Property AuthorID() As String
        Get
            Return m_strAuthorID
        End Get
        Set(value As String)
            If value <> m_strAuthorID Then
                Dim strOldAuthorID As String = m_strAuthorID
                m_strAuthorID = value
                OnPropertyChanged("AuthorID", strOldAuthorID)
            End If
        End Set
    End Property

    Public Property EditorID() As String
        Get
            Return m_strEditorID
        End Get
        Set(value As String)
            If value <> m_strEditorID Then
                Dim strOldEditorID As String = m_strEditorID
                m_strEditorID = value
                OnPropertyChanged("EditorID", strOldEditorID)
            End If
        End Set
    End Property

    Public Property LastModifiedDate() As Date?
        Get
            Return m_objLastModifiedDate
        End Get
        Set(value As Date?)
            ' Compares presence and value together, so going from no date to a date, or back,
            ' always notifies.
            If Not m_objLastModifiedDate.Equals(value) Then
                Dim objOldLastModifiedDate As Date? = m_objLastModifiedDate
                m_objLastModifiedDate = value
                OnPropertyChanged("LastModifiedDate", objOldLastModifiedDate)
            End If
        End Set
    End Property

    Public Property ValidatePollingID() As Guid?
        Get
            Return m_objValidatePollingID
        End Get
        Set(value As Guid?)
            If Not m_objValidatePollingID.Equals(value) Then
                Dim objOldValidatePollingID As Guid? = m_objValidatePollingID
                m_objValidatePollingID = value
                OnPropertyChanged("ValidatePollingID", objOldValidatePollingID)
            End If
        End Set
    End Property

    Public Property UpdateID() As Guid?
        Get
            Return m_objUpdateID
        End Get
        Set(value As Guid?)
            If Not m_objUpdateID.Equals(value) Then
                Dim objOldUpdateID As Guid? = m_objUpdateID
                m_objUpdateID = value
                OnPropertyChanged("UpdateID", objOldUpdateID)
            End If
        End Set
    End Property

    Public Property SourceType() As Integer?
        Get
            Return m_intSourceType
        End Get
        Set(value As Integer?)
            If Not m_intSourceType.Equals(value) Then
                Dim intOldSourceType As Integer? = m_intSourceType
                m_intSourceType = value
                OnPropertyChanged("SourceType", intOldSourceType)
            End If
        End Set
    End Property

    Public Function GetValidateActions() As ValidateAction()
        ' The whole ValidateAction cache is read and then filtered in memory. An empty array, not
        ' Nothing, comes back when no action matches.
        Dim objValidateActions() As ValidateAction = ParentSpec.CacheAccessor.Read(Of ValidateAction)().Where(Function(a) a.ValidateGuidanceID = ValidateGuidanceID).ToArray()
        Return objValidateActions
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' The runtime types must match exactly, so a subclass instance with the same ID falls back
        ' to the base comparison rather than the ID test.
        If obj.[GetType]() IsNot Me.[GetType]() Then Return MyBase.Equals(obj)
        Dim objValidateGuidance As ValidateGuidance = DirectCast(obj, ValidateGuidance)
        ' Object.Equals compares the boxed Guids by value, so two separately loaded copies of one
        ' record are equal.
        Return Object.Equals(Me.ValidateGuidanceID, objValidateGuidance.ValidateGuidanceID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Uses the same field as Equals, so equal objects always share a hash code.
        Return ValidateGuidanceID.GetHashCode()
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' The runtime type name goes into the key, so a subclass instance with the same ID
            ' hashes to a different key. For example, "ValidateGuidance|" followed by the Guid in
            ' its hyphenated form.
            Dim strResult As String = [GetType]().Name & "|" & ValidateGuidanceID.ToString()
            Return strResult.GetHashCode()
        End Get
    End Property


End Class
