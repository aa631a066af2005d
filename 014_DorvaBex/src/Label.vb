' Holds a label record within a specification: a GUID identity, several text fields, a creation
' date and a size. Each setter stores only a real change and passes the previous value to
' OnPropertyChanged. CreateLabel gives a new label a fresh GUID and its specification, and LabelID
' then drives equality, hashing and the cache key. Entities finds the LabelLinkInfo objects
' pointing at this label by scanning the specification's cache, and ToString returns the text held
' by bdy.
Imports DorvaBex.Factories

Public Class Label
    Inherits QUAVOVEXSpecObject

#Region "Members"

    ''' <summary>
    ''' Identity of the label. Equals, GetHashCode, EntityKey and the lookup in Entities all depend
    ''' on it, so after a change, links carrying the old ID no longer match in Entities.
    ''' </summary>
    Private m_objLabelID As Guid
    Private m_strReason As String
    Private m_strRIBAPlanOfWorkStage As String
    Private m_strCreatedUserID As String
    Private m_strSnapshotLocation As String
    Private m_strBodyXML As String
    Private m_strPrefix As String
    Private m_strForDocument As String
    Private m_strLabel As String
    Private m_objDateCreated As System.Nullable(Of Date)
    Private m_intSize As System.Nullable(Of Integer)

#End Region

#Region "Propeties"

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

    Public Property Reason() As String
        Get
            Return m_strReason
        End Get
        Set(ByVal value As String)
            ' VB string equality counts Nothing and "" as equal, so switching between them raises
            ' no change and keeps the stored value; every string setter in this class behaves the
            ' same.
            If Not value = m_strReason Then
                Dim strOldValue As String = m_strReason
                m_strReason = value
                OnPropertyChanged("Reason", strOldValue)
            End If
        End Set
    End Property

    Public Property RIBAPlanOfWorkStage() As String
        Get
            Return m_strRIBAPlanOfWorkStage
        End Get
        Set(ByVal value As String)
            If Not value = m_strRIBAPlanOfWorkStage Then
                Dim strOldValue As String = m_strRIBAPlanOfWorkStage
                m_strRIBAPlanOfWorkStage = value
                OnPropertyChanged("RIBAPlanOfWorkStage", strOldValue)
            End If
        End Set
    End Property

    Public Property CreatedUserID() As String
        Get
            Return m_strCreatedUserID
        End Get
        Set(ByVal value As String)
            If Not value = m_strCreatedUserID Then
                Dim strOldValue As String = m_strCreatedUserID
                m_strCreatedUserID = value
                OnPropertyChanged("CreatedUserID", strOldValue)
            End If
        End Set
    End Property

    Public Property SnapshotLocation() As String
        Get
            Return m_strSnapshotLocation
        End Get
        Set(ByVal value As String)
            If Not value = m_strSnapshotLocation Then
                Dim strOldValue As String = m_strSnapshotLocation
                m_strSnapshotLocation = value
                OnPropertyChanged("SnapshotLocation", strOldValue)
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

    Public Property Prefix() As String
        Get
            Return m_strPrefix
        End Get
        Set(ByVal value As String)
            If Not value = m_strPrefix Then
                Dim strOldValue As String = m_strPrefix
                m_strPrefix = value
                OnPropertyChanged("Prefix", strOldValue)
            End If
        End Set
    End Property

    Public Property ForDocument() As String
        Get
            Return m_strForDocument
        End Get
        Set(ByVal value As String)
            If Not value = m_strForDocument Then
                Dim strOldValue As String = m_strForDocument
                m_strForDocument = value
                OnPropertyChanged("ForDocument", strOldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backs the label text returned by ToString; its changes are announced under the name Label
    ''' rather than bdy.
    ''' </summary>
    Public Property bdy() As String
        Get
            Return m_strLabel
        End Get
        Set(ByVal value As String)
            If Not value = m_strLabel Then
                Dim strOldValue As String = m_strLabel
                m_strLabel = value
                OnPropertyChanged("Label", strOldValue)
            End If
        End Set
    End Property

    Public Property DateCreated() As System.Nullable(Of Date)
        Get
            Return m_objDateCreated
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            ' Nullable comparison: a first assignment from Nothing to a date raises a change with
            ' old value Nothing, while assigning Nothing again raises nothing.
            If Not m_objDateCreated.Equals(value) Then
                Dim objOldVal As System.Nullable(Of Date) = m_objDateCreated
                m_objDateCreated = value
                OnPropertyChanged("DateCreated", objOldVal)
            End If
        End Set
    End Property

    Public Property Size() As System.Nullable(Of Integer)
        Get
            Return m_intSize
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not m_intSize.Equals(value) Then
                Dim objOldVal As System.Nullable(Of Integer) = m_intSize
                m_intSize = value
                OnPropertyChanged("Size", objOldVal)
            End If
        End Set
    End Property

#End Region

#Region "Link Method"

    ''' <summary>
    ''' Returns only the links already in the specification's cache whose LabelID equals this
    ''' label's; nothing is loaded from the database here.
    ''' </summary>
    Public Overridable Function Entities() As LabelLinkInfo()
        Return (From l As LabelLinkInfo In ParentSpec.CacheAccessor.Read(Of LabelLinkInfo)() Where l.LabelID = Me.LabelID).ToArray
    End Function

#End Region

#Region "Factory Methods"

    Public Shared Function CreateLabel(ByVal objParentSpec As Specification) As Label

        Dim objLabel As New Label
        With objLabel
            ' Each call yields a label with a fresh GUID, so two labels created this way do not
            ' compare equal.
            .LabelID = Guid.NewGuid
            .ParentSpec = objParentSpec
        End With
        Return objLabel

    End Function

#End Region

#Region "Entity Key"

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' Cache key text is the type name and LabelID joined by a bar, e.g. Label|<LabelID>,
            ' hashed to an Int32; LabelLinkInfo.LabelLink reads with GetEntityKey(Of Label) and
            ' only finds this label if that gives the same integer.
            Dim strTemp As String = Me.GetType.Name & "|" & Me.LabelID.ToString()
            Return strTemp.GetHashCode()
        End Get
    End Property

#End Region


#Region "Equals Override"
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' Other types fall back to base equality; two labels are equal when their LabelIDs match,
        ' whatever their text fields hold.
        If obj.GetType() IsNot Me.GetType() Then Return MyBase.Equals(obj)
        Dim objTypedObj As Label = CType(obj, Label)
        Return (Equals(Me.LabelID, objTypedObj.LabelID))
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.LabelID.GetHashCode()
    End Function

#End Region

#Region "String Override"

    ''' <summary>
    ''' Returns a string that represents the current object(The Keyword Label)
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Returns Nothing when no label text has been set.
        Return bdy
    End Function
#End Region

End Class
