Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.Document type, mapped to the Document table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Document")> _
<DataContract(IsReference:=True)> _
Partial Public Class Document
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Document object.
    ''' </summary>
    ''' <param name="iD">Initial value of the ID property.</param>
    Public Shared Function CreateDocument(ByVal iD As Integer) As Document
        ' Only the integer key ID is set. Every other column is nullable in the mapping and starts
        ' as Nothing, so a Document made here has no title, headers, dates, project data or
        ' check-out details until they are assigned one by one.
        Dim newDocument As New Document
        newDocument.ID = iD
        Return newDocument
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' ID is the entity key and the only column mapped as non-nullable. DataMember here and on
    ''' every other scalar puts the value into DataContract serialization. IsReference on the class
    ''' keeps one instance per object when a graph is serialized.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            ' Of all the setters in this class, only the key setter compares before reporting.
            ' Re-assigning the same ID therefore raises nothing, while a different ID on an entity
            ' the context already tracks is refused by Entity Framework at ReportPropertyChanging.
            If (Me._ID <> value) Then
                Me.ReportPropertyChanging("ID")
                ' SetValidValue for an Integer returns the value unchanged, so any integer,
                ' including zero or a negative one, is accepted as the key here.
                Me._ID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ID")
            End If
        End Set
    End Property
    Private _ID As Integer

    ''' <summary>
    ''' Each string column follows one pattern: report changing, store through SetValidValue with
    ''' nullable True, then report changed. There is no equality test, so assigning an unchanged
    ''' value still raises both notifications.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Suffix() As Global.System.String
        Get
            Return Me._Suffix
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Suffix")
            ' With nullable True, Nothing is stored rather than rejected. No trimming or length
            ' check happens in this setter.
            Me._Suffix = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Suffix")
        End Set
    End Property
    Private _Suffix As Global.System.String

    ''' <summary>
    ''' DatabaseVersion, SoftwareVersionCreated and SoftwareVersionLastModified are plain strings.
    ''' Nothing in this class parses or compares them as versions.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DatabaseVersion() As Global.System.String
        Get
            Return Me._DatabaseVersion
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("DatabaseVersion")
            Me._DatabaseVersion = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("DatabaseVersion")
        End Set
    End Property
    Private _DatabaseVersion As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SoftwareVersionCreated() As Global.System.String
        Get
            Return Me._SoftwareVersionCreated
        End Get
        Set(ByVal value As Global.System.String)
            ' Nothing here sets SoftwareVersionCreated once and then locks it. Like
            ' SoftwareVersionLastModified, it can be reassigned at any time, and each assignment
            ' is reported.
            Me.ReportPropertyChanging("SoftwareVersionCreated")
            Me._SoftwareVersionCreated = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("SoftwareVersionCreated")
        End Set
    End Property
    Private _SoftwareVersionCreated As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SoftwareVersionLastModified() As Global.System.String
        Get
            Return Me._SoftwareVersionLastModified
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("SoftwareVersionLastModified")
            Me._SoftwareVersionLastModified = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("SoftwareVersionLastModified")
        End Set
    End Property
    Private _SoftwareVersionLastModified As Global.System.String

    ''' <summary>
    ''' The six header and footer strings are independent columns, left, middle and right for each.
    ''' Setting one never touches the others, and each raises its own change notifications.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property HeaderLeft() As Global.System.String
        Get
            Return Me._HeaderLeft
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("HeaderLeft")
            Me._HeaderLeft = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("HeaderLeft")
        End Set
    End Property
    Private _HeaderLeft As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property HeaderMiddle() As Global.System.String
        Get
            Return Me._HeaderMiddle
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("HeaderMiddle")
            Me._HeaderMiddle = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("HeaderMiddle")
        End Set
    End Property
    Private _HeaderMiddle As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property HeaderRight() As Global.System.String
        Get
            Return Me._HeaderRight
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("HeaderRight")
            Me._HeaderRight = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("HeaderRight")
        End Set
    End Property
    Private _HeaderRight As Global.System.String

    ''' <summary>
    ''' FooterLeft, FooterMiddle and FooterRight mirror the three header properties above. Nothing
    ''' copies values between headers and footers.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property FooterLeft() As Global.System.String
        Get
            Return Me._FooterLeft
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("FooterLeft")
            Me._FooterLeft = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("FooterLeft")
        End Set
    End Property
    Private _FooterLeft As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property FooterMiddle() As Global.System.String
        Get
            Return Me._FooterMiddle
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("FooterMiddle")
            Me._FooterMiddle = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("FooterMiddle")
        End Set
    End Property
    Private _FooterMiddle As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property FooterRight() As Global.System.String
        Get
            Return Me._FooterRight
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("FooterRight")
            Me._FooterRight = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("FooterRight")
        End Set
    End Property
    Private _FooterRight As Global.System.String

    ''' <summary>
    ''' PrintSettings is held as one string, and this class does not interpret or validate its
    ''' contents.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property PrintSettings() As Global.System.String
        Get
            Return Me._PrintSettings
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("PrintSettings")
            Me._PrintSettings = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("PrintSettings")
        End Set
    End Property
    Private _PrintSettings As Global.System.String

    ''' <summary>
    ''' BuildingFunction, Currency, Stage, BuildingType and ProjectType are Nullable(Of Integer).
    ''' Nothing means no value is stored, which is distinct from zero. SetValidValue passes either
    ''' one through unchanged.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BuildingFunction() As Global.System.Nullable(Of Integer)
        Get
            Return Me._BuildingFunction
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("BuildingFunction")
            Me._BuildingFunction = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("BuildingFunction")
        End Set
    End Property
    Private _BuildingFunction As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' RIBAPlanOfWorkStage is text and separate from the integer Stage property below. Neither
    ''' setter updates the other, so nothing here keeps the two in step.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property RIBAPlanOfWorkStage() As Global.System.String
        Get
            Return Me._RIBAPlanOfWorkStage
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("RIBAPlanOfWorkStage")
            Me._RIBAPlanOfWorkStage = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("RIBAPlanOfWorkStage")
        End Set
    End Property
    Private _RIBAPlanOfWorkStage As Global.System.String

    ''' <summary>
    ''' IsDocumentProtected has three states. Nothing is kept as Nothing rather than being turned
    ''' into False, so readers of the property decide how an unset value is treated.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsDocumentProtected() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsDocumentProtected
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsDocumentProtected")
            Me._IsDocumentProtected = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsDocumentProtected")
        End Set
    End Property
    Private _IsDocumentProtected As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' Currency is stored only as a nullable integer. This class attaches no meaning or range to
    ''' the number.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Currency() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Currency
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Currency")
            Me._Currency = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Currency")
        End Set
    End Property
    Private _Currency As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' ProjectStartDate and ProjectCompletionDate are stored independently. No check here keeps the
    ''' completion date on or after the start date, so any pair of dates, or either one alone, is
    ''' accepted.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ProjectStartDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._ProjectStartDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("ProjectStartDate")
            Me._ProjectStartDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ProjectStartDate")
        End Set
    End Property
    Private _ProjectStartDate As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ProjectCompletionDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._ProjectCompletionDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("ProjectCompletionDate")
            Me._ProjectCompletionDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ProjectCompletionDate")
        End Set
    End Property
    Private _ProjectCompletionDate As Global.System.Nullable(Of Date)

    ''' <summary>
    ''' Stage accepts any integer or Nothing. No range or ordering of stages is enforced in this
    ''' setter.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Stage() As Global.System.Nullable(Of Integer)
        Get
            Return Me._Stage
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("Stage")
            Me._Stage = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("Stage")
        End Set
    End Property
    Private _Stage As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' ContractNumber is text rather than a number, so leading zeros and letters survive.
    ''' ContractInfo below is a separate free-text column with no link to it.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ContractNumber() As Global.System.String
        Get
            Return Me._ContractNumber
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ContractNumber")
            Me._ContractNumber = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ContractNumber")
        End Set
    End Property
    Private _ContractNumber As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ContractInfo() As Global.System.String
        Get
            Return Me._ContractInfo
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ContractInfo")
            Me._ContractInfo = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ContractInfo")
        End Set
    End Property
    Private _ContractInfo As Global.System.String

    ''' <summary>
    ''' DateCreated and CreatedUserID are ordinary settable columns. Nothing in the setters stops
    ''' them from being reassigned after creation, and each assignment is reported to the tracker
    ''' like any other change.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property DateCreated() As Global.System.Nullable(Of Date)
        Get
            Return Me._DateCreated
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("DateCreated")
            Me._DateCreated = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("DateCreated")
        End Set
    End Property
    Private _DateCreated As Global.System.Nullable(Of Date)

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

    ''' <summary>
    ''' IsNewBuild is a nullable Boolean, so unset, True and False are three distinct stored states.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property IsNewBuild() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._IsNewBuild
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            Me.ReportPropertyChanging("IsNewBuild")
            Me._IsNewBuild = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("IsNewBuild")
        End Set
    End Property
    Private _IsNewBuild As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' BuildingType and ProjectType each have a string counterpart further down, BuildingTypeString
    ''' and ProjectTypeString. The setters do not derive one form from the other, so code that
    ''' changes one form sets the other itself if both are to agree.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BuildingType() As Global.System.Nullable(Of Integer)
        Get
            Return Me._BuildingType
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("BuildingType")
            Me._BuildingType = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("BuildingType")
        End Set
    End Property
    Private _BuildingType As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ProjectType() As Global.System.Nullable(Of Integer)
        Get
            Return Me._ProjectType
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me.ReportPropertyChanging("ProjectType")
            Me._ProjectType = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("ProjectType")
        End Set
    End Property
    Private _ProjectType As Global.System.Nullable(Of Integer)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ProjectNumber() As Global.System.String
        Get
            Return Me._ProjectNumber
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ProjectNumber")
            Me._ProjectNumber = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ProjectNumber")
        End Set
    End Property
    Private _ProjectNumber As Global.System.String

    ''' <summary>
    ''' Title and SubTitle are separate nullable strings. Setting Title leaves SubTitle as it was,
    ''' including Nothing.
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

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property SubTitle() As Global.System.String
        Get
            Return Me._SubTitle
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("SubTitle")
            Me._SubTitle = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("SubTitle")
        End Set
    End Property
    Private _SubTitle As Global.System.String

    ''' <summary>
    ''' BuildingLocation and Description are free text with no format check, stored through the same
    ''' nullable path as the other strings.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BuildingLocation() As Global.System.String
        Get
            Return Me._BuildingLocation
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("BuildingLocation")
            Me._BuildingLocation = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("BuildingLocation")
        End Set
    End Property
    Private _BuildingLocation As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Description() As Global.System.String
        Get
            Return Me._Description
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Description")
            Me._Description = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Description")
        End Set
    End Property
    Private _Description As Global.System.String

    ''' <summary>
    ''' This string is independent of the integer BuildingType. Assigning it raises change events
    ''' only for BuildingTypeString.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property BuildingTypeString() As Global.System.String
        Get
            Return Me._BuildingTypeString
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("BuildingTypeString")
            Me._BuildingTypeString = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("BuildingTypeString")
        End Set
    End Property
    Private _BuildingTypeString As Global.System.String

    ''' <summary>
    ''' ProjectTypeString pairs with ProjectType in the same way, and nothing here synchronises the
    ''' two.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property ProjectTypeString() As Global.System.String
        Get
            Return Me._ProjectTypeString
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("ProjectTypeString")
            Me._ProjectTypeString = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("ProjectTypeString")
        End Set
    End Property
    Private _ProjectTypeString As Global.System.String

    ''' <summary>
    ''' The four CheckedOut columns are separate properties with separate notifications. Setting
    ''' them one after another raises four Changing/Changed pairs, and an observer between those
    ''' calls can see only some of them updated.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CheckedOutUserID() As Global.System.String
        Get
            Return Me._CheckedOutUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CheckedOutUserID")
            Me._CheckedOutUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CheckedOutUserID")
        End Set
    End Property
    Private _CheckedOutUserID As Global.System.String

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
    ''' CheckedOutTime is a nullable Date stored as given. No time-zone conversion or comparison
    ''' with the other check-out values happens here.
    ''' </summary>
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

    ''' <summary>
    ''' CheckedOutLockCount has no range check, so Nothing, zero and negative counts are all stored
    ''' as given. Any increment or decrement is done by callers that read the property and write a
    ''' new value.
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
            ' ReportPropertyChanged runs after the field is written, so listeners that read
            ' CheckedOutLockCount during the notification already see the new count.
            Me.ReportPropertyChanged("CheckedOutLockCount")
        End Set
    End Property
    Private _CheckedOutLockCount As Global.System.Nullable(Of Integer)

#End Region

#Region " Navigation Properties "

#End Region

End Class
End Namespace
