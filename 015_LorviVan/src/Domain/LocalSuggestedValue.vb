Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.LocalSuggestedValue type, mapped to the LocalSuggestedValue table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="LocalSuggestedValue")> _
<DataContract(IsReference:=True)> _
Partial Public Class LocalSuggestedValue
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new LocalSuggestedValue object.
    ''' </summary>
    ''' <param name="keywordID">Initial value of the KeywordID property.</param>
    ''' <param name="type">Initial value of the Type property.</param>
    Public Shared Function CreateLocalSuggestedValue(ByVal keywordID As Global.System.Guid, ByVal type As Integer) As LocalSuggestedValue
        ' KeywordID and Type are both key parts, so the factory sets both, and SuggestedValue
        ' starts as Nothing.
        Dim newLocalSuggestedValue As New LocalSuggestedValue
        newLocalSuggestedValue.KeywordID = keywordID
        ' Type defaults to 0. A type argument of 0 therefore fails the setter's equality test and
        ' raises no notification, but Type still ends up as 0.
        newLocalSuggestedValue.Type = type
        Return newLocalSuggestedValue
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' Together with Type this forms the composite key, so the pair KeywordID and Type identifies
    ''' one suggested value.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property KeywordID() As Global.System.Guid
        Get
            Return Me._KeywordID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._KeywordID <> value) Then
                Me.ReportPropertyChanging("KeywordID")
                Me._KeywordID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("KeywordID")
            End If
        End Set
    End Property
    Private _KeywordID As Global.System.Guid

    ''' <summary>
    ''' This Integer key part has no range check, so any Integer value is accepted, including 0 and
    ''' negative numbers.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property Type() As Integer
        Get
            Return Me._Type
        End Get
        Set(ByVal value As Integer)
            ' As with KeywordID, equal assignments are skipped, so only true key changes reach
            ' ReportPropertyChanging.
            If (Me._Type <> value) Then
                Me.ReportPropertyChanging("Type")
                Me._Type = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("Type")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0 until the factory or a caller assigns it.
    ''' </summary>
    Private _Type As Integer

    ''' <summary>
    ''' This optional string is the only column outside the key.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SuggestedValue() As Global.System.String
        Get
            Return Me._SuggestedValue
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("SuggestedValue")
            ' True allows Nothing to be stored instead of throwing.
            Me._SuggestedValue = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("SuggestedValue")
        End Set
    End Property
    Private _SuggestedValue As Global.System.String

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' XML and SOAP serializers skip this property, but data contracts include it.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Keyword_LocalSuggestedValue_FK1", "Keyword")> _
    Public Property Keyword() As Keyword
        Get
            ' Returns Nothing when the Keyword is not loaded or not related. The strings must
            ' match the attribute above.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_LocalSuggestedValue_FK1", "Keyword").Value
        End Get
        Set(ByVal value As Keyword)
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_LocalSuggestedValue_FK1", "Keyword").Value = value
        End Set
    End Property

    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property KeywordReference() As EntityReference(Of Keyword)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_LocalSuggestedValue_FK1", "Keyword")
        End Get
        Set(ByVal value As EntityReference(Of Keyword))
            ' A Nothing reference is ignored; any other reference is wired into this object's
            ' relationship manager.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Keyword)("Domain.Keyword_LocalSuggestedValue_FK1", "Keyword", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
