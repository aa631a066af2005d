''' <summary>
''' The generic data access of one record type (BaseRepository implements it).
''' </summary>
Public Interface IRepository(Of T)
    ''' <summary>
    ''' Get takes an item of the record type rather than a separate key.
    ''' </summary>
    Function [Get](ByVal item As T) As T
    ''' <summary>
    ''' The predicate is optional and defaults to Nothing. The result is a concrete List, not a lazy
    ''' sequence.
    ''' </summary>
    Function GetAll(Optional ByVal predicate As Func(Of T, Boolean) = Nothing) As List(Of T)
    ''' <summary>
    ''' Each write takes an IDbTransaction from the caller, while Get and GetAll take none. The
    ''' optional IDbCommand lets a caller pass in a command object; it is named existingCmd here and
    ''' cmd on Update and Delete.
    ''' </summary>
    Sub Add(ByVal item As T, ByVal trans As IDbTransaction, Optional ByVal existingCmd As IDbCommand = Nothing)
    Sub Update(ByVal item As T, ByVal trans As IDbTransaction, Optional ByVal cmd As IDbCommand = Nothing)
    Sub Delete(ByVal item As T, ByVal trans As IDbTransaction, Optional ByVal cmd As IDbCommand = Nothing)
End Interface

''' <summary>
''' Builds the SQL of one record type (Factories.SqlLiteQueryFactory implements it).
''' </summary>
Public Interface IQueryFactory
    ''' <summary>
    ''' FactoryType is read-write, so the type a factory serves is set on the instance and not fixed
    ''' by the interface.
    ''' </summary>
    Property FactoryType As Type
    ''' <summary>
    ''' Every builder except GetSqlFor_SelectAll takes the spec object it works on. Each returns a
    ''' QueryObject rather than a bare SQL string.
    ''' </summary>
    Function GetSqlFor_Insert(ByVal specObject As QUAVOVEXSpecObject) As QueryObject
    Function GetSqlFor_SelectAll() As QueryObject
    Function GetSqlFor_SelectById(ByVal specObject As QUAVOVEXSpecObject) As QueryObject
    Function GetSqlFor_Update(ByVal specObject As QUAVOVEXSpecObject) As QueryObject
    Function GetSqlFor_Delete(ByVal specObject As QUAVOVEXSpecObject) As QueryObject
End Interface

''' <summary>
''' Turns a data row into a record (Factories.SqlLiteBusinessObjectMapperFactory implements it).
''' </summary>
Public Interface IBusinessObjectMapperFactory
    ''' <summary>
    ''' As on IQueryFactory, FactoryType is a settable Type.
    ''' </summary>
    Property FactoryType As Type
    ''' <summary>
    ''' MapBusinessObject returns the base QUAVOVEXSpecObject. Each Map function below returns one
    ''' concrete record type, so a caller picks the one that matches the rows in the reader.
    ''' </summary>
    Function MapBusinessObject(ByVal objDALObject As IDataReader) As QUAVOVEXSpecObject
    Function MapClassification(ByVal objDALObject As IDataReader) As Classification
    Function MapUserGuidance(ByVal objDALObject As IDataReader) As UserGuidance
    Function MapClassificationItem(ByVal objDALObject As IDataReader) As ClassificationItem
    Function MapClassificationItemEntityLinkInfo(ByVal objDALObject As IDataReader) As ClassificationItemEntityLinkInfo
    Function MapContract(ByVal objDALObject As IDataReader) As Contract
    Function MapContractLinkInfo(ByVal objDALObject As IDataReader) As ContractLinkInfo
    Function MapDrawingAndDocument(ByVal objDALObject As IDataReader) As DrawingAndDocument
    Function MapDrawingAndDocumentLinkInfo(ByVal objDALObject As IDataReader) As DrawingAndDocumentLinkInfo
    Function MapEntity(ByVal objDALObject As IDataReader) As Entity
    Function MapEntityParentSystemLinkInfo(ByVal objDALObject As IDataReader) As EntityParentSystemLinkInfo
    Function MapExternalDocument(ByVal objDALObject As IDataReader) As ExternalDocument
    Function MapKeyword(ByVal objDALObject As IDataReader) As Keyword
    Function MapKeywordLinkInfo(ByVal objDALObject As IDataReader) As KeywordLinkInfo
    Function MapObjectStore(ByVal objDALObject As IDataReader) As ObjectStore
    Function MapOptions(ByVal objDALObject As IDataReader) As Options
    Function MapSchedule(ByVal objDALObject As IDataReader) As Schedule
    Function MapScheduleLinkInfo(ByVal objDALObject As IDataReader) As ScheduleLinkInfo
    Function MapSourceDocument(ByVal objDALObject As IDataReader) As SourceDocument
    Function MapSourceDocumentCILinkInfo(ByVal objDALObject As IDataReader) As SourceDocumentCILinkInfo
    Function MapSourceDocumentEntityLinkInfo(ByVal objDALObject As IDataReader) As SourceDocumentEntityLinkInfo
    Function MapSpace(ByVal objDALObject As IDataReader) As Space
    Function MapSpecification(ByVal objDALObject As IDataReader) As Specification
    Function MapValidatePolling(ByVal objDALObject As IDataReader) As ValidatePolling
    Function MapJobDetails(ByVal objDALObject As IDataReader) As JobDetails
    Function MapManufacturerLinkInfo(ByVal objDALObject As IDataReader) As ManufacturerLinkInfo
    Function MapLocalSuggestedValue(ByVal objDALObject As IDataReader) As LocalSuggestedValue
    Function MapManufacturer(ByVal objDALObject As IDataReader) As Manufacturer
