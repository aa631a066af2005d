Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.Keyword type, mapped to the Keyword table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Keyword")> _
<DataContract(IsReference:=True)> _
Partial Public Class Keyword
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Keyword object.
    ''' </summary>
    ''' <param name="keywordID">Initial value of the KeywordID property.</param>
    Public Shared Function CreateKeyword(ByVal keywordID As Global.System.Guid) As Keyword
        ' Only the key is required, because every other scalar on Keyword is nullable. A keyword
        ' built here therefore has all of its fields Nothing and all of its collections empty
        ' until the caller fills them. The object is detached, so it must be added to a context
        ' before a save can insert it.
        Dim newKeyword As New Keyword
        newKeyword.KeywordID = keywordID
        Return newKeyword
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' Entity key. It is serialized with DataMember, and IsReference on the class lets a parent
    ''' keyword and its children refer to one another in a serialized graph without being written
    ''' out endlessly.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property KeywordID() As Global.System.Guid
        Get
            Return Me._KeywordID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Re-assigning the same Guid is ignored without any notification. Changing the key of
            ' a keyword that a context tracks, and that is not newly added, makes
            ' ReportPropertyChanging throw, so a new key needs a new or detached entity.
            If (Me._KeywordID <> value) Then
                Me.ReportPropertyChanging("KeywordID")
                Me._KeywordID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("KeywordID")
            End If
        End Set
    End Property
    Private _KeywordID As Global.System.Guid

    ''' <summary>
    ''' A string identifier, unlike the Guid KeywordID. Nothing in this class converts between the
    ''' two or checks that they match.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property QUAVOVEXKeywordID() As Global.System.String
        Get
            Return Me._QUAVOVEXKeywordID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("QUAVOVEXKeywordID")
            ' True lets Nothing through to be stored as NULL. Every later string setter here
            ' passes True as well, so none of them rejects Nothing.
            Me._QUAVOVEXKeywordID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("QUAVOVEXKeywordID")
        End Set
    End Property
    Private _QUAVOVEXKeywordID As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property KeywordName() As Global.System.String
        Get
            Return Me._KeywordName
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("KeywordName")
            Me._KeywordName = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("KeywordName")
        End Set
    End Property
    Private _KeywordName As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property KeywordValue() As Global.System.String
        Get
            Return Me._KeywordValue
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("KeywordValue")
            Me._KeywordValue = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("KeywordValue")
        End Set
    End Property
    Private _KeywordValue As Global.System.String

    ''' <summary>
    ''' A nullable ordering value. Nothing and 0 are different states, and this class neither
    ''' enforces unique values among sibling keywords nor renumbers them.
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
    ''' The meaning of each integer is not defined in this class. Any Integer or Nothing is stored
    ''' as given.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SelectionMode() As Global.System.Nullable(Of Integer)
        Get
            Return Me._SelectionMode
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("SelectionMode")
            Me._SelectionMode = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SelectionMode")
        End Set
    End Property
    Private _SelectionMode As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' A three-state flag. In Visual Basic, If kw.IsEditableByDefault Then treats Nothing as False,
    ''' so a caller that needs to tell unset apart from False must test HasValue first.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsEditableByDefault() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsEditableByDefault
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsEditableByDefault")
            Me._IsEditableByDefault = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsEditableByDefault")
        End Set
    End Property
    Private _IsEditableByDefault As Global.System.Nullable(Of Boolean)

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

    ''' <summary>
    ''' A plain nullable Integer. No rule is checked against it when a value is set, so any Integer
    ''' or Nothing is accepted.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Constraint() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Constraint
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Constraint")
            Me._Constraint = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Constraint")
        End Set
    End Property
    Private _Constraint As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' A plain Guid column. Nothing in this class keeps it in step with the Entity navigation
    ''' property below, so setting one does not change the other here.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ParentEntityID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ParentEntityID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("ParentEntityID")
            Me._ParentEntityID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ParentEntityID")
        End Set
    End Property
    Private _ParentEntityID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Stored separately from the ParentKeyword navigation property. This class does not copy
    ''' ParentKeyword.KeywordID into it, or copy it back.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ParentKeywordID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._ParentKeywordID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("ParentKeywordID")
            Me._ParentKeywordID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ParentKeywordID")
        End Set
    End Property
    Private _ParentKeywordID As Global.System.Nullable(Of Global.System.Guid)

    ''' <summary>
    ''' Another tri-state Boolean. As with IsEditableByDefault, Nothing and False are stored
    ''' differently even though an If test treats them the same.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property HasSVals() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._HasSVals
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("HasSVals")
            Me._HasSVals = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("HasSVals")
        End Set
    End Property
    Private _HasSVals As Global.System.Nullable(Of Boolean)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsComponent() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsComponent
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsComponent")
            Me._IsComponent = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsComponent")
        End Set
    End Property
    Private _IsComponent As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' A nullable Short. Values outside -32768 to 32767 fail in the caller's conversion, before
    ''' this setter runs.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property KeywordType() As Global.System.Nullable(Of Short)
        Get
            Return Me._KeywordType
        End Get
        Set(ByVal value As Global.System.Nullable(Of Short))
            Me.ReportPropertyChanging("KeywordType")
            Me._KeywordType = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("KeywordType")
        End Set
    End Property
    Private _KeywordType As Global.System.Nullable(Of Short)

    ''' <summary>
    ''' These LastModified fields are only stored values. No setter in this class fills them in when
    ''' another property changes, so callers have to stamp them themselves.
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
    ''' Stored exactly as given. This class does not normalize the Date's Kind or take the current
    ''' time.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastModifiedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("LastModifiedDate")
            Me._LastModifiedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastModifiedDate")
        End Set
    End Property
    Private _LastModifiedDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' A nullable Decimal that SetValidValue passes through unchanged. Any rounding to the column's
    ''' scale happens in the store, not here.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property NumericValue() As Global.System.Nullable(Of Decimal)
        Get
            Return Me._NumericValue
        End Get
        Set(ByVal value As Global.System.Nullable(Of Decimal))
            Me.ReportPropertyChanging("NumericValue")
            Me._NumericValue = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("NumericValue")
        End Set
    End Property
    Private _NumericValue As Global.System.Nullable(Of Decimal)

    ''' <summary>
    ''' A nullable Date held apart from NumericValue and KeywordValue. Nothing here makes only one
    ''' of the three hold a value.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DateValue() As Global.System.Nullable(Of Date)
        Get
            Return Me._DateValue
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("DateValue")
            Me._DateValue = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateValue")
        End Set
    End Property
    Private _DateValue As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsIdentifier() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsIdentifier
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsIdentifier")
            Me._IsIdentifier = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsIdentifier")
        End Set
    End Property
    Private _IsIdentifier As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' Status01 to Status05 are five separate nullable integers. None of them is checked against
    ''' the others or against a range.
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
    ''' Nullable flag. An If test treats Nothing the same as False, so a Keyword whose Excluded is
    ''' unset tests as not excluded.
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
    ''' A Guid column with no navigation property in this class, so it is never resolved to a
    ''' Keyword object here.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SourceKeywordID() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me._SourceKeywordID
        End Get
        Set(ByVal value As Global.System.Nullable(Of Global.System.Guid))
            Me.ReportPropertyChanging("SourceKeywordID")
            Me._SourceKeywordID = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("SourceKeywordID")
        End Set
    End Property
    Private _SourceKeywordID As Global.System.Nullable(Of Global.System.Guid)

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

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property AuthEnvID() As Global.System.String
        Get
            Return Me._AuthEnvID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("AuthEnvID")
            Me._AuthEnvID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("AuthEnvID")
        End Set
    End Property
    Private _AuthEnvID As Global.System.String

    ''' <summary>
    ''' The setters for IsTemporaryValidate and ValidatePollingID below are independent. Setting one
    ''' leaves the other unchanged.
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
    ''' Not set by CreateKeyword or by any setter here. A new keyword keeps Nothing unless the
    ''' caller assigns a date.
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

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CompilerID() As Global.System.String
        Get
            Return Me._CompilerID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CompilerID")
            Me._CompilerID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CompilerID")
        End Set
    End Property
    Private _CompilerID As Global.System.String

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
    ''' independent columns. Clearing the user here does not clear the time, machine or count.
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
    ''' No increment or decrement logic exists in this class. Nothing and 0 remain distinct values,
    ''' and any Integer, even a negative one, is accepted.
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
    ''' Serialized through DataMember for DataContract use but skipped by XML and SOAP
    ''' serialization. Value returns the related Entity, or Nothing when the context holds no
    ''' related Entity for this keyword.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Entity_Keyword_FK1", "Entity")> _
    Public Property Entity() As Entity
        Get
            ' EntityObject implements IEntityWithRelationships, and the cast exposes its
            ' RelationshipManager. The association name and the role name "Entity" have to match
            ' the model exactly, or the lookup fails when the code runs.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_Keyword_FK1", "Entity").Value
        End Get
        Set(ByVal value As Entity)
            ' Assigning another Entity replaces the current relationship, and assigning Nothing
            ' removes it. The change goes through the relationship manager, not through the
            ' ParentEntityID column.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_Keyword_FK1", "Entity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from designers by Browsable(False). It is still a DataMember, so the reference,
    ''' including its EntityKey when known, is carried by DataContract serialization.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property EntityReference() As EntityReference(Of Entity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Entity)("Domain.Entity_Keyword_FK1", "Entity")
        End Get
        Set(ByVal value As EntityReference(Of Entity))
            ' Skips Nothing so that a missing serialized member does not disturb the reference.
            ' InitializeRelatedReference attaches the supplied reference object in place of the
            ' one the manager would create.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Entity)("Domain.Entity_Keyword_FK1", "Entity", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the role "Keyword1" of the association Keyword_Keyword_FK1, which links keywords to
    ''' other keywords. ParentKeyword below uses the other role of the same association, so adding a
    ''' child here is reflected in that child's ParentKeyword.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Keyword_Keyword_FK1", "Keyword1")> _
    Public Property ChildKeywords() As EntityCollection(Of Keyword)
        Get
            ' GetRelatedCollection returns the existing collection or creates an empty one, so the
            ' getter does not return Nothing. Which children it holds depends on what the context
            ' has loaded or attached.
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of Keyword)("Domain.Keyword_Keyword_FK1", "Keyword1")
        End Get
        Set(ByVal value As EntityCollection(Of Keyword))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of Keyword)("Domain.Keyword_Keyword_FK1", "Keyword1", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The single end of the same self-association as ChildKeywords. Its role is "Keyword", not
    ''' "Keyword1", so swapping the role strings would reverse the direction of the hierarchy.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Keyword_Keyword_FK1", "Keyword")> _
    Public Property ParentKeyword() As Keyword
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_Keyword_FK1", "Keyword").Value
        End Get
        Set(ByVal value As Keyword)
            ' Setting a parent links this keyword into that parent's ChildKeywords collection.
            ' Setting Nothing detaches it from its current parent.
            CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_Keyword_FK1", "Keyword").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Gives access to the reference object itself, for example its EntityKey or whether it is
    ''' loaded, without touching Value.
    ''' </summary>
    <BrowsableAttribute(False)> _
    <DataMemberAttribute()> _
    Public Property ParentKeywordReference() As EntityReference(Of Keyword)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of Keyword)("Domain.Keyword_Keyword_FK1", "Keyword")
        End Get
        Set(ByVal value As EntityReference(Of Keyword))
            ' Ignores Nothing in the same way as EntityReference. Only a non-empty value is passed
            ' on to InitializeRelatedReference.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedReference(Of Keyword)("Domain.Keyword_Keyword_FK1", "Keyword", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rows of the LinkKeywordToEntity type that point to this keyword. The collection holds the
    ''' link entities themselves, not the Entity objects they lead to.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Keyword_LinkKeywordToEntity_FK1", "LinkKeywordToEntity")> _
    Public Property LinkKeywordToEntities() As EntityCollection(Of LinkKeywordToEntity)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkKeywordToEntity)("Domain.Keyword_LinkKeywordToEntity_FK1", "LinkKeywordToEntity")
        End Get
        Set(ByVal value As EntityCollection(Of LinkKeywordToEntity))
            ' Used when a serialized collection is read back. Skipping Nothing leaves the
            ' collection the manager already has in place.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkKeywordToEntity)("Domain.Keyword_LinkKeywordToEntity_FK1", "LinkKeywordToEntity", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' UserGuidance rows tied to this keyword through Keyword_UserGuidance_FK1. The scalar
    ''' GuidanceID above is not linked to this collection anywhere in this class.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Keyword_UserGuidance_FK1", "UserGuidance")> _
    Public Property UserGuidances() As EntityCollection(Of UserGuidance)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of UserGuidance)("Domain.Keyword_UserGuidance_FK1", "UserGuidance")
        End Get
        Set(ByVal value As EntityCollection(Of UserGuidance))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of UserGuidance)("Domain.Keyword_UserGuidance_FK1", "UserGuidance", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link entities of the LinkKeywordToManufacturer type. Adding or removing items changes which
    ''' rows the next save inserts or deletes, depending on how the context tracks them.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Keyword_LinkKeywordToManufacturer_FK1", "LinkKeywordToManufacturer")> _
    Public Property LinkKeywordToManufacturers() As EntityCollection(Of LinkKeywordToManufacturer)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LinkKeywordToManufacturer)("Domain.Keyword_LinkKeywordToManufacturer_FK1", "LinkKeywordToManufacturer")
        End Get
        Set(ByVal value As EntityCollection(Of LinkKeywordToManufacturer))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LinkKeywordToManufacturer)("Domain.Keyword_LinkKeywordToManufacturer_FK1", "LinkKeywordToManufacturer", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' LocalSuggestedValue rows that belong to this keyword. The getter works the same way as the
    ''' other collections and never yields Nothing.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "Keyword_LocalSuggestedValue_FK1", "LocalSuggestedValue")> _
    Public Property LocalSuggestedValues() As EntityCollection(Of LocalSuggestedValue)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of LocalSuggestedValue)("Domain.Keyword_LocalSuggestedValue_FK1", "LocalSuggestedValue")
        End Get
        Set(ByVal value As EntityCollection(Of LocalSuggestedValue))
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of LocalSuggestedValue)("Domain.Keyword_LocalSuggestedValue_FK1", "LocalSuggestedValue", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the LinkKeywordTo collections above, this one holds DrawingAndDocument objects
    ''' directly through the association named LinkKeywordToDrawingAndDocument, with no link entity
    ''' type between them.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "LinkKeywordToDrawingAndDocument", "DrawingAndDocument")> _
    Public Property DrawingAndDocuments() As EntityCollection(Of DrawingAndDocument)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of DrawingAndDocument)("Domain.LinkKeywordToDrawingAndDocument", "DrawingAndDocument")
        End Get
        Set(ByVal value As EntityCollection(Of DrawingAndDocument))
            ' A Nothing value is skipped, so assigning Nothing does not empty the collection.
            ' Items have to be removed through the collection itself.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of DrawingAndDocument)("Domain.LinkKeywordToDrawingAndDocument", "DrawingAndDocument", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds ProvisionalSum objects directly through the association LinkKeywordToProvisionalSum.
    ''' Its association name has no FK1 suffix, so the string has to be copied exactly when it is
    ''' changed.
    ''' </summary>
    <XmlIgnore()> _
    <SoapIgnore()> _
    <DataMember()> _
    <EdmRelationshipNavigationPropertyAttribute("Domain", "LinkKeywordToProvisionalSum", "ProvisionalSum")> _
    Public Property ProvisionalSums() As EntityCollection(Of ProvisionalSum)
        Get
            Return CType(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of ProvisionalSum)("Domain.LinkKeywordToProvisionalSum", "ProvisionalSum")
        End Get
        Set(ByVal value As EntityCollection(Of ProvisionalSum))
            ' Assigning Nothing leaves the existing collection in place. Only a non-empty value
            ' reaches InitializeRelatedCollection.
            If Not value Is Nothing Then
                CType(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of ProvisionalSum)("Domain.LinkKeywordToProvisionalSum", "ProvisionalSum", value)
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
