Imports QUAVOVEXLogging

Namespace Factories

    ''' <summary>
    ''' Maps each record type to its SQLite command text and named parameter values. Set FactoryType
    ''' first: every GetSqlFor_ method switches on that stored type and never on the runtime type of
    ''' the object passed in. The SQL texts are constants with {0} (and {1} for updates) left for
    ''' QueryObject to fill from the parameter dictionary. Record values reach the command only
    ''' through that dictionary.
    ''' </summary>
    Public Class SqlLiteQueryFactory
        Implements IQueryFactory

#Region "Properties"
        ''' <summary>
        ''' Holds Nothing until FactoryType is assigned. Each GetSqlFor_ call reads it, so one
        ''' factory instance builds commands for one type at a time.
        ''' </summary>
        Private m_objType As Type

        ''' <summary>
        ''' Chooses which table's commands the GetSqlFor_ methods return. Reassigning it switches
        ''' every later call to the new type.
        ''' </summary>
        Public Property FactoryType() As System.Type Implements IQueryFactory.FactoryType
            Get
                Return m_objType
            End Get
            Set(ByVal value As System.Type)
                ' A Nothing value is stored here and then throws NullReferenceException at the
                ' BaseType check below.
                m_objType = value

                ' Direct subclasses of Entity share the Entity table, so they are folded into
                ' GetType(Entity) and get the Entity commands. Only the immediate base type is
                ' tested. A class two levels below Entity keeps its own type and reaches Case Else
                ' in every GetSqlFor_ method. Example: after assigning a class that inherits
                ' Entity directly, FactoryType returns GetType(Entity).
                If m_objType.BaseType Is GetType(Entity) Then
                    m_objType = GetType(Entity)
                End If

            End Set
        End Property
#End Region

#Region "Get SQL Strings"
        ''' <summary>
        ''' Builds the INSERT for the current FactoryType. specObject must be an instance of that
        ''' type, or of a direct Entity subclass when the type is Entity. It is narrowed implicitly
        ''' to the builder's parameter type, so any other object fails with InvalidCastException,
        ''' which is logged and rethrown below. A Nothing specObject passes the cast and fails on
        ''' the first property read in the mapping helper.
        ''' </summary>
        Public Function GetSqlFor_Insert(ByVal specObject As QUAVOVEXSpecObject) As QueryObject Implements IQueryFactory.GetSqlFor_Insert
            ' One Try covers both the dispatch and the builder call. A failed narrowing of
            ' specObject, a Nothing property read inside a mapping helper and the Case Else
            ' ArgumentException therefore all pass through the same log-and-rethrow handler below,
            ' and a caller sees the same exception whichever of them happened.
            Try

                ' Each Case compares Type objects for equality, not assignability. A subclass of
                ' any listed type other than Entity falls to Case Else. JobDetails has no case
                ' here, so it cannot be inserted through this method. The narrowing from
                ' QUAVOVEXSpecObject to each builder's parameter type compiles only with Option
                ' Strict Off and is checked at run time.
                Select Case m_objType
                    ' Select Case on a Type compares m_objType with each GetType value in turn and
                    ' runs the first match. Each type appears in at most one Case in this method,
                    ' so reordering the Cases does not change which builder runs for a given
                    ' FactoryType.
                    Case GetType(Classification)
                        ' AddClassification_SqlLite declares a Classification parameter, so this
                        ' call is where specObject is narrowed at run time. If FactoryType is
                        ' Classification but the object passed is, say, a Contract, the
                        ' InvalidCastException is raised on this line, before any SQL text is
                        ' built.
                        Return AddClassification_SqlLite(specObject)
                    Case GetType(UserGuidance)
                        Return AddUserGuidance_SqlLite(specObject)
                    Case GetType(ClassificationItem)
                        ' ClassificationItem is matched as its own type and is not folded the way
                        ' direct Entity subclasses are. Its 14-column insert runs only when
                        ' FactoryType holds exactly GetType(ClassificationItem).
                        Return AddClassificationItem_SqlLite(specObject)
                    Case GetType(ClassificationItemEntityLinkInfo)
                        ' This link type's mapping helper takes no idFieldsOnly flag. The insert
                        ' and the by-id forms therefore send the same two values, EntityID and
                        ' ClassificationItemID.
                        Return AddClassificationItemEntityLinkInfo_SqlLite(specObject)
                    Case GetType(Contract)
                        Return AddContract_SqlLite(specObject)
                    Case GetType(ContractLinkInfo)
                        Return AddContractLinkInfo_SqlLite(specObject)
                    Case GetType(DrawingAndDocument)
                        Return AddDrawingAndDocument_SqlLite(specObject)
                    Case GetType(DrawingAndDocumentLinkInfo)
                        Return AddDrawingAndDocumentLinkInfo_SqlLite(specObject)
                    Case GetType(Entity)
                        ' This Case also serves direct Entity subclasses, because the FactoryType
                        ' setter stored GetType(Entity) for them. Their instances pass the
                        ' narrowing to the Entity parameter because they derive from Entity, and
                        ' their rows go into the one Entity table.
                        Return AddEntity_SqlLite(specObject)
                    Case GetType(EntityParentSystemLinkInfo)
                        Return AddEntityParentSystemLinkInfo_SqlLite(specObject)
                    Case GetType(ExternalDocument)
                        Return AddExternalDocument_SqlLite(specObject)
                    Case GetType(Keyword)
                        ' Keyword's builder sends 37 values from a helper that adds them in the
                        ' same order as the INSERT column list. A new Keyword column therefore has
                        ' to go into both places at the same position.
                        Return AddKeyword_SqlLite(specObject)
                    Case GetType(KeywordLinkInfo)
                        Return AddKeywordLinkInfo_SqlLite(specObject)
                    Case GetType(Label)
                        Return AddLabel_SqlLite(specObject)
                    Case GetType(LabelLinkInfo)
                        Return AddLabelLinkInfo_SqlLite(specObject)
                    Case GetType(Report)
                        Return AddReport_SqlLite(specObject)
                    Case GetType(EntityReportLinkInfo)
                        Return AddEntityReportLinkInfo_SqlLite(specObject)
                    Case GetType(ObjectStore)
                        ' ObjectStore's Content goes into the dictionary like any other column
                        ' value. A large stored object is carried inside params with the rest of
                        ' the row.
                        Return AddObjectStore_SqlLite(specObject)
                    Case GetType(Options)
                        ' The Options insert is a plain INSERT. Nothing in this factory turns a
                        ' second insert with an existing OptionKey into an update.
                        Return AddOptions_SqlLite(specObject)
                    Case GetType(Schedule)
                        Return AddSchedule_SqlLite(specObject)
                    Case GetType(ScheduleLinkInfo)
                        Return AddScheduleLinkInfo_SqlLite(specObject)
                    Case GetType(SourceDocument)
                        Return AddSourceDocument_SqlLite(specObject)
                    Case GetType(SourceDocumentCILinkInfo)
                        Return AddSourceDocumentCILinkInfo_SqlLite(specObject)
                    Case GetType(SourceDocumentEntityLinkInfo)
                        Return AddSourceDocumentEntityLinkInfo_SqlLite(specObject)
                    Case GetType(Space)
                        Return AddSpace_SqlLite(specObject)
                    Case GetType(SpaceEntityLinkInfo)
                        Return AddSpaceEntityLinkInfo_SqlLite(specObject)
                    Case GetType(Specification)
                        Return AddSpecification_SqlLite(specObject)
                    Case GetType(ValidateAction)
                        Return AddValidateAction_SqlLite(specObject)
                    Case GetType(ValidatePolling)
                        Return AddValidatePolling_SqlLite(specObject)
                    Case GetType(ValidateGuidance)
                        Return AddValidateGuidance_SqlLite(specObject)
                    Case GetType(ManufacturerLinkInfo)
                        Return AddManufacturerLinkInfo_SqlLite(specObject)
                    Case GetType(Manufacturer)
                        ' Manufacturer is listed after ManufacturerLinkInfo here and before it in
                        ' the Update and Delete dispatchers. Matching is by exact type, so that
                        ' difference in order has no effect.
                        Return AddManufacturer_SqlLite(specObject)
                    Case GetType(LocalSuggestedValue)
                        Return AddLocalSuggestedValue_SqlLite(specObject)
                    Case GetType(PrintReport)
                        Return AddPrintReport_SqlLite(specObject)

                    ' Unlisted types end here. The ArgumentException is caught by the handler
                    ' below, logged once and rethrown to the caller.
                    Case Else
                        ' m_objType.Name is read to build this message. If FactoryType was never
                        ' assigned, m_objType is Nothing, no Case matches, and reading Name raises
                        ' NullReferenceException in place of this ArgumentException. The handler
                        ' below logs and rethrows it in the same way, so the log then shows the
                        ' null-reference message rather than the type name.
                        Throw New ArgumentException(String.Format("SqlLiteQueryFactory - Cannot retrieve the 'Add' SQL string for object type: '{0}'", m_objType.Name))
                End Select
            Catch ex As Exception
                ' Only the message is logged. The caller still receives the exception, so callers
                ' must handle it as well.
                Logging.WriteLogEntry(Logging.enumItemSeverity.[Error], String.Format("An error occured in SqlLiteQueryFactory.GetSqlFor_Insert: {0}", ex.Message))
                ' Throw ex rethrows the same exception object but restarts its stack trace at this
                ' method.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns every row of the FactoryType table with no filter and no parameters, so no
        ''' object is needed.
        ''' </summary>
        Public Function GetSqlFor_SelectAll() As QueryObject Implements IQueryFactory.GetSqlFor_SelectAll
            ' Same log-and-rethrow shape as GetSqlFor_Insert. These builders take no argument, so
            ' nothing is narrowed, and the handler mostly sees the Case Else exception or a
            ' failure in creating the QueryObject.
            Try
                ' JobDetails is listed here even though it has no insert. It reads the Document
                ' table, which the Specification commands also use.
                Select Case m_objType
                    Case GetType(Classification)
                        ' The select-all builders return texts with no {0} and pass no dictionary.
                        ' Calling this method needs no object at all, only FactoryType.
                        Return GetAllClassifications_SqlLite()
                    Case GetType(UserGuidance)
                        Return GetAllUserGuidances_SqlLite()
                    Case GetType(ClassificationItem)
                        Return GetAllClassificationItems_SqlLite()
                    Case GetType(ClassificationItemEntityLinkInfo)
                        Return GetAllClassificationItemEntityLinkInfo_SqlLite()
                    Case GetType(Contract)
                        Return GetAllContracts_SqlLite()
                    Case GetType(ContractLinkInfo)
                        Return GetAllContractLinkInfo_SqlLite()
                    Case GetType(DrawingAndDocument)
                        Return GetAllDrawingAndDocument_SqlLite()
                    Case GetType(DrawingAndDocumentLinkInfo)
                        Return GetAllDrawingAndDocumentLinkInfos_SqlLite()
                    Case GetType(Entity)
                        Return GetAllEntities_SqlLite()
                    Case GetType(EntityParentSystemLinkInfo)
                        Return GetAllEntityParentSystemLinkInfo_SqlLite()
                    Case GetType(ExternalDocument)
                        Return GetAllExternalDocuments_SqlLite()
                    Case GetType(Keyword)
                        Return GetAllKeywords_SqlLite()
                    Case GetType(KeywordLinkInfo)
                        Return GetAllKeywordLinkInfo_SqlLite()
                    Case GetType(Label)
                        Return GetAllLabels_SqlLite()
                    Case GetType(LabelLinkInfo)
                        Return GetAllLabelLinkInfos_SqlLite()
                    Case GetType(Report)
                        Return GetAllReports_SqlLite()
                    Case GetType(EntityReportLinkInfo)
                        ' The type is EntityReportLinkInfo while its table is LinkEntityToReport.
                        ' The select-all text reads ReportID first and EntityID second, the same
                        ' order its insert writes them.
                        Return GetAllEntityReportLinkInfos_SqlLite()

                    Case GetType(ObjectStore)
                        Return GetAllObjectStores_SqlLite()
                    Case GetType(Options)
                        Return GetAllOptions_SqlLite()
                    Case GetType(Schedule)
                        Return GetAllSchedules_SqlLite()
                    Case GetType(ScheduleLinkInfo)
                        Return GetAllScheduleLinkInfo_SqlLite()
                    Case GetType(SourceDocumentCILinkInfo)
                        Return GetAllSourceDocumentCILinkInfo_SqlLite()
                    Case GetType(SourceDocumentEntityLinkInfo)
                        ' The builder's name reads EntityInfoLink rather than EntityLinkInfo.
                        ' Search for that spelling when tracing this case from the dispatcher to
                        ' its SQL.
                        Return GetAllSourceDocumentEntityInfoLink_SqlLite()
                    Case GetType(SourceDocument)
                        Return GetAllSourceDocument_SqlLite()
                    Case GetType(Space)
                        Return GetAllSpace_SqlLite()
                    Case GetType(SpaceEntityLinkInfo)
                        Return GetAllSpaceEntityLinkInfos_SqlLite()
                    Case GetType(Specification)
                        ' Specification and JobDetails, further down, both return rows from the
                        ' Document table with different column lists. The type stored in
                        ' FactoryType decides which set of columns comes back.
                        Return GetAllSpecifications_SqlLite()
                    Case GetType(ValidateAction)
                        Return GetAllValidateActions_SqlLite()
                    Case GetType(ValidatePolling)
                        Return GetAllValidatePollings_SqlLite()
                    Case GetType(ValidateGuidance)
                        Return GetAllValidateGuidances_SqlLite()
                    Case GetType(JobDetails)
                        ' GetAllJobDetails_SqlLite returns eight Document columns, starting with
                        ' ID. Its rows are the same rows the Specification select returns, seen
                        ' through different columns.
                        Return GetAllJobDetails_SqlLite()
                    Case GetType(ManufacturerLinkInfo)
                        Return GetAllManufacturerLinkInfo_SqlLite()
                    Case GetType(Manufacturer)
                        Return GetAllManufacturers_SqlLite()
                    Case GetType(LocalSuggestedValue)
                        Return GetAllLocalSuggestedValue_SqlLite()
                    Case GetType(PrintReport)
                        ' PrintReport reads its own PrintReport table. It is separate from Report,
                        ' which has its own table and its own Case above.
                        Return GetAllPrintReport_SqlLite()
                    Case Else
                        ' With FactoryType unset, reading Name throws NullReferenceException, so
                        ' the logged message is the null-reference text instead of the 'GetAll'
                        ' text.
                        Throw New ArgumentException(String.Format("SqlLiteQueryFactory - Cannot retrieve the 'GetAll' SQL string for object type: '{0}'", m_objType.Name))
                End Select
            Catch ex As Exception
                ' The ArgumentException from Case Else is logged here as well as errors from the
                ' builders.
                Logging.WriteLogEntry(Logging.enumItemSeverity.[Error], String.Format("An error occured in SqlLiteQueryFactory.GetSqlFor_SelectAll: {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds a SELECT filtered on the key fields of specObject only. Every other property of
        ''' the object is ignored by the filter.
        ''' </summary>
        Public Function GetSqlFor_SelectById(ByVal specObject As QUAVOVEXSpecObject) As QueryObject Implements IQueryFactory.GetSqlFor_SelectById
            ' Each builder reached from here reads only the key fields of specObject. The object
            ' needs its IDs set, while its other properties may stay at their defaults without
            ' changing the filter.
            Try
                ' PrintReport and LocalSuggestedValue are matched differently across the
                ' dispatchers. PrintReport has no case here and reaches Case Else when asked for
                ' by id.
                Select Case m_objType
                    Case GetType(Classification)
                        ' GetClassificationByID_SqlLite asks its helper for key-only params, so
                        ' the WHERE text is built from @ClassificationID alone.
                        Return GetClassificationByID_SqlLite(specObject)
                    Case GetType(UserGuidance)
                        Return GetUserGuidanceById_SqlLite(specObject)
                    Case GetType(ClassificationItem)
                        Return GetClassificationItemByID_SqlLite(specObject)
                    Case GetType(ClassificationItemEntityLinkInfo)
                        ' This link helper has no flag. The by-id filter uses both EntityID and
                        ' ClassificationItemID, the same pair the insert wrote.
                        Return GetClassificationItemEntityLinkInfoById_SqlLite(specObject)
                    Case GetType(Contract)
                        Return GetContractById_SqlLite(specObject)
                    Case GetType(ContractLinkInfo)
                        ' For ContractLinkInfo the key-only mode still carries two IDs. The filter
                        ' is EntityID with ContractID, and AlternativeNum is never matched.
                        Return GetContractLinkInfoById_SqlLite(specObject)
                    Case GetType(DrawingAndDocument)
                        Return GetDrawingAndDocumentById_SqlLite(specObject)
                    Case GetType(DrawingAndDocumentLinkInfo)
                        Return GetDrawingAndDocumentLinkInfoById_SqlLite(specObject)
                    Case GetType(Entity)
                        ' Entity lookups filter on EntityID only. The returned row may hold any
                        ' Type value, since direct subclasses share this table and the filter does
                        ' not look at Type.
                        Return GetEntityById_SqlLite(specObject)
                    Case GetType(EntityParentSystemLinkInfo)
                        Return GetEntityParentSystemLinkInfoById_SqlLite(specObject)
                    Case GetType(ExternalDocument)
                        Return GetExternalDocumentById_SqlLite(specObject)
                    Case GetType(Keyword)
                        Return GetKeywordById_SqlLite(specObject)
                    Case GetType(KeywordLinkInfo)
                        Return GetKeywordLinkInfoById_SqlLite(specObject)
                    Case GetType(Label)
                        Return GetLabelById_SqlLite(specObject)
                    Case GetType(LabelLinkInfo)
                        Return GetLabelLinkInfoById_SqlLite(specObject)
                    Case GetType(Report)
                        Return GetReportById_SqlLite(specObject)
                    Case GetType(EntityReportLinkInfo)
                        Return GetEntityReportLinkInfoById_SqlLite(specObject)
                    Case GetType(ObjectStore)
                        ' A by-id ObjectStore select returns the Content column with the row.
                        ' Looking up one object fetches its stored content as well as its title
                        ' and reference.
                        Return GetObjectStoreByID_SqlLite(specObject)
                    Case GetType(Options)
                        Return GetOptionsByID_SqlLite(specObject)
                    Case GetType(Schedule)
                        Return GetScheduleByID_SqlLite(specObject)
                    Case GetType(ScheduleLinkInfo)
                        Return GetScheduleLinkInfoByID_SqlLite(specObject)
                    Case GetType(SourceDocumentCILinkInfo)
                        Return GetSourceDocumentCILinkInfoById_SqlLite(specObject)
                    Case GetType(SourceDocumentEntityLinkInfo)
                        Return GetSourceDocumentEntityLinkInfoById_SqlLite(specObject)
                    Case GetType(SourceDocument)
                        Return GetSourceDocumentById_SqlLite(specObject)
                    Case GetType(Space)
                        Return GetSpaceById_SqlLite(specObject)
                    Case GetType(SpaceEntityLinkInfo)
                        Return GetSpaceEntityLinkInfoById_SqlLite(specObject)
                    Case GetType(Specification)
                        ' Specification is matched by @ID on the Document table. JobDetails, a few
                        ' cases further down, matches the same row by the same key.
                        Return GetSpecificationByID_SqlLite(specObject)
                    Case GetType(ValidateAction)
                        Return GetValidateActionById_SqlLite(specObject)
                    Case GetType(ValidatePolling)
                        Return GetValidatePollingById_SqlLite(specObject)
                    Case GetType(ValidateGuidance)
                        Return GetValidateGuidanceById_SqlLite(specObject)
                    Case GetType(JobDetails)
                        ' Unlike Insert, SelectById has a JobDetails case. Its eight-column SELECT
                        ' reads the Document row by ID.
                        Return GetJobDetailsByID_SqlLite(specObject)
                    Case GetType(ManufacturerLinkInfo)
                        Return GetManufacturerLinkInfoById_SqlLite(specObject)
                    Case GetType(Manufacturer)
                        Return GetManufacturerByID_SqlLite(specObject)
                    Case GetType(LocalSuggestedValue)
                        ' Here the key-only dictionary holds Type beside KeywordID, so the filter
                        ' includes a field that is not an ID.
                        Return GetLocalSuggestedValueById_SqlLite(specObject)
                    Case Else
                        ' For an unlisted type the message names it. Example: with FactoryType set
                        ' to GetType(PrintReport), the text ends "object type: 'PrintReport'".
                        ' With FactoryType unset, reading Name fails first with
                        ' NullReferenceException.
                        Throw New ArgumentException(String.Format("SqlLiteQueryFactory - Cannot retrieve the 'GetByID' SQL string for object type: '{0}'", m_objType.Name))
                End Select
            Catch ex As Exception
                ' The log text wraps only ex.Message. The failing type name reaches the log only
                ' when it is part of that message, as in the Case Else ArgumentException.
                Logging.WriteLogEntry(Logging.enumItemSeverity.[Error], String.Format("An error occured in SqlLiteQueryFactory.GetSqlFor_SelectById: {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the UPDATE for the current type. LocalSuggestedValue has no case here, and
        ''' neither does any type missing from the list, so both throw ArgumentException.
        ''' </summary>
        Public Function GetSqlFor_Update(ByVal specObject As QUAVOVEXSpecObject) As QueryObject Implements IQueryFactory.GetSqlFor_Update
            ' Each update builder forwards specObject itself to QueryObject as well as the key
            ' dictionary. The object must therefore be of the builder's exact parameter type and
            ' carry its key values.
            Try
                ' Every builder reached from here passes key-only params together with the whole
                ' object. No SET column list is written in this class, so adding a column to a
                ' mapping helper does not change what an update writes.
                Select Case m_objType
                    Case GetType(Classification)
                        Return UpdateClassification_SqlLite(specObject)
                    Case GetType(UserGuidance)
                        Return UpdateUserGuidance_SqlLite(specObject)
                    Case GetType(ClassificationItem)
                        Return UpdateClassificationItem_SqlLite(specObject)
                    Case GetType(ClassificationItemEntityLinkInfo)
                        Return UpdateClassificationItemEntityLinkInfo_SqlLite(specObject)
                    Case GetType(Contract)
                        Return UpdateContract_SqlLite(specObject)
                    Case GetType(ContractLinkInfo)
                        Return UpdateContractLinkInfo_SqlLite(specObject)
                    Case GetType(DrawingAndDocument)
                        Return UpdateDrawingAndDocument_SqlLite(specObject)
                    Case GetType(DrawingAndDocumentLinkInfo)
                        Return UpdateDrawingAndDocumentLinkInfo_SqlLite(specObject)
                    Case GetType(Entity)
                        ' Entity updates match on EntityID. An instance of a folded subclass goes
                        ' through the same Entity builder with the same key.
                        Return UpdateEntity_SqlLite(specObject)
                    Case GetType(EntityParentSystemLinkInfo)
                        Return UpdateEntityParentSystemLinkInfo_SqlLite(specObject)
                    Case GetType(ExternalDocument)
                        Return UpdateExternalDocument_SqlLite(specObject)
                    Case GetType(Keyword)
                        Return UpdateKeyword_SqlLite(specObject)
                    Case GetType(KeywordLinkInfo)
                        Return UpdateKeywordLinkInfo_SqlLite(specObject)
                    Case GetType(Label)
                        Return UpdateLabel_SqlLite(specObject)
                    Case GetType(LabelLinkInfo)
                        Return UpdateLabelLinkInfo_SqlLite(specObject)
                    Case GetType(Report)
                        Return UpdateReport_SqlLite(specObject)
                    Case GetType(EntityReportLinkInfo)
                        Return UpdateEntityReportLinkInfo_SqlLite(specObject)
                    Case GetType(ObjectStore)
                        Return UpdateObjectStore_SqlLite(specObject)
                    Case GetType(Options)
                        Return UpdateOptions_SqlLite(specObject)
                    Case GetType(Schedule)
                        Return UpdateSchedule_SqlLite(specObject)
                    Case GetType(ScheduleLinkInfo)
                        Return UpdateScheduleLinkInfo_SqlLite(specObject)
                    Case GetType(SourceDocumentCILinkInfo)
                        Return UpdateSourceDocumentCILinkInfo_SqlLite(specObject)
                    Case GetType(SourceDocumentEntityLinkInfo)
                        Return UpdateSourceDocumentEntityLinkInfo_SqlLite(specObject)
                    Case GetType(SourceDocument)
                        Return UpdateSourceDocument_SqlLite(specObject)
                    Case GetType(Space)
                        Return UpdateSpace_SqlLite(specObject)
                    Case GetType(SpaceEntityLinkInfo)
                        Return UpdateSpaceEntityLinkInfo_SqlLite(specObject)
                    Case GetType(Specification)
                        ' Specification and JobDetails both build "UPDATE Document SET {0} WHERE
                        ' {1}" keyed on @ID. They differ in the object passed along and in the
                        ' mapping helper used for the key.
                        Return UpdateSpecification_SqlLite(specObject)
                    Case GetType(ValidateAction)
                        Return UpdateValidateAction_SqlLite(specObject)
                    Case GetType(ValidatePolling)
                        Return UpdateValidatePolling_SqlLite(specObject)
                    Case GetType(ValidateGuidance)
                        Return UpdateValidateGuidance_SqlLite(specObject)
                    Case GetType(JobDetails)
                        ' JobDetails appears in SelectAll, SelectById and Update but in neither
                        ' Insert nor Delete. Within this class, Document rows are created and
                        ' removed only through the Specification commands.
                        Return UpdateJobDetails_SqlLite(specObject)
                    Case GetType(Manufacturer)
                        Return UpdateManufacturer_SqlLite(specObject)
                    Case GetType(ManufacturerLinkInfo)
                        Return UpdateManufacturerLinkInfo_SqlLite(specObject)
                    Case GetType(PrintReport)
                        ' PrintReport's update keys on ReportID, the same key name Report uses,
                        ' but it targets the PrintReport table.
                        Return UpdatePrintReport_SqlLite(specObject)

                    Case Else
                        ' LocalSuggestedValue lands here. So does an unset FactoryType, which
                        ' fails on Name with NullReferenceException before the ArgumentException
                        ' can be built.
                        Throw New ArgumentException(String.Format("SqlLiteQueryFactory - Cannot retrieve the 'Update' SQL string for object type: '{0}'", m_objType.Name))
                End Select
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.[Error], String.Format("An error occured in SqlLiteQueryFactory.GetSqlFor_Update: {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds a DELETE keyed on the object's key fields. For link types the key is the pair of
        ''' linked IDs, so one call removes one link row. JobDetails and LocalSuggestedValue fall to
        ''' Case Else.
        ''' </summary>
        Public Function GetSqlFor_Delete(ByVal specObject As QUAVOVEXSpecObject) As QueryObject Implements IQueryFactory.GetSqlFor_Delete
            ' Same Try shape. For Delete, the only thing read from specObject is its key, through
            ' each helper's True mode or through its two-ID form that takes no flag.
            Try
                ' Dispatch again uses the stored type. Passing an object whose runtime type
                ' differs from FactoryType makes the narrowing in the builder call fail. It does
                ' not turn into a delete against some other table.
                Select Case m_objType
                    Case GetType(Classification)
                        Return DeleteClassification_SqlLite(specObject)
                    Case GetType(UserGuidance)
                        Return DeleteUserGuidance_SqlLite(specObject)
                    Case GetType(ClassificationItem)
                        Return DeleteClassificationItem_SqlLite(specObject)
                    Case GetType(ClassificationItemEntityLinkInfo)
                        Return DeleteClassificationItemEntityLinkInfo_SqlLite(specObject)
                    Case GetType(Contract)
                        Return DeleteContract_SqlLite(specObject)
                    Case GetType(ContractLinkInfo)
                        Return DeleteContractLinkInfo_SqlLite(specObject)
                    Case GetType(DrawingAndDocument)
                        Return DeleteDrawingAndDocument_SqlLite(specObject)
                    Case GetType(DrawingAndDocumentLinkInfo)
                        Return DeleteDrawingAndDocumentLinkInfo_SqlLite(specObject)
                    Case GetType(Entity)
                        ' This Case removes the Entity row for any folded subclass, since all of
                        ' them use EntityID against the Entity table.
                        Return DeleteEntity_SqlLite(specObject)
                    Case GetType(ExternalDocument)
                        Return DeleteExternalDocument_SqlLite(specObject)
                    Case GetType(EntityParentSystemLinkInfo)
                        Return DeleteEntityParentSystemLinkInfo_SqlLite(specObject)
                    Case GetType(Keyword)
                        Return DeleteKeyword_SqlLite(specObject)
                    Case GetType(KeywordLinkInfo)
                        Return DeleteKeywordLinkInfo_SqlLite(specObject)
                    Case GetType(Label)
                        Return DeleteLabel_SqlLite(specObject)
                    Case GetType(LabelLinkInfo)
                        Return DeleteLabelLinkInfo_SqlLite(specObject)
                    Case GetType(Report)
                        Return DeleteReport_SqlLite(specObject)
                    Case GetType(EntityReportLinkInfo)
                        Return DeleteEntityReportLinkInfo_SqlLite(specObject)
                    Case GetType(ObjectStore)
                        Return DeleteObjectStore_SqlLite(specObject)
                    Case GetType(Options)
                        Return DeleteOptions_SqlLite(specObject)
                    Case GetType(Schedule)
                        Return DeleteSchedule_SqlLite(specObject)
                    Case GetType(ScheduleLinkInfo)
                        Return DeleteScheduleLinkInfo_SqlLite(specObject)
                    Case GetType(SourceDocumentCILinkInfo)
                        Return DeleteSourceDocumentCILinkInfo_SqlLite(specObject)
                    Case GetType(SourceDocumentEntityLinkInfo)
                        Return DeleteSourceDocumentEntityLinkinfo_SqlLite(specObject)
                    Case GetType(SourceDocument)
                        Return DeleteSourceDocument_SqlLite(specObject)
                    Case GetType(Space)
                        Return DeleteSpace_SqlLite(specObject)
                    Case GetType(SpaceEntityLinkInfo)
                        Return DeleteSpaceEntityLinkInfo_SqlLite(specObject)
                    Case GetType(Specification)
                        Return DeleteSpecification_SqlLite(specObject)
                    Case GetType(ValidateAction)
                        Return DeleteValidateAction_SqlLite(specObject)
                    Case GetType(ValidatePolling)
                        Return DeleteValidatePolling_SqlLite(specObject)
                    Case GetType(ValidateGuidance)
                        Return DeleteValidateGuidance_SqlLite(specObject)
                    Case GetType(Manufacturer)
                        Return DeleteManufacturer_SqlLite(specObject)
                    Case GetType(ManufacturerLinkInfo)
                        Return DeleteManufacturerLinkInfo_SqlLite(specObject)
                    Case GetType(PrintReport)
                        ' A PrintReport row can be deleted by ReportID through this case, even
                        ' though GetSqlFor_SelectById has no PrintReport case to fetch it.
                        Return DeletePrintReport_SqlLite(specObject)

                    Case Else
                        ' JobDetails and LocalSuggestedValue both end here, each with an
                        ' ArgumentException whose message names the type.
                        Throw New ArgumentException(String.Format("SqlLiteQueryFactory - Cannot retrieve the 'Delete' SQL string for object type: '{0}'", m_objType.Name))
                End Select
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.[Error], String.Format("An error occured in SqlLiteQueryFactory.GetSqlFor_Delete: {0}", ex.Message))
                Throw ex
            End Try
        End Function

#End Region

#Region "SqlLite Queries"

#Region "Manufacturer"
        ''' <summary>
        ''' Insert of all 16 Manufacturer columns, with ManufacturerID as the key.
        ''' </summary>
        Private Function AddManufacturer_SqlLite(ByVal objManufacturer As Manufacturer) As QueryObject

            ' The VALUES list is positional. Whatever fills {0} from params must give one value
            ' per column in this order. GetMappedManufacturerParams adds its 16 keys in the same
            ' order, so a new column must go into both lists at the same position.
            Dim strSql As String = "INSERT INTO Manufacturer(""ManufacturerID"", ""QUAVOVEXPlusID"", ""RPSID"", ""ManufacturerName"", ""AddressLine01"", ""AddressLine02"", ""AddressLine03"", ""AddressLine04"", ""AddressLine05"", ""AddressLine06"", ""PostCode"", ""Telephone"", ""Fax"", ""Url"", ""Email"", ""ManufacturerType"") VALUES ({0})"
            ' False asks the helper for all 16 entries: the key first, then the 15 non-key values
            ' in the column order of strSql.
            Dim params As Dictionary(Of String, Object) = GetMappedManufacturerParams(objManufacturer, False)

            ' CreateQueryObject_WithInsertClause is the factory method that every Add builder in
            ' this class calls, always with a text ending in VALUES ({0}).
            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        ''' <summary>
        ''' Takes a Manufacturer, so the narrowing happens in GetSqlFor_SelectById's call rather
        ''' than inside this method.
        ''' </summary>
        Private Function GetManufacturerByID_SqlLite(ByVal objManufacturer As Manufacturer) As QueryObject

            ' Lists the same 16 columns as the insert, in the same order. Code that reads rows by
            ' position sees one layout for Manufacturer whichever select produced them.
            Dim strSql As String = "SELECT ""ManufacturerID"", ""QUAVOVEXPlusID"", ""RPSID"", ""ManufacturerName"", ""AddressLine01"", ""AddressLine02"", ""AddressLine03"", ""AddressLine04"", ""AddressLine05"", ""AddressLine06"", ""PostCode"", ""Telephone"", ""Fax"", ""Url"", ""Email"", ""ManufacturerType"" FROM Manufacturer WHERE {0}"
            ' True limits params to @ManufacturerID. None of the other fields is read, so a
            ' Manufacturer with only its ID set is enough to build this query.
            Dim params As Dictionary(Of String, Object) = GetMappedManufacturerParams(objManufacturer, True)

            ' The WithWhereClause variant is shared by every by-id select and every delete in this
            ' class. In those texts {0} is the only placeholder.
            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllManufacturers_SqlLite() As QueryObject

            ' Same column list as the by-id select but with no WHERE. The text needs no params,
            ' and none are passed.
            Dim strSql As String = "SELECT ""ManufacturerID"", ""QUAVOVEXPlusID"", ""RPSID"", ""ManufacturerName"", ""AddressLine01"", ""AddressLine02"", ""AddressLine03"", ""AddressLine04"", ""AddressLine05"", ""AddressLine06"", ""PostCode"", ""Telephone"", ""Fax"", ""Url"", ""Email"", ""ManufacturerType"" FROM Manufacturer"
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        ''' <summary>
        ''' The parameter is named specObject but typed Manufacturer, so the narrowing already
        ''' happened at the dispatcher's call.
        ''' </summary>
        Private Function UpdateManufacturer_SqlLite(ByVal specObject As Manufacturer) As QueryObject

            ' Two placeholders here, {0} for the SET list and {1} for the key filter, unlike the
            ' single placeholder in the select and delete texts.
            Dim strSql As String = "UPDATE Manufacturer SET {0} WHERE {1}"
            ' Key-only: @ManufacturerID is the sole entry. The name, address, contact and type
            ' values reach this call only inside specObject.
            Dim params As Dictionary(Of String, Object) = GetMappedManufacturerParams(specObject, True)

            ' Passing the object and the key dictionary together is the pattern every Update
            ' builder follows. The dictionary built with True holds nothing but the key.
            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, specObject, params)
        End Function

        ''' <summary>
        ''' The parameter is typed QUAVOVEXSpecObject, so the narrowing to Manufacturer happens
        ''' inside the GetMappedManufacturerParams call rather than at dispatch.
        ''' </summary>
        Private Function DeleteManufacturer_SqlLite(ByVal objManufacturer As QUAVOVEXSpecObject) As QueryObject

            ' A delete removes whole rows, so no column list is needed and only the key goes into
            ' {0}.
            Dim strSql As String = "DELETE FROM Manufacturer WHERE {0}"
            ' An object of the wrong type passes the dispatcher unchanged, because this builder
            ' takes QUAVOVEXSpecObject. It fails with InvalidCastException here, when it is
            ' narrowed for the helper.
            Dim params As Dictionary(Of String, Object) = GetMappedManufacturerParams(objManufacturer, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "Classification"
        ''' <summary>
        ''' Six columns. GetMappedClassificationParams supplies six keys in this order.
        ''' </summary>
        Private Function AddClassification_SqlLite(ByVal objClassification As Classification) As QueryObject

            ' EditionDate is sent as whatever value the property holds. Nothing in this class
            ' converts or formats dates before they enter the dictionary.
            Dim strSql As String = "INSERT INTO Classification(""ClassificationID"", ""ClassificationName"", ""Source"", ""Edition"", ""EditionDate"", ""GuidanceID"") VALUES ({0})"
            ' False adds ClassificationName, Source, Edition, EditionDate and GuidanceID after the
            ' key, giving six entries for six columns.
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationParams(objClassification, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetClassificationByID_SqlLite(ByVal objClassification As Classification) As QueryObject

            Dim strSql As String = "SELECT ""ClassificationID"", ""ClassificationName"", ""Source"", ""Edition"", ""EditionDate"", ""GuidanceID"" FROM Classification WHERE {0}"
            ' Only @ClassificationID is built. Two Classification objects with the same ID and
            ' different names produce the same filter and so find the same row.
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationParams(objClassification, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllClassifications_SqlLite() As QueryObject

            Dim strSql As String = "SELECT ""ClassificationID"", ""ClassificationName"", ""Source"", ""Edition"", ""EditionDate"", ""GuidanceID"" FROM Classification"
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        ''' <summary>
        ''' Same pattern as the other updates: key-only params plus the object.
        ''' </summary>
        Private Function UpdateClassification_SqlLite(ByVal specObject As Classification) As QueryObject

            Dim strSql As String = "UPDATE Classification SET {0} WHERE {1}"
            ' Key-only. A new ClassificationName set on the object before the call reaches the
            ' update only through specObject, not through params.
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationParams(specObject, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, specObject, params)
        End Function

        ''' <summary>
        ''' Typed as QUAVOVEXSpecObject. The cast to Classification happens when the mapping helper
        ''' is called.
        ''' </summary>
        Private Function DeleteClassification_SqlLite(ByVal objClassification As QUAVOVEXSpecObject) As QueryObject

            Dim strSql As String = "DELETE FROM Classification WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationParams(objClassification, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

#End Region

#Region "ClassificationItem"

        ''' <summary>
        ''' 14 columns, matched by 14 keys in the same order. The ParentID column takes the
        ''' ParentClassificationItemID property. The key is named after the column, not the
        ''' property.
        ''' </summary>
        Private Function AddClassificationItem_SqlLite(ByVal classificationItem As ClassificationItem) As QueryObject

            Dim strSql As String = "INSERT INTO ClassificationItem(""ClassificationItemID"", ""SourceClassificationItemID"", ""Title"", ""Notation"", ""GuidanceID"", ""ClassificationID"", ""ParentID"", ""Description"", ""DescriptionStatus"", ""Type"", ""Excluded"", ""CreatedDate"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"") VALUES ({0})"
            ' False yields 14 entries for the 14 columns listed, with @ParentID in seventh place
            ' as in the column list.
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationItemParams(classificationItem, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetClassificationItemByID_SqlLite(ByVal classificationItem As ClassificationItem) As QueryObject

            ' This select quotes the table name while the insert, update and delete do not. SQLite
            ' treats both forms as the same table.
            Dim strSql As String = "SELECT ""ClassificationItemID"", ""SourceClassificationItemID"", ""Title"", ""Notation"", ""GuidanceID"", ""ClassificationID"", ""ParentID"", ""Description"", ""DescriptionStatus"", ""Type"", ""Excluded"", ""CreatedDate"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""ClassificationItem"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationItemParams(classificationItem, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllClassificationItems_SqlLite() As QueryObject
            ' SQLite accepts the trailing semicolon because the text holds a single statement.
            Dim query As String = "SELECT ""ClassificationItemID"", ""SourceClassificationItemID"", ""Title"", ""Notation"", ""GuidanceID"", ""ClassificationID"", ""ParentID"", ""Description"", ""DescriptionStatus"", ""Type"", ""Excluded"", ""CreatedDate"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""ClassificationItem"";"
            Return QueryObject.CreateQueryObject_WithoutWhereClause(query)
        End Function

        Private Function UpdateClassificationItem_SqlLite(ByVal classificationItem As ClassificationItem) As QueryObject

            Dim strSql As String = "UPDATE ClassificationItem SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationItemParams(classificationItem, True)

            ' classificationItem serves twice: once as the source of the key dictionary, and once
            ' passed whole to the QueryObject factory.
            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, classificationItem, params)
        End Function

        ''' <summary>
        ''' Removes one ClassificationItem row by its ID. Rows in LinkEntityToClassificationItem and
        ''' LinkClassificationItemToSourceDocument are not named in this command.
        ''' </summary>
        Private Function DeleteClassificationItem_SqlLite(ByVal classificationItem As ClassificationItem) As QueryObject

            Dim strSql As String = "DELETE FROM ClassificationItem WHERE {0}"
            ' Only @ClassificationItemID filters the delete. Child items whose ParentID names this
            ' item are not part of this command.
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationItemParams(classificationItem, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "ClassificationItemEntityLinkInfo"
        ''' <summary>
        ''' Link table whose only columns are the two IDs. The same two-key dictionary therefore
        ''' serves insert, select, update and delete alike.
        ''' </summary>
        Private Function AddClassificationItemEntityLinkInfo_SqlLite(ByVal objClassificationItemELI As ClassificationItemEntityLinkInfo) As QueryObject

            ' EntityID comes first in the column list and the helper adds @EntityID first, so the
            ' two positional values line up.
            Dim strSql As String = "INSERT INTO LinkEntityToClassificationItem(""EntityID"", ""ClassificationItemID"") VALUES ({0})"
            ' The helper has no flag, so the insert receives exactly the two key values it needs
            ' and nothing else.
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationItemEntityLinkInfoParams(objClassificationItemELI)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        ''' <summary>
        ''' Matches one entity-to-classification-item pair. The columns returned are the same two
        ''' IDs that were used to find the row.
        ''' </summary>
        Private Function GetClassificationItemEntityLinkInfoById_SqlLite(ByVal objClassificationItemELI As ClassificationItemEntityLinkInfo) As QueryObject

            Dim strSql As String = "SELECT ""EntityID"", ""ClassificationItemID"" FROM ""LinkEntityToClassificationItem"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationItemEntityLinkInfoParams(objClassificationItemELI)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllClassificationItemEntityLinkInfo_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""EntityID"", ""ClassificationItemID"" FROM ""LinkEntityToClassificationItem"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        ''' <summary>
        ''' Both columns are keys, so params carry both IDs for the WHERE.
        ''' </summary>
        Private Function UpdateClassificationItemEntityLinkInfo_SqlLite(ByVal objClassificationItemELI As ClassificationItemEntityLinkInfo) As QueryObject

            Dim strSql As String = "UPDATE LinkEntityToClassificationItem SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationItemEntityLinkInfoParams(objClassificationItemELI)

            ' The object goes along as in every update, even though both of this table's columns
            ' are already in params.
            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, objClassificationItemELI, params)
        End Function

        ''' <summary>
        ''' Deletes only the row for this EntityID and ClassificationItemID pair.
        ''' </summary>
        Private Function DeleteClassificationItemEntityLinkInfo_SqlLite(ByVal objClassificationItemELI As ClassificationItemEntityLinkInfo) As QueryObject

            Dim strSql As String = "DELETE FROM LinkEntityToClassificationItem WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedClassificationItemEntityLinkInfoParams(objClassificationItemELI)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "Contract"
        ''' <summary>
        ''' Three columns, keyed on ContractID.
        ''' </summary>
        Private Function AddContract_SqlLite(ByVal contract As Contract) As QueryObject

            Dim strSql As String = "INSERT INTO Contract(""ContractID"", ""ContractNumber"", ""ContractName"") VALUES ({0})"
            ' False adds ContractNumber and ContractName after @ContractID: three entries for the
            ' three columns.
            Dim params As Dictionary(Of String, Object) = GetMappedContractParams(contract, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetContractById_SqlLite(ByVal contract As Contract) As QueryObject

            Dim strSql As String = "SELECT ""ContractID"", ""ContractNumber"", ""ContractName"" FROM ""Contract"" WHERE {0}"
            ' True gives only @ContractID. ContractNumber also identifies a contract to a reader
            ' but plays no part in this filter.
            Dim params As Dictionary(Of String, Object) = GetMappedContractParams(contract, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllContracts_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""ContractID"", ""ContractNumber"", ""ContractName"" FROM ""Contract"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateContract_SqlLite(ByVal contract As Contract) As QueryObject

            Dim strSql As String = "UPDATE Contract SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedContractParams(contract, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, contract, params)
        End Function

        ''' <summary>
        ''' Removes the Contract row only. Rows in LinkEntityToContract that name this ContractID
        ''' are not in this command.
        ''' </summary>
        Private Function DeleteContract_SqlLite(ByVal contract As Contract) As QueryObject

            Dim strSql As String = "DELETE FROM Contract WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedContractParams(contract, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "ContractLinkInfo"
        ''' <summary>
        ''' Keyed on the EntityID and ContractID pair. AlternativeNum is the only non-key column and
        ''' is supplied only when the full set is asked for.
        ''' </summary>
        Private Function AddContractLinkInfo_SqlLite(ByVal contractLinkInfo As ContractLinkInfo) As QueryObject

            ' The column order EntityID, ContractID, AlternativeNum matches the helper, which adds
            ' the two IDs first and AlternativeNum last.
            Dim strSql As String = "INSERT INTO LinkEntityToContract(""EntityID"", ""ContractID"", ""AlternativeNum"") VALUES ({0})"
            Dim params As Dictionary(Of String, Object) = GetMappedContractLinkInfoParams(contractLinkInfo, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        ''' <summary>
        ''' Both IDs are needed to pick a single link. Matching on one of them alone is not possible
        ''' through this builder.
        ''' </summary>
        Private Function GetContractLinkInfoById_SqlLite(ByVal contractLinkInfo As ContractLinkInfo) As QueryObject

            Dim strSql As String = "SELECT ""EntityID"", ""ContractID"", ""AlternativeNum"" FROM ""LinkEntityToContract"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedContractLinkInfoParams(contractLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllContractLinkInfo_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""EntityID"", ""ContractID"", ""AlternativeNum"" FROM ""LinkEntityToContract"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateContractLinkInfo_SqlLite(ByVal contractLinkInfo As ContractLinkInfo) As QueryObject

            Dim strSql As String = "UPDATE LinkEntityToContract SET {0} WHERE {1}"
            ' Key-only mode gives both IDs, so the WHERE picks one link. A changed AlternativeNum
            ' reaches this call only inside the object.
            Dim params As Dictionary(Of String, Object) = GetMappedContractLinkInfoParams(contractLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, contractLinkInfo, params)
        End Function

        ''' <summary>
        ''' Removes the link for one entity and contract whatever its AlternativeNum holds.
        ''' </summary>
        Private Function DeleteContractLinkInfo_SqlLite(ByVal contractLinkInfo As ContractLinkInfo) As QueryObject

            Dim strSql As String = "DELETE FROM LinkEntityToContract WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedContractLinkInfoParams(contractLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "DrawingAndDocument"
        ''' <summary>
        ''' Public, unlike most builders here. It can be called without setting FactoryType, and
        ''' such calls skip the logging in the GetSqlFor_ methods. The same applies to the other
        ''' DrawingAndDocument builders below.
        ''' </summary>
        Public Function AddDrawingAndDocument_SqlLite(ByVal drawingAndDocument As DrawingAndDocument) As QueryObject

            Dim strSql As String = "INSERT INTO DrawingAndDocument(""DocumentID"", ""Reference"", ""Title"", ""Type"", ""Location"", ""Purpose"") VALUES ({0})"
            ' Six entries when the flag is False, one per listed column, with Type and Purpose in
            ' fourth and sixth place.
            Dim params As Dictionary(Of String, Object) = GetMappedDrawingAndDocumentParams(drawingAndDocument, False)
            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Public Function GetDrawingAndDocumentById_SqlLite(ByVal drawingAndDocument As DrawingAndDocument) As QueryObject

            Dim strSql As String = "SELECT ""DocumentID"", ""Reference"", ""Title"", ""Type"", ""Location"", ""Purpose"" FROM ""DrawingAndDocument"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedDrawingAndDocumentParams(drawingAndDocument, True)
            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        ''' <summary>
        ''' Public and parameterless, so any holder of the factory can call it whatever FactoryType
        ''' is currently set to.
        ''' </summary>
        Public Function GetAllDrawingAndDocument_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""DocumentID"", ""Reference"", ""Title"", ""Type"", ""Location"", ""Purpose"" FROM ""DrawingAndDocument"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        ''' <summary>
        ''' Key-only params plus the object, as for every other update.
        ''' </summary>
        Public Function UpdateDrawingAndDocument_SqlLite(ByVal drawingAndDocument As DrawingAndDocument) As QueryObject

            Dim strSql As String = "UPDATE DrawingAndDocument SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedDrawingAndDocumentParams(drawingAndDocument, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, drawingAndDocument, params)
        End Function
        ''' <summary>
        ''' Deletes only from DrawingAndDocument. Rows in LinkKeywordToDrawingAndDocument that hold
        ''' the same DocumentID are not part of this command.
        ''' </summary>
        Public Function DeleteDrawingAndDocument_SqlLite(ByVal drawingAndDocument As DrawingAndDocument) As QueryObject

            Dim strSql As String = "DELETE FROM DrawingAndDocument WHERE {0}"
            ' When this builder is called directly, an error from this helper propagates without
            ' the log entry that the GetSqlFor_Delete wrapper would have written.
            Dim params As Dictionary(Of String, Object) = GetMappedDrawingAndDocumentParams(drawingAndDocument, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

#End Region

#Region "DrawingAndDocumentLinkInfo"
        ''' <summary>
        ''' The table is LinkKeywordToDrawingAndDocument, which the class name does not spell out.
        ''' Search by table name when changing it. The two pieces join as )VALUES, which SQLite
        ''' accepts without a space.
        ''' </summary>
        Private Function AddDrawingAndDocumentLinkInfo_SqlLite(ByVal drawingAndDocumentLinkInfo As DrawingAndDocumentLinkInfo) As QueryObject
            ' KeywordID comes first both here and in the helper, so the positional values of the
            ' link insert line up.
            Dim strQuery As String = "INSERT INTO ""LinkKeywordToDrawingAndDocument"" (""KeywordID"", ""DocumentID"")" &
                                     "VALUES ({0})"
            ' Called without the flag; the helper returns both IDs either way.
            Dim params As Dictionary(Of String, Object) = GetMappedDrawingAndDocumentLinkInfoParameters(drawingAndDocumentLinkInfo)

            Return QueryObject.CreateQueryObject_WithInsertClause(strQuery, params)
        End Function

        Private Function GetDrawingAndDocumentLinkInfoById_SqlLite(ByVal drawingAndDocumentLinkInfo As DrawingAndDocumentLinkInfo) As QueryObject
            ' The pieces join as "DocumentID"FROM with no space. SQLite ends the identifier at the
            ' closing quote, so removing those quotes would need a space added.
            Dim strQuery As String = "SELECT ""KeywordID"", ""DocumentID""" &
                                     "FROM ""LinkKeywordToDrawingAndDocument"" WHERE {0}"
            ' True is passed but the helper never reads its flag. This filter uses both KeywordID
            ' and DocumentID, as the insert did.
            Dim params As Dictionary(Of String, Object) = GetMappedDrawingAndDocumentLinkInfoParameters(drawingAndDocumentLinkInfo, True)
            Return QueryObject.CreateQueryObject_WithWhereClause(strQuery, params)
        End Function

        Private Function GetAllDrawingAndDocumentLinkInfos_SqlLite() As QueryObject
            ' Same join without a space as the by-id select.
            Dim strQuery As String = "SELECT ""KeywordID"", ""DocumentID""" &
                                     "FROM ""LinkKeywordToDrawingAndDocument"""

            Return QueryObject.CreateQueryObject_WithoutWhereClause(strQuery)
        End Function

        ''' <summary>
        ''' Both columns are keys, so params carry the whole row's identity for the WHERE.
        ''' </summary>
        Private Function UpdateDrawingAndDocumentLinkInfo_SqlLite(ByVal drawingAndDocumentLinkInfo As DrawingAndDocumentLinkInfo) As QueryObject
            Dim strQuery As String = "UPDATE ""LinkKeywordToDrawingAndDocument"" SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedDrawingAndDocumentLinkInfoParameters(drawingAndDocumentLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strQuery, drawingAndDocumentLinkInfo, params)
        End Function

        Private Function DeleteDrawingAndDocumentLinkInfo_SqlLite(ByVal drawingAndDocumentLinkInfo As DrawingAndDocumentLinkInfo) As QueryObject
            ' Removes one keyword-to-document link. The DrawingAndDocument row itself is not in
            ' this command.
            Dim strQuery As String = "DELETE FROM ""LinkKeywordToDrawingAndDocument"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedDrawingAndDocumentLinkInfoParameters(drawingAndDocumentLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strQuery, params)
        End Function
#End Region

#Region "Entity"
        ''' <summary>
        ''' 43 columns. GetMappedEntityParams adds 43 keys in the same order. Direct Entity
        ''' subclasses arrive here as well, because FactoryType folds them into Entity.
        ''' </summary>
        Private Function AddEntity_SqlLite(ByVal entity As Entity) As QueryObject
            ' Dates, status fields and XML are all passed as raw property values. Nothing in this
            ' class converts them before they reach the dictionary.
            Dim strSql As String = "INSERT INTO Entity(""EntityID"", ""PrimaryClassificationItemID"", ""Suffix"", ""IsClassificationVisible"", ""QUAVOVEXPlusID"", ""Title"", ""Type"", ""BodyXml"", ""IdentifierTextValue"", ""IfcEntityID"", ""IfcGUID"", ""IfcIdentifierName"", ""IfcIdentifierValue"", ""GuidanceID"", ""CostGuidanceID"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""CreatedUserID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""BodyLastModifiedDate"", ""CreatedDate"", ""QUAVOVEXPublicationLabel"", ""PreviousClauseID"", ""LinkedClauseID"", ""AnnotationText"", ""SortOrder"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""PrimarySourceDocumentID"", ""SourceEntityID"", ""IsHeading"", ""IsUserClause"", ""OfficeMasterID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""CreatedDateQUAVOVEX"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"") VALUES ({0})"
            ' False builds all 43 entries, from EntityID first to LastOMValidatedDate last,
            ' mirroring the column list.
            Dim params As Dictionary(Of String, Object) = GetMappedEntityParams(entity, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        ''' <summary>
        ''' Takes Entity, so an instance of a direct subclass is accepted here after the FactoryType
        ''' folding.
        ''' </summary>
        Private Function GetEntityById_SqlLite(ByVal entity As Entity) As QueryObject
            Dim strSql As String = "SELECT ""EntityID"", ""PrimaryClassificationItemID"", ""Suffix"", ""IsClassificationVisible"", ""QUAVOVEXPlusID"", ""Title"", ""Type"", ""BodyXml"", ""IdentifierTextValue"", ""IfcEntityID"", ""IfcGUID"", ""IfcIdentifierName"", ""IfcIdentifierValue"", ""GuidanceID"", ""CostGuidanceID"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""CreatedUserID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""BodyLastModifiedDate"", ""CreatedDate"", ""QUAVOVEXPublicationLabel"", ""PreviousClauseID"", ""LinkedClauseID"", ""AnnotationText"", ""SortOrder"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""PrimarySourceDocumentID"", ""SourceEntityID"", ""IsHeading"", ""IsUserClause"", ""OfficeMasterID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""CreatedDateQUAVOVEX"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Entity"" WHERE {0}"
            ' True keeps @EntityID alone. The filter ignores Type and returns the row whatever
            ' subtype wrote it.
            Dim params As Dictionary(Of String, Object) = GetMappedEntityParams(entity, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        ''' <summary>
        ''' Returns rows of every Entity subtype together. Nothing in this text filters by the Type
        ''' column.
        ''' </summary>
        Private Function GetAllEntities_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""EntityID"", ""PrimaryClassificationItemID"", ""Suffix"", ""IsClassificationVisible"", ""QUAVOVEXPlusID"", ""Title"", ""Type"", ""BodyXml"", ""IdentifierTextValue"", ""IfcEntityID"", ""IfcGUID"", ""IfcIdentifierName"", ""IfcIdentifierValue"", ""GuidanceID"", ""CostGuidanceID"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""CreatedUserID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""BodyLastModifiedDate"", ""CreatedDate"", ""QUAVOVEXPublicationLabel"", ""PreviousClauseID"", ""LinkedClauseID"", ""AnnotationText"", ""SortOrder"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""PrimarySourceDocumentID"", ""SourceEntityID"", ""IsHeading"", ""IsUserClause"", ""OfficeMasterID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""CreatedDateQUAVOVEX"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Entity"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        ''' <summary>
        ''' Key-only params. The Entity row is matched by EntityID whatever its Type.
        ''' </summary>
        Private Function UpdateEntity_SqlLite(ByVal entity As Entity) As QueryObject
            Dim strSql As String = "UPDATE Entity SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedEntityParams(entity, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, entity, params)
        End Function

        ''' <summary>
        ''' Deletes from Entity only. The command issues nothing against the Link tables, which also
        ''' hold EntityID.
        ''' </summary>
        Private Function DeleteEntity_SqlLite(ByVal entity As Entity) As QueryObject
            Dim strSql As String = "DELETE FROM Entity WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedEntityParams(entity, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "EntityParentSystemLinkInfo"
        ''' <summary>
        ''' Keyed on EntityID with SystemID. IsExcluded is the only other column.
        ''' </summary>
        Private Function AddEntityParentSystemLinkInfo_SqlLite(ByVal entityParentSLI As EntityParentSystemLinkInfo) As QueryObject
            Dim strSql As String = "INSERT INTO LinkEntityToParentSystem(""EntityID"", ""SystemID"", ""IsExcluded"") VALUES ({0})"
            ' False adds the exclusion flag after the two IDs, for three entries against three
            ' columns.
            Dim params As Dictionary(Of String, Object) = GetMappedEntityParentSLIParameters(entityParentSLI, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetEntityParentSystemLinkInfoById_SqlLite(ByVal entityParentSLI As EntityParentSystemLinkInfo) As QueryObject
            ' Both IDs are in the WHERE, so one call matches one entity-to-system link.
            Dim strSql As String = "SELECT ""EntityID"", ""SystemID"", ""IsExcluded"" FROM ""LinkEntityToParentSystem"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedEntityParentSLIParameters(entityParentSLI, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllEntityParentSystemLinkInfo_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""EntityID"", ""SystemID"", ""IsExcluded"" FROM ""LinkEntityToParentSystem"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateEntityParentSystemLinkInfo_SqlLite(ByVal entityParentSLI As EntityParentSystemLinkInfo) As QueryObject
            Dim strSql As String = "UPDATE LinkEntityToParentSystem SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedEntityParentSLIParameters(entityParentSLI, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, entityParentSLI, params)
        End Function

        ''' <summary>
        ''' Deletes a single entity-to-system link. Neither the entity nor the system row is touched
        ''' by this command.
        ''' </summary>
        Private Function DeleteEntityParentSystemLinkInfo_SqlLite(ByVal entityParentSLI As EntityParentSystemLinkInfo) As QueryObject
            Dim strSql As String = "DELETE FROM LinkEntityToParentSystem WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedEntityParentSLIParameters(entityParentSLI, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "External Document"
        Private Function AddExternalDocument_SqlLite(ByVal externalDoc As ExternalDocument) As QueryObject

            Dim strSql As String = "INSERT INTO ExternalDocument(""ExternalDocumentId"", ""ReferenceID"", ""LinkId"", ""VisibleText"", ""SourceDB"", ""Tpe"", ""Tpe2"", ""GroupKey"", ""SubGroupKey"", ""WorkSectionKey"", ""ClauseKey"", ""Location"") VALUES ({0})"
            ' False builds 12 entries in the column order above, from ExternalDocumentId first to
            ' Location last.
            Dim params As Dictionary(Of String, Object) = GetMappedExternalDocumentParams(externalDoc, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetExternalDocumentById_SqlLite(ByVal externalDoc As ExternalDocument) As QueryObject
            Dim strSql As String = "SELECT ""ExternalDocumentId"", ""ReferenceID"", ""LinkId"", ""VisibleText"", ""SourceDB"", ""Tpe"", ""Tpe2"", ""GroupKey"", ""SubGroupKey"", ""WorkSectionKey"", ""ClauseKey"", ""Location"" FROM ""ExternalDocument"" WHERE {0}"
            ' Key-only, so the lookup uses the document's own ID. ReferenceID and LinkId come back
            ' as columns but are not matched.
            Dim params As Dictionary(Of String, Object) = GetMappedExternalDocumentParams(externalDoc, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllExternalDocuments_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""ExternalDocumentId"", ""ReferenceID"", ""LinkId"", ""VisibleText"", ""SourceDB"", ""Tpe"", ""Tpe2"", ""GroupKey"", ""SubGroupKey"", ""WorkSectionKey"", ""ClauseKey"", ""Location"" FROM ""ExternalDocument"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateExternalDocument_SqlLite(ByVal externalDoc As ExternalDocument) As QueryObject
            Dim strSql As String = "UPDATE ExternalDocument SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedExternalDocumentParams(externalDoc, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, externalDoc, params)
        End Function

        ''' <summary>
        ''' Removes one ExternalDocument row by its own ID, not by ReferenceID or LinkId.
        ''' </summary>
        Private Function DeleteExternalDocument_SqlLite(ByVal externalDoc As ExternalDocument) As QueryObject
            Dim strSql As String = "DELETE FROM ExternalDocument WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedExternalDocumentParams(externalDoc, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "UserGuidance"
        ''' <summary>
        ''' 18 columns. GetMappedUserGuidanceParams adds 18 keys in this order. EntityID, KeywordID
        ''' and ClassificationItemID are all written on every insert.
        ''' </summary>
        Private Function AddUserGuidance_SqlLite(ByVal userGuidance As UserGuidance) As QueryObject
            ' The text runs "Priority","AddedBy" together after the comma and joins )VALUES with
            ' no space. SQLite tokenises both without trouble.
            Dim query As String = "INSERT INTO UserGuidance(""UserGuidanceID"", ""EntityID"", ""KeywordID"", ""ClassificationItemID"", ""Type"", ""ExternalURL"", ""BodyXml"", ""Priority"",""AddedBy"", ""DateAdded"", ""Title"", ""Private"", ""UpdatedBy"", ""DateUpdated"", ""Important"", ""AddedByDID"", ""UpdatedByDID"", ""Notation"")VALUES ({0})"
            Dim params As Dictionary(Of String, Object) = GetMappedUserGuidanceParams(userGuidance, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(query, params)
        End Function

        ''' <summary>
        ''' Matches on UserGuidanceID only. EntityID, KeywordID and ClassificationItemID come back
        ''' as columns but are not used in the filter.
        ''' </summary>
        Private Function GetUserGuidanceById_SqlLite(ByVal userGuidance As UserGuidance) As QueryObject
            Dim query As String = "SELECT ""UserGuidanceID"", ""EntityID"", ""KeywordID"", ""ClassificationItemID"", ""Type"", ""ExternalURL"", ""BodyXml"", ""Priority"",""AddedBy"", ""DateAdded"", ""Title"", ""Private"", ""UpdatedBy"", ""DateUpdated"", ""Important"", ""AddedByDID"", ""UpdatedByDID"", ""Notation"" FROM ""UserGuidance"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedUserGuidanceParams(userGuidance, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(query, params)
        End Function

        Private Function GetAllUserGuidances_SqlLite() As QueryObject
            Dim query As String = "SELECT ""UserGuidanceID"", ""EntityID"", ""KeywordID"", ""ClassificationItemID"", ""Type"", ""ExternalURL"", ""BodyXml"", ""Priority"",""AddedBy"", ""DateAdded"", ""Title"", ""Private"", ""UpdatedBy"", ""DateUpdated"", ""Important"", ""AddedByDID"", ""UpdatedByDID"", ""Notation"" FROM ""UserGuidance"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(query)
        End Function

        Private Function UpdateUserGuidance_SqlLite(ByVal userGuidance As UserGuidance) As QueryObject
            Dim query As String = "UPDATE UserGuidance SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedUserGuidanceParams(userGuidance, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(query, userGuidance, params)
        End Function

        ''' <summary>
        ''' The parameter has no ByVal keyword. In VB a parameter with neither keyword is passed by
        ''' value, so this builder behaves like its siblings.
        ''' </summary>
        Private Function DeleteUserGuidance_SqlLite(userGuidance As UserGuidance) As QueryObject
            Dim query As String = "DELETE FROM UserGuidance WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedUserGuidanceParams(userGuidance, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(query, params)
        End Function
#End Region

#Region "Keyword"
        ''' <summary>
        ''' 37 columns, matched by 37 keys in the same order. "Constraint" must stay quoted:
        ''' CONSTRAINT is an SQL keyword and does not parse as a bare column name.
        ''' </summary>
        Private Function AddKeyword_SqlLite(ByVal keyword As Keyword) As QueryObject
            Dim strSql As String = "INSERT INTO Keyword(""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"",""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", ""IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"") VALUES ({0})"

            ' False builds all 37 entries, ending with @LastOMValidatedDate to match the last
            ' column of the INSERT.
            Dim params As Dictionary(Of String, Object) = GetMappedKeywordParameters(keyword, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetKeywordById_SqlLite(ByVal keyword As Keyword) As QueryObject
            ' Constraint is quoted here for the same reason as in the insert.
            Dim strSql As String = "SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", ""IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"" WHERE {0}"
            ' True reduces the filter to @KeywordID. ParentKeywordID and ParentEntityID are not
            ' part of it, so this builder cannot list a keyword's children.
            Dim params As Dictionary(Of String, Object) = GetMappedKeywordParameters(keyword, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllKeywords_SqlLite() As QueryObject
            ' Constraint stays quoted in this list as well.
            Dim strSql As String = "SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", ""IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateKeyword_SqlLite(ByVal keyword As Keyword) As QueryObject
            Dim strSql As String = "UPDATE Keyword SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedKeywordParameters(keyword, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, keyword, params)
        End Function

        ''' <summary>
        ''' Removes the Keyword row only. Link, manufacturer and suggested-value rows that hold this
        ''' KeywordID are not in this command.
        ''' </summary>
        Private Function DeleteKeyword_SqlLite(ByVal keyword As Keyword) As QueryObject
            Dim strSql As String = "DELETE FROM Keyword WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedKeywordParameters(keyword, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "KeywordLinkInfo"
        ''' <summary>
        ''' Keyed on ParentKeywordID with ChildEntityID. Excluded, LinkTitle and SortOrder are the
        ''' non-key columns.
        ''' </summary>
        Private Function AddKeywordLinkInfo_SqlLite(ByVal keywordLinkInfo As KeywordLinkInfo) As QueryObject
            Dim strSql As String = "INSERT INTO LinkKeywordToEntity(""ParentKeywordID"", ""ChildEntityID"", ""Excluded"", ""LinkTitle"", ""SortOrder"") VALUES ({0})"
            ' False adds Excluded, LinkTitle and SortOrder after the two IDs: five entries for
            ' five columns.
            Dim params As Dictionary(Of String, Object) = GetMappedKeywordLinkInfoParameters(keywordLinkInfo, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetKeywordLinkInfoById_SqlLite(ByVal keywordLinkInfo As KeywordLinkInfo) As QueryObject
            ' Both IDs are in the WHERE, so one call returns at most the row for that keyword and
            ' entity pair.
            Dim strSql As String = "SELECT ""ParentKeywordID"", ""ChildEntityID"", ""Excluded"", ""LinkTitle"", ""SortOrder"" FROM ""LinkKeywordToEntity"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedKeywordLinkInfoParameters(keywordLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllKeywordLinkInfo_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""ParentKeywordID"", ""ChildEntityID"", ""Excluded"", ""LinkTitle"", ""SortOrder"" FROM ""LinkKeywordToEntity"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateKeywordLinkInfo_SqlLite(ByVal keywordLinkInfo As KeywordLinkInfo) As QueryObject
            Dim strSql As String = "UPDATE LinkKeywordToEntity SET {0} WHERE {1}"
            ' Both IDs come from the object. Editing ParentKeywordID or ChildEntityID before
            ' calling Update changes which row the WHERE matches.
            Dim params As Dictionary(Of String, Object) = GetMappedKeywordLinkInfoParameters(keywordLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, keywordLinkInfo, params)
        End Function

        ''' <summary>
        ''' Deletes a single keyword-to-entity link. The link's SortOrder values on its other rows
        ''' are not renumbered here.
        ''' </summary>
        Private Function DeleteKeywordLinkInfo_SqlLite(ByVal keywordLinkInfo As KeywordLinkInfo) As QueryObject
            Dim strSql As String = "DELETE FROM LinkKeywordToEntity WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedKeywordLinkInfoParameters(keywordLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "Label"
        ''' <summary>
        ''' 11 columns keyed on LabelID. The Label column is filled from the bdy property; the key
        ''' is named after the column.
        ''' </summary>
        Private Function AddLabel_SqlLite(ByVal label As Label) As QueryObject
            ' Eleven columns. The helper adds eleven keys in this order, with the value from bdy
            ' in eighth place, where the Label column sits.
            Dim strSql As String = "INSERT INTO Label(""LabelID"", ""Reason"", ""RIBAPlanOfWorkStage"", ""SnapshotLocation"", ""BodyXML"", ""Prefix"", ""ForDocument"", ""Label"", ""CreatedUserID"", ""DateCreated"", ""Size"") VALUES ({0})"
            Dim params As Dictionary(Of String, Object) = GetMappedLabelParameters(label, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetLabelById_SqlLite(ByVal label As Label) As QueryObject
            ' The SELECT lists CreatedUserID fourth while the INSERT lists it ninth. Anything
            ' reading these rows by position must follow this list, not the insert's.
            Dim strSql As String = "SELECT ""LabelID"", ""Reason"", ""RIBAPlanOfWorkStage"", ""CreatedUserID"", ""SnapshotLocation"", ""BodyXML"", ""Prefix"", ""ForDocument"", ""Label"", ""DateCreated"", ""Size"" FROM ""Label"" WHERE {0}"
            ' Key-only: @LabelID is the sole filter entry, so Prefix and ForDocument are not
            ' searchable through this builder.
            Dim params As Dictionary(Of String, Object) = GetMappedLabelParameters(label, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllLabels_SqlLite() As QueryObject
            ' Same column order as the by-id select, not the insert.
            Dim strSql As String = "SELECT ""LabelID"", ""Reason"", ""RIBAPlanOfWorkStage"", ""CreatedUserID"", ""SnapshotLocation"", ""BodyXML"", ""Prefix"", ""ForDocument"", ""Label"", ""DateCreated"", ""Size"" FROM ""Label"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateLabel_SqlLite(ByVal label As Label) As QueryObject
            Dim strSql As String = "UPDATE Label SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedLabelParameters(label, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, label, params)
        End Function

        Private Function DeleteLabel_SqlLite(ByVal label As Label) As QueryObject
            Dim strSql As String = "DELETE FROM Label WHERE {0}"
            ' Deletes the Label row. LinkLabelToEntity rows that hold this LabelID are not part of
            ' this command.
            Dim params As Dictionary(Of String, Object) = GetMappedLabelParameters(label, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "LabelLinkInfo"
        ''' <summary>
        ''' 13 columns keyed on EntityId with LabelID. The IdentifierTextValue column takes the
        ''' Identifier property.
        ''' </summary>
        Private Function AddLabelLinkInfo_SqlLite(ByVal labelLinkInfo As LabelLinkInfo) As QueryObject
            ' lastModifiedDate starts in lower case here. SQLite matches column names without
            ' regard to ASCII case, so it names the same column as LastModifiedDate would.
            Dim strSql As String = "INSERT INTO LinkLabelToEntity(""EntityId"", ""LabelID"", ""Status"", ""lastModifiedDate"", ""BodyLastModifiedDate"", ""IsDeleted"", ""Number"", ""Suffix"", ""Title"", ""IsNumberVisible"", ""LastModifiedUserID"",""BodyXml"", ""IdentifierTextValue"") VALUES ({0})"
            ' False yields 13 entries: the two IDs, then eleven non-key values ending with
            ' @IdentifierTextValue.
            Dim params As Dictionary(Of String, Object) = GetMappedLabelLinkInfoParameters(labelLinkInfo, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetLabelLinkInfoById_SqlLite(ByVal labelLinkInfo As LabelLinkInfo) As QueryObject
            ' Both IDs are in the WHERE, so one call matches one label-to-entity row.
            Dim strSql As String = "SELECT ""EntityId"", ""LabelID"", ""Status"", ""lastModifiedDate"", ""BodyLastModifiedDate"", ""IsDeleted"", ""Number"", ""Suffix"", ""Title"", ""IsNumberVisible"", ""LastModifiedUserID"",""BodyXml"", ""IdentifierTextValue"" FROM ""LinkLabelToEntity"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedLabelLinkInfoParameters(labelLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllLabelLinkInfos_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""EntityId"", ""LabelID"", ""Status"", ""lastModifiedDate"", ""BodyLastModifiedDate"", ""IsDeleted"", ""Number"", ""Suffix"", ""Title"", ""IsNumberVisible"", ""LastModifiedUserID"",""BodyXml"", ""IdentifierTextValue"" FROM ""LinkLabelToEntity"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateLabelLinkInfo_SqlLite(ByVal labelLinkInfo As LabelLinkInfo) As QueryObject
            Dim strSql As String = "UPDATE LinkLabelToEntity SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedLabelLinkInfoParameters(labelLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, labelLinkInfo, params)
        End Function

        Private Function DeleteLabelLinkInfo_SqlLite(ByVal labelLinkInfo As LabelLinkInfo) As QueryObject
            ' Removes one label-to-entity row. The Label row is not in this command.
            Dim strSql As String = "DELETE FROM LinkLabelToEntity WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedLabelLinkInfoParameters(labelLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "Report"
        ''' <summary>
        ''' LastModifedDate is the spelling shared by the column, the parameter key and the
        ''' property. Changing one of them alone breaks the match between them. The )VALUES join
        ''' needs no space.
        ''' </summary>
        Private Function AddReport_SqlLite(ByVal report As Report) As QueryObject
            Dim strSql As String = "INSERT INTO Report(""ReportID"", ""ReportName"", ""ReportEnum"", ""CreatedUserID"", ""LastModifiedUserID"", ""CreatedDate"", ""LastModifedDate"")VALUES ({0})"
            ' False adds six values after @ReportID, seven in all, matching the column list entry
            ' for entry.
            Dim params As Dictionary(Of String, Object) = GetMappedReportParameters(report, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function
        ''' <summary>
        ''' Matches on ReportID only. ReportEnum and ReportName come back as columns but are not
        ''' part of the filter.
        ''' </summary>
        Private Function GetReportById_SqlLite(ByVal report As Report) As QueryObject
            ' The closing quote of "LastModifedDate" ends the identifier, so FROM needs no leading
            ' space.
            Dim strSql As String = "SELECT ""ReportID"", ""ReportName"", ""ReportEnum"", ""CreatedUserID"", ""LastModifiedUserID"", ""CreatedDate"", ""LastModifedDate""FROM ""Report"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedReportParameters(report, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
        Private Function GetAllReports_SqlLite() As QueryObject
            ' Same join without a space as the by-id select.
            Dim strSql As String = "SELECT ""ReportID"", ""ReportName"", ""ReportEnum"", ""CreatedUserID"", ""LastModifiedUserID"", ""CreatedDate"", ""LastModifedDate""FROM ""Report"""

            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function
        Private Function UpdateReport_SqlLite(ByVal report As Report) As QueryObject
            Dim strSql As String = "UPDATE Report SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedReportParameters(report, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, report, params)
        End Function

        Private Function DeleteReport_SqlLite(ByVal report As Report) As QueryObject
            ' Removes the Report row only. LinkEntityToReport rows with this ReportID are not in
            ' this command.
            Dim strSql As String = "DELETE FROM Report WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedReportParameters(report, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "EntityReportLinkInfo"
        ''' <summary>
        ''' Two-column link keyed on ReportID and EntityID. The mapping helper returns both IDs
        ''' whatever idFieldsOnly says.
        ''' </summary>
        Private Function AddEntityReportLinkInfo_SqlLite(ByVal entityReportLinkInfo As EntityReportLinkInfo) As QueryObject
            ' ReportID is the first column and the helper adds @ReportID first. Reversing either
            ' list on its own would swap the two IDs in the stored row.
            Dim strSql As String = "INSERT INTO LinkEntityToReport(""ReportID"", ""EntityID"")VALUES ({0})"
            ' False is passed, but the helper ignores its flag and returns the two IDs either way.
            Dim params As Dictionary(Of String, Object) = GetMappedEntityReportLinkInfoParameters(entityReportLinkInfo, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetEntityReportLinkInfoById_SqlLite(ByVal entityReportLinkInfo As EntityReportLinkInfo) As QueryObject
            ' The closing quote before FROM ends the identifier, so the missing space is accepted.
            Dim strSql As String = "SELECT ""ReportID"", ""EntityID""FROM ""LinkEntityToReport"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedEntityReportLinkInfoParameters(entityReportLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllEntityReportLinkInfos_SqlLite() As QueryObject
            ' Same join without a space as the by-id select.
            Dim strSql As String = "SELECT ""ReportID"", ""EntityID""FROM ""LinkEntityToReport"""

            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateEntityReportLinkInfo_SqlLite(ByVal entityReportLinkInfo As EntityReportLinkInfo) As QueryObject
            Dim strSql As String = "UPDATE LinkEntityToReport SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedEntityReportLinkInfoParameters(entityReportLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, entityReportLinkInfo, params)
        End Function

        Private Function DeleteEntityReportLinkInfo_SqlLite(ByVal entityReportLinkInfo As EntityReportLinkInfo) As QueryObject
            Dim strSql As String = "DELETE FROM LinkEntityToReport WHERE {0}"
            ' Removes one report-to-entity link. Neither the Report row nor the Entity row is part
            ' of this command.
            Dim params As Dictionary(Of String, Object) = GetMappedEntityReportLinkInfoParameters(entityReportLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

#End Region

#Region "ObjectStore"
        ''' <summary>
        ''' Five columns keyed on ObjectID. Content is passed as whatever object the Content
        ''' property holds.
        ''' </summary>
        Private Function AddObjectStore_SqlLite(ByVal objectStore As ObjectStore) As QueryObject
            Dim strSql As String = "INSERT INTO ObjectStore(""ObjectID"", ""Reference"", ""Title"", ""OriginalFilename"", ""Content"") VALUES ({0})"
            ' False adds Reference, Title, OriginalFilename and Content, five entries in all. The
            ' @OriginalFilename key reads the property spelled OriginalFileName.
            Dim params As Dictionary(Of String, Object) = GetMappedObjectStoreParameters(objectStore, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetObjectStoreByID_SqlLite(ByVal objectStore As ObjectStore) As QueryObject
            Dim strSql As String = "SELECT ""ObjectID"", ""Reference"", ""Title"", ""OriginalFilename"", ""Content"" FROM ObjectStore WHERE {0}"
            ' Key-only: only @ObjectID filters, so Reference and Title are not searchable through
            ' this builder.
            Dim params As Dictionary(Of String, Object) = GetMappedObjectStoreParameters(objectStore, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllObjectStores_SqlLite() As QueryObject
            ' Returns Content for every row, so the result carries every stored object at once.
            Dim strSql As String = "SELECT ""ObjectID"", ""Reference"", ""Title"", ""OriginalFilename"", ""Content"" FROM ObjectStore"
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateObjectStore_SqlLite(ByVal objectStore As ObjectStore) As QueryObject
            Dim strSql As String = "UPDATE ObjectStore SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedObjectStoreParameters(objectStore, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, objectStore, params)
        End Function

        Private Function DeleteObjectStore_SqlLite(ByVal objectStore As ObjectStore) As QueryObject
            Dim strSql As String = "DELETE FROM ObjectStore WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedObjectStoreParameters(objectStore, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "Options"
        ''' <summary>
        ''' Key-value table keyed on OptionKey. OptionValue is the only other column.
        ''' </summary>
        Private Function AddOptions_SqlLite(ByVal options As Options) As QueryObject
            Dim strSql As String = "INSERT INTO Options(""OptionKey"", ""OptionValue"") VALUES ({0})"
            Dim params As Dictionary(Of String, Object) = GetMappedOptionsParameters(options, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetOptionsByID_SqlLite(ByVal options As Options) As QueryObject
            Dim strSql As String = "SELECT ""OptionKey"", ""OptionValue"" FROM Options WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedOptionsParameters(options, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllOptions_SqlLite() As QueryObject
            ' The table name is quoted here and unquoted in the other Options texts. Both forms
            ' name the same table in SQLite.
            Dim strSql As String = "SELECT ""OptionKey"", ""OptionValue"" FROM ""Options"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateOptions_SqlLite(ByVal options As Options) As QueryObject
            Dim strSql As String = "UPDATE Options SET {0} WHERE {1}"
            ' An UPDATE whose WHERE matches no OptionKey changes no rows. This class does not fall
            ' back to an insert when that happens.
            Dim params As Dictionary(Of String, Object) = GetMappedOptionsParameters(options, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, options, params)
        End Function

        Private Function DeleteOptions_SqlLite(ByVal options As Options) As QueryObject
            Dim strSql As String = "DELETE FROM Options WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedOptionsParameters(options, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "Print Report"
        ''' <summary>
        ''' Seven columns. The LastModifiedDate column is filled from the property spelled
        ''' LastModifedDate.
        ''' </summary>
        Private Function AddPrintReport_SqlLite(ByVal printReport As PrintReport) As QueryObject

            Dim strSql As String = "INSERT INTO PrintReport(""ReportID"", ""Title"", ""XML"", ""CreatedUserID"", ""CreatedDate"", ""LastModifiedUserID"", ""LastModifiedDate"") VALUES ({0})"
            ' False yields seven entries: @ReportID, then six values, the last read from the
            ' property spelled LastModifedDate.
            Dim params As Dictionary(Of String, Object) = GetMappedPrintReportParameters(printReport, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetPrintReportByID_SqlLite(ByVal printReport As PrintReport) As QueryObject

            Dim strSql As String = "SELECT ""ReportID"", ""Title"", ""XML"", ""CreatedUserID"", ""CreatedDate"", ""LastModifiedUserID"", ""LastModifiedDate"" FROM PrintReport WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedPrintReportParameters(printReport, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllPrintReport_SqlLite() As QueryObject
            ' The select-all uses the full spelling LastModifiedDate, the PrintReport column name,
            ' unlike the LastModifedDate column in Report.
            Dim strSql As String = "SELECT ""ReportID"", ""Title"", ""XML"", ""CreatedUserID"", ""CreatedDate"", ""LastModifiedUserID"", ""LastModifiedDate"" FROM ""PrintReport"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdatePrintReport_SqlLite(ByVal printReport As PrintReport) As QueryObject
            Dim strSql As String = "UPDATE PrintReport SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedPrintReportParameters(printReport, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, printReport, params)
        End Function

        Private Function DeletePrintReport_SqlLite(ByVal printReport As PrintReport) As QueryObject
            Dim strSql As String = "DELETE FROM PrintReport WHERE {0}"
            ' Deletes by @ReportID in the PrintReport table. A Report row with the same ReportID
            ' is not touched.
            Dim params As Dictionary(Of String, Object) = GetMappedPrintReportParameters(printReport, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "Schedule"
        Private Function AddSchedule_SqlLite(ByVal schedule As Schedule) As QueryObject
            Dim strSql As String = "INSERT INTO Schedule(""ScheduleID"", ""Title"", ""IsVertical"", ""ScheduleType"", ""ReferenceID"", ""CreatedUserID"", ""CreatedDate"", ""ModifiedByUserID"", ""ModifiedByDate"", ""Excluded"", ""CAWSNoation"") VALUES ({0})"
            ' GetMappedSchedule has no Params suffix, unlike most helpers. With False it builds
            ' eleven entries, the key followed by ten values.
            Dim params As Dictionary(Of String, Object) = GetMappedSchedule(schedule, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetScheduleByID_SqlLite(ByVal schedule As Schedule) As QueryObject
            Dim strSql As String = "SELECT ""ScheduleID"", ""Title"", ""IsVertical"", ""ScheduleType"", ""ReferenceID"", ""CreatedUserID"", ""CreatedDate"", ""ModifiedByUserID"", ""ModifiedByDate"", ""Excluded"", ""CAWSNoation"" FROM ""Schedule"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSchedule(schedule, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllSchedules_SqlLite() As QueryObject
            ' The trailing space after the quoted table name is harmless. SQLite ignores
            ' whitespace at the end of a statement.
            Dim strSql As String = "SELECT ""ScheduleID"", ""Title"", ""IsVertical"", ""ScheduleType"", ""ReferenceID"", ""CreatedUserID"", ""CreatedDate"", ""ModifiedByUserID"", ""ModifiedByDate"", ""Excluded"", ""CAWSNoation"" FROM ""Schedule"" "

            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateSchedule_SqlLite(ByVal schedule As Schedule) As QueryObject
            Dim strSql As String = "UPDATE Schedule SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedSchedule(schedule, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, schedule, params)
        End Function

        ''' <summary>
        ''' Removes the Schedule row only. LinkEntityToSchedule rows with this ScheduleID are not in
        ''' this command.
        ''' </summary>
        Private Function DeleteSchedule_SqlLite(ByVal schedule As Schedule) As QueryObject
            Dim strSql As String = "DELETE FROM Schedule WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSchedule(schedule, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "ScheduleLinkInfo"
        ''' <summary>
        ''' Keyed on EntityID with ScheduleID. Excluded is the only non-key column.
        ''' </summary>
        Private Function AddScheduleLinkInfo_SqlLite(ByVal scheduleLinkInfo As ScheduleLinkInfo) As QueryObject
            Dim strSql As String = "INSERT INTO LinkEntityToSchedule(""EntityID"", ""ScheduleID"", ""Excluded"") VALUES ({0})"
            ' Three entries with False: EntityID, then ScheduleID, then the Excluded value.
            Dim params As Dictionary(Of String, Object) = GetMappedScheduleLinkInfo(scheduleLinkInfo, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetScheduleLinkInfoByID_SqlLite(ByVal scheduleLinkInfo As ScheduleLinkInfo) As QueryObject
            ' Both IDs are in the WHERE, so one call matches one entity-to-schedule link.
            Dim strSql As String = "SELECT ""EntityID"", ""ScheduleID"", ""Excluded"" FROM ""LinkEntityToSchedule"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedScheduleLinkInfo(scheduleLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllScheduleLinkInfo_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""EntityID"", ""ScheduleID"", ""Excluded"" FROM ""LinkEntityToSchedule"""

            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateScheduleLinkInfo_SqlLite(ByVal scheduleLinkInfo As ScheduleLinkInfo) As QueryObject
            Dim strSql As String = "UPDATE LinkEntityToSchedule SET {0} WHERE {1}"
            ' Declared without As, so params takes the Object that GetMappedScheduleLinkInfo
            ' returns. Its conversion to the dictionary type happens at run time.
            Dim params = GetMappedScheduleLinkInfo(scheduleLinkInfo, True)

            ' params is an Object variable here, so this call is resolved at run time rather than
            ' at compile time. It holds the same two-key dictionary the other link updates send.
            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, scheduleLinkInfo, params)
        End Function

        Private Function DeleteScheduleLinkInfo_SqlLite(ByVal scheduleLinkInfo As ScheduleLinkInfo) As QueryObject
            Dim strSql As String = "DELETE FROM LinkEntityToSchedule WHERE {0}"
            ' Declared As Dictionary, so the Object returned by GetMappedScheduleLinkInfo is
            ' converted on assignment, a narrowing that compiles only with Option Strict Off.
            Dim params As Dictionary(Of String, Object) = GetMappedScheduleLinkInfo(scheduleLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "SourceDocumentCILinkInfo"
        Private Function AddSourceDocumentCILinkInfo_SqlLite(ByVal sourceDocCILinkInfo As SourceDocumentCILinkInfo) As QueryObject
            Dim strSql As String = "INSERT INTO LinkClassificationItemToSourceDocument(""SourceID"", ""ClassificationItemID"", ""DateModified"") VALUES ({0})"
            ' No flag is given, so the helper's default False adds @DateModified: three entries
            ' for the three columns.
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentCILinkInfoParameters(sourceDocCILinkInfo)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetSourceDocumentCILinkInfoById_SqlLite(ByVal sourceDocCILinkInfo As SourceDocumentCILinkInfo) As QueryObject
            ' Both IDs filter the row. DateModified is only read back, never matched.
            Dim strSql As String = "SELECT ""SourceID"", ""ClassificationItemID"", ""DateModified"" FROM ""LinkClassificationItemToSourceDocument"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentCILinkInfoParameters(sourceDocCILinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllSourceDocumentCILinkInfo_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""SourceID"", ""ClassificationItemID"", ""DateModified"" FROM ""LinkClassificationItemToSourceDocument"""

            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateSourceDocumentCILinkInfo_SqlLite(ByVal sourceDocCILinkInfo As SourceDocumentCILinkInfo) As QueryObject
            Dim strSql As String = "UPDATE LinkClassificationItemToSourceDocument SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentCILinkInfoParameters(sourceDocCILinkInfo, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, sourceDocCILinkInfo, params)
        End Function

        Private Function DeleteSourceDocumentCILinkInfo_SqlLite(ByVal sourceDocCILinkInfo As SourceDocumentCILinkInfo) As QueryObject
            ' Removes one source-document-to-classification-item link.
            Dim strSql As String = "DELETE FROM LinkClassificationItemToSourceDocument WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentCILinkInfoParameters(sourceDocCILinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "SourceDocumentEntityLinkInfo"
        ''' <summary>
        ''' The helper is called without the flag, so the default False supplies ParentEntityID and
        ''' Level. Passing True here would leave two of the four columns without values.
        ''' </summary>
        Private Function AddSourceDocumentEntityLinkInfo_SqlLite(ByVal sourceDocEntityLinkInfo As SourceDocumentEntityLinkInfo) As QueryObject
            Dim strSql As String = "INSERT INTO LinkEntityToSourceDocument(""EntityID"", ""SourceID"", ""ParentEntityID"", ""Level"") VALUES ({0})"
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentEntityLinkInfoParameters(sourceDocEntityLinkInfo)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetSourceDocumentEntityLinkInfoById_SqlLite(ByVal sourceDocEntityLinkInfo As SourceDocumentEntityLinkInfo) As QueryObject
            ' Matches on EntityID with SourceID. ParentEntityID and Level are returned but not
            ' used in the filter.
            Dim strSql As String = "SELECT ""EntityID"", ""SourceID"", ""ParentEntityID"", ""Level"" FROM ""LinkEntityToSourceDocument"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentEntityLinkInfoParameters(sourceDocEntityLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllSourceDocumentEntityInfoLink_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""EntityID"", ""SourceID"", ""ParentEntityID"", ""Level"" FROM ""LinkEntityToSourceDocument"""

            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateSourceDocumentEntityLinkInfo_SqlLite(ByVal sourceDocEntityLinkInfo As SourceDocumentEntityLinkInfo) As QueryObject
            Dim strSql As String = "UPDATE LinkEntityToSourceDocument SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentEntityLinkInfoParameters(sourceDocEntityLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, sourceDocEntityLinkInfo, params)
        End Function

        Private Function DeleteSourceDocumentEntityLinkinfo_SqlLite(ByVal sourceDocEntityLinkInfo As SourceDocumentEntityLinkInfo) As QueryObject
            ' Removes one entity-to-source-document link. Neither the entity nor the source
            ' document is in this command.
            Dim strSql As String = "DELETE FROM LinkEntityToSourceDocument WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentEntityLinkInfoParameters(sourceDocEntityLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

#End Region

#Region "SourceDocument"
        ''' <summary>
        ''' Six columns keyed on SourceID. The same SourceID column name links source documents to
        ''' entities and classification items in the two Link tables.
        ''' </summary>
        Private Function AddSourceDocument_SqlLite(ByVal sourceDocument As SourceDocument) As QueryObject
            Dim strSql As String = "INSERT INTO SourceDocument(""SourceID"", ""ProjectNumber"", ""Title"", ""Path"", ""LastModifiedDate"", ""ServiceLevel"") VALUES ({0})"
            ' False builds six entries in column order, SourceID first and ServiceLevel last.
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentParameters(sourceDocument, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetSourceDocumentById_SqlLite(ByVal sourceDocument As SourceDocument) As QueryObject
            Dim strSql As String = "SELECT ""SourceID"", ""ProjectNumber"", ""Title"", ""Path"", ""LastModifiedDate"", ""ServiceLevel"" FROM ""SourceDocument"" WHERE {0}"
            ' Key-only, so the lookup uses @SourceID. Path and ProjectNumber come back as columns
            ' but are not matched.
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentParameters(sourceDocument, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllSourceDocument_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""SourceID"", ""ProjectNumber"", ""Title"", ""Path"", ""LastModifiedDate"", ""ServiceLevel"" FROM ""SourceDocument"""

            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateSourceDocument_SqlLite(ByVal sourceDocument As SourceDocument) As QueryObject
            Dim strSql As String = "UPDATE SourceDocument SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentParameters(sourceDocument, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, sourceDocument, params)
        End Function

        Private Function DeleteSourceDocument_SqlLite(ByVal sourceDocument As SourceDocument) As QueryObject
            ' Removes the SourceDocument row only. Neither Link table is named in this command.
            Dim strSql As String = "DELETE FROM SourceDocument WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSourceDocumentParameters(sourceDocument, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "Space"
        ''' <summary>
        ''' Five columns keyed on SpaceID.
        ''' </summary>
        Private Function AddSpace_SqlLite(ByVal space As Space) As QueryObject
            Dim strSql As String = "INSERT INTO Space(""SpaceID"", ""SortOrder"", ""Title"", ""IfcGUID"", ""BodyXML"") VALUES ({0})"
            ' Five entries with False. SortOrder is sent as the property value, and no other space
            ' is renumbered by this command.
            Dim params As Dictionary(Of String, Object) = GetMappedSpaceParameters(space, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetSpaceById_SqlLite(ByVal space As Space) As QueryObject
            Dim strSql As String = "SELECT ""SpaceID"", ""SortOrder"", ""Title"", ""IfcGUID"", ""BodyXML"" FROM ""Space"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSpaceParameters(space, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllSpace_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""SpaceID"", ""SortOrder"", ""Title"", ""IfcGUID"", ""BodyXML"" FROM ""Space"""

            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateSpace_SqlLite(ByVal space As Space) As QueryObject
            Dim strSql As String = "UPDATE Space SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedSpaceParameters(space, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, space, params)
        End Function

        ''' <summary>
        ''' Removes the Space row only. LinkSpaceToEntity rows with this SpaceID are not in this
        ''' command.
        ''' </summary>
        Private Function DeleteSpace_SqlLite(ByVal space As Space) As QueryObject
            Dim strSql As String = "DELETE FROM Space WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSpaceParameters(space, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "SpaceEntityLinkInfo"
        ''' <summary>
        ''' Two-column link keyed on SpaceID and EntityID. The )VALUES join needs no space.
        ''' </summary>
        Private Function AddSpaceEntityLinkInfo_SqlLite(ByVal spaceEntityLinkInfo As SpaceEntityLinkInfo) As QueryObject
            Dim strSql As String = "INSERT INTO LinkSpaceToEntity(""SpaceID"", ""EntityID"")VALUES ({0})"
            ' SpaceID comes first in both the column list and the helper, then EntityID. The flag
            ' passed here is ignored by the helper.
            Dim params As Dictionary(Of String, Object) = GetMappedSpaceEntityLinkInfoParameters(spaceEntityLinkInfo, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function
        Private Function GetSpaceEntityLinkInfoById_SqlLite(ByVal spaceEntityLinkInfo As SpaceEntityLinkInfo) As QueryObject
            ' The closing quote before FROM ends the identifier, so the missing space is accepted.
            Dim strSql As String = "SELECT ""SpaceID"", ""EntityID""FROM ""LinkSpaceToEntity"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSpaceEntityLinkInfoParameters(spaceEntityLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
        Private Function GetAllSpaceEntityLinkInfos_SqlLite() As QueryObject
            ' Same join without a space as the by-id select.
            Dim strSql As String = "SELECT ""SpaceID"", ""EntityID""FROM ""LinkSpaceToEntity"""

            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function
        Private Function UpdateSpaceEntityLinkInfo_SqlLite(ByVal spaceEntityLinkInfo As SpaceEntityLinkInfo) As QueryObject
            Dim strSql As String = "UPDATE LinkSpaceToEntity SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedSpaceEntityLinkInfoParameters(spaceEntityLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, spaceEntityLinkInfo, params)
        End Function
        Private Function DeleteSpaceEntityLinkInfo_SqlLite(ByVal spaceEntityLinkInfo As SpaceEntityLinkInfo) As QueryObject
            Dim strSql As String = "DELETE FROM LinkSpaceToEntity WHERE {0}"
            ' Removes one space-to-entity link. The Space and Entity rows stay in place.
            Dim params As Dictionary(Of String, Object) = GetMappedSpaceEntityLinkInfoParameters(spaceEntityLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "Specification"
        ''' <summary>
        ''' Writes to the Document table, which JobDetails also reads and updates through a
        ''' different set of columns. Both key on ID. This list holds 24 columns.
        ''' </summary>
        Private Function AddSpecification_SqlLite(ByVal objSpecification As Specification) As QueryObject

            Dim strSql As String = "INSERT INTO Document(""ID"", ""Suffix"", ""DatabaseVersion"", ""SoftwareVersionCreated"", ""SoftwareVersionLastModified"", ""HeaderLeft"", ""HeaderMiddle"", ""HeaderRight"", ""FooterLeft"", ""FooterMiddle"", ""FooterRight"", ""PrintSettings"", ""BuildingFunction"", ""RIBAPlanOfWorkStage"", ""IsDocumentProtected"", ""Currency"", ""ProjectStartDate"", ""ProjectCompletionDate"", ""Stage"", ""ContractNumber"", ""ContractInfo"", ""DateCreated"", ""CreatedUserID"", ""IsNewBuild"") VALUES ({0})"
            ' False builds 24 entries for the 24 columns, @ID first and @IsNewBuild last.
            Dim params As Dictionary(Of String, Object) = GetMappedSpecificationParams(objSpecification, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetSpecificationByID_SqlLite(ByVal objSpecification As Specification) As QueryObject

            Dim strSql As String = "SELECT ""ID"", ""Suffix"", ""DatabaseVersion"", ""SoftwareVersionCreated"", ""SoftwareVersionLastModified"", ""HeaderLeft"", ""HeaderMiddle"", ""HeaderRight"", ""FooterLeft"", ""FooterMiddle"", ""FooterRight"", ""PrintSettings"", ""BuildingFunction"", ""RIBAPlanOfWorkStage"", ""IsDocumentProtected"", ""Currency"", ""ProjectStartDate"", ""ProjectCompletionDate"", ""Stage"", ""ContractNumber"", ""ContractInfo"", ""DateCreated"", ""CreatedUserID"", ""IsNewBuild"" FROM ""Document"" WHERE {0}"
            ' True keeps only @ID, the same key name GetMappedJobDetailsParameters uses for the
            ' Document table.
            Dim params As Dictionary(Of String, Object) = GetMappedSpecificationParams(objSpecification, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllSpecifications_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""ID"", ""Suffix"", ""DatabaseVersion"", ""SoftwareVersionCreated"", ""SoftwareVersionLastModified"", ""HeaderLeft"", ""HeaderMiddle"", ""HeaderRight"", ""FooterLeft"", ""FooterMiddle"", ""FooterRight"", ""PrintSettings"", ""BuildingFunction"", ""RIBAPlanOfWorkStage"", ""IsDocumentProtected"", ""Currency"", ""ProjectStartDate"", ""ProjectCompletionDate"", ""Stage"", ""ContractNumber"", ""ContractInfo"", ""DateCreated"", ""CreatedUserID"", ""IsNewBuild"" FROM ""Document"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateSpecification_SqlLite(ByVal objSpecification As Specification) As QueryObject

            ' Shares the Document row with UpdateJobDetails_SqlLite. Both match on ID, so each
            ' update reaches the same row.
            Dim strSql As String = "UPDATE Document SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedSpecificationParams(objSpecification, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, objSpecification, params)
        End Function

        Private Function DeleteSpecification_SqlLite(ByVal objSpecification As Specification) As QueryObject

            ' Deleting the Document row also removes what the JobDetails commands read, since they
            ' use the same table.
            Dim strSql As String = "DELETE FROM Document WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedSpecificationParams(objSpecification, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function
#End Region

#Region "ValidatePolling"

        ''' <summary>
        ''' Five columns keyed on ValidatePollingID. Entity and Keyword rows hold the same ID in
        ''' their ValidatePollingID column, and so do ValidateGuidance rows.
        ''' </summary>
        Private Function AddValidatePolling_SqlLite(ByVal validatePolling As ValidatePolling) As QueryObject
            Dim strSql As String = "INSERT INTO ValidatePolling(""ValidatePollingID"", ""StartDate"", ""StartedByUserID"", ""Complete"", ""ServerID"") VALUES ({0})"
            ' False gives five entries: the ID, StartDate, StartedByUserID, Complete and ServerID,
            ' in column order.
            Dim params As Dictionary(Of String, Object) = GetMappedValidatePollingParamaters(validatePolling, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetValidatePollingById_SqlLite(ByVal validatePolling As ValidatePolling) As QueryObject
            Dim strSql As String = "SELECT ""ValidatePollingID"", ""StartDate"", ""StartedByUserID"", ""Complete"", ""ServerID"" FROM ""ValidatePolling"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedValidatePollingParamaters(validatePolling, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllValidatePollings_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""ValidatePollingID"", ""StartDate"", ""StartedByUserID"", ""Complete"", ""ServerID"" FROM ""ValidatePolling"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateValidatePolling_SqlLite(ByVal validatePolling As ValidatePolling) As QueryObject
            Dim strSql As String = "UPDATE ValidatePolling SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedValidatePollingParamaters(validatePolling, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, validatePolling, params)
        End Function

        Private Function DeleteValidatePolling_SqlLite(ByVal validatePolling As ValidatePolling) As QueryObject
            ' Removes the polling row only. Rows elsewhere that hold this ValidatePollingID are
            ' not in this command.
            Dim strSql As String = "DELETE FROM ValidatePolling WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedValidatePollingParamaters(validatePolling, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

#End Region

#Region "ValidateGuidance"

        ''' <summary>
        ''' 13 columns keyed on ValidateGuidanceID. ValidateAction rows refer to it through their
        ''' own ValidateGuidanceID column.
        ''' </summary>
        Private Function AddValidateGuidance_SqlLite(ByVal ValidateGuidance As ValidateGuidance) As QueryObject
            ' The column list puts a space before each comma. SQLite ignores whitespace between
            ' tokens, so this parses like the other lists.
            Dim strSql As String = "INSERT INTO ValidateGuidance(""ValidateGuidanceID"" , ""SourceItemID"" , ""DocumentItemID"" , ""ValidateFlagType"" , ""TechnicalChangeType"" , ""Title"" , ""GuidanceXML"" , ""AuthorID"" , ""EditorID"" , ""LastModifiedDate"" , ""ValidatePollingID"" , ""UpdateID"" , ""SourceType"") VALUES ({0})"
            ' Thirteen entries with False, in the order of the column list above.
            Dim params As Dictionary(Of String, Object) = GetMappedValidateGuidanceParamaters(ValidateGuidance, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetValidateGuidanceById_SqlLite(ByVal ValidateGuidance As ValidateGuidance) As QueryObject
            Dim strSql As String = "SELECT ""ValidateGuidanceID"" , ""SourceItemID"" , ""DocumentItemID"" , ""ValidateFlagType"" , ""TechnicalChangeType"" , ""Title"" , ""GuidanceXML"" , ""AuthorID"" , ""EditorID"" , ""LastModifiedDate"" , ""ValidatePollingID"" , ""UpdateID"" , ""SourceType"" FROM ""ValidateGuidance"" WHERE {0}"
            ' The filter is @ValidateGuidanceID alone. ValidatePollingID comes back as a column
            ' but is not matched.
            Dim params As Dictionary(Of String, Object) = GetMappedValidateGuidanceParamaters(ValidateGuidance, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllValidateGuidances_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""ValidateGuidanceID"" , ""SourceItemID"" , ""DocumentItemID"" , ""ValidateFlagType"" , ""TechnicalChangeType"" , ""Title"" , ""GuidanceXML"" , ""AuthorID"" , ""EditorID"" , ""LastModifiedDate"" , ""ValidatePollingID"" , ""UpdateID"" , ""SourceType"" FROM ""ValidateGuidance"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateValidateGuidance_SqlLite(ByVal ValidateGuidance As ValidateGuidance) As QueryObject
            Dim strSql As String = "UPDATE ValidateGuidance SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedValidateGuidanceParamaters(ValidateGuidance, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, ValidateGuidance, params)
        End Function

        Private Function DeleteValidateGuidance_SqlLite(ByVal ValidateGuidance As ValidateGuidance) As QueryObject
            ' Removes the guidance row only. ValidateAction rows with this ValidateGuidanceID are
            ' not in this command.
            Dim strSql As String = "DELETE FROM ValidateGuidance WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedValidateGuidanceParamaters(ValidateGuidance, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

#End Region

#Region "Manufacturer Link Info"

        ''' <summary>
        ''' The table LinkKeywordToManufacturer is keyed on KeywordID with ManufacturerID.
        ''' ProductReference, Registration and QUAVOVEXPlusProductXml are non-key.
        ''' </summary>
        Private Function AddManufacturerLinkInfo_SqlLite(ByVal manufacturerLinkInfo As ManufacturerLinkInfo) As QueryObject
            Dim strSql As String = "INSERT INTO LinkKeywordToManufacturer(""KeywordID"" , ""ManufacturerID"" , ""ProductReference"" , ""Registration"" , ""QUAVOVEXPlusProductXml"") VALUES ({0})"
            ' Five entries with False: the two IDs, then ProductReference, Registration and
            ' QUAVOVEXPlusProductXml.
            Dim params As Dictionary(Of String, Object) = GetMappedManufacturerLinkInfoParamaters(manufacturerLinkInfo, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetManufacturerLinkInfoById_SqlLite(ByVal manufacturerLinkInfo As ManufacturerLinkInfo) As QueryObject
            ' Both IDs are in the WHERE, so one call matches one keyword-to-manufacturer link.
            Dim strSql As String = "SELECT ""KeywordID"" , ""ManufacturerID"" , ""ProductReference"" , ""Registration"" , ""QUAVOVEXPlusProductXml"" FROM ""LinkKeywordToManufacturer"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedManufacturerLinkInfoParamaters(manufacturerLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllManufacturerLinkInfo_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""KeywordID"" , ""ManufacturerID"" , ""ProductReference"" , ""Registration"" , ""QUAVOVEXPlusProductXml"" FROM ""LinkKeywordToManufacturer"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateManufacturerLinkInfo_SqlLite(ByVal manufacturerLinkInfo As ManufacturerLinkInfo) As QueryObject
            Dim strSql As String = "UPDATE LinkKeywordToManufacturer SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedManufacturerLinkInfoParamaters(manufacturerLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, manufacturerLinkInfo, params)
        End Function

        Private Function DeleteManufacturerLinkInfo_SqlLite(ByVal manufacturerLinkInfo As ManufacturerLinkInfo) As QueryObject
            ' Removes one keyword-to-manufacturer link. The Manufacturer row is not in this
            ' command.
            Dim strSql As String = "DELETE FROM LinkKeywordToManufacturer WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedManufacturerLinkInfoParamaters(manufacturerLinkInfo, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

#End Region

#Region "LocalSuggestedValue"
        ''' <summary>
        ''' This type has insert and select builders only. Update and delete for it reach Case Else
        ''' in the dispatchers.
        ''' </summary>
        Private Function AddLocalSuggestedValue_SqlLite(ByVal localSuggestedValue As LocalSuggestedValue) As QueryObject
            ' A space separates the table name from the column list here, unlike most inserts in
            ' this class. SQLite accepts either form.
            Dim strSql As String = "INSERT INTO LocalSuggestedValue (""KeywordID"" , ""Type"" , ""SuggestedValue"") VALUES ({0})"
            ' False adds @SuggestedValue after the two match fields: three entries for three
            ' columns.
            Dim params As Dictionary(Of String, Object) = GetMappedLocalSuggestedValueParameters(localSuggestedValue, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetLocalSuggestedValueById_SqlLite(ByVal localSuggestedValue As LocalSuggestedValue) As QueryObject
            ' Matches on KeywordID and Type together, so the filter picks the suggested values of
            ' one type for one keyword.
            Dim strSql As String = "SELECT ""KeywordID"" , ""Type"" , ""SuggestedValue"" FROM ""LocalSuggestedValue"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedLocalSuggestedValueParameters(localSuggestedValue, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllLocalSuggestedValue_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""KeywordID"" , ""Type"" , ""SuggestedValue"" FROM ""LocalSuggestedValue"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

#End Region

#Region "ValidateAction"

        ''' <summary>
        ''' 12 columns keyed on ValidateActionID.
        ''' </summary>
        Private Function AddValidateAction_SqlLite(ByVal ValidateAction As ValidateAction) As QueryObject
            Dim strSql As String = "INSERT INTO ValidateAction(""ValidateActionID"" , ""ItemID"" , ""ParentEntityID"" , ""ParentSystemOrPrelimID"" , ""ParentSystemOrPrelimNotation"" , ""ParentKeywordID"" , ""ValidateGuidanceID"" , ""DateCreated"" , ""DateLastModified"" , ""ActionStatus"" , ""AdditionalInfo"" , ""IsParked"") VALUES ({0})"
            ' False builds 12 entries, from @ValidateActionID to @IsParked, in column order.
            Dim params As Dictionary(Of String, Object) = GetMappedValidateActionParamaters(ValidateAction, False)

            Return QueryObject.CreateQueryObject_WithInsertClause(strSql, params)
        End Function

        Private Function GetValidateActionById_SqlLite(ByVal ValidateAction As ValidateAction) As QueryObject
            ' Matches on @ValidateActionID alone.
            Dim strSql As String = "SELECT ""ValidateActionID"" , ""ItemID"" , ""ParentEntityID"" , ""ParentSystemOrPrelimID"" , ""ParentSystemOrPrelimNotation"" , ""ParentKeywordID"" , ""ValidateGuidanceID"" , ""DateCreated"" , ""DateLastModified"" , ""ActionStatus"" , ""AdditionalInfo"" , ""IsParked"" FROM ""ValidateAction"" WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedValidateActionParamaters(ValidateAction, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function GetAllValidateActions_SqlLite() As QueryObject
            Dim strSql As String = "SELECT ""ValidateActionID"" , ""ItemID"" , ""ParentEntityID"" , ""ParentSystemOrPrelimID"" , ""ParentSystemOrPrelimNotation"" , ""ParentKeywordID"" , ""ValidateGuidanceID"" , ""DateCreated"" , ""DateLastModified"" , ""ActionStatus"" , ""AdditionalInfo"" , ""IsParked"" FROM ""ValidateAction"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function

        Private Function UpdateValidateAction_SqlLite(ByVal ValidateAction As ValidateAction) As QueryObject
            Dim strSql As String = "UPDATE ValidateAction SET {0} WHERE {1}"
            Dim params As Dictionary(Of String, Object) = GetMappedValidateActionParamaters(ValidateAction, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, ValidateAction, params)
        End Function

        Private Function DeleteValidateAction_SqlLite(ByVal ValidateAction As ValidateAction) As QueryObject
            Dim strSql As String = "DELETE FROM ValidateAction WHERE {0}"
            Dim params As Dictionary(Of String, Object) = GetMappedValidateActionParamaters(ValidateAction, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

#End Region

#Region "JobDetails"
        ''' <summary>
        ''' Reads the Document table, the same table the Specification commands use, but only its
        ''' eight job columns.
        ''' </summary>
        Private Function GetJobDetailsByID_SqlLite(ByVal jobDetails As JobDetails) As QueryObject

            ' There are two spaces after the Description comma and none before FROM. SQLite
            ' tokenises both forms in the same way.
            Dim strSql As String = "SELECT ""ID"", ""ProjectNumber"", ""Title"", ""SubTitle"", ""BuildingLocation"", ""Description"",  ""BuildingTypeString"", ""ProjectTypeString""FROM ""Document"" WHERE {0}"
            ' Only @ID is used. The project number and titles come back as columns but do not take
            ' part in finding the row.
            Dim params As Dictionary(Of String, Object) = GetMappedJobDetailsParameters(jobDetails, True)

            Return QueryObject.CreateQueryObject_WithWhereClause(strSql, params)
        End Function

        Private Function UpdateJobDetails_SqlLite(ByVal jobDetails As JobDetails) As QueryObject
            Dim strSql As String = "UPDATE Document SET {0} WHERE {1}"
            ' Key-only @ID, the same key the Specification update uses against this table.
            Dim params As Dictionary(Of String, Object) = GetMappedJobDetailsParameters(jobDetails, True)

            Return QueryObject.CreateQueryObject_WithUpdateClause(strSql, jobDetails, params)
        End Function

        Private Function GetAllJobDetails_SqlLite() As QueryObject
            ' Returns one JobDetails per Document row.
            Dim strSql As String = "SELECT ""ID"", ""ProjectNumber"", ""Title"", ""SubTitle"", ""BuildingLocation"", ""Description"",  ""BuildingTypeString"", ""ProjectTypeString""FROM ""Document"""
            Return QueryObject.CreateQueryObject_WithoutWhereClause(strSql)
        End Function
#End Region
#End Region

#Region "Mapped Parameters"

#Region "Classification"
        ''' <summary>
        ''' Builds the named values for Classification commands. With idFieldsOnly True it returns
        ''' only the key, for WHERE clauses. With False it adds every column, for inserts. Keys are
        ''' the column names with @ in front.
        ''' </summary>
        Private Function GetMappedClassificationParams(ByVal objClassification As Classification, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            ' Dictionary.Add throws ArgumentException on a repeated key, so each column name may
            ' appear only once in any helper.
            Dim returnValue As New Dictionary(Of String, Object)

            ' The key is always added, so no helper call ever returns an empty dictionary.
            returnValue.Add("@ClassificationID", objClassification.ClassificationID)

            ' The non-key block follows the INSERT column order. Keep the two lists aligned when
            ' adding a column.
            If Not idFieldsOnly Then
                ' These five values follow the five INSERT columns that come after
                ' ClassificationID, in the same order.
                returnValue.Add("@ClassificationName", objClassification.ClassificationName)
                returnValue.Add("@Source", objClassification.Source)
                returnValue.Add("@Edition", objClassification.Edition)
                returnValue.Add("@EditionDate", objClassification.EditionDate)
                returnValue.Add("@GuidanceID", objClassification.GuidanceID)
            End If

            ' Each call builds a new dictionary. A caller may keep or change the result without
            ' affecting what later calls return.
            Return returnValue
        End Function
#End Region

#Region "Manufacturer"
        ''' <summary>
        ''' Same two-mode contract as the Classification helper: the key only for True, the key plus
        ''' 15 values for False.
        ''' </summary>
        Private Function GetMappedManufacturerParams(ByVal objManufacturer As Manufacturer, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' objManufacturer is read before anything else. A Nothing argument fails here with
            ' NullReferenceException in both modes.
            returnValue.Add("@ManufacturerID", objManufacturer.ManufacturerID)

            If Not idFieldsOnly Then
                ' A Nothing QUAVOVEXPlusID is stored as an empty string rather than NULL. The
                ' other string fields pass Nothing through unchanged. Example: a manufacturer with
                ' no QUAVOVEXPlusID is inserted with '' in that column.
                returnValue.Add("@QUAVOVEXPlusID", If(objManufacturer.QUAVOVEXPlusID, String.Empty))
                returnValue.Add("@RPSID", objManufacturer.RPSID)
                returnValue.Add("@ManufacturerName", objManufacturer.ManufacturerName)
                returnValue.Add("@AddressLine01", objManufacturer.AddressLine01)
                returnValue.Add("@AddressLine02", objManufacturer.AddressLine02)
                returnValue.Add("@AddressLine03", objManufacturer.AddressLine03)
                returnValue.Add("@AddressLine04", objManufacturer.AddressLine04)
                returnValue.Add("@AddressLine05", objManufacturer.AddressLine05)
                returnValue.Add("@AddressLine06", objManufacturer.AddressLine06)
                returnValue.Add("@PostCode", objManufacturer.PostCode)
                returnValue.Add("@Telephone", objManufacturer.Telephone)
                returnValue.Add("@Fax", objManufacturer.Fax)
                returnValue.Add("@Url", objManufacturer.Url)
                returnValue.Add("@Email", objManufacturer.Email)
                ' ManufacturerType is the sixteenth and last entry, matching the last INSERT
                ' column.
                returnValue.Add("@ManufacturerType", objManufacturer.ManufacturerType)
            End If

            Return returnValue
        End Function
#End Region

#Region "UserGuidance"
        ''' <summary>
        ''' Key-only for selects, updates and deletes. The full set of 18 entries is built only for
        ''' the insert.
        ''' </summary>
        Private Function GetMappedUserGuidanceParams(ByVal userGuidance As UserGuidance, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' UserGuidanceID is the only key. The three link IDs below are data columns and are
            ' not part of the filter.
            returnValue.Add("@UserGuidanceID", userGuidance.UserGuidanceID)

            If Not idFieldsOnly Then
                ' These entries are built only for the insert. A by-id lookup cannot filter on
                ' EntityID or KeywordID through this helper.
                returnValue.Add("@EntityID", userGuidance.EntityID)
                returnValue.Add("@KeywordID", userGuidance.KeywordID)
                returnValue.Add("@ClassificationItemID", userGuidance.ClassificationItemID)
                returnValue.Add("@Type", userGuidance.Type)
                returnValue.Add("@ExternalURL", userGuidance.ExternalURL)
                returnValue.Add("@BodyXML", userGuidance.BodyXml)
                returnValue.Add("@Priority", userGuidance.Priority)
                returnValue.Add("@AddedBy", userGuidance.AddedBy)
                returnValue.Add("@DateAdded", userGuidance.DateAdded)
                returnValue.Add("@Title", userGuidance.Title)
                returnValue.Add("@Private", userGuidance.Private)
                returnValue.Add("@UpdatedBy", userGuidance.UpdatedBy)
                returnValue.Add("@DateUpdated", userGuidance.DateUpdated)
                returnValue.Add("@Important", userGuidance.Important)
                returnValue.Add("@AddedByDID", userGuidance.AddedByDID)
                returnValue.Add("@UpdatedByDID", userGuidance.UpdatedByDID)
                ' Notation closes the list as the eighteenth entry, matching the insert's last
                ' column.
                returnValue.Add("@Notation", userGuidance.Notation)
            End If

            Return returnValue
        End Function
#End Region

#Region "ClassificationItem"
        ''' <summary>
        ''' The key comes first, then 13 values when idFieldsOnly is False, for 14 entries in all.
        ''' </summary>
        Private Function GetMappedClassificationItemParams(ByVal objClassificationItem As ClassificationItem, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' The key comes first in both modes.
            returnValue.Add("@ClassificationItemID", objClassificationItem.ClassificationItemID)

            If Not idFieldsOnly Then
                ' From here on the entries exist only in insert mode. Selects, updates and deletes
                ' stop after the key.
                returnValue.Add("@SourceClassificationItemID", objClassificationItem.SourceClassificationItemID)
                returnValue.Add("@Title", objClassificationItem.Title)
                returnValue.Add("@Notation", objClassificationItem.Notation)
                returnValue.Add("@GuidanceID", objClassificationItem.GuidanceID)
                returnValue.Add("@ClassificationID", objClassificationItem.ClassificationID)
                ' The key follows the ParentID column. The value comes from
                ' ParentClassificationItemID.
                returnValue.Add("@ParentID", objClassificationItem.ParentClassificationItemID)
                returnValue.Add("@Description", objClassificationItem.Description)
                returnValue.Add("@DescriptionStatus", objClassificationItem.DescriptionStatus)
                returnValue.Add("@Type", objClassificationItem.Type)
                returnValue.Add("@Excluded", objClassificationItem.Excluded)
                returnValue.Add("@CreatedDate", objClassificationItem.CreatedDate)
                returnValue.Add("@LastQUAVOVEXValidatedDate", objClassificationItem.LastQUAVOVEXValidatedDate)
                returnValue.Add("@LastOMValidatedDate", objClassificationItem.LastOMValidatedDate)

            End If

            Return returnValue
        End Function
#End Region

#Region "ClassificationItemEntityLinkInfo"
        ''' <summary>
        ''' No idFieldsOnly flag: both IDs are the key, and the table has no other column.
        ''' </summary>
        Private Function GetMappedClassificationItemEntityLinkInfoParams(ByVal objClassificationItemELI As ClassificationItemEntityLinkInfo) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' EntityID is added before ClassificationItemID, the same order as the insert's column
            ' list.
            returnValue.Add("@EntityID", objClassificationItemELI.EntityID)
            returnValue.Add("@ClassificationItemID", objClassificationItemELI.ClassificationItemID)

            Return returnValue
        End Function
#End Region

#Region "Contract"
        Private Function GetMappedContractParams(ByVal contract As Contract, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            returnValue.Add("@ContractID", contract.ContractID)

            If Not idFieldsOnly Then
                returnValue.Add("@ContractNumber", contract.ContractNumber)
                returnValue.Add("@ContractName", contract.ContractName)
            End If

            Return returnValue
        End Function
#End Region

#Region "ContractLinkInfo"
        Private Function GetMappedContractLinkInfoParams(ByVal contractLinkInfo As ContractLinkInfo, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' Both IDs are always added, because together they form the key.
            returnValue.Add("@EntityID", contractLinkInfo.EntityID)
            returnValue.Add("@ContractID", contractLinkInfo.ContractID)

            If Not idFieldsOnly Then
                ' AlternativeNum is the only value left out in key-only mode, so by-id and delete
                ' calls never depend on it.
                returnValue.Add("@AlternativeNum", contractLinkInfo.AlternativeNum)
            End If

            Return returnValue
        End Function
#End Region

#Region "DrawingAndDocument"
        ''' <summary>
        ''' The flag is named isIdFieldsOnly here but behaves like idFieldsOnly in the other
        ''' helpers.
        ''' </summary>
        Private Function GetMappedDrawingAndDocumentParams(ByVal documentAndDrawing As DrawingAndDocument, ByVal isIdFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)
            ' DocumentID is this table's key. The same column name is the second column of
            ' LinkKeywordToDrawingAndDocument.
            returnValue.Add("@DocumentID", documentAndDrawing.DocumentID)

            If Not isIdFieldsOnly Then
                returnValue.Add("@Reference", documentAndDrawing.Reference)
                returnValue.Add("@Title", documentAndDrawing.Title)
                ' The Type and Purpose columns take the TypeInternal and PurposeInternal
                ' properties.
                returnValue.Add("@Type", documentAndDrawing.TypeInternal)
                returnValue.Add("@Location", documentAndDrawing.Location)
                returnValue.Add("@Purpose", documentAndDrawing.PurposeInternal)
            End If

            Return returnValue
        End Function
#End Region

#Region "DrawingAndDocumentLinkInfo"
        ''' <summary>
        ''' idFieldsOnly changes nothing: both columns are keys, so True and False give the same two
        ''' entries.
        ''' </summary>
        Private Function GetMappedDrawingAndDocumentLinkInfoParameters(ByVal link As DrawingAndDocumentLinkInfo, Optional ByVal idFieldsOnly As Boolean = False) As Dictionary(Of String, Object)

            ' The optional flag is never read in the body, so both modes run the same two Add
            ' calls.
            Dim returnValue As New Dictionary(Of String, Object)

            returnValue.Add("@KeywordID", link.KeywordID)
            returnValue.Add("@DocumentID", link.DocumentID)

            Return returnValue
        End Function
#End Region

#Region "Entity"
        ''' <summary>
        ''' One helper serves all four Entity commands that take an object. idFieldsOnly decides
        ''' between 1 entry and 43.
        ''' </summary>
        Private Function GetMappedEntityParams(ByVal entity As Entity, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' The key for every Entity command, including direct subclasses folded in by
            ' FactoryType.
            returnValue.Add("@EntityID", entity.EntityID)

            ' 42 entries follow the key, in INSERT column order, for 43 in all.
            If Not idFieldsOnly Then
                ' The entries below are built only for inserts, because every other Entity builder
                ' asks for key-only params.
                returnValue.Add("@PrimaryClassificationItemID", entity.PrimaryClassificationItemID)
                returnValue.Add("@Suffix", entity.Suffix)
                returnValue.Add("@IsClassificationVisible", entity.IsClassificationVisible)
                returnValue.Add("@QUAVOVEXPlusID", entity.QUAVOVEXPlusID)
                returnValue.Add("@Title", entity.Title)
                returnValue.Add("@Type", entity.Type)
                returnValue.Add("@BodyXml", entity.BodyXml)
                returnValue.Add("@IdentifierTextValue", entity.IdentifierTextValue)
                returnValue.Add("@IfcEntityID", entity.IfcEntityID)
                returnValue.Add("@IfcGUID", entity.IfcGUID)
                returnValue.Add("@IfcIdentifierName", entity.IfcIdentifierName)
                returnValue.Add("@IfcIdentifierValue", entity.IfcIdentifierValue)
                returnValue.Add("@GuidanceID", entity.GuidanceID)
                returnValue.Add("@CostGuidanceID", entity.CostGuidanceID)
                returnValue.Add("@LastModifiedQUAVOVEXAuthorID", entity.LastModifiedQUAVOVEXAuthorID)
                returnValue.Add("@LastModifiedQUAVOVEXEditorID", entity.LastModifiedQUAVOVEXEditorID)
                returnValue.Add("@CreatedUserID", entity.CreatedUserID)
                returnValue.Add("@LastModifiedUserID", entity.LastModifiedUserID)
                returnValue.Add("@LastModifiedDate", entity.LastModifiedDate)
                returnValue.Add("@BodyLastModifiedDate", entity.BodyLastModifiedDate)
                returnValue.Add("@CreatedDate", entity.CreatedDate)
                returnValue.Add("@QUAVOVEXPublicationLabel", entity.QUAVOVEXPublicationLabel)
                returnValue.Add("@PreviousClauseID", entity.PreviousClauseID)
                returnValue.Add("@LinkedClauseID", entity.LinkedClauseID)
                returnValue.Add("@AnnotationText", entity.AnnotationText)
                returnValue.Add("@SortOrder", entity.SortOrder)
                returnValue.Add("@Status01", entity.Status01)
                returnValue.Add("@Status02", entity.Status02)
                returnValue.Add("@Status03", entity.Status03)
                returnValue.Add("@Status04", entity.Status04)
                returnValue.Add("@Status05", entity.Status05)
                returnValue.Add("@Excluded", entity.Excluded)
                returnValue.Add("@PrimarySourceDocumentID", entity.PrimarySourceDocumentID)
                returnValue.Add("@SourceEntityID", entity.SourceEntityID)
                returnValue.Add("@IsHeading", entity.IsHeading)
                returnValue.Add("@IsUserClause", entity.IsUserClause)
                returnValue.Add("@OfficeMasterID", entity.OfficeMasterID)
                returnValue.Add("@IsTemporaryValidate", entity.IsTemporaryValidate)
                returnValue.Add("@ValidatePollingID", entity.ValidatePollingID)
                returnValue.Add("@CreatedDateQUAVOVEX", entity.CreatedDateQUAVOVEX)
                returnValue.Add("@LastQUAVOVEXValidatedDate", entity.LastQUAVOVEXValidatedDate)
                returnValue.Add("@LastOMValidatedDate", entity.LastOMValidatedDate)
            End If

            Return returnValue
        End Function
#End Region

#Region "EntityParentSystemLinkInfo"
        Private Function GetMappedEntityParentSLIParameters(ByVal entityParentSLI As EntityParentSystemLinkInfo, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' EntityID and SystemID form the key and are always added.
            returnValue.Add("@EntityID", entityParentSLI.EntityID)
            returnValue.Add("@SystemID", entityParentSLI.SystemID)
            If Not idFieldsOnly Then
                returnValue.Add("@Excluded", entityParentSLI.IsExcluded)
            End If

            Return returnValue
        End Function
#End Region

#Region "ExternalDocument"
        Private Function GetMappedExternalDocumentParams(ByVal externalDoc As ExternalDocument, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            returnValue.Add("@ExternalDocumentId", externalDoc.ExternalDocumentID)

            If Not idFieldsOnly Then
                returnValue.Add("@ReferenceID", externalDoc.ReferenceID)
                returnValue.Add("@LinkId", externalDoc.LinkID)
                returnValue.Add("@VisibleText", externalDoc.VisibleText)
                returnValue.Add("@SourceDB", externalDoc.SourceDB)
                returnValue.Add("@Tpe", externalDoc.Tpe)
                returnValue.Add("@Tpe2", externalDoc.Tpe2)
                returnValue.Add("@GroupKey", externalDoc.GroupKey)
                returnValue.Add("@SubGroupKey", externalDoc.SubGroupKey)
                returnValue.Add("@WorkSectionKey", externalDoc.WorkSectionKey)
                returnValue.Add("@ClauseKey", externalDoc.ClauseKey)
                ' Location is the twelfth and last entry, matching the INSERT.
                returnValue.Add("@Location", externalDoc.Location)
            End If

            Return returnValue
        End Function
#End Region

#Region "Keyword"
        Private Function GetMappedKeywordParameters(ByVal keyword As Keyword, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            returnValue.Add("@KeywordID", keyword.KeywordID)

            ' 36 non-key entries in INSERT column order, for 37 in all.
            If Not idFieldsOnly Then
                ' Entries from here on exist only in insert mode. Selects, updates and deletes
                ' stop after @KeywordID.
                returnValue.Add("@QUAVOVEXKeywordID", keyword.QUAVOVEXKeywordID)
                returnValue.Add("@KeywordName", keyword.KeywordName)
                returnValue.Add("@KeywordValue", keyword.KeywordValue)
                returnValue.Add("@SortOrder", keyword.SortOrder)
                returnValue.Add("@SelectionMode", keyword.SelectionMode)
                returnValue.Add("@IsEditableByDefault", keyword.IsEditableByDefault)
                returnValue.Add("@GuidanceID", keyword.GuidanceID)
                returnValue.Add("@Constraint", keyword.Constraint)
                returnValue.Add("@ParentEntityID", keyword.ParentEntityID)
                returnValue.Add("@ParentKeywordID", keyword.ParentKeywordID)
                returnValue.Add("@HasSVals", keyword.HasSVals)
                returnValue.Add("@IsComponent", keyword.IsComponent)
                returnValue.Add("@KeywordType", keyword.KeywordType)
                returnValue.Add("@LastModifiedQUAVOVEXAuthorID", keyword.LastModifiedQUAVOVEXAuthorID)
                returnValue.Add("@LastModifiedQUAVOVEXEditorID", keyword.LastModifiedQUAVOVEXEditorID)
                returnValue.Add("@LastModifiedUserID", keyword.LastModifiedUserID)
                returnValue.Add("@LastModifiedDate", keyword.LastModifiedDate)
                returnValue.Add("@NumericValue", keyword.NumericValue)
                returnValue.Add("@DateValue", keyword.DateValue)
                returnValue.Add("@IsIdentifier", keyword.IsIdentifier)
                returnValue.Add("@Status01", keyword.Status01)
                returnValue.Add("@Status02", keyword.Status02)
                returnValue.Add("@Status03", keyword.Status03)
                returnValue.Add("@Status04", keyword.Status04)
                returnValue.Add("@Status05", keyword.Status05)
                returnValue.Add("@Excluded", keyword.Excluded)
                returnValue.Add("@SourceKeywordID", keyword.SourceKeywordID)
                returnValue.Add("@PrimarySourceDocumentID", keyword.PrimarySourceDocumentID)
                returnValue.Add("@AuthEnvID", keyword.AuthEnvID)
                returnValue.Add("@IsTemporaryValidate", keyword.IsTemporaryValidate)
                returnValue.Add("@ValidatePollingID", keyword.ValidatePollingID)
                returnValue.Add("@OfficeMasterID", keyword.OfficeMasterID)
                returnValue.Add("@CreatedDate", keyword.CreatedDate)
                returnValue.Add("@CompilerID", keyword.CompilerID)
                returnValue.Add("@LastQUAVOVEXValidatedDate", keyword.LastQUAVOVEXValidatedDate)
                ' The 37th entry, last in both this dictionary and the INSERT column list.
                returnValue.Add("@LastOMValidatedDate", keyword.LastOMValidatedDate)
            End If

            Return returnValue
        End Function
#End Region

#Region "KeywordLinkInfo"
        Private Function GetMappedKeywordLinkInfoParameters(ByVal keywordLinkInfo As KeywordLinkInfo, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' ParentKeywordID and ChildEntityID together identify one link, so both are added in
            ' every mode.
            returnValue.Add("@ParentKeywordID", keywordLinkInfo.ParentKeywordID)
            returnValue.Add("@ChildEntityID", keywordLinkInfo.ChildEntityID)

            If Not idFieldsOnly Then
                returnValue.Add("@Excluded", keywordLinkInfo.Excluded)
                returnValue.Add("@LinkTitle", keywordLinkInfo.LinkTitle)
                ' SortOrder is stored as given. This helper does not compare it with other links
                ' of the same keyword.
                returnValue.Add("@SortOrder", keywordLinkInfo.SortOrder)
            End If

            Return returnValue
        End Function
#End Region

#Region "Label"
        Private Function GetMappedLabelParameters(ByVal label As Label, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            returnValue.Add("@LabelID", label.LabelID)

            If Not idFieldsOnly Then
                returnValue.Add("@Reason", label.Reason)
                returnValue.Add("@RIBAPlanOfWorkStage", label.RIBAPlanOfWorkStage)
                returnValue.Add("@SnapshotLocation", label.SnapshotLocation)
                returnValue.Add("@BodyXML", label.BodyXML)
                returnValue.Add("@Prefix", label.Prefix)
                returnValue.Add("@ForDocument", label.ForDocument)
                ' The key is named after the Label column. The value is the bdy property.
                returnValue.Add("@Label", label.bdy)
                returnValue.Add("@CreatedUserID", label.CreatedUserID)
                returnValue.Add("@DateCreated", label.DateCreated)
                ' Size is the eleventh entry and the last INSERT column.
                returnValue.Add("@Size", label.Size)

            End If

            Return returnValue
        End Function
#End Region

#Region "LabelLinkInfo"
        Private Function GetMappedLabelLinkInfoParameters(ByVal labelLinkInfo As LabelLinkInfo, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' EntityID and LabelID together identify one label-to-entity row.
            returnValue.Add("@EntityID", labelLinkInfo.EntityID)
            returnValue.Add("@LabelID", labelLinkInfo.LabelID)

            If Not idFieldsOnly Then
                returnValue.Add("@Status", labelLinkInfo.Status)
                returnValue.Add("@LastModifiedDate", labelLinkInfo.LastModifiedDate)
                returnValue.Add("@BodyLastModifiedDate", labelLinkInfo.BodyLastModifiedDate)
                ' IsDeleted is an ordinary column here. A link marked deleted is still written,
                ' read and removed by these commands like any other row.
                returnValue.Add("@IsDeleted", labelLinkInfo.IsDeleted)
                returnValue.Add("@Number", labelLinkInfo.Number)
                returnValue.Add("@Suffix", labelLinkInfo.Suffix)
                returnValue.Add("@Title", labelLinkInfo.Title)
                returnValue.Add("@IsNumberVisible", labelLinkInfo.IsNumberVisible)
                returnValue.Add("@LastModifiedUserID", labelLinkInfo.LastModifiedUserID)
                returnValue.Add("@BodyXML", labelLinkInfo.BodyXML)
                ' The IdentifierTextValue column takes the Identifier property.
                returnValue.Add("@IdentifierTextValue", labelLinkInfo.Identifier)

            End If

            Return returnValue
        End Function
#End Region

#Region "Report"
        Private Function GetMappedReportParameters(ByVal report As Report, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            returnValue.Add("@ReportID", report.ReportID)

            If Not idFieldsOnly Then
                returnValue.Add("@ReportName", report.ReportName)
                returnValue.Add("@ReportEnum", report.ReportEnum)
                returnValue.Add("@CreatedUserID", report.CreatedUserID)
                returnValue.Add("@LastModifiedUserID", report.LastModifiedUserID)
                returnValue.Add("@CreatedDate", report.CreatedDate)
                ' Spelled LastModifedDate to match the column and the property.
                returnValue.Add("@LastModifedDate", report.LastModifedDate)
            End If
            Return returnValue
        End Function
#End Region

#Region "EntityReportLinkInfo"
        ''' <summary>
        ''' idFieldsOnly changes nothing: both columns are keys.
        ''' </summary>
        Private Function GetMappedEntityReportLinkInfoParameters(ByVal link As EntityReportLinkInfo, Optional ByVal idFieldsOnly As Boolean = False) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            returnValue.Add("@ReportID", link.ReportID)
            returnValue.Add("@EntityID", link.EntityID)

            Return returnValue
        End Function
#End Region

#Region "ObjectStore"
        Private Function GetMappedObjectStoreParameters(ByVal objectStore As ObjectStore, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)
            Dim returnValue As New Dictionary(Of String, Object)
            returnValue.Add("@ObjectID", objectStore.ObjectID)

            If Not idFieldsOnly Then
                returnValue.Add("@Reference", objectStore.Reference)
                returnValue.Add("@Title", objectStore.Title)
                returnValue.Add("@OriginalFilename", objectStore.OriginalFileName)
                ' Content is added as the property's object, so whatever type it holds goes into
                ' the dictionary as it is.
                returnValue.Add("@Content", objectStore.Content)
            End If

            Return returnValue
        End Function
#End Region

#Region "Options"
        Private Function GetMappedOptionsParameters(ByVal options As Options, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)
            Dim returnValue As New Dictionary(Of String, Object)

            ' OptionKey is the whole key. OptionValue is added only when the full set is asked
            ' for.
            returnValue.Add("@OptionKey", options.OptionKey)

            If Not idFieldsOnly Then
                returnValue.Add("@OptionValue", options.OptionValue)
            End If

            Return returnValue
        End Function
#End Region

#Region "Print Report"
        Private Function GetMappedPrintReportParameters(ByVal printReport As PrintReport, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)
            Dim returnValue As New Dictionary(Of String, Object)

            ' ReportID is this table's key. Report's key has the same name but lives in a
            ' different table.
            returnValue.Add("@ReportID", printReport.ReportID)

            If Not idFieldsOnly Then
                returnValue.Add("@Title", printReport.Title)
                returnValue.Add("@XML", printReport.XML)
                returnValue.Add("@CreatedUserID", printReport.CreatedUserID)
                returnValue.Add("@CreatedDate", printReport.CreatedDate)
                returnValue.Add("@LastModifiedUserID", printReport.LastModifiedUserID)
                ' The LastModifiedDate column takes the property spelled LastModifedDate.
                returnValue.Add("@LastModifiedDate", printReport.LastModifedDate)
            End If

            Return returnValue
        End Function
#End Region

#Region "Schedule"
        Private Function GetMappedSchedule(ByVal schedule As Schedule, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)
            ' The Try only rethrows. The GetSqlFor_ caller does the logging.
            Try
                Dim returnValue As New Dictionary(Of String, Object)

                ' A Nothing schedule fails here. The Catch below rethrows that
                ' NullReferenceException to the GetSqlFor_ method.
                returnValue.Add("@ScheduleID", schedule.ScheduleID)

                If Not idFieldsOnly Then
                    returnValue.Add("@Title", schedule.Title)
                    returnValue.Add("@IsVertical", schedule.IsVertical)
                    returnValue.Add("@ScheduleType", schedule.ScheduleType)
                    returnValue.Add("@ReferenceID", schedule.ReferenceID)
                    returnValue.Add("@CreatedUserID", schedule.CreatedUserID)
                    returnValue.Add("@CreatedDate", schedule.CreatedDate)
                    returnValue.Add("@ModifiedByUserID", schedule.ModifiedByUserID)
                    returnValue.Add("@ModifiedByDate", schedule.ModifiedByDate)
                    returnValue.Add("@IsExcluded", schedule.IsExcluded)
                    returnValue.Add("@CAWSNot", schedule.CAWSNotation)
                End If

                Return returnValue
            Catch ex As Exception
                ' The same exception object leaves here. Only its stack trace now starts at this
                ' method.
                Throw ex
            End Try
        End Function
#End Region

#Region "ScheduleLinkInfo"
        ''' <summary>
        ''' No As clause, so this returns Object. Callers convert it to Dictionary(Of String,
        ''' Object) at run time, which compiles only with Option Strict Off.
        ''' </summary>
        Private Function GetMappedScheduleLinkInfo(ByVal scheduleLinkInfo As ScheduleLinkInfo, ByVal idFieldsOnly As Boolean)
            ' The dictionary is built exactly as in the typed helpers. Only the declared return
            ' type differs.
            Dim returnValue As New Dictionary(Of String, Object)

            ' EntityID and ScheduleID form the key and are always added.
            returnValue.Add("@EntityID", scheduleLinkInfo.EntityID)
            returnValue.Add("@ScheduleID", scheduleLinkInfo.ScheduleID)
            If Not idFieldsOnly Then
                returnValue.Add("@Excluded", scheduleLinkInfo.Excluded)
            End If

            Return returnValue
        End Function
#End Region

#Region "SourceDocumentCILinkInfo"
        ''' <summary>
        ''' The Optional flag defaults to False, so a call that leaves it out also gets
        ''' DateModified.
        ''' </summary>
        Private Function GetMappedSourceDocumentCILinkInfoParameters(ByVal sourceDocCILinkInfo As SourceDocumentCILinkInfo, Optional ByVal idFieldsOnly As Boolean = False) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' SourceID and ClassificationItemID form the key and are always added.
            returnValue.Add("@SourceID", sourceDocCILinkInfo.SourceID)
            returnValue.Add("@ClassificationItemID", sourceDocCILinkInfo.ClassificationItemID)
            If Not idFieldsOnly Then
                ' DateModified is data, so it is left out of WHERE filters built with True.
                returnValue.Add("@DateModified", sourceDocCILinkInfo.DateModified)
            End If

            Return returnValue
        End Function
#End Region

#Region "SourceDocumentEntityLinkInfo"
        ''' <summary>
        ''' The Optional flag defaults to False, so a call that leaves it out also gets
        ''' ParentEntityID and Level.
        ''' </summary>
        Private Function GetMappedSourceDocumentEntityLinkInfoParameters(ByVal sourceDocEntityLinkInfo As SourceDocumentEntityLinkInfo, Optional ByVal idFieldsOnly As Boolean = False) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' EntityID and SourceID form the key and are always added.
            returnValue.Add("@EntityID", sourceDocEntityLinkInfo.EntityID)
            returnValue.Add("@SourceID", sourceDocEntityLinkInfo.SourceID)
            If Not idFieldsOnly Then
                returnValue.Add("@ParentEntityID", sourceDocEntityLinkInfo.ParentEntityID)
                ' Level is the fourth value, matching the last insert column.
                returnValue.Add("@Level", sourceDocEntityLinkInfo.Level)
            End If

            Return returnValue
        End Function
#End Region

#Region "SourceDocument"
        Private Function GetMappedSourceDocumentParameters(ByVal sourceDocument As SourceDocument, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            returnValue.Add("@SourceID", sourceDocument.SourceID)
            If Not idFieldsOnly Then
                returnValue.Add("@ProjectNumber", sourceDocument.ProjectNumber)
                returnValue.Add("@Title", sourceDocument.Title)
                returnValue.Add("@Path", sourceDocument.Path)
                returnValue.Add("@LastModifiedDate", sourceDocument.LastModifiedDate)
                returnValue.Add("@ServiceLevel", sourceDocument.ServiceLevel)
            End If

            Return returnValue
        End Function
#End Region

#Region "Space"
        Private Function GetMappedSpaceParameters(ByVal space As Space, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            returnValue.Add("@SpaceID", space.SpaceID)

            If Not idFieldsOnly Then
                returnValue.Add("@SortOrder", space.SortOrder)
                returnValue.Add("@Title", space.Title)
                returnValue.Add("@IfcGUID", space.IfcGUID)
                returnValue.Add("@BodyXML", space.BodyXML)
            End If

            Return returnValue
        End Function
#End Region

#Region "SpaceEntityLinkInfo"
        ''' <summary>
        ''' idFieldsOnly changes nothing: both columns are keys.
        ''' </summary>
        Private Function GetMappedSpaceEntityLinkInfoParameters(ByVal link As SpaceEntityLinkInfo, Optional ByVal idFieldsOnly As Boolean = False) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            returnValue.Add("@SpaceID", link.SpaceID)
            returnValue.Add("@EntityID", link.EntityID)

            Return returnValue
        End Function
#End Region

#Region "Specification"
        Private Function GetMappedSpecificationParams(ByVal specification As Specification, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' @ID addresses the Document row that the JobDetails helper also keys on.
            returnValue.Add("@ID", specification.ID)

            If Not idFieldsOnly Then
                returnValue.Add("@Suffix", specification.Suffix)
                returnValue.Add("@DatabaseVersion", specification.DatabaseVersion)
                returnValue.Add("@SoftwareVersionCreated", specification.SoftwareVersionCreated)
                returnValue.Add("@SoftwareVersionLastModified", specification.SoftwareVersionLastModified)
                returnValue.Add("@HeaderLeft", specification.HeaderLeft)
                returnValue.Add("@HeaderMiddle", specification.HeaderMiddle)
                returnValue.Add("@HeaderRight", specification.HeaderRight)
                returnValue.Add("@FooterLeft", specification.FooterLeft)
                returnValue.Add("@FooterMiddle", specification.FooterMiddle)
                returnValue.Add("@FooterRight", specification.FooterRight)
                returnValue.Add("@PrintSettings", specification.PrintSettings)
                returnValue.Add("@BuildingFunction", specification.BuildingFunction)
                returnValue.Add("@RIBAPlanOfWorkStage", specification.RIBAPlanOfWorkStage)
                returnValue.Add("@IsDocumentProtected", specification.IsDocumentProtected)
                returnValue.Add("@Currency", specification.Currency)
                returnValue.Add("@ProjectStartDate", specification.ProjectStartDate)
                returnValue.Add("@ProjectCompletionDate", specification.ProjectCompletionDate)
                returnValue.Add("@Stage", specification.Stage)
                returnValue.Add("@ContractNumber", specification.ContractNumber)
                returnValue.Add("@ContractInfo", specification.ContractInfo)
                returnValue.Add("@CreatedDate", specification.DateCreated)
                returnValue.Add("@CreatedUserID", specification.CreatedUserID)
                ' IsNewBuild is the 24th entry, last in both this list and the INSERT.
                returnValue.Add("@IsNewBuild", specification.IsNewBuild)
            End If

            Return returnValue
        End Function
#End Region

#Region "ValidatePolling"

        Private Function GetMappedValidatePollingParamaters(ByVal validatePolling As ValidatePolling, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)
            ' The Try only rethrows. Logging happens in the GetSqlFor_ caller.
            Try
                Dim returnValue As New Dictionary(Of String, Object)

                ' A Nothing argument fails here, and the Catch below rethrows the exception
                ' unchanged.
                returnValue.Add("@ValidatePollingID", validatePolling.ValidatePollingID)

                If Not idFieldsOnly Then
                    returnValue.Add("@StartDate", validatePolling.StartDate)
                    returnValue.Add("@StartedByUserID", validatePolling.StartedByUserID)
                    returnValue.Add("@Complete", validatePolling.Complete)
                    returnValue.Add("@ServerID", validatePolling.ServerID)
                End If

                Return returnValue
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "ValidateGuidance"

        Private Function GetMappedValidateGuidanceParamaters(ByVal validateGuidance As ValidateGuidance, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)
            ' The Try only rethrows. Logging happens in the GetSqlFor_ caller.
            Try
                Dim returnValue As New Dictionary(Of String, Object)

                returnValue.Add("@ValidateGuidanceID", validateGuidance.ValidateGuidanceID)

                If Not idFieldsOnly Then
                    returnValue.Add("@SourceItemID", validateGuidance.SourceItemID)
                    returnValue.Add("@DocumentItemID", validateGuidance.DocumentItemID)
                    returnValue.Add("@ValidateFlagType", validateGuidance.ValidateFlagType)
                    returnValue.Add("@TechnicalChangeType", validateGuidance.TechnicalChangeType)
                    returnValue.Add("@Title", validateGuidance.Title)
                    returnValue.Add("@GuidanceXML", validateGuidance.GuidanceXML)
                    returnValue.Add("@AuthorID", validateGuidance.AuthorID)
                    returnValue.Add("@EditorID", validateGuidance.EditorID)
                    returnValue.Add("@LastModifiedDate", validateGuidance.LastModifiedDate)
                    returnValue.Add("@ValidatePollingID", validateGuidance.ValidatePollingID)
                    returnValue.Add("@UpdateID", validateGuidance.UpdateID)
                    ' SourceType is the thirteenth and last entry, matching the INSERT.
                    returnValue.Add("@SourceType", validateGuidance.SourceType)
                End If

                Return returnValue
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

        ''' <summary>
        ''' KeywordID and ManufacturerID are both needed to pick one link, so both are added in
        ''' every mode. The Try only rethrows.
        ''' </summary>
        Private Function GetMappedManufacturerLinkInfoParamaters(ByVal manufacturerLinkInfo As ManufacturerLinkInfo, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)
            Try
                Dim returnValue As New Dictionary(Of String, Object)

                returnValue.Add("@KeywordID", manufacturerLinkInfo.KeywordID)
                returnValue.Add("@ManufacturerID", manufacturerLinkInfo.ManufacturerID)

                If Not idFieldsOnly Then
                    returnValue.Add("@ProductReference", manufacturerLinkInfo.ProductReference)
                    returnValue.Add("@Registration", manufacturerLinkInfo.Registration)
                    returnValue.Add("@QUAVOVEXPlusProductXml", manufacturerLinkInfo.QUAVOVEXPlusProductXml)

                End If

                Return returnValue
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#Region "LocalSuggestedValue"

        ''' <summary>
        ''' KeywordID and Type form the match for selects. SuggestedValue is added only for inserts.
        ''' The Try only rethrows.
        ''' </summary>
        Private Function GetMappedLocalSuggestedValueParameters(ByVal localSuggestedValue As LocalSuggestedValue, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)
            Try
                Dim returnValue As New Dictionary(Of String, Object)

                returnValue.Add("@KeywordID", localSuggestedValue.KeywordID)
                ' Type is added in both modes because it is part of the match, not data.
                returnValue.Add("@Type", localSuggestedValue.Type)

                If Not idFieldsOnly Then
                    returnValue.Add("@SuggestedValue", localSuggestedValue.SuggestedValue)

                End If

                Return returnValue
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Key-only in ID mode. The Try only rethrows to the logging GetSqlFor_ caller.
        ''' </summary>
        Private Function GetMappedValidateActionParamaters(ByVal ValidateAction As ValidateAction, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)
            Try
                Dim returnValue As New Dictionary(Of String, Object)

                returnValue.Add("@ValidateActionID", ValidateAction.ValidateActionID)

                If Not idFieldsOnly Then
                    returnValue.Add("@ItemID", ValidateAction.ItemID)
                    returnValue.Add("@ParentEntityID", ValidateAction.ParentEntityID)
                    returnValue.Add("@ParentSystemOrPrelimID", ValidateAction.ParentSystemOrPrelimID)
                    returnValue.Add("@ParentSystemOrPrelimNotation", ValidateAction.ParentSystemOrPrelimNotation)
                    returnValue.Add("@ParentKeywordID", ValidateAction.ParentKeywordID)
                    returnValue.Add("@ValidateGuidanceID", ValidateAction.ValidateGuidanceID)
                    returnValue.Add("@DateCreated", ValidateAction.DateCreated)
                    returnValue.Add("@DateLastModified", ValidateAction.DateLastModified)
                    returnValue.Add("@ActionStatus", ValidateAction.ActionStatus)
                    returnValue.Add("@AdditionalInfo", ValidateAction.AdditionalInfo)
                    ' IsParked ends the 12-entry list, as it ends the INSERT column list.
                    returnValue.Add("@IsParked", ValidateAction.IsParked)
                End If

                Return returnValue
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#Region "JobDetails"
        ''' <summary>
        ''' No Try here, unlike the validate helpers, so errors reach the GetSqlFor_ handler
        ''' directly with their original stack trace.
        ''' </summary>
        Private Function GetMappedJobDetailsParameters(ByVal jobDetails As JobDetails, ByVal idFieldsOnly As Boolean) As Dictionary(Of String, Object)

            Dim returnValue As New Dictionary(Of String, Object)

            ' @ID is the same key name the Specification helper uses, so both select and update
            ' the same Document row.
            returnValue.Add("@ID", jobDetails.ID)

            If Not idFieldsOnly Then
                returnValue.Add("@ProjectNumber", jobDetails.ProjectNumber)
                returnValue.Add("@Title", jobDetails.Title)
                returnValue.Add("@SubTitle", jobDetails.SubTitle)
                returnValue.Add("@BuildingLocation", jobDetails.BuildingLocation)
                returnValue.Add("@Description", jobDetails.Description)
                returnValue.Add("@BuildingTypeString", jobDetails.BuildingTypeString)
                returnValue.Add("@ProjectTypeString", jobDetails.ProjectTypeString)
            End If

            Return returnValue
        End Function
#End Region
#End Region

    End Class
End Namespace