End Interface

''' <summary>
''' A record that carries user guidance.
''' </summary>
Public Interface IHasUserGuidance
    ''' <summary>
    ''' Entity implements this interface, and its GetXML writes hasComments as True when
    ''' GetUserGuidance() returns any items.
    ''' </summary>
    Property GenericId As Guid
    ReadOnly Property UpdateInfoText As String
End Interface

''' <summary>
''' The host's progress window for a cache load or a save run on a BackgroundWorker.
''' </summary>
Public Interface ICacheProgress
    ''' <summary>
    ''' The implementer gets the BackgroundWorker through this settable property. Cancel is
    ''' read-write, so either the caller or the implementer can set it.
    ''' </summary>
    Property Worker As ComponentModel.BackgroundWorker
    Property Cancel As Boolean
    ReadOnly Property IsMarquee As Boolean
    ReadOnly Property Result As Object
    Sub SetCancelEnabled(ByVal state As Boolean)
    Sub SetBlock()
    Sub SetMarquee()
    Sub ErrorHandler(ByVal ex As Exception)
    Sub PrimeCache(ByVal objSpec As Specification)
    Sub OpenOutlineSpec(ByVal objSpec As Specification)
    ''' <summary>
    ''' systemEntity here, like schedule in CacheSchedule, is ByRef, so an implementer can replace
    ''' the caller's variable with another object.
    ''' </summary>
    Sub OpenSystem(ByVal objSpec As Specification, ByRef systemEntity As Entity)
    Sub CacheSchedule(ByVal objSpec As Specification, ByRef schedule As Schedule)
    Sub CacheWorkSection(ByVal objSpec As Specification, ByVal workSection As ClassificationItem)
    ''' <summary>
    ''' Both pickers return result objects rather than bare paths. The suggested path, file,
    ''' extension and filter are passed in by the caller.
    ''' </summary>
    Function FilePicker(ByVal suggestedPath As String, ByVal suggestedFile As String, ByVal defaultExt As String, ByVal filter As String) As FilePickerResult
    Function FolderPicker(ByVal suggestedPath As String) As FolderPickerResult
End Interface

''' <summary>
''' Extra work a host runs on a job file after it is opened.
''' </summary>
Public Delegate Sub UpgradeSpecAdditionalWorkDeletgate(ByVal strFileName As String, ByVal listener As IUpgradeSpecProgress)

''' <summary>
''' The host's listener while a job file is opened and its version checked.
''' </summary>
Public Interface IUpgradeSpecProgress
    ''' <summary>
    ''' Every implementer must declare ProgressBarClosed, and callers subscribe to it with
    ''' AddHandler.
    ''' </summary>
    Event ProgressBarClosed()
    Property Cancel As Boolean
    Property RequiredVersion As Version
    Property CurrentVersion As Version
    ''' <summary>
    ''' The delegate receives the file name and a listener of this same interface type, so the extra
    ''' work can report progress through it.
    ''' </summary>
    Property DoAdditionalWork As UpgradeSpecAdditionalWorkDeletgate
    Sub Started(ByVal strMessage As String)
    Sub DisplayMessage(ByVal strMessage As String)
    Sub DisplayMessageWithProgress(ByVal strMessage As String, ByVal intValue As Integer, ByVal intOfTotal As Integer)
    Sub ErrorOccurred(ByVal ex As Exception)
    Sub Finished()
    Sub UpgradeRequired(ByVal strFileName As String, ByVal objRequiredVersion As Version)
    ''' <summary>
    ''' Unlike UpgradeRequired, SoftwareUpgradeRequired returns a Boolean to the caller.
    ''' </summary>
    Function SoftwareUpgradeRequired(ByVal strFileName As String, ByVal objRequiredVersion As Version) As Boolean
End Interface

''' <summary>
''' The host's reminder that a specification holds unsaved changes.
''' </summary>
Public Interface ISaveReminderManager
    ''' <summary>
    ''' Each of the three calls takes the Specification it concerns, rather than the manager holding
    ''' a single one.
    ''' </summary>
    Sub InitialiseForJob(ByVal objSpec As Specification)
    Sub ChangesMade(ByVal objSpec As Specification)
    Sub AllChangesSaved(ByVal objSpec As Specification)
End Interface
