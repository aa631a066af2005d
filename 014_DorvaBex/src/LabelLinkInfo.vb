' Links one label to one target item in a specification through a LabelID and an EntityID, and
' carries per-link data such as status, number, suffix, title, identifier, visibility, body XML
' and modification details. Each setter stores only a real change and passes the old value to
' OnPropertyChanged. The two factories take the specification from the label and the target ID
' from either an Entity or a ClassificationItem, so EntityID can hold either kind of ID.
' EntityLink and LabelLink resolve the IDs from the specification's cache only, and the ID pair
' drives equality, hashing and the cache key.
Imports DorvaBex.Factories

Public Class LabelLinkInfo
    Inherits QUAVOVEXSpecObject

#Region "Members"

    Private m_objLabelID As Guid
    ''' <summary>
    ''' Holds an EntityID or a ClassificationItemID, depending on which factory built the link;
    ''' nothing in this class records which.
    ''' </summary>
    Private m_objEntityID As Guid
    Private m_intStatus As System.Nullable(Of Integer)
    Private m_objLastModifiedDate As System.Nullable(Of Date)
    Private m_objBodyLastModifiedDate As System.Nullable(Of Date)
    Private m_bIsDeleted As System.Nullable(Of Boolean)
    Private m_strNumber As String
    Private m_strSuffix As String
    Private m_strTitle As String
    Private m_bIsNumberVisible As System.Nullable(Of Boolean)
    Private m_strLastModifiedUserID As String
    Private m_strBodyXML As String
    Private m_strIdentifier As String

#End Region

#Region "Properties"

    Public Property EntityID() As Guid
        Get
            Return m_objEntityID
        End Get
        Set(ByVal value As Guid)
            ' Changing either this ID or LabelID changes Equals, GetHashCode and EntityKey, so a
            ' link already in the cache would then be looked up under a different key.
            If Not value = m_objEntityID Then
                Dim objOldID As Guid = m_objEntityID
                m_objEntityID = value
                OnPropertyChanged("EntityID", objOldID)
            End If
        End Set
    End Property

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Public ReadOnly Property EntityLink() As Entity
        Get
            ' Cache-only lookup that returns whatever the cache read gives, with no database
            ' fallback; for a link built from a ClassificationItem it still looks the ID up as an
            ' Entity.
            Dim key As Integer = GetEntityKey(Of Entity)(m_objEntityID)
            Return ParentSpec.CacheAccessor.Read(Of Entity)(key)
        End Get
    End Property

    Public Property LabelID() As Guid
        Get
            Return m_objLabelID
        End Get
        Set(ByVal value As Guid)
            If Not value = m_objLabelID Then
                Dim objOldID As Guid = m_objLabelID
                m_objLabelID = value
                OnPropertyChanged("LabelID", objOldID)
            End If
        End Set
    End Property

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Public ReadOnly Property LabelLink() As Label
        Get
            ' Same cache-only lookup for the label, keyed by GetEntityKey(Of Label);
            ' Label.EntityKey builds its key from its type name and LabelID.
            Dim key As Integer = GetEntityKey(Of Label)(m_objLabelID)
            Return ParentSpec.CacheAccessor.Read(Of Label)(key)
        End Get
    End Property

    Public Property Status() As System.Nullable(Of Integer)
        Get
            Return m_intStatus
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Nullable comparison: Nothing to 0 raises a change with old value Nothing, 0 to 0
            ' raises nothing, and 0 back to Nothing raises again.
            If Not m_intStatus.Equals(value) Then
                Dim objOldVal As System.Nullable(Of Integer) = m_intStatus
                m_intStatus = value
                OnPropertyChanged("Status", objOldVal)
            End If
        End Set
    End Property

    Public Property LastModifiedDate() As System.Nullable(Of Date)
        Get
            Return m_objLastModifiedDate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            If Not m_objLastModifiedDate.Equals(value) Then
                Dim objOldVal As System.Nullable(Of Date) = m_objLastModifiedDate
                m_objLastModifiedDate = value
                OnPropertyChanged("LastModifiedDate", objOldVal)
            End If
        End Set
    End Property

    Public Property BodyLastModifiedDate() As System.Nullable(Of Date)
        Get
            Return m_objBodyLastModifiedDate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            If Not m_objBodyLastModifiedDate.Equals(value) Then
                Dim objOldVal As System.Nullable(Of Date) = m_objBodyLastModifiedDate
                m_objBodyLastModifiedDate = value
                OnPropertyChanged("BodyLastModifiedDate", objOldVal)
            End If
        End Set
    End Property

    Public Property IsDeleted() As System.Nullable(Of Boolean)
        Get
            Return m_bIsDeleted
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            ' Tri-state flag: Nothing, True and False are three distinct values here, and moving
            ' between any two of them is announced.
            If Not m_bIsDeleted.Equals(value) Then
                Dim objOldVal As System.Nullable(Of Boolean) = m_bIsDeleted
                m_bIsDeleted = value
                OnPropertyChanged("IsDeleted", objOldVal)
            End If
        End Set
    End Property

    Public Property Number() As String
        Get
            Return m_strNumber
        End Get
        Set(ByVal value As String)
            ' VB string equality treats Nothing and "" as equal, so changing between them raises
            ' nothing and keeps the stored value; every string setter here behaves the same.
            If Not value = m_strNumber Then
                Dim strOldValue As String = m_strNumber
                m_strNumber = value
                OnPropertyChanged("Number", strOldValue)
            End If
        End Set
    End Property

    Public Property Suffix() As String
        Get
            Return m_strSuffix
        End Get
        Set(ByVal value As String)
            If Not value = m_strSuffix Then
                Dim strOldValue As String = m_strSuffix
                m_strSuffix = value
                OnPropertyChanged("Suffix", strOldValue)
            End If
        End Set
    End Property

    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal value As String)
            If Not value = m_strTitle Then
                Dim strOldValue As String = m_strTitle
                m_strTitle = value
                OnPropertyChanged("Title", strOldValue)
            End If
        End Set
    End Property

    Public Property IsNumberVisible() As System.Nullable(Of Boolean)
        Get
            Return m_bIsNumberVisible
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not m_bIsNumberVisible.Equals(value) Then
                Dim objOldVal As System.Nullable(Of Boolean) = m_bIsNumberVisible
                m_bIsNumberVisible = value
                OnPropertyChanged("IsNumberVisible", objOldVal)
            End If
        End Set
    End Property

    Public Property LastModifiedUserID() As String
        Get
            Return m_strLastModifiedUserID
        End Get
        Set(ByVal value As String)
            If Not value = m_strLastModifiedUserID Then
                Dim strOldValue As String = m_strLastModifiedUserID
                m_strLastModifiedUserID = value
                OnPropertyChanged("LastModifiedUserID", strOldValue)
            End If
        End Set
    End Property

    Public Property BodyXML() As String
        Get
            Return m_strBodyXML
        End Get
        Set(ByVal value As String)
            If Not value = m_strBodyXML Then
                Dim strOldValue As String = m_strBodyXML
                m_strBodyXML = value
                OnPropertyChanged("BodyXML", strOldValue)
            End If
        End Set
    End Property

    Public Property Identifier() As String
        Get
            Return m_strIdentifier
        End Get
        Set(ByVal value As String)
            If Not value = m_strIdentifier Then
                Dim strOldValue As String = m_strIdentifier
                m_strIdentifier = value
                OnPropertyChanged("Identifier", strOldValue)
            End If
        End Set
    End Property

