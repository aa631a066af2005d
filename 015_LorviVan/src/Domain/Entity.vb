Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.Entity type, mapped to the Entity table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Entity")> _
<DataContract(IsReference:=True)> _
Partial Public Class Entity
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Entity object.
    ''' </summary>
    ''' <param name="entityID">Initial value of the EntityID property.</param>
    Public Shared Function CreateEntity(ByVal entityID As Global.System.Guid) As Entity
        ' Only EntityID is filled in. Every other scalar starts as Nothing, every relationship
        ' starts empty, and the object stays detached until a context adds it, so callers set the
        ' remaining values afterwards.
        Dim newEntity As New Entity
        newEntity.EntityID = entityID
        Return newEntity
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' EntityID is the only member of this class marked EntityKeyProperty, and it is declared
    ''' non-nullable, so every Entity row is identified by this Guid alone.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property EntityID() As Global.System.Guid
        Get
            Return Me._EntityID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Re-assigning the Guid already held raises no notification, while any different Guid
            ' goes through the tracking calls below. An ObjectContext refuses key changes on an
            ' entity it is already tracking.
            If (Me._EntityID <> value) Then
                Me.ReportPropertyChanging("EntityID")
                ' For a non-nullable Guid, SetValidValue returns the value unchanged, so the
                ' stored key is exactly the Guid passed in.
                Me._EntityID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("EntityID")
            End If
        End Set
    End Property
    Private _EntityID As Global.System.Guid

    ''' <summary>
    ''' This nullable Guid is a separate member from the PrimaryClassificationItem navigation
    ''' property further down. Its setter only stores the value and reports the change, and never
    ''' calls the relationship manager.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property PrimaryClassificationItemID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._PrimaryClassificationItemID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            ' Unlike the key, nullable properties report a change on every assignment. Setting
            ' PrimaryClassificationItemID to the value it already holds still raises
            ' PropertyChanging and PropertyChanged.
            Me.ReportPropertyChanging("PrimaryClassificationItemID")
            Me._PrimaryClassificationItemID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("PrimaryClassificationItemID")
        End Set
    End Property
    Private _PrimaryClassificationItemID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Suffix is nullable text with no length or format check in this class, so any string,
    ''' including an empty one or Nothing, is accepted on assignment.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Suffix() As Global.System.String
        Get
            Return Me._Suffix
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Suffix")
            ' The True argument tells SetValidValue the column is nullable, so Nothing is kept as
            ' Nothing rather than rejected.
            Me._Suffix = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Suffix")
        End Set
    End Property
    Private _Suffix As Global.System.String

    ''' <summary>
    ''' A Nullable(Of Boolean) has three states: True, False and Nothing. This class supplies no
    ''' default, so readers must decide themselves how Nothing is treated.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsClassificationVisible() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsClassificationVisible
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsClassificationVisible")
            Me._IsClassificationVisible = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsClassificationVisible")
        End Set
    End Property
    Private _IsClassificationVisible As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' QUAVOVEXPlusID is held as a String, not a Guid, so no parsing or format check happens when
    ''' it is assigned.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property QUAVOVEXPlusID() As Global.System.String
        Get
            Return Me._QUAVOVEXPlusID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("QUAVOVEXPlusID")
            Me._QUAVOVEXPlusID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("QUAVOVEXPlusID")
        End Set
    End Property
    Private _QUAVOVEXPlusID As Global.System.String

    ''' <summary>
    ''' This Title is unrelated to DrawingAndDocument.Title. Each class declares its own field with
    ''' the same name and setter pattern.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Title() As Global.System.String
        Get
            Return Me._Title
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Title")
            Me._Title = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Title")
        End Set
    End Property
    Private _Title As Global.System.String

    ''' <summary>
    ''' Type is an integer with no enumeration or range bound here, so any Integer or Nothing can be
    ''' stored; for example, 7 is kept as 7 without any check.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Type() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Type
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Type")
            Me._Type = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Type")
        End Set
    End Property
    Private _Type As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' BodyXml holds markup as a plain String. Assigning it neither parses nor validates it, so
    ''' malformed XML is stored exactly as given.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BodyXml() As Global.System.String
        Get
            Return Me._BodyXml
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("BodyXml")
            ' Setting BodyXml leaves BodyLastModifiedDate untouched, so code that edits the body
            ' must set that date itself if it is to stay current.
            Me._BodyXml = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("BodyXml")
        End Set
    End Property
    Private _BodyXml As Global.System.String

    ''' <summary>
    ''' IdentifierTextValue, IfcIdentifierName and IfcIdentifierValue each have their own field, and
    ''' none of them is derived from another inside this class.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IdentifierTextValue() As Global.System.String
        Get
            Return Me._IdentifierTextValue
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("IdentifierTextValue")
            Me._IdentifierTextValue = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("IdentifierTextValue")
        End Set
    End Property
    Private _IdentifierTextValue As Global.System.String

    ''' <summary>
    ''' IfcEntityID and IfcGUID are both Strings, so identifiers are stored in whatever textual form
    ''' they arrive in, without conversion to System.Guid.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IfcEntityID() As Global.System.String
        Get
            Return Me._IfcEntityID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("IfcEntityID")
            Me._IfcEntityID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("IfcEntityID")
        End Set
    End Property
    Private _IfcEntityID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IfcGUID() As Global.System.String
        Get
            Return Me._IfcGUID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("IfcGUID")
            Me._IfcGUID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("IfcGUID")
        End Set
    End Property
    Private _IfcGUID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IfcIdentifierName() As Global.System.String
        Get
            Return Me._IfcIdentifierName
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("IfcIdentifierName")
            Me._IfcIdentifierName = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("IfcIdentifierName")
        End Set
    End Property
    Private _IfcIdentifierName As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IfcIdentifierValue() As Global.System.String
        Get
            Return Me._IfcIdentifierValue
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("IfcIdentifierValue")
            Me._IfcIdentifierValue = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("IfcIdentifierValue")
        End Set
    End Property
    Private _IfcIdentifierValue As Global.System.String

    ''' <summary>
    ''' GuidanceID and CostGuidanceID are plain text. Setting them adds or removes nothing in the
    ''' UserGuidances collection, which is reached through its own relationship below.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property GuidanceID() As Global.System.String
        Get
            Return Me._GuidanceID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("GuidanceID")
            Me._GuidanceID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("GuidanceID")
        End Set
    End Property
    Private _GuidanceID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CostGuidanceID() As Global.System.String
        Get
            Return Me._CostGuidanceID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CostGuidanceID")
            Me._CostGuidanceID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CostGuidanceID")
        End Set
    End Property
    Private _CostGuidanceID As Global.System.String

    ''' <summary>
    ''' The two LastModifiedQUAVOVEX IDs are separate from LastModifiedUserID further down. Each is
    ''' set on its own, and no setter updates the others.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedQUAVOVEXAuthorID() As Global.System.String
        Get
            Return Me._LastModifiedQUAVOVEXAuthorID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("LastModifiedQUAVOVEXAuthorID")
            Me._LastModifiedQUAVOVEXAuthorID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("LastModifiedQUAVOVEXAuthorID")
        End Set
    End Property
    Private _LastModifiedQUAVOVEXAuthorID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedQUAVOVEXEditorID() As Global.System.String
        Get
            Return Me._LastModifiedQUAVOVEXEditorID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("LastModifiedQUAVOVEXEditorID")
            Me._LastModifiedQUAVOVEXEditorID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("LastModifiedQUAVOVEXEditorID")
        End Set
    End Property
    Private _LastModifiedQUAVOVEXEditorID As Global.System.String

    ''' <summary>
    ''' Neither CreatedUserID nor LastModifiedUserID stamps a date when set, so CreatedDate and
    ''' LastModifiedDate must be assigned separately.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CreatedUserID() As Global.System.String
        Get
            Return Me._CreatedUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CreatedUserID")
            Me._CreatedUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CreatedUserID")
        End Set
    End Property
    Private _CreatedUserID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedUserID() As Global.System.String
        Get
            Return Me._LastModifiedUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("LastModifiedUserID")
            Me._LastModifiedUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("LastModifiedUserID")
        End Set
    End Property
    Private _LastModifiedUserID As Global.System.String

    ''' <summary>
    ''' Dates are Nullable(Of Date) with no DateTimeKind handling here, so whether a value is local
    ''' or UTC depends entirely on what callers assign.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastModifiedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("LastModifiedDate")
            ' SetValidValue returns the nullable date as passed, so assigning Nothing clears the
            ' stored date.
            Me._LastModifiedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastModifiedDate")
        End Set
    End Property
    Private _LastModifiedDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' BodyLastModifiedDate is kept apart from LastModifiedDate, so the two can differ, and neither
    ''' setter updates the other.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BodyLastModifiedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._BodyLastModifiedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("BodyLastModifiedDate")
            Me._BodyLastModifiedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("BodyLastModifiedDate")
        End Set
    End Property
    Private _BodyLastModifiedDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' CreatedDate is writable like any other column, and nothing in this class stops it from being
    ''' changed after creation.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CreatedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._CreatedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("CreatedDate")
            Me._CreatedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CreatedDate")
        End Set
    End Property
    Private _CreatedDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' Nothing and an empty string are distinct stored values for this label, because SetValidValue
    ''' passes both through unchanged.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property QUAVOVEXPublicationLabel() As Global.System.String
        Get
            Return Me._QUAVOVEXPublicationLabel
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("QUAVOVEXPublicationLabel")
            Me._QUAVOVEXPublicationLabel = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("QUAVOVEXPublicationLabel")
        End Set
    End Property
    Private _QUAVOVEXPublicationLabel As Global.System.String

    ''' <summary>
    ''' PreviousClauseID and LinkedClauseID are bare nullable Guids with no navigation property in
    ''' this class. Setting them neither loads nor checks any related object.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property PreviousClauseID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._PreviousClauseID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("PreviousClauseID")
            Me._PreviousClauseID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("PreviousClauseID")
        End Set
    End Property
    Private _PreviousClauseID As Global.System.Nullable(Of Global.System.Guid)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LinkedClauseID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._LinkedClauseID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("LinkedClauseID")
            Me._LinkedClauseID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LinkedClauseID")
        End Set
    End Property
    Private _LinkedClauseID As Global.System.Nullable(Of Global.System.Guid)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AnnotationText() As Global.System.String
        Get
            Return Me._AnnotationText
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("AnnotationText")
            Me._AnnotationText = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AnnotationText")
        End Set
    End Property
    Private _AnnotationText As Global.System.String

    ''' <summary>
    ''' SortOrder has no default, so entities without a value sit at no position. Any ordering by
    ''' this column must decide where Nothing values go.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SortOrder() As Global.System.Nullable(Of Integer)
        Get
            Return Me._SortOrder
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("SortOrder")
            Me._SortOrder = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SortOrder")
        End Set
    End Property
    Private _SortOrder As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' Status01 to Status05 are five independent nullable integers with identical setters, and none
    ''' is bounded or checked against another. For example, Status03 can hold -1 while the rest stay
    ''' Nothing.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Status01() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Status01
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Status01")
            Me._Status01 = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Status01")
        End Set
    End Property
    Private _Status01 As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Status02() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Status02
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Status02")
            Me._Status02 = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Status02")
        End Set
    End Property
    Private _Status02 As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Status03() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Status03
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Status03")
            Me._Status03 = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Status03")
        End Set
    End Property
    Private _Status03 As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Status04() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Status04
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Status04")
            Me._Status04 = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Status04")
        End Set
    End Property
    Private _Status04 As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Status05() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Status05
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Status05")
            Me._Status05 = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Status05")
        End Set
    End Property
    Private _Status05 As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' Excluded is a three-state flag. A newly created entity holds Nothing, which is distinct from
    ''' False.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Excluded() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._Excluded
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("Excluded")
            Me._Excluded = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Excluded")
        End Set
    End Property
    Private _Excluded As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' PrimarySourceDocumentID is a separate member from the LinkEntityToSourceDocuments collection
    ''' below. Within this class, setting one does not change the other.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property PrimarySourceDocumentID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._PrimarySourceDocumentID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("PrimarySourceDocumentID")
            Me._PrimarySourceDocumentID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("PrimarySourceDocumentID")
        End Set
    End Property
    Private _PrimarySourceDocumentID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' SourceEntityID refers to another row by Guid only. No navigation property exists for it
    ''' here, so nothing checks that the Guid matches an existing Entity.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SourceEntityID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._SourceEntityID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("SourceEntityID")
            Me._SourceEntityID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SourceEntityID")
        End Set
    End Property
    Private _SourceEntityID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' IsHeading and IsUserClause are independent flags, and this class allows both to be True at
    ''' the same time.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsHeading() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsHeading
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsHeading")
            Me._IsHeading = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsHeading")
        End Set
    End Property
    Private _IsHeading As Global.System.Nullable(Of Boolean)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsUserClause() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsUserClause
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsUserClause")
            Me._IsUserClause = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsUserClause")
        End Set
    End Property
    Private _IsUserClause As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' Only the Guid is stored for OfficeMasterID; this class declares no relationship for it.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property OfficeMasterID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._OfficeMasterID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("OfficeMasterID")
            Me._OfficeMasterID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("OfficeMasterID")
        End Set
    End Property
    Private _OfficeMasterID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' IsTemporaryValidate and ValidatePollingID are set independently, and resetting the flag does
    ''' not clear the polling ID.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsTemporaryValidate() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsTemporaryValidate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsTemporaryValidate")
            Me._IsTemporaryValidate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsTemporaryValidate")
        End Set
    End Property
    Private _IsTemporaryValidate As Global.System.Nullable(Of Boolean)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ValidatePollingID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ValidatePollingID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("ValidatePollingID")
            Me._ValidatePollingID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ValidatePollingID")
        End Set
    End Property
    Private _ValidatePollingID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' CreatedDateQUAVOVEX and CreatedDate are separate columns, so one record can carry two
    ''' creation dates that differ.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CreatedDateQUAVOVEX() As Global.System.Nullable(Of Date)
        Get
            Return Me._CreatedDateQUAVOVEX
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("CreatedDateQUAVOVEX")
            Me._CreatedDateQUAVOVEX = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CreatedDateQUAVOVEX")
        End Set
    End Property
    Private _CreatedDateQUAVOVEX As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' LastQUAVOVEXValidatedDate and LastOMValidatedDate are stored independently, and neither
    ''' setter compares or orders them.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastQUAVOVEXValidatedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastQUAVOVEXValidatedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("LastQUAVOVEXValidatedDate")
            Me._LastQUAVOVEXValidatedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastQUAVOVEXValidatedDate")
        End Set
    End Property
    Private _LastQUAVOVEXValidatedDate As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastOMValidatedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastOMValidatedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("LastOMValidatedDate")
            Me._LastOMValidatedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastOMValidatedDate")
        End Set
    End Property
    Private _LastOMValidatedDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' CheckedOutUserId, CheckedOutTime, CheckedOutMachine and CheckedOutLockCount are four
    ''' independent columns. Their setters do not keep them consistent, so clearing one leaves the
    ''' others as they were.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutUserId() As Global.System.String
        Get
            Return Me._CheckedOutUserId
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CheckedOutUserId")
            Me._CheckedOutUserId = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CheckedOutUserId")
        End Set
    End Property
    Private _CheckedOutUserId As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutTime() As Global.System.Nullable(Of Date)
        Get
            Return Me._CheckedOutTime
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("CheckedOutTime")
            Me._CheckedOutTime = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CheckedOutTime")
        End Set
    End Property
    Private _CheckedOutTime As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutMachine() As Global.System.String
        Get
            Return Me._CheckedOutMachine
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CheckedOutMachine")
            Me._CheckedOutMachine = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CheckedOutMachine")
        End Set
    End Property
    Private _CheckedOutMachine As Global.System.String

    ''' <summary>
    ''' The lock count has no bounds, and callers changing it must handle Nothing first. In Visual
    ''' Basic, Nothing + 1 gives Nothing, so an unset count stays unset after a naive increment.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutLockCount() As Global.System.Nullable(Of Integer)
        Get
            Return Me._CheckedOutLockCount
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("CheckedOutLockCount")
            Me._CheckedOutLockCount = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CheckedOutLockCount")
        End Set
    End Property
    Private _CheckedOutLockCount As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

    ''' <summary>
    ''' This is the single-valued end of ClassificationItem_Entity_FK1. XmlIgnore and SoapIgnore
    ''' drop it from XML and SOAP output, while DataMember keeps it for DataContract serialization.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "ClassificationItem_Entity_FK1", "ClassificationItem")> _
    Public Property PrimaryClassificationItem() As ClassificationItem
        Get
            ' Value returns the ClassificationItem the reference currently holds, or Nothing when
            ' no item is attached or loaded.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_Entity_FK1", "ClassificationItem").Value
        End Get
        Set(ByVal value As ClassificationItem)
            ' Assigning through the reference lets the relationship manager update the association
            ' at both ends, and assigning Nothing removes the current relationship.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_Entity_FK1", "ClassificationItem").Value = value
        End Set
    End Property

    ''' <summary>
    ''' BrowsableAttribute False hides the raw EntityReference from designers and property grids.
    ''' DataMember still includes the reference, with its key, in DataContract serialization.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property PrimaryClassificationItemReference() As EntityReference(Of ClassificationItem)
        Get
            ' This returns the EntityReference itself rather than its Value, so callers can call
            ' Load or read EntityKey without materializing the ClassificationItem.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_Entity_FK1", "ClassificationItem")
        End Get
        Set(ByVal value As EntityReference(Of ClassificationItem))
            ' A Nothing reference is ignored. Otherwise the supplied reference is installed as
            ' this entity's ClassificationItem end, which is how a deserialized reference is
            ' joined back.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of ClassificationItem)("Domain.ClassificationItem_Entity_FK1", "ClassificationItem", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClassificationItems uses LinkEntityToClassificationItem, a different association from
    ''' PrimaryClassificationItem. An item can be the primary one without being in this collection,
    ''' and the reverse.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "LinkEntityToClassificationItem", "ClassificationItem")> _
    Public Property ClassificationItems() As EntityCollection(Of ClassificationItem)
        Get
            ' The collection belongs to the relationship manager, not to a field of this class.
            ' Adding or removing items changes relationships tracked against this entity.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of ClassificationItem)("Domain.LinkEntityToClassificationItem", "ClassificationItem")
        End Get
        Set(ByVal value As EntityCollection(Of ClassificationItem))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of ClassificationItem)("Domain.LinkEntityToClassificationItem", "ClassificationItem", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Link collections (contracts, costs, source documents, keyword links, label links,
    ''' schedules and selection modes) each expose link entities under their own _FK1 association,
    ''' not the target objects directly.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkEntityToContract_FK1", "LinkEntityToContract")> _
    Public Property LinkEntityToContracts() As EntityCollection(Of LinkEntityToContract)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkEntityToContract)("Domain.Entity_LinkEntityToContract_FK1", "LinkEntityToContract")
        End Get
        Set(ByVal value As EntityCollection(Of LinkEntityToContract))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkEntityToContract)("Domain.Entity_LinkEntityToContract_FK1", "LinkEntityToContract", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the association name and the element type differ from the contracts collection. A
    ''' renamed association must therefore be changed in both the getter and setter strings.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkItemToCost_FK1", "LinkItemToCost")> _
    Public Property LinkItemToCosts() As EntityCollection(Of LinkItemToCost)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkItemToCost)("Domain.Entity_LinkItemToCost_FK1", "LinkItemToCost")
        End Get
        Set(ByVal value As EntityCollection(Of LinkItemToCost))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkItemToCost)("Domain.Entity_LinkItemToCost_FK1", "LinkItemToCost", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This Keywords uses Entity_Keyword_FK1, while LinkKeywordToEntities below and
    ''' DrawingAndDocument.Keywords use their own associations. This code does not keep the three in
    ''' step.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_Keyword_FK1", "Keyword")> _
    Public Property Keywords() As EntityCollection(Of Keyword)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of Keyword)("Domain.Entity_Keyword_FK1", "Keyword")
        End Get
        Set(ByVal value As EntityCollection(Of Keyword))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of Keyword)("Domain.Entity_Keyword_FK1", "Keyword", value)
            End If
        End Set
    End Property

    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkEntityToSourceDocument_FK1", "LinkEntityToSourceDocument")> _
    Public Property LinkEntityToSourceDocuments() As EntityCollection(Of LinkEntityToSourceDocument)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkEntityToSourceDocument)("Domain.Entity_LinkEntityToSourceDocument_FK1", "LinkEntityToSourceDocument")
        End Get
        Set(ByVal value As EntityCollection(Of LinkEntityToSourceDocument))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkEntityToSourceDocument)("Domain.Entity_LinkEntityToSourceDocument_FK1", "LinkEntityToSourceDocument", value)
            End If
        End Set
    End Property

    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkKeywordToEntity_FK1", "LinkKeywordToEntity")> _
    Public Property LinkKeywordToEntities() As EntityCollection(Of LinkKeywordToEntity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkKeywordToEntity)("Domain.Entity_LinkKeywordToEntity_FK1", "LinkKeywordToEntity")
        End Get
        Set(ByVal value As EntityCollection(Of LinkKeywordToEntity))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkKeywordToEntity)("Domain.Entity_LinkKeywordToEntity_FK1", "LinkKeywordToEntity", value)
            End If
        End Set
    End Property

    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkLabelToEntity_FK1", "LinkLabelToEntity")> _
    Public Property LinkLabelToEntities() As EntityCollection(Of LinkLabelToEntity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkLabelToEntity)("Domain.Entity_LinkLabelToEntity_FK1", "LinkLabelToEntity")
        End Get
        Set(ByVal value As EntityCollection(Of LinkLabelToEntity))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkLabelToEntity)("Domain.Entity_LinkLabelToEntity_FK1", "LinkLabelToEntity", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reports is the only collection here whose association name lacks the _FK1 suffix. The string
    ''' must match the model exactly, and a typo fails only at run time.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "LinkEntityToReport", "Report")> _
    Public Property Reports() As EntityCollection(Of Report)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of Report)("Domain.LinkEntityToReport", "Report")
        End Get
        Set(ByVal value As EntityCollection(Of Report))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of Report)("Domain.LinkEntityToReport", "Report", value)
            End If
        End Set
    End Property

    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkEntityToSchedule_FK1", "LinkEntityToSchedule")> _
    Public Property LinkEntityToSchedules() As EntityCollection(Of LinkEntityToSchedule)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkEntityToSchedule)("Domain.Entity_LinkEntityToSchedule_FK1", "LinkEntityToSchedule")
        End Get
        Set(ByVal value As EntityCollection(Of LinkEntityToSchedule))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkEntityToSchedule)("Domain.Entity_LinkEntityToSchedule_FK1", "LinkEntityToSchedule", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' An EntityCollection can be empty simply because its related rows have not been loaded, so an
    ''' empty UserGuidances does not prove that none exist in the store.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_UserGuidance_FK1", "UserGuidance")> _
    Public Property UserGuidances() As EntityCollection(Of UserGuidance)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of UserGuidance)("Domain.Entity_UserGuidance_FK1", "UserGuidance")
        End Get
        Set(ByVal value As EntityCollection(Of UserGuidance))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of UserGuidance)("Domain.Entity_UserGuidance_FK1", "UserGuidance", value)
            End If
        End Set
    End Property

    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_LinkEntityToSelectionMode_FK1", "LinkEntityToSelectionMode")> _
    Public Property LinkEntityToSelectionModes() As EntityCollection(Of LinkEntityToSelectionMode)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkEntityToSelectionMode)("Domain.Entity_LinkEntityToSelectionMode_FK1", "LinkEntityToSelectionMode")
        End Get
        Set(ByVal value As EntityCollection(Of LinkEntityToSelectionMode))
            If Not value Is Nothing Then
                ' As in every collection setter here, the association and role strings must match
                ' the getter's pair; otherwise getting and setting would address different
                ' relationships.
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkEntityToSelectionMode)("Domain.Entity_LinkEntityToSelectionMode_FK1", "LinkEntityToSelectionMode", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
