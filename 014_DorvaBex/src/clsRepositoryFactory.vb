' Maps an object's runtime type to a new repository instance, handing every repository the same
' specification and database connection it was given. A type whose immediate base class is Entity
' is redirected to Entity first, so such types share EntityRepository. Matching is by exact type,
' one case per supported class, and any type without a case raises an ArgumentException. The
' result is typed as Object, so callers cast it to the repository they expect.
Imports DorvaBex.ClassificationItemRepository

''' <summary>
''' This factory class matches objects with their repositories
''' </summary>
Public NotInheritable Class clsRepositoryFactory

#Region "Methods"


    ''' <summary>
    ''' Gets the repository to be used for a given object type
    ''' </summary>
    ''' <param name="objType">Type of object</param>
    ''' <param name="objSpec">Specification object to load</param>
    ''' <param name="objConnection">Database connection object to repository</param>
    ''' <returns>Object repository</returns>
    ''' <remarks>Decides on a type-safe way this object's repository
    ''' </remarks>
    Public Shared Function GetRespositoryForObject(objType As Type,
        objSpec As Specification,
        objConnection As IDbConnection) As Object

        ' if recursively called with entity as object
        If objType.BaseType Is GetType(Entity) Then
            ' Only the immediate base is checked: a class deriving directly from Entity is
            ' rewritten here, while a class two levels below Entity keeps its own type and needs
            ' its own case. A direct subclass of Entity is rewritten even if it has its own case
            ' below, so that case would never be reached for it.
            objType = GetType(Entity)
        End If

        ' Every branch either assigns this or throws, so it is always set by the time it is
        ' returned.
        Dim objRepoResult As Object
        ' Each case compares Type objects for exact equality. A subclass does not match its base
        ' class's case unless the Entity rewrite above applied.
        Select Case objType

            ' Each call constructs a fresh repository; nothing is cached, so two calls for the
            ' same type give two separate instances over the same connection.
            Case GetType(Specification)
                objRepoResult = New SpecificationRepository(objSpec, objConnection)

            Case GetType(Classification)
                objRepoResult = New ClassificationRepository(objSpec, objConnection)

            Case GetType(UserGuidance)
                objRepoResult = New UserGuidanceRepository(objSpec, objConnection)

            Case GetType(ClassificationItem)
                objRepoResult = New ClassificationItemRepository(objSpec, objConnection)

            Case GetType(ClassificationItemEntityLinkInfo)
                objRepoResult = New ClassificationItemEntityLinkInfoRepository(objSpec, objConnection)

            Case GetType(Entity)
                objRepoResult = New EntityRepository(objSpec, objConnection)

            Case GetType(Keyword)
                objRepoResult = New KeywordRepository(objSpec, objConnection)

            Case GetType(KeywordLinkInfo)
                objRepoResult = New KeywordLinkInfoRepository(objSpec, objConnection)

            Case GetType(ObjectStore)
                objRepoResult = New ObjectStoreRepository(objSpec, objConnection)

            Case GetType(SourceDocument)
                objRepoResult = New SourceDocumentRepository(objSpec, objConnection)

            Case GetType(SourceDocumentCILinkInfo)
                ' The repository name differs from the type name here; the mapping comes only from
                ' this case, not from any naming rule.
                objRepoResult = New SourceDocumentClassificationItemLinkInfoRepository(objSpec, objConnection)

            Case GetType(SourceDocumentEntityLinkInfo)
                objRepoResult = New SourceDocumentEntityLinkInfoRepository(objSpec, objConnection)

            Case GetType(ExternalDocument)
                objRepoResult = New ExternalDocumentRepository(objSpec, objConnection)

            Case GetType(EntityParentSystemLinkInfo)
                objRepoResult = New EntityParentSystemLinkInfoRepository(objSpec, objConnection)

            Case GetType(Label)
                objRepoResult = New LabelRepository(objSpec, objConnection)

            Case GetType(Report)
                objRepoResult = New ReportRepository(objSpec, objConnection)

            Case GetType(EntityReportLinkInfo)
                objRepoResult = New EntityReportLinkInfoRepository(objSpec, objConnection)

            Case GetType(LabelLinkInfo)
                objRepoResult = New LabelLinkInfoRepository(objSpec, objConnection)

            Case GetType(Options)
                objRepoResult = New OptionsRepository(objSpec, objConnection)

            Case GetType(ValidateAction)
                objRepoResult = New ValidateActionRepository(objSpec, objConnection)

            Case GetType(ValidatePolling)
                objRepoResult = New ValidatePollRepository(objSpec, objConnection)

            Case GetType(ValidateGuidance)
                objRepoResult = New ValidateGuidanceRepository(objSpec, objConnection)

            Case GetType(Manufacturer)
                objRepoResult = New ManufacturerRepository(objSpec, objConnection)

            Case GetType(ManufacturerLinkInfo)
                objRepoResult = New ManufacturerLinkInfoRepository(objSpec, objConnection)

            Case GetType(LocalSuggestedValue)
                objRepoResult = New LocalSuggestedValueRepository(objSpec, objConnection)

            Case GetType(Contract)
                objRepoResult = New ContractRepository(objSpec, objConnection)

            Case GetType(ContractLinkInfo)
                objRepoResult = New ContractLinkInfoRepository(objSpec, objConnection)

            Case GetType(Schedule)
                objRepoResult = New ScheduleRepository(objSpec, objConnection)

            Case GetType(ScheduleLinkInfo)
                objRepoResult = New ScheduleLinkInfoRepository(objSpec, objConnection)
            Case GetType(JobDetails)
                objRepoResult = New JobDetailsRepository(objSpec, objConnection)
            Case GetType(DrawingAndDocument)
                objRepoResult = New DrawingAndDocumentRepository(objSpec, objConnection)
            Case GetType(DrawingAndDocumentLinkInfo)
                objRepoResult = New DrawingAndDocumentLinkInfoRepository(objSpec, objConnection)
            Case GetType(Space)
                objRepoResult = New SpaceRepository(objSpec, objConnection)
            Case GetType(SpaceEntityLinkInfo)
                objRepoResult = New SpaceEntityLinkInfoRepository(objSpec, objConnection)
            Case GetType(PrintReport)
                objRepoResult = New PrintReportRepository(objSpec, objConnection)

            ' Reached for any type without a case, including indirect Entity descendants. The
            ' message does not name the type, so callers that need it must log objType themselves.
            Case Else
                Throw New ArgumentException("Cannot find repository for specified type of object")
        End Select
        ' Returned as Object; a cast to the wrong repository type fails in the caller, not here.
        Return objRepoResult
    End Function

#End Region

End Class