#End Region

#Region "Factory Methods"

    ''' <summary>
    ''' ParentSpec comes from the label, not the entity, so the link sits in the label's
    ''' specification. Only the two IDs are set; status, dates, number and the other fields keep
    ''' their defaults.
    ''' </summary>
    Public Shared Function CreateLabelLinkInfo(ByVal objEntity As Entity, ByVal objLabel As Label) As LabelLinkInfo
        Dim objSectionLink As New LabelLinkInfo
        With objSectionLink
            .ParentSpec = objLabel.ParentSpec
            .EntityID = objEntity.EntityID
            .LabelID = objLabel.LabelID
        End With
        Return objSectionLink
    End Function

    Public Shared Function CreateLabelLinkInfo(ByVal objEntity As ClassificationItem, ByVal objLabel As Label) As LabelLinkInfo
        Dim objSectionLink As New LabelLinkInfo
        With objSectionLink
            .ParentSpec = objLabel.ParentSpec
            ' A classification item's ID is stored in EntityID, so it takes part in Equals and
            ' EntityKey exactly like an entity ID.
            .EntityID = objEntity.ClassificationItemID
            .LabelID = objLabel.LabelID
        End With
        Return objSectionLink
    End Function

#End Region

#Region "Equals Override"
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' Other types fall back to base equality; two links are equal when both EntityID and
        ' LabelID match, and And evaluates both comparisons.
        If obj.GetType() IsNot Me.GetType() Then Return MyBase.Equals(obj)
        Dim objTypedObj As LabelLinkInfo = CType(obj, LabelLinkInfo)
        Return (Equals(Me.EntityID, objTypedObj.EntityID) And _
                Equals(Me.LabelID, objTypedObj.LabelID))
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' XOR of the two GUID hashes; a link with EntityID and LabelID swapped hashes the same,
        ' and Equals separates them.
        Return Me.EntityID.GetHashCode() Xor Me.LabelID.GetHashCode()
    End Function

#End Region

#Region "Entity Key"

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' Key text puts LabelID before EntityID, e.g. LabelLinkInfo|<label>|<entity>, then
            ' hashes it to an Int32 for the cache.
            Dim strTemp As String = Me.GetType.Name & "|" & Me.LabelID.ToString() & "|" & Me.EntityID.ToString()
            Return strTemp.GetHashCode()
        End Get
    End Property

#End Region

End Class
