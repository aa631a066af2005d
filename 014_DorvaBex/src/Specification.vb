Imports System.Data.SQLite
Imports DorvaBex.Factories
Imports System.IO

Imports DorvaBex.DorvaBexHelper
Imports System.Runtime.CompilerServices
Imports QUAVOVEXMultiplayerManager
Imports QUAVOVEXLogging
Imports System.Xml

''' <summary>
''' QUAVOVEX Specification
''' 
''' Technical Overview
''' 
''' There is a Specificiation object Model.  Enumerables are defined 
''' to help users find the different  subclasses of QUAVOVEXBaseObject
''' as ChangeItems, Entities, Classification Items.
''' Users writing code against QUAVOVEXSpecificationObjects will not need to understand this.
''' 
'''  The data within the Specification is managed by these steps.
''' 
''' * All SQL INSERT, DELETE, UPDATE statements are generated from the UI thread
''' * The user's actions create objects that are tracked by the ORM
''' * When Save() is called, the ORM asks the entities referencing the Specification's ChangeItemGenerator
''' ChangeItemGenerator to produce a list of Change Items
''' * The repositories are called in the correct order to persist objects to the database
''' * A new set of Change Items is associated with the user created objects. The objects are given a new LastVersionedBy GUID
''' * A Revision Number is a unique representation of an Object at a point in time.
''' * LastVersionID and LastVersionedBy are used to track change to objects. 
''' 
'''      * Each object of type QUAVOVEXBaseObject has QUAVOVEXBaseObject.RevisionID and QUAVOVEXBaseObject.LastVersionedBy variables.
''' These properites are both of type GUID.  LastVersionID represents the ID of the object
''' and LastVersionedBy is a unqiue representation of the object at one point in time. 
''' When a change occurs on the object, the Specifiation.change_item_generator.generator, 
''' generates new change items.  When the change items are generated, a Change Set GUID is created.
''' For each object that is tracked in the change set,
''' the ObjectID of the changed object is saved in the ChangeItemDB, or to improve
''' performance an in memory change item is created.
''' The Specification.ChangeItemGenerator can then be asked what items have changed
''' and it will return a list of changed objects.  Based on the object type the XML
''' stored in the database is re-serialized to produce the accurate XML serialization
''' of the object after the change is made.  Each object type is assigned an object_type_id.  This
''' is used to map to a List(of ObjectType) which maps the correct method for Serialization.
''' 
'''      * The XML serialization represents a unique object - owner - parent - relationship.  Whenever an object is changed
''' QUAVOVEXBaseObject.RegenerateRevisionID() method is called where a new GUIDs are created to reprsent the state of
''' the object at certain point in time.
''' 
''' RELEASED = the state of the object that are shared with other users.  GUID is immutable
''' UNIQUE = the state of the object as it is being edited.  GUID is immutable
''' UNVERSIONED = The state o fthe object that was not generated fromt eh repository
''' 
''' * Update sql statements update single rows based on the GUIDs without REPLACE or INSERT OR UPDATE.
''' * Certain properties are immutable but can be combined to show an aggregate history. 
''' 
''' Classification items can be  grouped together AggregateGUID is used for this.  This allows the ability to track
''' classifiaction items that have united by a parent organisation but have unquie GUIDs. CAWS 17.13, 18.14, 18.27 A prefix of A-B-C group headings, for example 186 is the aggregate GUID for the classification of the limestone masonry walls
''' * New Change Items are added from outside
''' * The ChangeItemMarker is used to make a list of Change Items sent to other users 
''' 
''' </summary>
Partial Public Class Specification
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable


    ''' <summary>
    ''' Each instance gets its own editor and update-report GUIDs, generated at run time. Two
    ''' instances opened on the same file therefore carry different IDs.
    ''' </summary>
    Public Sub New()
        SuppressCIAddNotifications = False
        m_scopeEditorId = Guid.NewGuid()
        m_SpaceEditorId = Guid.NewGuid()
        m_DocumentsEditorId = Guid.NewGuid()
        m_ContractsEditorId = Guid.NewGuid()
        m_JobDetailsEditorId = Guid.NewGuid()
        m_UpdateReportId = Guid.NewGuid()
    End Sub

    Private _readWriteFileshare As FileStream

    Public Sub New(ByVal intID As Int32, ByVal strUrl As String)
        ' Me.New() runs first, so the editor GUIDs are already assigned before the lock is
        ' taken.
        Me.New()
        m_intID = intID

        ' A new instance starts in the Developing stage. The field is assigned directly, so no
        ' change notification is raised here.
        m_intStage = enumStages.Developing
        Me.m_strURL = strUrl
        ' This must follow the assignment of m_strURL, because the lock opens that path.
        Me.CreateFileRenameLock()
    End Sub

    ''' <summary>
    ''' Holds a read handle on the file at m_strURL for as long as the Specification is open.
    ''' That handle is what stops the file being renamed underneath it.
    ''' </summary>
    Private Sub CreateFileRenameLock()
        Try
            ' Any handle taken for an earlier URL is closed first, so a URL change moves the
            ' lock to the new file rather than keeping both locked.
            If (Not Me._readWriteFileshare Is Nothing) Then
                Me._readWriteFileshare.Close()
            End If
            ' Read access with FileShare.ReadWrite lets other processes keep reading and
            ' writing the file while this handle is open. FileShare.Delete is not granted, so
            ' the file cannot be renamed or deleted until the handle is closed.
            Me._readWriteFileshare = File.Open(Me.m_strURL, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Catch ex As Exception
            ' Failures are logged and not rethrown, so the constructor and the URL setter
            ' still complete when the file is missing or cannot be opened. The spec then runs
            ' without a rename lock.
            QUAVOVEXLogging.Logging.WriteLogEntry(ex)
        End Try

    End Sub
    Private Sub ReleaseFileRenameLock()
        ' Setting the field to Nothing after closing means a second call does nothing, so
        ' Close can be called more than once.
        If (Not Me._readWriteFileshare Is Nothing) Then
            Me._readWriteFileshare.Close()
            Me._readWriteFileshare = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Closes the handle to the spec file.
    ''' </summary>
    ''' <remarks>When the Specification is closed the file on disk can be renamed</remarks>
    Public Sub Close()
        ' Once this returns, other processes can rename or delete the file. A later change to
        ' URL takes the lock again.
        Me.ReleaseFileRenameLock()



    End Sub

#Region "Member Variables"
    ''' <summary>
    ''' Each Specification holds its own ID. Constructing a second instance with an ID, or
    ''' setting ID on one instance, does not change the value that ID returns on the others.
    ''' </summary>
    Private m_intID As Integer

    Private m_strSuffix As String
    Private m_strDatabaseVersion As String
    Private m_strSoftwareVersionCreated As String
    Private m_strSoftwareVersionLastModified As String
    Private m_strHeaderLeft As String
    Private m_strHeaderMiddle As String
    Private m_strHeaderRight As String
    Private m_strFooterLeft As String
    Private m_strFooterMiddle As String
    Private m_strFooterRight As String
    Private m_strPrintSettings As String
    Private m_intBuildingFunction As Nullable(Of Integer)
    Private m_strRIBAPlanOfWorkStage As String
    Private m_bIsDocumentProtected As Nullable(Of Boolean)
    Private m_intCurrency As Nullable(Of Integer)
    Private m_objProjectStartDate As Nullable(Of DateTime)
    Private m_objProjectCompletionDate As Nullable(Of DateTime)
    Private m_intStage As Integer

    ' this is now part of JOBDETAILS
    <Obsolete("This is replaced for 1.4")> Private m_intBuildingType As Nullable(Of Integer)
    <Obsolete("This is replaced for 1.4")> Private m_intProjectType As Nullable(Of Integer)


    Private m_strContractNumber As String
    Private m_strContractInfo As String
    Private m_objDateCreated As Nullable(Of System.DateTime)
    Private m_strCreatedUserID As String
    Private m_strCheckedOutUserId As String
    Private m_objCheckedOutTime As Nullable(Of System.DateTime)
    Private m_strCheckedOutMachine As String
    Private m_intCheckedOutLockCount As Nullable(Of Integer)
    Private m_bIsNewBuild As Nullable(Of Boolean)


    Private m_bIsNetworkSpec As Boolean

    ''' <summary>
    ''' Scope Editors use this to identify the instance of the Scope
    ''' editor.
    ''' </summary>
    Private m_scopeEditorId As Guid

    Private m_SpaceEditorId As Guid

    Private m_ContractsEditorId As Guid

    Private m_DocumentsEditorId As Guid

    Private m_JobDetailsEditorId As Guid

    Private m_UpdateReportId As Guid

    Private m_IsScopeEditorOpen As Boolean
    Private m_strURL As String

    ''' <summary>
    ''' A List of clauses to refresh
    ''' </summary>
    Private _clausesToRefresh As List(Of Guid)
    Private _multiplayerManager As IMultiplayerManager

    Private Const VALIDATE_OPTIONS_KEY As String = "Validate"
    Private m_objCacheAccesor As CacheAccessor
    Private m_objSaveList As SaveListManager
    Private _saveReminderManager As ISaveReminderManager


#End Region

#Region "Events"
    ''' <summary>
    ''' Fires after a rename has occured to change the title
    ''' </summary>
    Public Event ChangeTitle As ChangeTitleEventHandler

#End Region

#Region "Object Model"

    Public Property ID As Integer
        Get
            Return Me.m_intID
        End Get
        Set(ByVal intValue As Integer)
            ' Only a real change reaches OnPropertyChanged, and it receives the previous
            ' value.
            If intValue = Me.m_intID Then Exit Property
            Dim intOldValue As Int32 = Me.m_intID
            Me.m_intID = intValue
            OnPropertyChanged("ID", intOldValue)
        End Set
    End Property

    ''' <remarks>Warning users should use Filename for FileName based tasks</remarks>
    Public ReadOnly Property ProjectNumber() As String
        Get
            Dim strProjectCode As String = String.Empty
            ' Checks for a missing current JobDetails and returns an empty string instead.
            ' Title and SubTitle follow the same pattern.
            If Not Me.JobDetails Is Nothing Then
                strProjectCode = Me.JobDetails.ProjectNumber
            End If
            Return strProjectCode
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Dim strTitle As String = String.Empty
            If Not Me.JobDetails Is Nothing Then
                strTitle = Me.JobDetails.Title
            End If
            Return strTitle
        End Get
    End Property

    Public ReadOnly Property SubTitle() As String
        Get
            Dim strSubTitle As String = String.Empty
            If Not Me.JobDetails Is Nothing Then
                strSubTitle = Me.JobDetails.SubTitle
            End If
            Return strSubTitle
        End Get
    End Property

    Public Property Suffix() As String
        Get
            Return Me.m_strSuffix
        End Get
        Set(ByVal Value As String)
            ' VB's string = operator treats Nothing and String.Empty as equal. A change
            ' between those two values exits here, so the field keeps its old value and no
            ' notification is raised. The same applies to every string setter in this class.
            If Value = Me.m_strSuffix Then Exit Property
            Dim strOldValue As String = Me.m_strSuffix
            Me.m_strSuffix = Value
            OnPropertyChanged("Suffix", strOldValue)

        End Set
    End Property

    Public Property DatabaseVersion() As String
        Get
            Return Me.m_strDatabaseVersion
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strDatabaseVersion Then Exit Property
            Dim strOldValue As String = Me.m_strDatabaseVersion
            m_strDatabaseVersion = Value
            OnPropertyChanged("DatabaseVersion", strOldValue)

        End Set
    End Property

    Public Property SoftwareVersionCreated() As String
        Get
            Return Me.m_strSoftwareVersionCreated
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strSoftwareVersionCreated Then Exit Property
            Dim strOldValue As String = Me.m_strSoftwareVersionCreated
            Me.m_strSoftwareVersionCreated = Value
            OnPropertyChanged("SoftwareVersionCreated", strOldValue)

        End Set
    End Property

    Public Property SoftwareVersionLastModified() As String
        Get
            Return Me.m_strSoftwareVersionLastModified
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strSoftwareVersionLastModified Then Exit Property
            Dim strOldValue As String = Me.m_strSoftwareVersionLastModified
            Me.m_strSoftwareVersionLastModified = Value
            OnPropertyChanged("SoftwareVersionLastModified", strOldValue)

        End Set
    End Property

    ''' <summary>
    ''' A GUID generated at run time that is used to identify this scope editor
    ''' </summary>
    ''' <remarks>ScopeEditors use this to identify the instance of the Scope
    ''' editor in the messages that are sent</remarks>
    Public ReadOnly Property ScopeEditorID() As Guid
        Get
            ' This value is fixed for the life of the instance, so messages tagged with it can
            ' be matched back to this editor.
            Return Me.m_scopeEditorId
        End Get
    End Property

    ''' <summary>
    ''' Get or Set the Scope Editor is open for this spec
    ''' </summary>
    Public Property IsScopeEditorOpen() As Boolean
        Get
            Return Me.m_IsScopeEditorOpen
        End Get
        Set(ByVal bIsOpen As Boolean)
            ' This is a plain field assignment, and no change notification is raised for it.
            Me.m_IsScopeEditorOpen = bIsOpen
        End Set
    End Property


    ''' <summary>
    ''' A GUID generated at run time that is used to identify the Contract Editor
    ''' </summary>
    ''' <remarks>ContractEditors use this to identify the instance of the Contract
    ''' editor in the messages that are sent</remarks>
    Public ReadOnly Property ContractsEditorId() As Guid
        Get
            Return Me.m_ContractsEditorId
        End Get
    End Property

    ''' <summary>
    ''' A GUID generated at run time that is used to identify the DocumentsEditor
    ''' </summary>
    ''' <remarks>DocumentsEditors use this to identify the instance of the Document
    ''' editor in the messages that are sent</remarks>
    Public ReadOnly Property DocumentsEditorId() As Guid
        Get
            Return Me.m_DocumentsEditorId
        End Get
    End Property

    ''' <summary>
    ''' A GUID generated at run time that is used to identify the JobDetails editor
    ''' </summary>
    ''' <remarks>JobDetails editors use this to identify the instance of the JobDetails
    ''' editor in the messages that are sent</remarks>
    Public ReadOnly Property JobDetailsEditorId() As Guid
        Get
            Return Me.m_JobDetailsEditorId
        End Get
    End Property

    ''' <summary>
    ''' A GUID generated at run time that is used to identify the SpaceEditor instance
    ''' </summary>
    ''' <remarks>Space editors use this to identify the instance of the Space
    ''' editor.</remarks>
    Public ReadOnly Property SpaceEditorId() As Guid
        Get
            Return Me.m_SpaceEditorId
        End Get
    End Property

    ''' <summary>
    ''' A GUID generated at run time that is used to identify the UpdateReport
    ''' </summary>
    ''' <remarks>UpdateReports use this to identify the instance of the Update Report
    ''' </remarks>
    Public ReadOnly Property UpdateReportId() As Guid
        Get
            Return Me.m_UpdateReportId
        End Get
    End Property

    Public Property HeaderLeft() As String
        Get
            Return Me.m_strHeaderLeft
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strHeaderLeft Then Exit Property
            Dim strOldValue As String = Me.m_strHeaderLeft
            Me.m_strHeaderLeft = Value
            OnPropertyChanged("HeaderLeft", strOldValue)

        End Set
    End Property

    Public Property HeaderMiddle() As String
        Get
            Return Me.m_strHeaderMiddle
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strHeaderMiddle Then Exit Property
            Dim strOldValue As String = Me.m_strHeaderMiddle
            Me.m_strHeaderMiddle = Value
            OnPropertyChanged("HeaderMiddle", strOldValue)

        End Set
    End Property

    Public Property HeaderRight() As String
        Get
            Return Me.m_strHeaderRight
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strHeaderRight Then Exit Property
            Dim strOldValue As String = Me.m_strHeaderRight
            Me.m_strHeaderRight = Value
            OnPropertyChanged("HeaderRight", strOldValue)

        End Set
    End Property

    Public Property FooterLeft() As String
        Get
            Return Me.m_strFooterLeft
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strFooterLeft Then Exit Property
            Dim strOldValue As String = Me.m_strFooterLeft
            Me.m_strFooterLeft = Value
            OnPropertyChanged("FooterLeft", strOldValue)

        End Set
    End Property

    Public Property FooterMiddle() As String
        Get
            Return Me.m_strFooterMiddle
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strFooterMiddle Then Exit Property
            Dim strOldValue As String = Me.m_strFooterMiddle
            Me.m_strFooterMiddle = Value
            OnPropertyChanged("FooterMiddle", strOldValue)

        End Set
    End Property

    Public Property FooterRight() As String
        Get
            Return Me.m_strFooterRight
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strFooterRight Then Exit Property
            Dim strOldValue As String = Me.m_strFooterRight
            Me.m_strFooterRight = Value
            OnPropertyChanged("FooterRight", strOldValue)

        End Set
    End Property

    Public Property PrintSettings() As String
        Get
            Return Me.m_strPrintSettings
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strPrintSettings Then Exit Property
            Dim strOldValue As String = Me.m_strPrintSettings
            Me.m_strPrintSettings = Value
            OnPropertyChanged("PrintSettings", strOldValue)

        End Set
    End Property

    Public Property BuildingFunction() As Integer?
        Get
            Return Me.m_intBuildingFunction
        End Get
        Set(ByVal Value As Integer?)
            ' Nullable Equals compares both HasValue and the value. Nothing to Nothing exits
            ' without a notification, while Nothing to 0 raises one. The other nullable
            ' setters follow the same rule.
            If Me.m_intBuildingFunction.Equals(Value) Then Exit Property
            Dim intOldValue As Integer? = Me.m_intBuildingFunction
            Me.m_intBuildingFunction = Value
            OnPropertyChanged("BuildingFunction", intOldValue)

        End Set
    End Property

    ''' <summary>
    ''' Returns the building location.
    ''' </summary>
    ''' <remarks>This is a try to bring forward some information early in the decision process.  With a better UI maybe this would go.</remarks>
    Public ReadOnly Property BuildingLocation As String
        Get
            'this is the main place where we would like to store this information, in the info window with the general project information
            Return JobDetails.BuildingLocation

        End Get
    End Property

    Public Property RIBAPlanOfWorkStage() As String
        Get
            Return Me.m_strRIBAPlanOfWorkStage
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strRIBAPlanOfWorkStage Then Exit Property
            Dim strOldValue As String = Me.m_strRIBAPlanOfWorkStage
            Me.m_strRIBAPlanOfWorkStage = Value
            OnPropertyChanged("RIBAPlanOfWorkStage", strOldValue)

        End Set
    End Property

    Public Property IsDocumentProtected() As Boolean?
        Get
            Return Me.m_bIsDocumentProtected
        End Get
        Set(ByVal Value As Boolean?)
            If Me.m_bIsDocumentProtected.Equals(Value) Then Exit Property
            Dim bOldValue As Boolean? = Me.m_bIsDocumentProtected
            m_bIsDocumentProtected = Value
            OnPropertyChanged("IsDocumentProtected", bOldValue)

        End Set
    End Property

    Public Property Currency() As Integer?
        Get
            Return Me.m_intCurrency
        End Get
        Set(ByVal Value As Integer?)
            If Me.m_intCurrency.Equals(Value) Then Exit Property
            Dim intOldValue As Integer? = Me.m_intCurrency
            Me.m_intCurrency = Value
            OnPropertyChanged("Currency", intOldValue)

        End Set
    End Property

    Public Property ProjectStartDate() As Nullable(Of DateTime)
        Get
            Return Me.m_objProjectStartDate
        End Get
        Set(ByVal Value As Nullable(Of DateTime))
            If Me.m_objProjectStartDate.Equals(Value) Then Exit Property
            Dim objOldValue As Nullable(Of DateTime) = Me.m_objProjectStartDate
            Me.m_objProjectStartDate = Value
            OnPropertyChanged("ProjectStartDate", objOldValue)

        End Set
    End Property

    Public Property ProjectCompletionDate() As Nullable(Of DateTime)
        Get
            Return Me.m_objProjectCompletionDate
        End Get
        Set(ByVal Value As Nullable(Of DateTime))
            If Me.m_objProjectCompletionDate.Equals(Value) Then Exit Property
            Dim objOldValue As Nullable(Of DateTime) = Me.m_objProjectCompletionDate
            Me.m_objProjectCompletionDate = Value
            OnPropertyChanged("ProjectCompletionDate", objOldValue)

        End Set
    End Property

    Public Property Stage() As enumStages
        Get
            ' The cast does not check the value against enumStages, so an integer outside the
            ' enum passes through unchanged.
            Return CType(Me.IntenalStage(), enumStages)
        End Get
        Set(ByVal intValue As enumStages)
            Me.IntenalStage = Convert.ToInt32(intValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets the project state. Ideally use the strongly typed version of this
    ''' </summary>
    Friend Property IntenalStage() As Integer
        Get
            Return Me.m_intStage
        End Get
        Set(ByVal intValue As Integer)
            If intValue = Me.m_intStage Then Exit Property
            Dim intOldValue As Int32 = Me.m_intStage
            Me.m_intStage = intValue
            ' The notification uses the name "Stage", not "IntenalStage", so listeners
            ' watching the public enum property see the change.
            OnPropertyChanged("Stage", intOldValue)
        End Set
    End Property

    Public Property URL() As String
        Get
            Return m_strURL
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strURL Then Exit Property


            Dim strOldValue As String = Me.m_strURL

            Me.m_strURL = Value
            ' The lock is retaken on the new path, so it must come after m_strURL is assigned.
            Me.CreateFileRenameLock()

        End Set

    End Property

    Public Property IsNetworkSpec() As Boolean
        Get
            Return Me.m_bIsNetworkSpec
        End Get
        Set(ByVal value As Boolean)
            Me.m_bIsNetworkSpec = value
        End Set
    End Property


    Public ReadOnly Property FileName() As String
        Get
            Dim strfileName As String = String.Empty
            ' A URL that is Nothing or empty gives an empty name. For example, a URL of
            ' specs\Job1.spec gives Job1.spec.
            If Not String.IsNullOrEmpty(Me.URL) Then
                strfileName = System.IO.Path.GetFileName(Me.URL)
            End If

            Return strfileName
        End Get
    End Property


    Public ReadOnly Property Description() As String
        Get
            ' Unlike Title, this does not check JobDetails. A current JobDetails must be in
            ' the cache, or this throws NullReferenceException.
            Return Me.JobDetails.Description
        End Get
    End Property

    Public ReadOnly Property BuildingTypeString As String
        Get
            ' This needs a current JobDetails in the cache, as Description does.
            Return JobDetails.BuildingTypeString
        End Get

    End Property

    Public ReadOnly Property ProjectTypeString As String
        Get
            ' This needs a current JobDetails in the cache, as Description does.
            Return JobDetails.ProjectTypeString
        End Get
    End Property

    ''' <summary>
    ''' Gets the single instance of JobDetails.  
    ''' </summary>
    Public ReadOnly Property JobDetails As JobDetails
        Get
            ' Returns the first cached JobDetails whose P_IsCurrent is True. A P_IsCurrent
            ' with no value counts as not current. The result is Nothing when no current
            ' JobDetails is cached.
            Return CacheAccessor.Read(Of JobDetails).Where(Function(x) x.P_IsCurrent.HasValue AndAlso x.P_IsCurrent.Value).FirstOrDefault
        End Get

    End Property

    ''' <summary>
    ''' Gets the Contract Number as entered into the client's systems. This property is used in
    ''' the Address block of the ContractTemplate and the Specification Update Email.
    ''' </summary>
    Public Property ContractNumber() As String
        Get

            Return Me.m_strContractNumber
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strContractNumber Then Exit Property
            Dim strOldValue As String = Me.m_strContractNumber
            Me.m_strContractNumber = Value
            OnPropertyChanged("ContractNumber", strOldValue)

        End Set
    End Property
    Public Property ContractInfo() As String
        Get
            Return Me.m_strContractInfo
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strContractInfo Then Exit Property
            Dim strOldValue As String = Me.m_strContractInfo
            Me.m_strContractInfo = Value
            OnPropertyChanged("ContractInfo", strOldValue)

        End Set
    End Property
    Public ReadOnly Property ContractName() As String
        Get
            ' Uses the same current-row rule as JobDetails. When no current Contract exists,
            ' the result is an empty string, not Nothing.
            Dim objContract As Contract = CacheAccessor.Read(Of Contract).FirstOrDefault(Function(x) x.P_IsCurrent.HasValue AndAlso x.P_IsCurrent.Value)
            If Not objContract Is Nothing Then
                Return objContract.ContractName
            End If
            Return String.Empty
        End Get

    End Property

    ''' <summary>
    ''' Gets the date the user created the version of the spec.
    ''' </summary>
    Public Property DateCreated() As Nullable(Of System.DateTime)
        Get
            Return Me.m_objDateCreated
        End Get
        Set(ByVal Value As Nullable(Of System.DateTime))
            If Me.m_objDateCreated.Equals(Value) Then Exit Property
            Dim objOldValue As Nullable(Of System.DateTime) = Me.m_objDateCreated
            Me.m_objDateCreated = Value
            OnPropertyChanged("DateCreated", objOldValue)

        End Set
    End Property

    ''' <summary>
    ''' Gets the UserID that originally created the spec.
    ''' </summary>
    Public Property CreatedUserID() As String
        Get
            Return Me.m_strCreatedUserID
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strCreatedUserID Then Exit Property
            Dim strOldValue As String = Me.m_strCreatedUserID
            Me.m_strCreatedUserID = Value
            OnPropertyChanged("CreatedUserID", strOldValue)

        End Set
    End Property

    ''' <summary>
    ''' gets the current checked out user id.  null mean it is not checked out
    ''' </summary>
    Public Property CheckedOutUserId() As String Implements ICheckOutable.CheckedOutUserId
        Get
            Return Me.m_strCheckedOutUserId
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strCheckedOutUserId Then Exit Property
            Dim strOldValue As String = Me.m_strCheckedOutUserId
            Me.m_strCheckedOutUserId = Value
            OnPropertyChanged("CheckedOutUserID", strOldValue)

        End Set
    End Property

    ''' <summary>
    ''' The time that the spec was checked out.  This can be reset while the user still has the spec checked out
    ''' </summary>
    ''' <value>Nullable of type DateTime</value>
    ''' <remarks>In QUAVOVEX standard the following situations occur
    ''' 1) The user has a checked out item and wants to enter it into another job
    ''' 2) The user has checked out an entity in one job then they open their original checked out job.
    ''' The user has two spec open for the same entity.  This pattern can occur because the user edits
    ''' the entity in the original job. Then they want to put the entity into another job. then the original job now longer has that entiity checked out.
    ''' If you check in the newly added (3d party) entitiy.
    ''' </remarks>
    Public Property CheckedOutTime() As Nullable(Of System.DateTime) Implements ICheckOutable.CheckedOutTime
        Get
            Return Me.m_objCheckedOutTime
        End Get
        Set(ByVal Value As Nullable(Of System.DateTime))
            If Me.m_objCheckedOutTime.Equals(Value) Then Exit Property
            Dim objOldValue As Nullable(Of System.DateTime) = Me.m_objCheckedOutTime
            Me.m_objCheckedOutTime = Value
            OnPropertyChanged("CheckedOutTime", objOldValue)

        End Set
    End Property

    Public Property CheckedOutMachine() As String Implements ICheckOutable.CheckedOutMachine
        Get
            Return Me.m_strCheckedOutMachine
        End Get
        Set(ByVal Value As String)
            If Value = Me.m_strCheckedOutMachine Then Exit Property
            Dim strOldValue As String = Me.m_strCheckedOutMachine
            Me.m_strCheckedOutMachine = Value
            OnPropertyChanged("CheckedOutMachine", strOldValue)

        End Set
    End Property

    Public Property CheckedOutLockCount() As Nullable(Of Integer) Implements ICheckOutable.CheckedOutLockCount
        Get
            Return Me.m_intCheckedOutLockCount
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            If Me.m_intCheckedOutLockCount.Equals(Value) Then Exit Property
            Dim objOldValue As Nullable(Of Integer) = Me.m_intCheckedOutLockCount
            Me.m_intCheckedOutLockCount = Value
            OnPropertyChanged("CheckedOutLockCount", objOldValue)

        End Set
    End Property

    Public Property IsNewBuild() As Nullable(Of Boolean)
        Get
            Return Me.m_bIsNewBuild
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            If Me.m_bIsNewBuild.Equals(Value) Then Exit Property
            Dim bOldValue As Nullable(Of Boolean) = Me.m_bIsNewBuild
            Me.m_bIsNewBuild = Value
            OnPropertyChanged("IsNewBuild", bOldValue)

        End Set
    End Property

    Public Property IsQuickJob As Boolean

    ''' <summary>
    ''' if true a different set of validation rules and updates available
    ''' </summary>
    Public Property IsOfficeMasterEditor As Boolean

    ''' <summary>
    ''' If true then we don't allow a user to check in an new enity or classification item while another 
    ''' user has an spec opened with an update pending
    ''' </summary>
    Public Property SuppressCIAddNotifications As Boolean

    Public Property SuppressEmptyValueUpdate As Boolean

    Public Overrides Property ParentSpec() As Specification
        Get
            ' A Specification is its own parent spec. Assignments are ignored, so the parent
            ' cannot be redirected.
            Return Me
        End Get
        Set(ByVal value As Specification)
            ' do nothing
        End Set
    End Property

    Public ReadOnly Property ClausesToRefresh() As List(Of Guid)
        Get
            ' The list is created on first read, so callers never get Nothing. Every caller
            ' receives the same list instance, so changes made through it are shared.
            If Me._clausesToRefresh Is Nothing Then
                Me._clausesToRefresh = New List(Of Guid)
            End If
            Return Me._clausesToRefresh
        End Get
    End Property

#End Region

#Region "Public Methods"
    Public Function GetEntityByID(ByVal objID As Guid) As Entity
        Try
            Dim eMatch As Entity = Nothing
            ' The cache is looked up by the integer key derived from the GUID, not by the GUID
            ' itself.
            Dim intKey As Integer = GetEntityKey(Of Entity)(objID)


            eMatch = CacheAccessor.Read(Of Entity)(intKey)

            Return eMatch
        Catch ex As Exception
            ' Any failure, including during key derivation, surfaces as a DorvaBexException
            ' with the original exception as its inner exception.
            Throw New DorvaBexException("Could not get entity by id", ex)
        End Try
    End Function

    ''' <summary>
    ''' Checks the spec for Orhan Entities: Entities with no associated Classification Item.
    ''' </summary>
    Public Function CheckForOrphanEntities() As List(Of Guid)
        ' Each query opens its own connection on the spec file and closes it before returning.
        ' No connection is held between calls.
        Dim objConn As IDbConnection = ConnectionFactory.GetIDBConnection(Me.URL)
        Dim arrOrphan As List(Of Guid)
        Try
            objConn.Open()
            ' The repository is disposed before the connection is closed, because it was built
            ' on that connection.
            Using repo As New EntityRepository(Me, objConn)
                arrOrphan = repo.FindOrphanEntities()
            End Using
            objConn.Close()
        Finally
            ' Disposing in Finally releases the connection even when Open or the query throws.
            ' The exception still propagates to the caller.
            If objConn IsNot Nothing Then
                objConn.Dispose()
            End If
        End Try
        Return arrOrphan


    End Function

    ''' <returns>A dictionary of ClassificationItemId -> readOnly array of ClassificationItemInfo</returns>
    ''' <remarks>For a given ClassificationItemId, the info array is sorted according to the value of
    ''' ClassificationItemInfoColumnNames[RevisionNumber] rationale being that outside of an update situation, the only difference in information 
    ''' stored for a given classification item id for a given notation should be the Revision Number, as all the other substantive differences
    ''' are tracked by the ChangeItemChangeSets/ChangeItems (on disk) and likewise entities/items (on disk).
    ''' So if there has been more than one change to the CI's information, the latest revision is guaranteed to be in position [0] of the array.  </remarks>
    Public Function GetClassificationItemInfoByNotation(ByVal notation As String) As Dictionary(Of Guid, Object())
        Dim objConn As IDbConnection = ConnectionFactory.GetIDBConnection(Me.URL)
        Dim objClassificationItemInfoDict As Dictionary(Of Guid, Object())

        Try
            objConn.Open()
            Using repo As New ClassificationItemRepository(Me, objConn)
                objClassificationItemInfoDict = repo.GetClassificationInfoByNotation(notation)
            End Using
            objConn.Close()
        Finally
            If objConn IsNot Nothing Then
                objConn.Dispose()
            End If
        End Try
        Return objClassificationItemInfoDict
    End Function

    ''' <summary>
    ''' Gets a Dictionary of Guids -> Excluded flags for the given notation.  Use this to get the 
    ''' ExcludedFlags of multiple items instead of GetClassificationItemInfo for a single item.
    ''' </summary>
    '''<param name="notation">Classification Table i.e. A from A-1 or Spec from Spec-1</param>
    '''<returns>A Dictionary of Guid to bool.  The Guid represents the ClassificationItemId. The bool represents that item's excluded state</returns>
    ''' <exception cref="ArgumentNullException">thrown if notation is null</exception>
    ''' <remarks>This method will return the default Dictionary of Guid to bool,
    ''' returning false for all Guids if the ExcludedFlags info cannot be found for the given notation</remarks>
    Public Function GetAllClassificationItemExcludedFlags(ByVal notation As String) As Dictionary(Of Guid, Boolean)
        Dim objConn As IDbConnection = ConnectionFactory.GetIDBConnection(Me.URL)
        Dim objExcludedFlags As Dictionary(Of Guid, Boolean)
        Try
            objConn.Open()
            Using repo As New ClassificationItemRepository(Me, objConn)
                objExcludedFlags = repo.GetExcluedFlags(notation)
            End Using
            objConn.Close()
        Finally
            If objConn IsNot Nothing Then
                objConn.Dispose()
            End If
        End Try
        Return objExcludedFlags
    End Function

    ''' <summary>
    ''' Gets a Dictionary of Guids -> Excluded flags for the given notation.  Use this to get the 
    ''' ExcludedFlags of multiple items instead of GetClassificationItemInfo for a single item.
    ''' </summary>
    '''<param name="notation">Classification Table i.e. A from A-1 or Spec from Spec-1</param>
    '''<returns>A Dictionary of Guid to bool.  The Guid represents the Entity Id. The bool represents that item's excluded state</returns>
    ''' <exception cref="ArgumentNullException">thrown if notation is null</exception>
    ''' <remarks>This method will return the default Dictionary of Guid to bool,
    ''' returning false for all Guids if the ExcludedFlags info cannot be found for the given notation</remarks>
    Public Function GetAllEntityExcludedFlags(ByVal notation As String) As Dictionary(Of Guid, Boolean)
        Dim objConn As IDbConnection = ConnectionFactory.GetIDBConnection(Me.URL)
        Dim objExcludedFlags As Dictionary(Of Guid, Boolean)
        Try
            objConn.Open()
            Using repo As New EntityRepository(Me, objConn)
                objExcludedFlags = repo.GetExcluedFlags(notation)
            End Using
            objConn.Close()
        Finally
            If objConn IsNot Nothing Then
                objConn.Dispose()
            End If
        End Try
        Return objExcludedFlags
    End Function

    ''' <summary>
    ''' Gets a dictionary of all classification item information for items that are linked to the item identified by the given group notation
    ''' </summary>
    ''' <param name="groupNotation">notation for the required group item, e.g. a for group item A</param>
    Public Function GetClassificationItemToClassificationItemLinkInfo(ByVal groupNotation As String) As Dictionary(Of Guid, Object())
        Dim objConn As IDbConnection = ConnectionFactory.GetIDBConnection(Me.URL)
        Dim objChildrenInfo As Dictionary(Of Guid, Object())
        Try
            objConn.Open()
            Using repo As New ClassificationItemRepository(Me, objConn)
                objChildrenInfo = repo.GetClassificationItemToClassificationItemLinkInfo(groupNotation)
            End Using
            objConn.Close()
        Finally
            If objConn IsNot Nothing Then
                objConn.Dispose()
            End If
        End Try

        Return objChildrenInfo

    End Function

    ''' <summary>
    ''' Returns the original Singular Type Guid
    ''' defined in CreateSingleTypeTableQuery.vb file 
    ''' for the given SingularTypeName, if it's found
    ''' in the XmlFile.InstalledUnits XML.  Returns null if unit for the given unitType is not found in InstalledUnits
    ''' </summary>
    ''' <param name="unitType">the SingularTypeName to look for</param>
    ''' <returns>Nothing if unitType is not found in the database</returns>
    Public Function GetManuallyInstalledUnitImportId(ByVal unitType As String) As Guid?
        ' The argument is checked before any connection is created, so a Nothing argument
        ' opens no connection.
        If unitType Is Nothing Then Throw New ArgumentNullException("unitType")

        Dim objConn As IDbConnection = ConnectionFactory.GetIDBConnection(Me.URL)
        Dim unitImportId As Guid? = Nothing
        Try
            objConn.Open()

            Using lRep As New LookupRepository(Me, objConn)
                unitImportId = lRep.GetManuallyInstalledUnitImportId(unitType)
            End Using

            objConn.Close()
        Finally
            If objConn IsNot Nothing Then
                objConn.Dispose()
            End If
        End Try
        Return unitImportId
    End Function



    Public Function GetKeywordByID(ByVal objKeywordID As Guid) As Keyword
        Dim kMatch As Keyword = Nothing
        Dim intKey As Integer = GetEntityKey(Of Keyword)(objKeywordID)
        kMatch = CacheAccessor.Read(Of Keyword)(intKey)

        Return kMatch
    End Function
    Public Function GetKeywordsByID(ByVal objKeywordIDs As Guid()) As Keyword()

        Dim colKeywords As New List(Of Keyword)

        ' Passing Nothing throws when the For Each starts. IDs with no cached keyword are
        ' skipped, so the result can be shorter than the input. Found keywords keep their
        ' input order; for example, three IDs with one missing give an array of two.
        For Each g As Guid In objKeywordIDs
            Dim intKey As Integer = GetEntityKey(Of Keyword)(g)
            ' Uses the same GUID-to-integer-key lookup as GetKeywordByID.
            Dim kMatch As Keyword = Me.CacheAccessor.Read(Of Keyword)(intKey)
            If Not kMatch Is Nothing Then
                colKeywords.Add(kMatch)
            End If
        Next

        Return colKeywords.ToArray




    End Function

    Public Function GetManufacturerKeywords() As Keyword()

        Dim arTypeIDs As New List(Of String)
        Dim kMatches As Keyword() = Nothing
        ' TypeId is matched against these exact strings. Together, these three types are what
        ' this method counts as a manufacturer keyword.
        arTypeIDs.Add("30") 'Manufacturer
        arTypeIDs.Add("1") 'Specific Product Reference
        arTypeIDs.Add("20260") 'Supplier
        Try
            ' Reads only keywords already in the object cache. Nothing is primed here, unlike
            ' GetManufacturers.
            kMatches = _
                CacheAccessor.Read(Of Keyword).Where(Function(x) arTypeIDs.Contains(x.TypeId) _
                                       ).Select(Function(x) x).ToArray()

        Catch ex As Exception
            Throw New DorvaBexException("Could not get manufacturer keywords", ex)
        End Try
        Return kMatches

    End Function

    Public Function GetLocationKeywords() As Keyword()

        Dim arTypeIDs As New List(Of String)
        Dim kMatches As Keyword() = Nothing
        ' Uses the same exact string match as the manufacturer list, here for the single type
        ' U_Loc.
        arTypeIDs.Add("U_Loc")
        Try
            kMatches = _
                CacheAccessor.Read(Of Keyword).Where(Function(x) arTypeIDs.Contains(x.TypeId) _
                                       ).Select(Function(x) x).ToArray()

        Catch ex As Exception
            Throw New DorvaBexException("Could not get manufacturer keywords", ex)
        End Try
        Return kMatches

    End Function


    ''' <summary>
    ''' Gets a Manufacturer from the object cache.
    ''' </summary>
    Public Function GetManufacturerByID(ByVal objGUID As Guid, Optional ByVal replaceExistingObject As Boolean = True) As Manufacturer

        'Load the Manufacturers into the ObjectCache
        Me.CacheAccessor.PrimeCacheForManufacturers(replaceExistingObject)

        Dim mMatch As Manufacturer = Nothing
        ' Priming runs before the key is derived and read, so the read sees manufacturers
        ' loaded by that priming. replaceExistingObject is passed straight through to it.
        Dim intKey As Integer = GetEntityKey(Of Manufacturer)(objGUID)

        mMatch = Me.CacheAccessor.Read(Of Manufacturer)(intKey)

        Return mMatch

    End Function


    Public Function GetManufacturerByQUAVOVEXPlusID(ByVal strQUAVOVEXPlusID As String) As Manufacturer

        Dim mMatch As Manufacturer = Nothing

        ' The cache is not primed here, so only manufacturers already loaded can match. The
        ' argument is upper-cased but the stored ID is not, so stored IDs must be in upper
        ' case to match. A Nothing or empty argument returns Nothing.
        mMatch = CacheAccessor.Read(Of Manufacturer).Where( _
            Function(x) (Not String.IsNullOrEmpty(strQUAVOVEXPlusID) AndAlso strQUAVOVEXPlusID.ToUpper.Equals(x.QUAVOVEXPlusID) _
            )).FirstOrDefault()

        Return mMatch

    End Function

    ''' <summary>
    ''' Gets the Manufacturers in this spec. Also returns the list of Manufacturers in the objectCache. 
    ''' </summary>
    Public Function GetManufacturers(Optional ByVal replaceExistingObject As Boolean = True) As Manufacturer()

        'Prime the Cache with Manufacturers
        Me.CacheAccessor.PrimeCacheForManufacturers(replaceExistingObject)

        ' Returns every Manufacturer in the object cache after priming, including any that
        ' were already cached.
        Dim arrMatches As Manufacturer() = _
            Me.CacheAccessor.Read(Of Manufacturer).Select(Function(x) x).ToArray()
        Return arrMatches

    End Function
    Public Function GetUserGuidanceNoteByKeywordGuidanceID(ByVal strGuidanceID As String) As UserGuidance


        Dim gMatch As UserGuidance = Nothing

        ' The key is derived from the string guidance ID rather than from a GUID.
        Dim intKey As Integer = GetEntityKey(Of UserGuidance)(strGuidanceID)
        gMatch = CacheAccessor.Read(Of UserGuidance)(intKey)

        Return gMatch

    End Function

    ''' <summary>
    ''' Gets the User Guidance notes for that Entity
    ''' </summary>
    Public Function GetUserGuidanceNoteByEntityGuidanceID(ByVal strGuidanceID As String) As UserGuidance()

        Dim gMatch As UserGuidance()


        ' Several notes can share one KeywordReferenceGuidanceUserGuid, which is why this
        ' returns an array. No match gives an empty array, not Nothing.
        gMatch = CacheAccessor.Read(Of UserGuidance).Where( _
             Function(x) x.KeywordReferenceGuidanceUserGuid.Equals(strGuidanceID) _
             ).ToArray()

        Return gMatch

    End Function

    Public Function GetUserGuidanceChildNotesByEntityGuidanceID(ByVal strGuidanceID As String) As UserGuidance()

        Dim gMatches As UserGuidance()


        ' Child notes are those whose CategoryMasterUserGuid equals the given ID. When there
        ' are none, the result is an empty array.
        gMatches = CacheAccessor.Read(Of UserGuidance).Where( _
             Function(x) x.CategoryMasterUserGuid.Equals(strGuidanceID) _
             ).ToArray()




        Return gMatches

    End Function


    Public Function GetKeywordByQUAVOVEXKeywordID(ByVal strQUAVOVEXKeywordID As String) As Keyword

        Dim kMatch As New Keyword

        ' Returns Nothing when no cached keyword has this KeywordId. When several match, the
        ' first one in cache order is returned.
        kMatch = CacheAccessor.Read(Of Keyword).Where( _
             Function(x) x.KeywordId.Equals(strQUAVOVEXKeywordID) _
             ).Select(Function(x) x).FirstOrDefault()

        Return kMatch

    End Function

#End Region


End Class
