''' <summary>
''' Stores suggested values for one keyword as a compact XML string, tagged with an integer type
''' taken from LocalSuggestedValueTypes. CreateSuggestedValue serializes an XElement into
''' SuggestedValue, and SuggestedValuesXML parses it back on each read. The cache key depends on the
''' keyword ID alone.
''' </summary>
Public Class LocalSuggestedValue
    Inherits QUAVOVEXSpecObject

#Region "Enums"
    ''' <summary>
    ''' CreateSuggestedValue stores this as its integer value, 0 or 1, in Type.
    ''' </summary>
    Public Enum LocalSuggestedValueTypes As Integer
        User = 0
        QUAVOVEXPlus = 1
    End Enum
#End Region

#Region "Members"
    Private m_objKeywordID As Guid
    Private m_strSuggestedValue As String
    Private m_intType As Nullable(Of Integer)
#End Region

#Region "Properties"
    Public Property KeywordID() As Guid
        Get
            Return m_objKeywordID
        End Get
        Set(ByVal value As Guid)
            If Not value = m_objKeywordID Then
                Dim objOldObjSpID As Guid = m_objKeywordID
                m_objKeywordID = value
                OnPropertyChanged("KeywordID", objOldObjSpID)
            End If
        End Set
    End Property

    Public Property Type() As System.Nullable(Of Integer)
        Get
            Return m_intType
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not m_intType.Equals(value) Then
                Dim intOldValue As System.Nullable(Of Integer) = m_intType
                m_intType = value
                OnPropertyChanged("Type", intOldValue)
            End If
        End Set
    End Property

    Public Property SuggestedValue() As String
        Get
            Return m_strSuggestedValue
        End Get
        Set(ByVal value As String)
            ' VB string equality counts Nothing and "" as equal, so switching between them raises
            ' nothing.
            If Not value = m_strSuggestedValue Then
                Dim strOldValue As String = m_strSuggestedValue
                m_strSuggestedValue = value
                OnPropertyChanged("SuggestedValue", strOldValue)
            End If
        End Set
    End Property

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Public ReadOnly Property SuggestedValuesXML() As XElement
        Get
            ' Parses on every read and returns a new element each time. Yields Nothing when the
            ' string is Nothing or empty, and also when parsing throws, because the exception is
            ' caught and discarded.
            Dim result As XElement = Nothing

            Try
                If Not String.IsNullOrEmpty(m_strSuggestedValue) Then
                    result = XElement.Parse(m_strSuggestedValue, LoadOptions.PreserveWhitespace)
                End If

            Catch ex As Exception
            End Try

            Return result
        End Get
    End Property

#End Region

#Region "Factory Methods"

    Public Shared Function CreateSuggestedValue(ByVal objParentSpec As Specification, _
                                                ByVal keywordID As Guid, ByVal type As LocalSuggestedValueTypes, ByVal suggestedValues As XElement) As LocalSuggestedValue
        Dim objResult As LocalSuggestedValue
        Dim objNewValue As New LocalSuggestedValue
        With objNewValue
            .KeywordID = keywordID
            .Type = CType(type, Integer)
            ' DisableFormatting writes the element without added indentation, and the
            ' PreserveWhitespace parse above reads it back as written; a Nothing suggestedValues
            ' throws here.
            .SuggestedValue = suggestedValues.ToString(SaveOptions.DisableFormatting)
            .ParentSpec = objParentSpec
        End With
        objResult = objNewValue

        Return objResult
    End Function

#End Region

#Region " EntityKey "

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' Type is not part of the key, so a User and a QUAVOVEXPlus value for the same keyword
            ' both get the key made from LocalSuggestedValue|<keyword>.
            Dim strTemp As String = Me.GetType.Name & "|" & Me.m_objKeywordID.ToString
            Return strTemp.GetHashCode()
        End Get
    End Property

#End Region

End Class
