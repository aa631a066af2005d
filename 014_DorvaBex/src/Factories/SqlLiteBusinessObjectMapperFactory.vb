Imports System
Imports System.Runtime.InteropServices
Imports System.Linq
Imports DorvaBex.Domain
Namespace Factories
''' <summary>
''' Turns the current row of an IDataReader into one business object, with the mapper chosen by
''' FactoryType. Every mapper looks columns up by name, so the query feeding it must return columns
''' with exactly the names used here. A missing column makes Item throw, and each mapper logs that
''' and rethrows it as DorvaBexException with the original as InnerException.
''' </summary>
Public Class SqlLiteBusinessObjectMapperFactory
    Implements IBusinessObjectMapperFactory
    ''' <summary>
    ''' Chooses the mapper MapBusinessObject uses. It stays Nothing until FactoryType is set, so the
    ''' setter must run before the first MapBusinessObject call.
    ''' </summary>
    Private _objType As Type


    ''' <summary>
    ''' FactoryType is the only state the mapper keeps between calls. Callers set it once and then
    ''' call MapBusinessObject for each row. Later rows map to the same kind until FactoryType is
    ''' set again. Two callers that share one instance and set different types change each other's
    ''' mapping, because both read and write the single _objType field.
    ''' </summary>
    Public Property FactoryType() As Type Implements IBusinessObjectMapperFactory.FactoryType
        Get
            ' Returns the stored type, which can differ from what was set. After setting a direct
            ' subclass of Entity, this getter gives GetType(Entity).
            Return _objType
        End Get
        Set(value As Type)
            ' The field is overwritten before the BaseType test. value must not be Nothing:
            ' reading BaseType would then throw after the old type has already been lost.
            _objType = value

            ' If an Entity value is passed in, return GenericEntity
            ' So that specific entities are not created
            ' Apart from the base one
            If _objType.BaseType Is GetType(Entity) Then
                ' Example: SystemEntity is created as an Entity in MapEntity. If it derives
                ' directly from Entity, setting GetType(SystemEntity) stores GetType(Entity).
                ' MapBusinessObject then reaches MapEntity, which picks the subclass from the
                ' row's Type column, not from the type that was set. A type two or more levels
                ' below Entity keeps its own value. Unless it has a Case of its own,
                ' MapBusinessObject rejects it.
                _objType = GetType(Entity)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Generic mapper function - will attempt to map the object
    ''' to its specific type (set through the FactoryType) but can also be 
    ''' passed any other type tot he _objType member field
    ''' </summary>
    Public Function MapBusinessObject(objDALObject As IDataReader) As QUAVOVEXSpecObject _
         Implements IBusinessObjectMapperFactory.MapBusinessObject
        ' Matches on exact type equality, so a subclass of a listed type is not matched. The
        ' Entity case only catches entity subclasses because the FactoryType setter collapses them
        ' first. The reader must already sit on a row: nothing here calls Read, and each mapper
        ' reads only the current row.
        Select Case _objType
            ' Each Case compares the stored Type with one listed type through Type equality, so at
            ' most one branch can match and the order of the Cases does not change the result.
            ' Every branch passes the same reader straight to its mapper and returns that mapper's
            ' object through the QUAVOVEXSpecObject return type. No branch reads the reader
            ' itself.
            Case GetType(Classification)
                Return MapClassification(objDALObject)
            Case GetType(UserGuidance)
                Return MapUserGuidance(objDALObject)
            Case GetType(ClassificationItem)
                Return MapClassificationItem(objDALObject)
            Case GetType(ClassificationItemEntityLinkInfo)
                Return MapClassificationItemEntityLinkInfo(objDALObject)
            Case GetType(Contract)
                Return MapContract(objDALObject)
            Case GetType(ContractLinkInfo)
                Return MapContractLinkInfo(objDALObject)
            Case GetType(DrawingAndDocument)
                Return MapDrawingAndDocument(objDALObject)
            Case GetType(DrawingAndDocumentLinkInfo)
                Return MapDrawingAndDocumentLinkInfo(objDALObject)
            ' GetType(Entity) is the only Case that reaches MapEntity. The concrete subclass it
            ' returns is decided inside MapEntity from the row, so a caller that needs subclass
            ' members must test or cast the returned object itself.
            Case GetType(Entity)
                Return MapEntity(objDALObject)
            Case GetType(EntityParentSystemLinkInfo)
                Return MapEntityParentSystemLinkInfo(objDALObject)
            Case GetType(ExternalDocument)
                Return MapExternalDocument(objDALObject)
            Case GetType(Keyword)
                Return MapKeyword(objDALObject)
            Case GetType(KeywordLinkInfo)
                Return MapKeywordLinkInfo(objDALObject)
            ' MapLabel and MapLabelLinkInfo carry no Implements clause, so through the interface
            ' this Select is their only route. Because they are declared Public, code holding this
            ' class directly can also call them.
            Case GetType(Label)
                Return MapLabel(objDALObject)
            Case GetType(LabelLinkInfo)
                Return MapLabelLinkInfo(objDALObject)
            Case GetType(EntityReportLinkInfo)
                Return MapEntityReportLinkInfo(objDALObject)
            Case GetType(ObjectStore)
                Return MapObjectStore(objDALObject)
            Case GetType(Options)
                Return MapOptions(objDALObject)
            ' Report and PrintReport have separate Cases and mappers that look up different column
            ' sets. If FactoryType does not match the query, the chosen mapper asks for columns
            ' the reader lacks. Item then throws and the caller gets a DorvaBexException, not a
            ' wrong object.
            Case GetType(Report)
                Return MapReport(objDALObject)
            Case GetType(Schedule)
                Return MapSchedule(objDALObject)
            Case GetType(ScheduleLinkInfo)
                Return MapScheduleLinkInfo(objDALObject)
            Case GetType(SourceDocumentCILinkInfo)
                Return MapSourceDocumentCILinkInfo(objDALObject)
            Case GetType(SourceDocumentEntityLinkInfo)
                Return MapSourceDocumentEntityLinkInfo(objDALObject)
            ' SourceDocument and its two link types are distinct Types, each with its own mapper.
            ' Listing the link types first has no effect on matching, because each Case tests
            ' exact equality.
            Case GetType(SourceDocument)
                Return MapSourceDocument(objDALObject)
            Case GetType(Space)
                Return MapSpace(objDALObject)
            Case GetType(SpaceEntityLinkInfo)
                Return MapSpaceEntityLinkInfo(objDALObject)
            Case GetType(Specification)
                Return MapSpecification(objDALObject)
            ' The three Validate types are mapped independently. ValidateGuidance is the only
            ' mapper here that converts one column explicitly, with CLng, instead of relying on
            ' run-time conversion at assignment.
            Case GetType(ValidateAction)
                Return MapValidateAction(objDALObject)
            Case GetType(ValidatePolling)
                Return MapValidatePolling(objDALObject)
            Case GetType(ValidateGuidance)
                Return MapValidateGuidance(objDALObject)
            Case GetType(JobDetails)
                Return MapJobDetails(objDALObject)
            Case GetType(ManufacturerLinkInfo)
                Return MapManufacturerLinkInfo(objDALObject)
            Case GetType(LocalSuggestedValue)
                Return MapLocalSuggestedValue(objDALObject)
            Case GetType(Manufacturer)
                Return MapManufacturer(objDALObject)
            Case GetType(PrintReport)
                Return MapPrintReport(objDALObject)
            ' This branch also runs when FactoryType was never set. Nothing equals none of the
            ' listed types, and the message then reads Name on Nothing. The caller therefore
            ' receives a NullReferenceException, not the ArgumentException built below.
            Case Else
                ' An unlisted type is rejected here directly, without the logging and
                ' DorvaBexException wrapping that the individual mappers apply. Adding a business
                ' type needs both a Case here and its mapper.
                Throw New ArgumentException( _
                    String.Format("SqlLiteBusinessObjectMapperFactory - Cannot map a business object for object type: '{0}'", _objType.Name))
        End Select
    End Function

    ''' <summary>
    ''' Maps one Classification row. All six columns are optional and take the NULL defaults
    ''' described above.
    ''' </summary>
    Private Function MapClassification(objDALObject As IDataReader) As Classification Implements IBusinessObjectMapperFactory.MapClassification
        ' The Try covers construction and every column read. A missing column, a value that will
        ' not convert and an exception thrown by a property setter all end in the same Catch and
        ' the same wrapped exception.
        Try
            ' A new instance is built on every call and nothing is cached. Mapping the same row
            ' twice yields two separate objects that hold equal values.
            Dim objEntityInstance = New Classification
            With objEntityInstance
                ' Change notifications stay suppressed while stored values load and are switched
                ' back on only after the last field. If a field throws, the flag is left True, but
                ' the half-filled instance is dropped because the Catch rethrows. The mappers
                ' below that set SuppressPropertyChanged follow the same pattern.
                .SuppressPropertyChanged = True
                ' A NULL column becomes Nothing. For a reference-type property that stays Nothing,
                ' and for a value-type property it becomes the type's default (0, False,
                ' #1/1/0001#). A non-NULL value is passed as Object, so any conversion to the
                ' property's type happens at run time. A value that cannot convert throws
                ' InvalidCastException, which the Catch below handles.
                .ClassificationID = If(IsDBNull(objDALObject.Item("ClassificationID")), Nothing, objDALObject.Item("ClassificationID"))
                ' When a column is not NULL it is looked up by name twice, once for IsDBNull and
                ' once for the value. Both lookups see the same current row, so the test and the
                ' value always agree.
                .ClassificationName = If(IsDBNull(objDALObject.Item("ClassificationName")), Nothing, objDALObject.Item("ClassificationName"))
                .Source = If(IsDBNull(objDALObject.Item("Source")), Nothing, objDALObject.Item("Source"))
                .Edition = If(IsDBNull(objDALObject.Item("Edition")), Nothing, objDALObject.Item("Edition"))
                ' If EditionDate is a Date property and the provider returns text, VB's run-time
                ' conversion parses it under the current culture. Text that cannot be parsed that
                ' way throws InvalidCastException and ends in the Catch.
                .EditionDate = If(IsDBNull(objDALObject.Item("EditionDate")), Nothing, objDALObject.Item("EditionDate"))
                .GuidanceID = If(IsDBNull(objDALObject.Item("GuidanceID")), Nothing, objDALObject.Item("GuidanceID"))
                ' This is the last statement in the With block. Any field added to this mapper
                ' belongs above it, so that it also loads while notifications are suppressed.
                .SuppressPropertyChanged = False
            End With
            ' The Return sits inside the Try. Reaching it means every column above was read and
            ' assigned without an exception.
            Return objEntityInstance
        Catch ex As Exception
            ' Logging comes before wrapping, so the provider's message reaches the log even if a
            ' caller swallows the DorvaBexException. The original exception travels on as
            ' InnerException.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Classification. " & ex.Message)
            ' The outer message names only the target type, never the column. To find which column
            ' failed, a caller must read the InnerException, whose message comes from the reader
            ' or from the conversion.
            Throw New DorvaBexException("Could not map to biz.Classification", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one UserGuidance row. EntityID, KeywordID and ClassificationItemID are each read on
    ''' their own, and any of them may be NULL.
    ''' </summary>
    Private Function MapUserGuidance(objDALObject As IDataReader) As UserGuidance Implements IBusinessObjectMapperFactory.MapUserGuidance
        Try
            Dim objEntityInstance = New UserGuidance
            With objEntityInstance
                .SuppressPropertyChanged = True
                ' UserGuidanceID takes the NULL default like the other columns. A row with a NULL
                ' ID still yields an instance, with the ID left at Nothing or its type's default.
                .UserGuidanceID = If(IsDBNull(objDALObject.Item("UserGuidanceID")), Nothing, objDALObject.Item("UserGuidanceID"))
                .EntityID = If(IsDBNull(objDALObject.Item("EntityID")), Nothing, objDALObject.Item("EntityID"))
                .KeywordID = If(IsDBNull(objDALObject.Item("KeywordID")), Nothing, objDALObject.Item("KeywordID"))
                .ClassificationItemID = If(IsDBNull(objDALObject.Item("ClassificationItemID")), Nothing, objDALObject.Item("ClassificationItemID"))
                .Type = If(IsDBNull(objDALObject.Item("Type")), Nothing, objDALObject.Item("Type"))
                .ExternalURL = If(IsDBNull(objDALObject.Item("ExternalURL")), Nothing, objDALObject.Item("ExternalURL"))
                .BodyXml = If(IsDBNull(objDALObject.Item("BodyXml")), Nothing, objDALObject.Item("BodyXml"))
                ' If Priority is an Integer property and the column holds text such as "2", VB's
                ' run-time conversion turns it into 2. Text such as "high" throws
                ' InvalidCastException and ends in the Catch.
                .Priority = If(IsDBNull(objDALObject.Item("Priority")), Nothing, objDALObject.Item("Priority"))
                .AddedBy = If(IsDBNull(objDALObject.Item("AddedBy")), Nothing, objDALObject.Item("AddedBy"))
                .DateAdded = If(IsDBNull(objDALObject.Item("DateAdded")), Nothing, objDALObject.Item("DateAdded"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
                ' Private is written without brackets because it follows the dot of the With
                ' block. As a bare identifier it would need brackets, since it is a VB keyword.
                .Private = If(IsDBNull(objDALObject.Item("Private")), Nothing, objDALObject.Item("Private"))
                .UpdatedBy = If(IsDBNull(objDALObject.Item("UpdatedBy")), Nothing, objDALObject.Item("UpdatedBy"))
                .DateUpdated = If(IsDBNull(objDALObject.Item("DateUpdated")), Nothing, objDALObject.Item("DateUpdated"))
                .Important = If(IsDBNull(objDALObject.Item("Important")), Nothing, objDALObject.Item("Important"))
                .AddedByDID = If(IsDBNull(objDALObject.Item("AddedByDID")), Nothing, objDALObject.Item("AddedByDID"))
                .UpdatedByDID = If(IsDBNull(objDALObject.Item("UpdatedByDID")), Nothing, objDALObject.Item("UpdatedByDID"))
                ' Notation here belongs to the guidance row. MapClassificationItem reads a column
                ' of the same name into its own Notation property, and the two values are
                ' unrelated inside this class.
                .Notation = If(IsDBNull(objDALObject.Item("Notation")), Nothing, objDALObject.Item("Notation"))
                .SuppressPropertyChanged = False
            End With
            Return objEntityInstance
        Catch ex As Exception
            ' The log entry carries only ex.Message, not the stack trace. The full exception stays
            ' available to callers only through the InnerException of the DorvaBexException thrown
            ' next.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.UserGuidance. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.UserGuidance", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one ClassificationItem row. The parent item is read from the ParentID column.
    ''' </summary>
    Private Function MapClassificationItem(objDALObject As IDataReader) As ClassificationItem _
          Implements IBusinessObjectMapperFactory.MapClassificationItem
        Try
            Dim objEntityInstance = New ClassificationItem
            With objEntityInstance
                .SuppressPropertyChanged = True
                ' This column has no DBNull check, unlike every other field here, so the row's own
                ' ID is treated as required and no NULL default applies to it.
                .ClassificationItemID = objDALObject.Item("ClassificationItemID")
                .GuidanceID = If(IsDBNull(objDALObject.Item("GuidanceID")), Nothing,
                                objDALObject.Item("GuidanceID"))
                .Notation = If(IsDBNull(objDALObject.Item("Notation")), Nothing, objDALObject.Item("Notation"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
                .Description = If(IsDBNull(objDALObject.Item("Description")), Nothing, objDALObject.Item("Description"))
                ' The raw stored values for DescriptionStatus and Type go only to the properties
                ' with the Internal suffix. This mapper never writes the names without that
                ' suffix.
                .DescriptionStatusInternal = If(IsDBNull(objDALObject.Item("DescriptionStatus")), Nothing,
                                               objDALObject.Item("DescriptionStatus"))
                .TypeInternal = If(IsDBNull(objDALObject.Item("Type")), Nothing, objDALObject.Item("Type"))
                ' Under VB's run-time conversion, if Excluded is a Boolean property, a stored
                ' integer 0 gives False and 1 gives True. A NULL also gives False, so after
                ' mapping a NULL cannot be told apart from 0.
                .Excluded = If(IsDBNull(objDALObject.Item("Excluded")), Nothing, objDALObject.Item("Excluded"))
                ' SourceClassificationItemID is loaded as stored. The mapper does not look up the
                ' item it names or check that it exists.
                .SourceClassificationItemID = If(IsDBNull(objDALObject.Item("SourceClassificationItemID")), Nothing,
                                       objDALObject.Item("SourceClassificationItemID"))
                .CreatedDate = If(IsDBNull(objDALObject.Item("CreatedDate")), Nothing, objDALObject.Item("CreatedDate"))
                .LastQUAVOVEXValidatedDate = If(IsDBNull(objDALObject.Item("LastQUAVOVEXValidatedDate")), Nothing, objDALObject.Item("LastQUAVOVEXValidatedDate"))
                .LastOMValidatedDate = If(IsDBNull(objDALObject.Item("LastOMValidatedDate")), Nothing, objDALObject.Item("LastOMValidatedDate"))

                ' ClassificationID ties the item to a Classification row. MapClassification reads
                ' a column of the same name, so matching the two values is how an item is paired
                ' with its classification.
                .ClassificationID = If(IsDBNull(objDALObject.Item("ClassificationID")), Nothing,
                                       objDALObject.Item("ClassificationID"))
                ' The column is named ParentID although the property is
                ' ParentClassificationItemID. Any query feeding this mapper must expose it under
                ' that column name.
                .ParentClassificationItemID = If(IsDBNull(objDALObject.Item("ParentID")), Nothing, objDALObject.Item("ParentID"))

                .SuppressPropertyChanged = False
            End With
            Return objEntityInstance
        Catch ex As Exception
            ' The log text here starts with "Fetching mapping", while the exception text starts
            ' with "Could not map". To find this failure in the log, search for the phrase on this
            ' line, not for the exception message.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Fetching mapping to biz.classificationitem. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.classificationitem", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one row linking a classification item to an entity. Either ID comes back as Nothing or
    ''' default when its column is NULL.
    ''' </summary>
    Private Function MapClassificationItemEntityLinkInfo(objDALObject As IDataReader) As ClassificationItemEntityLinkInfo Implements IBusinessObjectMapperFactory.MapClassificationItemEntityLinkInfo
        ' Both IDs are read even when one of them is NULL, so a link with one side missing still
        ' produces an object. Callers that need both IDs must check them.
        Try
            Dim objEntityInstance = New ClassificationItemEntityLinkInfo
            With objEntityInstance
                .SuppressPropertyChanged = True
                .ClassificationItemID = If(IsDBNull(objDALObject.Item("ClassificationItemID")), Nothing, objDALObject.Item("ClassificationItemID"))
                .EntityID = If(IsDBNull(objDALObject.Item("EntityID")), Nothing, objDALObject.Item("EntityID"))
                .SuppressPropertyChanged = False
            End With
            Return objEntityInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.ClassificationItemEntityLinkInfo. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.ClassificationItemEntityLinkInfo", ex)
        End Try
    End Function

#Region "Map Contract, ContractItemLinkInfo, DrawingAndDocument, DrawingAndDocumentLinkInfo"
    ''' <summary>
    ''' Maps one Contract row: ID, number and name.
    ''' </summary>
    Private Function MapContract(objDALObject As IDataReader) As Contract Implements IBusinessObjectMapperFactory.MapContract
        Try
            Dim objEntityInstance = New Contract
            With objEntityInstance
                .SuppressPropertyChanged = True
                ' ContractNumber is read separately from ContractID. MapSpecification also reads a
                ' ContractNumber column into Specification, and nothing here relates the two.
                .ContractID = If(IsDBNull(objDALObject.Item("ContractID")), Nothing, objDALObject.Item("ContractID"))
                .ContractNumber = If(IsDBNull(objDALObject.Item("ContractNumber")), Nothing, objDALObject.Item("ContractNumber"))
                .ContractName = If(IsDBNull(objDALObject.Item("ContractName")), Nothing, objDALObject.Item("ContractName"))
                .SuppressPropertyChanged = False
            End With
            Return objEntityInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Contract. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Contract", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one row linking an entity to a contract, with its AlternativeNum.
    ''' </summary>
    Private Function MapContractLinkInfo(objDALObject As IDataReader) As ContractLinkInfo Implements IBusinessObjectMapperFactory.MapContractLinkInfo
        Try
            Dim objEntityInstance = New ContractLinkInfo
            With objEntityInstance
                .SuppressPropertyChanged = True
                ' The EntityID and ContractID pair read here is all that connects the link to an
                ' entity and a contract. The mapper does not look either of them up.
                .EntityID = If(IsDBNull(objDALObject.Item("EntityID")), Nothing, objDALObject.Item("EntityID"))
                .ContractID = If(IsDBNull(objDALObject.Item("ContractID")), Nothing, objDALObject.Item("ContractID"))
                ' AlternativeNum belongs to the link row, so one contract can carry a different
                ' value for each entity it is linked to.
                .AlternativeNum = If(IsDBNull(objDALObject.Item("AlternativeNum")), Nothing, objDALObject.Item("AlternativeNum"))
                .SuppressPropertyChanged = False
            End With
            Return objEntityInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.ContractLinkInfo. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.ContractLinkInfo", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one DrawingAndDocument row. Type and Purpose go to the TypeInternal and PurposeInternal
    ''' properties.
    ''' </summary>
    Private Function MapDrawingAndDocument(objDALObject As IDataReader) As DrawingAndDocument Implements IBusinessObjectMapperFactory.MapDrawingAndDocument
        Try
            Dim objEntityInstance = New DrawingAndDocument
            With objEntityInstance
                ' This mapper does not touch SuppressPropertyChanged. Each assignment runs with
                ' the flag at whatever value a new DrawingAndDocument starts with, and a field
                ' added here follows the same behaviour.
                .DocumentID = If(IsDBNull(objDALObject.Item("DocumentID")), Nothing, objDALObject.Item("DocumentID"))
                .Reference = If(IsDBNull(objDALObject.Item("Reference")), Nothing, objDALObject.Item("Reference"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
                .TypeInternal = If(IsDBNull(objDALObject.Item("Type")), Nothing, objDALObject.Item("Type"))
                .Location = If(IsDBNull(objDALObject.Item("Location")), Nothing, objDALObject.Item("Location"))
                .PurposeInternal = If(IsDBNull(objDALObject.Item("Purpose")), Nothing, objDALObject.Item("Purpose"))
            End With
            Return objEntityInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.DrawingAndDocument. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.DrawingAndDocument", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one row linking a document to a keyword.
    ''' </summary>
    Private Function MapDrawingAndDocumentLinkInfo(objDALObject As IDataReader) As DrawingAndDocumentLinkInfo Implements IBusinessObjectMapperFactory.MapDrawingAndDocumentLinkInfo
        Try
            Dim objEntityInstance = New DrawingAndDocumentLinkInfo
            With objEntityInstance
                .SuppressPropertyChanged = True
                ' DocumentID is the same column name that MapDrawingAndDocument reads, so a link
                ' can be matched to its document by that value. KeywordID refers to a row read by
                ' MapKeyword.
                .DocumentID = If(IsDBNull(objDALObject.Item("DocumentID")), Nothing, objDALObject.Item("DocumentID"))
                .KeywordID = If(IsDBNull(objDALObject.Item("KeywordID")), Nothing, objDALObject.Item("KeywordID"))
                .SuppressPropertyChanged = False
            End With
            Return objEntityInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.DrawingAndDocumentLinkInfo. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.DrawingAndDocumentLinkInfo", ex)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Builds the concrete Entity subclass named by the row's Type column, then fills the fields
    ''' shared by all entity types from the same row.
    ''' </summary>
    Private Function MapEntity(objDALObject As IDataReader) As Entity Implements IBusinessObjectMapperFactory.MapEntity
        ' Declared outside the Try so it can be returned after End Try. That return only runs when
        ' every field mapped, because the Catch always throws.
        Dim objEntityInstance As Entity = Nothing

        ' The type choice and the field loading share one Try. A Type value that fails to parse
        ' and a field value that fails to convert both reach the caller as the same
        ' DorvaBexException.
        Try
            'turn the string data from the db back into enum and then switch on the enum type wanted
            If Not IsDBNull(objDALObject.Item("Type")) Then
                ' Enum.Parse here is case-sensitive and takes either a member name or a numeric
                ' string. "Execution" gives an ExecutionEntity. A numeric string such as "99" that
                ' names no member still parses and lands in Case Else as a GenericEntity. Text
                ' that matches no member throws ArgumentException, which reaches the caller as the
                ' DorvaBexException below.
                Dim enumValue As Object = [Enum].Parse(GetType(Entity.enumEntityType), CStr(objDALObject.Item("Type")))
                ' enumValue is boxed as Object, so each Case Is = is a run-time comparison against
                ' the enum constant. A new member of Entity.enumEntityType needs its own Case
                ' here, or rows carrying it load as GenericEntity.
                Select Case enumValue

                    ' Each Case only creates the instance and sets no field of its own. The shared
                    ' With block below then fills every subclass the same way.
                    Case Is = Entity.enumEntityType.SystemOutline
                        objEntityInstance = New SystemEntity
                    Case Is = Entity.enumEntityType.SystemPerformance
                        objEntityInstance = New SystemPerformanceEntity
                    Case Is = Entity.enumEntityType.ManufacturerProduct
                        objEntityInstance = New ManufacturerProductEntity
                    Case Is = Entity.enumEntityType.Fabrication
                        objEntityInstance = New FabricationEntity
                    Case Is = Entity.enumEntityType.Execution
                        objEntityInstance = New ExecutionEntity
                    Case Is = Entity.enumEntityType.SystemCompletion
                        objEntityInstance = New SystemCompletionEntity
                    Case Is = Entity.enumEntityType.FacilitiesManagement
                        objEntityInstance = New FacilitiesManagementEntity
                    Case Is = Entity.enumEntityType.Preliminary
                        objEntityInstance = New PreliminaryEntity
                    ' Any parsed value not listed above ends here as a GenericEntity, not as an
                    ' error.
                    Case Else
                        ' A GenericEntity created here and one created in the Else branch below
                        ' cannot be told apart once mapping ends. Only the Type column, if read
                        ' again, shows which path was taken.
                        objEntityInstance = New GenericEntity
                End Select
            Else
                'Default to a Generic Entity (Always needed as no default type exists with sql lite
                ' if the entity is imported from quavovex8)
                objEntityInstance = New GenericEntity
            End If

            ' The concrete subclass is fixed before this block and the variable is typed Entity,
            ' so only members Entity exposes can be set here. A field that only a subclass carries
            ' would have to be set inside its matching Case.
            With objEntityInstance
                ' Suppression is switched on only after the subclass is built. Any work the
                ' subclass constructor does therefore runs outside suppression.
                .SuppressPropertyChanged = True
                .AnnotationText = If(IsDBNull(objDALObject.Item("AnnotationText")), Nothing, objDALObject.Item("AnnotationText"))
                .BodyLastModifiedDate = If(IsDBNull(objDALObject.Item("BodyLastModifiedDate")), Nothing, objDALObject.Item("BodyLastModifiedDate"))
                .BodyXml = If(IsDBNull(objDALObject.Item("BodyXml")), Nothing, objDALObject.Item("BodyXml"))
                .CostGuidanceID = If(IsDBNull(objDALObject.Item("CostGuidanceID")), Nothing, objDALObject.Item("CostGuidanceID"))
                .CreatedDate = If(IsDBNull(objDALObject.Item("CreatedDate")), Nothing, objDALObject.Item("CreatedDate"))
                .CreatedUserID = If(IsDBNull(objDALObject.Item("CreatedUserID")), Nothing, objDALObject.Item("CreatedUserID"))
                ' EntityID takes the NULL default like every other column here, so a row without
                ' an ID still maps. The subclass choice above never depends on it.
                .EntityID = If(IsDBNull(objDALObject.Item("EntityID")), Nothing, objDALObject.Item("EntityID"))
                .GuidanceID = If(IsDBNull(objDALObject.Item("GuidanceID")), Nothing, objDALObject.Item("GuidanceID"))
                .IdentifierTextValue = If(IsDBNull(objDALObject.Item("IdentifierTextValue")), Nothing, objDALObject.Item("IdentifierTextValue"))
                .IfcEntityID = If(IsDBNull(objDALObject.Item("IfcEntityID")), Nothing, objDALObject.Item("IfcEntityID"))
                ' IfcGUID is also read, under the same column name, by MapSpace. The two values
                ' are assigned independently, and nothing here checks them against each other.
                .IfcGUID = If(IsDBNull(objDALObject.Item("IfcGUID")), Nothing, objDALObject.Item("IfcGUID"))
                .IfcIdentifierName = If(IsDBNull(objDALObject.Item("IfcIdentifierName")), Nothing, objDALObject.Item("IfcIdentifierName"))
                .IfcIdentifierValue = If(IsDBNull(objDALObject.Item("IfcIdentifierValue")), Nothing, objDALObject.Item("IfcIdentifierValue"))
                .IsClassificationVisible = If(IsDBNull(objDALObject.Item("IsClassificationVisible")), Nothing, objDALObject.Item("IsClassificationVisible"))
                .LastModifiedDate = If(IsDBNull(objDALObject.Item("LastModifiedDate")), Nothing, objDALObject.Item("LastModifiedDate"))
                .LastModifiedQUAVOVEXAuthorID = If(IsDBNull(objDALObject.Item("LastModifiedQUAVOVEXAuthorID")), Nothing, objDALObject.Item("LastModifiedQUAVOVEXAuthorID"))
                .LastModifiedQUAVOVEXEditorID = If(IsDBNull(objDALObject.Item("LastModifiedQUAVOVEXEditorID")), Nothing, objDALObject.Item("LastModifiedQUAVOVEXEditorID"))
                .LastModifiedUserID = If(IsDBNull(objDALObject.Item("LastModifiedUserID")), Nothing, objDALObject.Item("LastModifiedUserID"))
                .LinkedClauseID = If(IsDBNull(objDALObject.Item("LinkedClauseID")), Nothing, objDALObject.Item("LinkedClauseID"))
                ' QUAVOVEXPlusID is also the column name MapManufacturer reads into Manufacturer.
                ' Each mapper only copies its own row's value.
                .QUAVOVEXPlusID = If(IsDBNull(objDALObject.Item("QUAVOVEXPlusID")), Nothing, objDALObject.Item("QUAVOVEXPlusID"))
                .QUAVOVEXPublicationLabel = If(IsDBNull(objDALObject.Item("QUAVOVEXPublicationLabel")), Nothing, objDALObject.Item("QUAVOVEXPublicationLabel"))
                .PreviousClauseID = If(IsDBNull(objDALObject.Item("PreviousClauseID")), Nothing, objDALObject.Item("PreviousClauseID"))
                ' If SortOrder is an Integer property, a stored 3 becomes 3. A stored value beyond
                ' that type's range, such as 3000000000, throws OverflowException during
                ' conversion, which the Catch also wraps.
                .SortOrder = If(IsDBNull(objDALObject.Item("SortOrder")), Nothing, objDALObject.Item("SortOrder"))
                .Excluded = If(IsDBNull(objDALObject.Item("Excluded")), Nothing, objDALObject.Item("Excluded"))
                ' The five status columns are read one by one into Status01 to Status05. A sixth
                ' status needs its own line here, because nothing loops over them.
                .Status01 = If(IsDBNull(objDALObject.Item("Status01")), Nothing, objDALObject.Item("Status01"))
                .Status02 = If(IsDBNull(objDALObject.Item("Status02")), Nothing, objDALObject.Item("Status02"))
                .Status03 = If(IsDBNull(objDALObject.Item("Status03")), Nothing, objDALObject.Item("Status03"))
                .Status04 = If(IsDBNull(objDALObject.Item("Status04")), Nothing, objDALObject.Item("Status04"))
                .Status05 = If(IsDBNull(objDALObject.Item("Status05")), Nothing, objDALObject.Item("Status05"))
                .Suffix = If(IsDBNull(objDALObject.Item("Suffix")), Nothing, objDALObject.Item("Suffix"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
                .SourceEntityID = If(IsDBNull(objDALObject.Item("SourceEntityID")), Nothing, objDALObject.Item("SourceEntityID"))
                .OfficeMasterID = If(IsDBNull(objDALObject.Item("OfficeMasterID")), Nothing, objDALObject.Item("OfficeMasterID"))
                .IsHeading = If(IsDBNull(objDALObject.Item("IsHeading")), Nothing, objDALObject.Item("IsHeading"))
                .IsUserClause = If(IsDBNull(objDALObject.Item("IsUserClause")), Nothing, objDALObject.Item("IsUserClause"))
                .IsTemporaryValidate = If(IsDBNull(objDALObject.Item("IsTemporaryValidate")), Nothing, objDALObject.Item("IsTemporaryValidate"))
                ' ValidatePollingID is the column name MapValidatePolling reads for its own ID, so
                ' an entity can be paired with its polling row by equal values.
                .ValidatePollingID = If(IsDBNull(objDALObject.Item("ValidatePollingID")), Nothing, objDALObject.Item("ValidatePollingID"))
                .CreatedDateQUAVOVEX = If(IsDBNull(objDALObject.Item("CreatedDateQUAVOVEX")), Nothing, objDALObject.Item("CreatedDateQUAVOVEX"))
                .LastQUAVOVEXValidatedDate = If(IsDBNull(objDALObject.Item("LastQUAVOVEXValidatedDate")), Nothing, objDALObject.Item("LastQUAVOVEXValidatedDate"))
                .LastOMValidatedDate = If(IsDBNull(objDALObject.Item("LastOMValidatedDate")), Nothing, objDALObject.Item("LastOMValidatedDate"))
                ' PrimaryClassificationItemID and PrimarySourceDocumentID are loaded as stored.
                ' MapKeyword reads PrimarySourceDocumentID under the same name, and neither mapper
                ' checks the referenced row.
                .PrimaryClassificationItemID = If(IsDBNull(objDALObject.Item("PrimaryClassificationItemID")), Nothing, objDALObject.Item("PrimaryClassificationItemID"))
                .PrimarySourceDocumentID = If(IsDBNull(objDALObject.Item("PrimarySourceDocumentID")), Nothing, objDALObject.Item("PrimarySourceDocumentID"))
                .SuppressPropertyChanged = False
            End With
        Catch ex As Exception
            ' When the Type text does not parse, this entry records the message from Enum.Parse
            ' about the value, ahead of the fixed text. That is where the bad value shows up in
            ' the log.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.entity. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.entity", ex)
        End Try
        ' Only reached after the Try completes, so objEntityInstance is never Nothing here. Both
        ' branches of the If assign it before the With block runs, and Case Else covers every
        ' parsed value.
        Return objEntityInstance
    End Function

    ''' <summary>
    ''' Public and not bound to the interface, so besides MapBusinessObject it can be called
    ''' directly on this class. Each mapper in this class declared Public without Implements is
    ''' reachable the same way.
    ''' </summary>
    Public Function MapEntityParentSystemLinkInfo(objDALObject As IDataReader) As EntityParentSystemLinkInfo Implements IBusinessObjectMapperFactory.MapEntityParentSystemLinkInfo
        ' Despite the summary above, this mapper does carry an Implements clause. It is reached
        ' both through the interface and directly, because it is Public.
        Try
            Dim objEntityInstance = New EntityParentSystemLinkInfo
            With objEntityInstance
                .SuppressPropertyChanged = True
                .EntityID = If(IsDBNull(objDALObject.Item("EntityID")), Nothing, objDALObject.Item("EntityID"))
                ' SystemID holds the ID of the parent system entity named in the link. It is
                ' loaded as stored, without checking that the row exists or is a system.
                .SystemID = If(IsDBNull(objDALObject.Item("SystemID")), Nothing, objDALObject.Item("SystemID"))
                ' This link reads a column named IsExcluded, while the other link mappers read one
                ' named Excluded. The query must return the name used on this line.
                .IsExcluded = If(IsDBNull(objDALObject.Item("IsExcluded")), Nothing, objDALObject.Item("IsExcluded"))
                .SuppressPropertyChanged = False
            End With
            Return objEntityInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.EntityParentSystemLinkInfo. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.EntityParentSystemLinkInfo", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one ExternalDocument row. Column names in this mapper are lower camel case, unlike most
    ''' other tables read by this class.
    ''' </summary>
    Private Function MapExternalDocument(objDALObject As IDataReader) As ExternalDocument Implements IBusinessObjectMapperFactory.MapExternalDocument
        Try
            Dim objExternalDocumentInstance = New ExternalDocument
            With objExternalDocumentInstance
                .SuppressPropertyChanged = True
                ' Lookups use the lower camel spelling. Whether a reader matches other casings
                ' depends on that reader's own name comparison, so keep the query's aliases
                ' exactly as written here.
                .ExternalDocumentID = If(IsDBNull(objDALObject.Item("externalDocumentId")), Nothing, objDALObject.Item("externalDocumentId"))
                .ReferenceID = If(IsDBNull(objDALObject.Item("referenceID")), Nothing, objDALObject.Item("referenceID"))
                .LinkID = If(IsDBNull(objDALObject.Item("linkId")), Nothing, objDALObject.Item("linkId"))
                .VisibleText = If(IsDBNull(objDALObject.Item("visibleText")), Nothing, objDALObject.Item("visibleText"))
                .SourceDB = If(IsDBNull(objDALObject.Item("sourceDB")), Nothing, objDALObject.Item("sourceDB"))
                .ReferenceID = If(IsDBNull(objDALObject.Item("referenceID")), Nothing, objDALObject.Item("referenceID"))
                .Tpe = If(IsDBNull(objDALObject.Item("tpe")), Nothing, objDALObject.Item("tpe"))
                .Tpe2 = If(IsDBNull(objDALObject.Item("tpe2")), Nothing, objDALObject.Item("tpe2"))
                ' The four key columns groupKey, subGroupKey, workSectionKey and clauseKey are
                ' loaded independently. Any subset of them may be NULL without affecting the
                ' others.
                .GroupKey = If(IsDBNull(objDALObject.Item("groupKey")), Nothing, objDALObject.Item("groupKey"))
                .SubGroupKey = If(IsDBNull(objDALObject.Item("subGroupKey")), Nothing, objDALObject.Item("subGroupKey"))
                .WorkSectionKey = If(IsDBNull(objDALObject.Item("workSectionKey")), Nothing, objDALObject.Item("workSectionKey"))
                .ClauseKey = If(IsDBNull(objDALObject.Item("clauseKey")), Nothing, objDALObject.Item("clauseKey"))
                .Location = If(IsDBNull(objDALObject.Item("location")), Nothing, objDALObject.Item("location"))
                .SuppressPropertyChanged = False
            End With
            Return objExternalDocumentInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.ExternalDocument. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.ExternalDocument", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one Keyword row. Every column, including KeywordID, takes the NULL defaults.
    ''' </summary>
    Private Function MapKeyword(objDALObject As IDataReader) As Keyword Implements IBusinessObjectMapperFactory.MapKeyword
        Try
            Dim keywordEntityInstance = New Keyword
            With keywordEntityInstance
                .SuppressPropertyChanged = True
                ' Columns are read in the order written, so Constraint is the first one checked.
                ' If several columns are absent, the first one stops the mapping and later columns
                ' are never read.
                .Constraint = If(IsDBNull(objDALObject.Item("Constraint")), Nothing, objDALObject.Item("Constraint"))
                .GuidanceID = If(IsDBNull(objDALObject.Item("GuidanceID")), Nothing, objDALObject.Item("GuidanceID"))
                .IsEditableByDefault = If(IsDBNull(objDALObject.Item("IsEditableByDefault")), Nothing, objDALObject.Item("IsEditableByDefault"))
                .Status01 = If(IsDBNull(objDALObject.Item("Status01")), Nothing, objDALObject.Item("Status01"))
                .Status02 = If(IsDBNull(objDALObject.Item("Status02")), Nothing, objDALObject.Item("Status02"))
                .Status03 = If(IsDBNull(objDALObject.Item("Status03")), Nothing, objDALObject.Item("Status03"))
                .Status04 = If(IsDBNull(objDALObject.Item("Status04")), Nothing, objDALObject.Item("Status04"))
                .Status05 = If(IsDBNull(objDALObject.Item("Status05")), Nothing, objDALObject.Item("Status05"))
                .Excluded = If(IsDBNull(objDALObject.Item("Excluded")), Nothing, objDALObject.Item("Excluded"))
                .QUAVOVEXKeywordID = If(IsDBNull(objDALObject.Item("QUAVOVEXKeywordID")), Nothing, objDALObject.Item("QUAVOVEXKeywordID"))
                .KeywordID = If(IsDBNull(objDALObject.Item("KeywordID")), Nothing, objDALObject.Item("KeywordID"))
                .KeywordName = If(IsDBNull(objDALObject.Item("KeywordName")), Nothing, objDALObject.Item("KeywordName"))
                .KeywordValue = If(IsDBNull(objDALObject.Item("KeywordValue")), Nothing, objDALObject.Item("KeywordValue"))
                .SelectionMode = If(IsDBNull(objDALObject.Item("SelectionMode")), Nothing, objDALObject.Item("SelectionMode"))
                .SortOrder = If(IsDBNull(objDALObject.Item("SortOrder")), Nothing, objDALObject.Item("SortOrder"))
                .HasSVals = If(IsDBNull(objDALObject.Item("HasSVals")), Nothing, objDALObject.Item("HasSVals"))
                ' The KeywordType column goes to InternalKeywordType, not to a property named
                ' after the column.
                .InternalKeywordType = If(IsDBNull(objDALObject.Item("KeywordType")), Nothing, objDALObject.Item("KeywordType"))
                .LastModifiedQUAVOVEXAuthorID = If(IsDBNull(objDALObject.Item("LastModifiedQUAVOVEXAuthorID")), Nothing, objDALObject.Item("LastModifiedQUAVOVEXAuthorID"))
                .LastModifiedQUAVOVEXEditorID = If(IsDBNull(objDALObject.Item("LastModifiedQUAVOVEXEditorID")), Nothing, objDALObject.Item("LastModifiedQUAVOVEXEditorID"))
                .LastModifiedUserID = If(IsDBNull(objDALObject.Item("LastModifiedUserID")), Nothing, objDALObject.Item("LastModifiedUserID"))
                .LastModifiedDate = If(IsDBNull(objDALObject.Item("LastModifiedDate")), Nothing, objDALObject.Item("LastModifiedDate"))
                ' NumericValue and DateValue are separate columns beside KeywordValue. The mapper
                ' loads all three and does not choose between them by KeywordType.
                .NumericValue = If(IsDBNull(objDALObject.Item("NumericValue")), Nothing, objDALObject.Item("NumericValue"))
                .DateValue = If(IsDBNull(objDALObject.Item("DateValue")), Nothing, objDALObject.Item("DateValue"))
                .IsComponent = If(IsDBNull(objDALObject.Item("IsComponent")), Nothing, objDALObject.Item("IsComponent"))
                .IsIdentifier = If(IsDBNull(objDALObject.Item("IsIdentifier")), Nothing, objDALObject.Item("IsIdentifier"))
                .SourceKeywordID = If(IsDBNull(objDALObject.Item("SourceKeywordID")), Nothing, objDALObject.Item("SourceKeywordID"))
                .AuthEnvID = If(IsDBNull(objDALObject.Item("AuthEnvID")), Nothing, objDALObject.Item("AuthEnvID"))
                .IsTemporaryValidate = If(IsDBNull(objDALObject.Item("IsTemporaryValidate")), Nothing, objDALObject.Item("IsTemporaryValidate"))
                .ValidatePollingID = If(IsDBNull(objDALObject.Item("ValidatePollingID")), Nothing, objDALObject.Item("ValidatePollingID"))
                .OfficeMasterID = If(IsDBNull(objDALObject.Item("OfficeMasterID")), Nothing, objDALObject.Item("OfficeMasterID"))
                .CreatedDate = If(IsDBNull(objDALObject.Item("CreatedDate")), Nothing, objDALObject.Item("CreatedDate"))
                .CompilerID = If(IsDBNull(objDALObject.Item("CompilerID")), Nothing, objDALObject.Item("CompilerID"))
                .LastQUAVOVEXValidatedDate = If(IsDBNull(objDALObject.Item("LastQUAVOVEXValidatedDate")), Nothing, objDALObject.Item("LastQUAVOVEXValidatedDate"))
                .LastOMValidatedDate = If(IsDBNull(objDALObject.Item("LastOMValidatedDate")), Nothing, objDALObject.Item("LastOMValidatedDate"))
                ' ParentEntityID and ParentKeywordID are both loaded. Either or both may be NULL,
                ' and the mapper does not require exactly one of them to be set.
                .ParentEntityID = If(IsDBNull(objDALObject.Item("ParentEntityID")), Nothing, objDALObject.Item("ParentEntityID"))
                .ParentKeywordID = If(IsDBNull(objDALObject.Item("ParentKeywordID")), Nothing, objDALObject.Item("ParentKeywordID"))
                .PrimarySourceDocumentID = If(IsDBNull(objDALObject.Item("PrimarySourceDocumentID")), Nothing, objDALObject.Item("PrimarySourceDocumentID"))
                .SuppressPropertyChanged = False
            End With
            Return keywordEntityInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Keyword. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Keyword", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one link from a parent keyword to a child entity. The link carries its own SortOrder
    ''' and Excluded values.
    ''' </summary>
    Private Function MapKeywordLinkInfo(objDALObject As IDataReader) As KeywordLinkInfo Implements IBusinessObjectMapperFactory.MapKeywordLinkInfo
        Try
            Dim objKeywordLinkInfoInstance = New KeywordLinkInfo
            With objKeywordLinkInfoInstance
                .SuppressPropertyChanged = True
                ' ChildEntityID and ParentKeywordID join a keyword to an entity below it. The
                ' link's SortOrder and Excluded are read from this row, apart from the same-named
                ' values MapKeyword and MapEntity load for the rows themselves.
                .ChildEntityID = If(IsDBNull(objDALObject.Item("ChildEntityID")), Nothing, objDALObject.Item("ChildEntityID"))
                .Excluded = If(IsDBNull(objDALObject.Item("Excluded")), Nothing, objDALObject.Item("Excluded"))
                .ParentKeywordID = If(IsDBNull(objDALObject.Item("ParentKeywordID")), Nothing, objDALObject.Item("ParentKeywordID"))
                .LinkTitle = If(IsDBNull(objDALObject.Item("LinkTitle")), Nothing, objDALObject.Item("LinkTitle"))
                .SortOrder = If(IsDBNull(objDALObject.Item("SortOrder")), Nothing, objDALObject.Item("SortOrder"))
                .SuppressPropertyChanged = False
            End With
            Return objKeywordLinkInfoInstance

        Catch ex As Exception
            ' The messages here name domain.LinkKeywordToEntity beside the target type. That
            ' wording appears only in the text, and this class references no such type.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map domain.LinkKeywordToEntity to biz.KeywordLinkInfo. " & ex.Message)
            Throw New DorvaBexException("Could not map domain.LinkKeywordToEntity to biz.KeywordLinkInfo", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one Label row.
    ''' </summary>
    Public Function MapLabel(objDALObject As IDataReader) As Label
        Try
            Dim objLabelInstance = New Label
            With objLabelInstance
                .SuppressPropertyChanged = True
                .LabelID = If(IsDBNull(objDALObject.Item("LabelID")), Nothing, objDALObject.Item("LabelID"))
                .Reason = If(IsDBNull(objDALObject.Item("Reason")), Nothing, objDALObject.Item("Reason"))
                ' RIBAPlanOfWorkStage is read under the same column name by MapSpecification. A
                ' label's value is copied from its own row and is never compared with the
                ' specification's.
                .RIBAPlanOfWorkStage = If(IsDBNull(objDALObject.Item("RIBAPlanOfWorkStage")), Nothing, objDALObject.Item("RIBAPlanOfWorkStage"))
                .CreatedUserID = If(IsDBNull(objDALObject.Item("CreatedUserID")), Nothing, objDALObject.Item("CreatedUserID"))
                .SnapshotLocation = If(IsDBNull(objDALObject.Item("SnapshotLocation")), Nothing, objDALObject.Item("SnapshotLocation"))
                ' The lookup is spelled BodyXML here and in MapLabelLinkInfo and MapSpace, but
                ' BodyXml in MapEntity and MapUserGuidance. Each string must match what its own
                ' query returns.
                .BodyXML = If(IsDBNull(objDALObject.Item("BodyXML")), Nothing, objDALObject.Item("BodyXML"))
                .Prefix = If(IsDBNull(objDALObject.Item("Prefix")), Nothing, objDALObject.Item("Prefix"))
                .ForDocument = If(IsDBNull(objDALObject.Item("ForDocument")), Nothing, objDALObject.Item("ForDocument"))
                ' The column named Label is read into bdy. Renaming either the column or the
                ' property breaks this line.
                .bdy = If(IsDBNull(objDALObject.Item("Label")), Nothing, objDALObject.Item("Label"))
                .DateCreated = If(IsDBNull(objDALObject.Item("DateCreated")), Nothing, objDALObject.Item("DateCreated"))
                .Size = If(IsDBNull(objDALObject.Item("Size")), Nothing, objDALObject.Item("Size"))
                .SuppressPropertyChanged = False
            End With
            Return objLabelInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.label. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.label", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one link between an entity and a label. Number, Suffix, Title and BodyXML belong to the
    ''' link row, not to the label.
    ''' </summary>
    Public Function MapLabelLinkInfo(objDALObject As IDataReader) As LabelLinkInfo
        Try
            Dim objLabelLinkInfoInstance = New LabelLinkInfo
            With objLabelLinkInfoInstance
                .SuppressPropertyChanged = True
                .EntityID = If(IsDBNull(objDALObject.Item("EntityID")), Nothing, objDALObject.Item("EntityID"))
                .LabelID = If(IsDBNull(objDALObject.Item("LabelID")), Nothing, objDALObject.Item("LabelID"))
                .Status = If(IsDBNull(objDALObject.Item("Status")), Nothing, objDALObject.Item("Status"))
                .LastModifiedDate = If(IsDBNull(objDALObject.Item("LastModifiedDate")), Nothing, objDALObject.Item("LastModifiedDate"))
                .BodyLastModifiedDate = If(IsDBNull(objDALObject.Item("BodyLastModifiedDate")), Nothing, objDALObject.Item("BodyLastModifiedDate"))
                ' IsDeleted is loaded like any other flag, so deleted links are returned too. Any
                ' filtering of them has to happen in the query or in the caller.
                .IsDeleted = If(IsDBNull(objDALObject.Item("IsDeleted")), Nothing, objDALObject.Item("IsDeleted"))
                .Number = If(IsDBNull(objDALObject.Item("Number")), Nothing, objDALObject.Item("Number"))
                .Suffix = If(IsDBNull(objDALObject.Item("Suffix")), Nothing, objDALObject.Item("Suffix"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
                .IsNumberVisible = If(IsDBNull(objDALObject.Item("IsNumberVisible")), Nothing, objDALObject.Item("IsNumberVisible"))
                .LastModifiedUserID = If(IsDBNull(objDALObject.Item("LastModifiedUserID")), Nothing, objDALObject.Item("LastModifiedUserID"))
                .BodyXML = If(IsDBNull(objDALObject.Item("BodyXML")), Nothing, objDALObject.Item("BodyXML"))
                ' Identifier is filled from the IdentifierTextValue column, the same column
                ' MapEntity reads into IdentifierTextValue. The link query must select it under
                ' that name.
                .Identifier = If(IsDBNull(objDALObject.Item("IdentifierTextValue")), Nothing, objDALObject.Item("IdentifierTextValue"))

                .SuppressPropertyChanged = False
            End With
            Return objLabelLinkInfoInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.labelLinkInfo. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.labelLinkInfo", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one Report row.
    ''' </summary>
    Public Function MapReport(objDALObject As IDataReader) As Report
        Try
            Dim objReportInstance = New Report
            With objReportInstance
                .SuppressPropertyChanged = True
                .ReportID = If(IsDBNull(objDALObject.Item("ReportID")), Nothing, objDALObject.Item("ReportID"))
                ' ReportEnum is assigned as stored. This mapper converts nothing beyond VB's
                ' run-time conversion at assignment, and does not check the value against any
                ' enum.
                .ReportEnum = If(IsDBNull(objDALObject.Item("ReportEnum")), Nothing, objDALObject.Item("ReportEnum"))
                .CreatedUserID = If(IsDBNull(objDALObject.Item("CreatedUserID")), Nothing, objDALObject.Item("CreatedUserID"))
                .LastModifiedUserID = If(IsDBNull(objDALObject.Item("LastModifiedUserID")), Nothing, objDALObject.Item("LastModifiedUserID"))
                .CreatedDate = If(IsDBNull(objDALObject.Item("CreatedDate")), Nothing, objDALObject.Item("CreatedDate"))
                ' Report looks the column up as LastModifedDate, while MapPrintReport reads
                ' LastModifiedDate into a property of the same spelling as this one. Each string
                ' must match the column its own query returns.
                .LastModifedDate = If(IsDBNull(objDALObject.Item("LastModifedDate")), Nothing, objDALObject.Item("LastModifedDate"))
                .SuppressPropertyChanged = False
            End With
            Return objReportInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Report. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Report", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one link between an entity and a report.
    ''' </summary>
    Public Function MapEntityReportLinkInfo(objDALObject As IDataReader) As EntityReportLinkInfo
        Try
            Dim objEntityReportLinkInfoInstance = New EntityReportLinkInfo
            With objEntityReportLinkInfoInstance
                .SuppressPropertyChanged = True
                ' ReportID here matches the column MapReport reads for its own ID, so a link is
                ' paired with its report by equal values.
                .ReportID = If(IsDBNull(objDALObject.Item("ReportID")), Nothing, objDALObject.Item("ReportID"))
                .EntityID = If(IsDBNull(objDALObject.Item("EntityID")), Nothing, objDALObject.Item("EntityID"))
                .SuppressPropertyChanged = False
            End With
            Return objEntityReportLinkInfoInstance
        Catch ex As Exception
            ' The log and exception text here read biz.Report, as in MapReport and MapPrintReport.
            ' The logged text alone does not show which of the three failed; the inner exception
            ' does.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Report. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Report", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one PrintReport row, with its XML held as read.
    ''' </summary>
    Public Function MapPrintReport(objDALObject As IDataReader) As PrintReport
        Try
            Dim objPrintReportInstance = New PrintReport
            With objPrintReportInstance
                .SuppressPropertyChanged = True
                .ReportID = If(IsDBNull(objDALObject.Item("ReportID")), Nothing, objDALObject.Item("ReportID"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
                ' XML is assigned exactly as read. The mapper does not parse or check it, so
                ' malformed XML still maps and any failure shows up only where the value is later
                ' used.
                .XML = If(IsDBNull(objDALObject.Item("XML")), Nothing, objDALObject.Item("XML"))
                .CreatedUserID = If(IsDBNull(objDALObject.Item("CreatedUserID")), Nothing, objDALObject.Item("CreatedUserID"))
                .CreatedDate = If(IsDBNull(objDALObject.Item("CreatedDate")), Nothing, objDALObject.Item("CreatedDate"))
                .LastModifiedUserID = If(IsDBNull(objDALObject.Item("LastModifiedUserID")), Nothing, objDALObject.Item("LastModifiedUserID"))
                .LastModifedDate = If(IsDBNull(objDALObject.Item("LastModifiedDate")), Nothing, objDALObject.Item("LastModifiedDate"))
                .SuppressPropertyChanged = False
            End With
            Return objPrintReportInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Report. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Report", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one ObjectStore row. Content is assigned as read from the reader.
    ''' </summary>
    Private Function MapObjectStore(objDALObject As IDataReader) As ObjectStore Implements IBusinessObjectMapperFactory.MapObjectStore
        Try
            ' Like MapDrawingAndDocument and MapSpace, this mapper never touches
            ' SuppressPropertyChanged. Every assignment below runs with the flag as a new
            ' ObjectStore leaves it.
            Dim objectstoreInstance = New ObjectStore
            With objectstoreInstance
                .ObjectID = If(IsDBNull(objDALObject.Item("ObjectID")), Nothing, objDALObject.Item("ObjectID"))
                ' Content gets whatever object the reader returns for the column, passed through
                ' VB's run-time conversion at assignment. This mapper does no decoding or length
                ' check of its own.
                .Content = If(IsDBNull(objDALObject.Item("Content")), Nothing, objDALObject.Item("Content"))
                .OriginalFileName = If(IsDBNull(objDALObject.Item("OriginalFileName")), Nothing, objDALObject.Item("OriginalFileName"))
                .Reference = If(IsDBNull(objDALObject.Item("Reference")), Nothing, objDALObject.Item("Reference"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
            End With
            Return objectstoreInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map biz.objectstore" & ex.Message)
            Throw New DorvaBexException("Could not map biz.objectstore to domain.objectstore", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one option as a key and value pair. Both parts take the NULL defaults.
    ''' </summary>
    Private Function MapOptions(objDALObject As IDataReader) As Options Implements IBusinessObjectMapperFactory.MapOptions
        Try
            Dim oOptions = New Options
            With oOptions
                .SuppressPropertyChanged = True
                ' Each call maps one key and value pair. Building a collection of all options is
                ' up to the caller reading the rows one by one.
                .OptionKey = If(IsDBNull(objDALObject.Item("OptionKey")), Nothing, objDALObject.Item("OptionKey"))
                .OptionValue = If(IsDBNull(objDALObject.Item("OptionValue")), Nothing, objDALObject.Item("OptionValue"))
                .SuppressPropertyChanged = False
            End With
            Return oOptions
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Options. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Options", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one Schedule row.
    ''' </summary>
    Private Function MapSchedule(objDALObject As IDataReader) As Schedule Implements IBusinessObjectMapperFactory.MapSchedule
        Try
            Dim objScheduleInstance = New Schedule
            With objScheduleInstance
                .SuppressPropertyChanged = True
                .ScheduleID = If(IsDBNull(objDALObject.Item("ScheduleID")), Nothing, objDALObject.Item("ScheduleID"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
                .IsVertical = If(IsDBNull(objDALObject.Item("IsVertical")), Nothing, objDALObject.Item("IsVertical"))
                .ScheduleType = If(IsDBNull(objDALObject.Item("ScheduleType")), Nothing, objDALObject.Item("ScheduleType"))
                .ReferenceID = If(IsDBNull(objDALObject.Item("ReferenceID")), Nothing, objDALObject.Item("ReferenceID"))
                .CreatedUserID = If(IsDBNull(objDALObject.Item("CreatedUserID")), Nothing, objDALObject.Item("CreatedUserID"))
                .CreatedDate = If(IsDBNull(objDALObject.Item("CreatedDate")), Nothing, objDALObject.Item("CreatedDate"))
                ' Schedule records its changes in ModifiedByUserID and ModifiedByDate, not in the
                ' LastModified column names other tables use here. The query must supply these
                ' names.
                .ModifiedByUserID = If(IsDBNull(objDALObject.Item("ModifiedByUserID")), Nothing, objDALObject.Item("ModifiedByUserID"))
                .ModifiedByDate = If(IsDBNull(objDALObject.Item("ModifiedByDate")), Nothing, objDALObject.Item("ModifiedByDate"))
                .Excluded = If(IsDBNull(objDALObject.Item("Excluded")), Nothing, objDALObject.Item("Excluded"))
                ' The lookup string CAWSNoation differs from the property name CAWSNotation. The
                ' value only loads if the schedule query returns a column spelled exactly as
                ' written here.
                .CAWSNotation = If(IsDBNull(objDALObject.Item("CAWSNoation")), Nothing, objDALObject.Item("CAWSNoation"))
                .SuppressPropertyChanged = False
            End With
            Return objScheduleInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Schedule. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Schedule", ex)
        End Try
    End Function

    ''' <summary>
    ''' Create a new instance
    ''' </summary>
    Public Function MapScheduleLinkInfo(objDALObject As IDataReader) As ScheduleLinkInfo Implements IBusinessObjectMapperFactory.MapScheduleLinkInfo
        ' Maps one link between an entity and a schedule, with its Excluded flag.
        Try
            Dim objScheduleLinkInfoInstance = New ScheduleLinkInfo
            With objScheduleLinkInfoInstance
                .SuppressPropertyChanged = True
                ' EntityID and ScheduleID pair an entity with a schedule. ScheduleID matches the
                ' column MapSchedule reads for its own ID.
                .EntityID = If(IsDBNull(objDALObject.Item("EntityID")), Nothing, objDALObject.Item("EntityID"))
                .ScheduleID = If(IsDBNull(objDALObject.Item("ScheduleID")), Nothing, objDALObject.Item("ScheduleID"))
                .Excluded = If(IsDBNull(objDALObject.Item("Excluded")), Nothing, objDALObject.Item("Excluded"))
                .SuppressPropertyChanged = False
            End With
            Return objScheduleLinkInfoInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map biz.ScheduleLinkInfo. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.ScheduleLinkInfo", ex)
        End Try
    End Function

    ''' <summary>
    ''' Create a new instance
    ''' </summary>
    Private Function MapSourceDocument(objDALObject As IDataReader) As SourceDocument Implements IBusinessObjectMapperFactory.MapSourceDocument
        ' Maps one SourceDocument row and marks it as already stored.
        Try
            Dim objSourceDocumentInstance = New SourceDocument
            With objSourceDocumentInstance
                .SuppressPropertyChanged = True
                .LastModifiedDate = If(IsDBNull(objDALObject.Item("LastModifiedDate")), Nothing, objDALObject.Item("LastModifiedDate"))
                .Path = If(IsDBNull(objDALObject.Item("Path")), Nothing, objDALObject.Item("Path"))
                .ProjectNumber = If(IsDBNull(objDALObject.Item("ProjectNumber")), Nothing, objDALObject.Item("ProjectNumber"))
                ' SourceID is also the column name read by MapSourceDocumentCILinkInfo and
                ' MapSourceDocumentEntityLinkInfo. Those links are paired with this document by
                ' equal values.
                .SourceID = If(IsDBNull(objDALObject.Item("SourceID")), Nothing, objDALObject.Item("SourceID"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
                .ServiceLevel = If(IsDBNull(objDALObject.Item("ServiceLevel")), Nothing, objDALObject.Item("ServiceLevel"))
                ' A row read here already exists in the database, so IsPersisted is set to True
                ' for every mapped instance. No other mapper in this class sets such a flag.
                .IsPersisted = True
                ' IsPersisted is set before the flag is cleared, so it is also assigned while
                ' notifications are suppressed.
                .SuppressPropertyChanged = False
            End With
            Return objSourceDocumentInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.sourcedocument. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.sourcedocument", ex)
        End Try
    End Function

    ''' <summary>
    '''  Create a new instance
    ''' </summary>
    Private Function MapSourceDocumentCILinkInfo(objDALObject As IDataReader) As SourceDocumentCILinkInfo Implements IBusinessObjectMapperFactory.MapSourceDocumentCILinkInfo
        ' Maps one link between a source document and a classification item, with the link's
        ' DateModified.
        Try
            Dim objSourceDocumentCILinkInfoInstance = New SourceDocumentCILinkInfo
            With objSourceDocumentCILinkInfoInstance
                .SuppressPropertyChanged = True
                .ClassificationItemID = If(IsDBNull(objDALObject.Item("ClassificationItemID")), Nothing, objDALObject.Item("ClassificationItemID"))
                .SourceID = If(IsDBNull(objDALObject.Item("SourceID")), Nothing, objDALObject.Item("SourceID"))
                ' DateModified belongs to the link between a source document and a classification
                ' item. It is separate from the document's own LastModifiedDate, and nothing here
                ' compares the two.
                .DateModified = If(IsDBNull(objDALObject.Item("DateModified")), Nothing, objDALObject.Item("DateModified"))
                .SuppressPropertyChanged = False
            End With
            Return objSourceDocumentCILinkInfoInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.SourceDocumentCILinkInfo. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.SourceDocumentCILinkInfo", ex)
        End Try
    End Function

    '''<summary>
    ''' Create a new instance
    ''' </summary>
    Private Function MapSourceDocumentEntityLinkInfo(objDALObject As IDataReader) As SourceDocumentEntityLinkInfo Implements IBusinessObjectMapperFactory.MapSourceDocumentEntityLinkInfo
        ' Maps one link between an entity and a source document, with its Level and
        ' ParentEntityID.
        Try
            Dim objEntityInstance = New SourceDocumentEntityLinkInfo
            With objEntityInstance
                .SuppressPropertyChanged = True
                .EntityID = If(IsDBNull(objDALObject.Item("EntityID")), Nothing, objDALObject.Item("EntityID"))
                .SourceID = If(IsDBNull(objDALObject.Item("SourceID")), Nothing, objDALObject.Item("SourceID"))
                ' Level and ParentEntityID are loaded as stored. The mapper does not check that
                ' the parent exists or that levels agree between linked rows.
                .Level = If(IsDBNull(objDALObject.Item("Level")), Nothing, objDALObject.Item("Level"))
                .ParentEntityID = If(IsDBNull(objDALObject.Item("ParentEntityID")), Nothing, objDALObject.Item("ParentEntityID"))
                .SuppressPropertyChanged = False
            End With
            Return objEntityInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map domain.LinkEntityToSourceDocument to biz.SourceDocumentEntityLinkInfo. " & ex.Message)
            Throw New DorvaBexException("Could not map domain.LinkEntityToSourceDocument to biz.SourceDocumentEntityLinkInfo", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one Space row.
    ''' </summary>
    Private Function MapSpace(objDALObject As IDataReader) As Space Implements IBusinessObjectMapperFactory.MapSpace
        Try
            Dim objSpaceInstance = New Space
            With objSpaceInstance
                ' Space rows load with no suppression step. If Space raises change notifications,
                ' they can fire during this block, unlike the mappers that set
                ' SuppressPropertyChanged first.
                .SpaceID = If(IsDBNull(objDALObject.Item("SpaceID")), Nothing, objDALObject.Item("SpaceID"))
                .SortOrder = If(IsDBNull(objDALObject.Item("SortOrder")), Nothing, objDALObject.Item("SortOrder"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
                .IfcGUID = If(IsDBNull(objDALObject.Item("IfcGUID")), Nothing, objDALObject.Item("IfcGUID"))
                .BodyXML = If(IsDBNull(objDALObject.Item("BodyXML")), Nothing, objDALObject.Item("BodyXML"))
            End With
            Return objSpaceInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Space. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Space", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one link between a space and an entity.
    ''' </summary>
    Public Function MapSpaceEntityLinkInfo(objDALObject As IDataReader) As SpaceEntityLinkInfo
        Try
            Dim objSpaceEntityLinkInfoInstance = New SpaceEntityLinkInfo
            With objSpaceEntityLinkInfoInstance
                .SuppressPropertyChanged = True
                ' SpaceID matches the column MapSpace reads for its own ID, and EntityID matches
                ' the one MapEntity reads. Neither side is looked up here.
                .SpaceID = If(IsDBNull(objDALObject.Item("SpaceID")), Nothing, objDALObject.Item("SpaceID"))
                .EntityID = If(IsDBNull(objDALObject.Item("EntityID")), Nothing, objDALObject.Item("EntityID"))
                .SuppressPropertyChanged = False
            End With
            Return objSpaceEntityLinkInfoInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.SpaceEntityLinkInfo. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.SpaceEntityLinkInfo", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one Specification row of document-wide settings, including header and footer text,
    ''' print settings and project dates.
    ''' </summary>
    Private Function MapSpecification(objDALObject As IDataReader) As Specification Implements IBusinessObjectMapperFactory.MapSpecification
        Try
            Dim objSpecificationInstance = New Specification
            With objSpecificationInstance
                .SuppressPropertyChanged = True
                .ID = If(IsDBNull(objDALObject.Item("ID")), Nothing, objDALObject.Item("ID"))
                .Suffix = If(IsDBNull(objDALObject.Item("Suffix")), Nothing, objDALObject.Item("Suffix"))
                ' DatabaseVersion and the two software version values are read as stored. No
                ' comparison with the running software takes place in this mapper.
                .DatabaseVersion = If(IsDBNull(objDALObject.Item("DatabaseVersion")), Nothing, objDALObject.Item("DatabaseVersion"))
                .SoftwareVersionCreated = If(IsDBNull(objDALObject.Item("SoftwareVersionCreated")), Nothing, objDALObject.Item("SoftwareVersionCreated"))
                .SoftwareVersionLastModified = If(IsDBNull(objDALObject.Item("SoftwareVersionLastModified")), Nothing, objDALObject.Item("SoftwareVersionLastModified"))
                .HeaderLeft = If(IsDBNull(objDALObject.Item("HeaderLeft")), Nothing, objDALObject.Item("HeaderLeft"))
                .HeaderMiddle = If(IsDBNull(objDALObject.Item("HeaderMiddle")), Nothing, objDALObject.Item("HeaderMiddle"))
                .HeaderRight = If(IsDBNull(objDALObject.Item("HeaderRight")), Nothing, objDALObject.Item("HeaderRight"))
                .FooterLeft = If(IsDBNull(objDALObject.Item("FooterLeft")), Nothing, objDALObject.Item("FooterLeft"))
                .FooterMiddle = If(IsDBNull(objDALObject.Item("FooterMiddle")), Nothing, objDALObject.Item("FooterMiddle"))
                .FooterRight = If(IsDBNull(objDALObject.Item("FooterRight")), Nothing, objDALObject.Item("FooterRight"))
                .PrintSettings = If(IsDBNull(objDALObject.Item("PrintSettings")), Nothing, objDALObject.Item("PrintSettings"))
                .BuildingFunction = If(IsDBNull(objDALObject.Item("BuildingFunction")), Nothing, objDALObject.Item("BuildingFunction"))
                .RIBAPlanOfWorkStage = If(IsDBNull(objDALObject.Item("RIBAPlanOfWorkStage")), Nothing, objDALObject.Item("RIBAPlanOfWorkStage"))
                ' IsDocumentProtected loads as a plain value. The mapper neither enforces it nor
                ' changes any other field because of it.
                .IsDocumentProtected = If(IsDBNull(objDALObject.Item("IsDocumentProtected")), Nothing, objDALObject.Item("IsDocumentProtected"))
                .Currency = If(IsDBNull(objDALObject.Item("Currency")), Nothing, objDALObject.Item("Currency"))
                ' The start and completion dates load independently. Nothing checks that
                ' completion falls after start, and a NULL in one leaves the other unaffected.
                .ProjectStartDate = If(IsDBNull(objDALObject.Item("ProjectStartDate")), Nothing, objDALObject.Item("ProjectStartDate"))
                .ProjectCompletionDate = If(IsDBNull(objDALObject.Item("ProjectCompletionDate")), Nothing, objDALObject.Item("ProjectCompletionDate"))
                .Stage = If(IsDBNull(objDALObject.Item("Stage")), Nothing, objDALObject.Item("Stage"))
                .ContractNumber = If(IsDBNull(objDALObject.Item("ContractNumber")), Nothing, objDALObject.Item("ContractNumber"))
                .ContractInfo = If(IsDBNull(objDALObject.Item("ContractInfo")), Nothing, objDALObject.Item("ContractInfo"))
                .DateCreated = If(IsDBNull(objDALObject.Item("DateCreated")), Nothing, objDALObject.Item("DateCreated"))
                .CreatedUserID = If(IsDBNull(objDALObject.Item("CreatedUserID")), Nothing, objDALObject.Item("CreatedUserID"))
                .IsNewBuild = If(IsDBNull(objDALObject.Item("IsNewBuild")), Nothing, objDALObject.Item("IsNewBuild"))
                .SuppressPropertyChanged = False
            End With
            Return objSpecificationInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Specification. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Specification", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one ValidatePolling row.
    ''' </summary>
    Private Function MapValidatePolling(objDALObject As IDataReader) As ValidatePolling Implements IBusinessObjectMapperFactory.MapValidatePolling
        Try
            Dim objValidatePollingInstance = New ValidatePolling
            With objValidatePollingInstance
                .SuppressPropertyChanged = True
                .ValidatePollingID = If(IsDBNull(objDALObject.Item("ValidatePollingID")), Nothing, objDALObject.Item("ValidatePollingID"))
                .StartDate = If(IsDBNull(objDALObject.Item("StartDate")), Nothing, objDALObject.Item("StartDate"))
                .StartedByUserID = If(IsDBNull(objDALObject.Item("StartedByUserID")), Nothing, objDALObject.Item("StartedByUserID"))
                ' Complete is read as stored. If it is a Boolean property, a NULL column and a
                ' stored 0 both end as False.
                .Complete = If(IsDBNull(objDALObject.Item("Complete")), Nothing, objDALObject.Item("Complete"))
                .ServerID = If(IsDBNull(objDALObject.Item("ServerID")), Nothing, objDALObject.Item("ServerID"))
                .SuppressPropertyChanged = False
            End With
            Return objValidatePollingInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.ValidatePolling. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.ValidatePolling", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one ValidateGuidance row.
    ''' </summary>
    Public Function MapValidateGuidance(objDALObject As IDataReader) As ValidateGuidance
        Try
            Dim objValidateGuidanceInstance = New ValidateGuidance

            With objValidateGuidanceInstance
                .SuppressPropertyChanged = True
                ' The default indexer objDALObject("...") used throughout this method is the same
                ' lookup as objDALObject.Item("...") in the other mappers.
                .ValidateGuidanceID = If(IsDBNull(objDALObject("ValidateGuidanceID")), Nothing, objDALObject("ValidateGuidanceID"))
                .SourceItemID = If(IsDBNull(objDALObject("SourceItemID")), Nothing, objDALObject("SourceItemID"))
                .DocumentItemID = If(IsDBNull(objDALObject("DocumentItemID")), Nothing, objDALObject("DocumentItemID"))
                .ValidateFlagType = If(IsDBNull(objDALObject("ValidateFlagType")), Nothing, objDALObject("ValidateFlagType"))
                .TechnicalChangeType = If(IsDBNull(objDALObject("TechnicalChangeType")), Nothing, objDALObject("TechnicalChangeType"))
                .Title = If(IsDBNull(objDALObject("Title")), Nothing, objDALObject("Title"))
                .GuidanceXML = If(IsDBNull(objDALObject("GuidanceXML")), Nothing, objDALObject("GuidanceXML"))
                .AuthorID = If(IsDBNull(objDALObject("AuthorID")), Nothing, objDALObject("AuthorID"))
                .EditorID = If(IsDBNull(objDALObject("EditorID")), Nothing, objDALObject("EditorID"))
                .LastModifiedDate = If(IsDBNull(objDALObject("LastModifiedDate")), Nothing, objDALObject("LastModifiedDate"))
                ' ValidatePollingID matches the column MapValidatePolling reads for its own ID, so
                ' guidance can be grouped by the polling run it belongs to.
                .ValidatePollingID = If(IsDBNull(objDALObject("ValidatePollingID")), Nothing, objDALObject("ValidatePollingID"))
                .UpdateID = If(IsDBNull(objDALObject("UpdateID")), Nothing, objDALObject("UpdateID"))
                ' This is the only field with a typed default. NULL becomes 0L and any other value
                ' goes through CLng, so a stored 3, or the text "3", becomes 3L. Text that is not
                ' a number throws InvalidCastException, which is reported below.
                .SourceType = If(IsDBNull(objDALObject("SourceType")), 0L, CLng(objDALObject("SourceType")))
                .SuppressPropertyChanged = False
            End With
            Return objValidateGuidanceInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.ValidateGuidance. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.ValidateGuidance", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one ValidateAction row. It records the item, its parents and the guidance it refers to.
    ''' </summary>
    Public Function MapValidateAction(objDALObject As IDataReader) As ValidateAction
        Try
            Dim objValidateActionInstance = New ValidateAction
            With objValidateActionInstance
                .SuppressPropertyChanged = True
                .ValidateActionID = If(IsDBNull(objDALObject.Item("ValidateActionID")), Nothing, objDALObject.Item("ValidateActionID"))
                .ItemID = If(IsDBNull(objDALObject.Item("ItemID")), Nothing, objDALObject.Item("ItemID"))
                .ParentEntityID = If(IsDBNull(objDALObject.Item("ParentEntityID")), Nothing, objDALObject.Item("ParentEntityID"))
                .ParentSystemOrPrelimID = If(IsDBNull(objDALObject.Item("ParentSystemOrPrelimID")), Nothing, objDALObject.Item("ParentSystemOrPrelimID"))
                .ParentSystemOrPrelimNotation = If(IsDBNull(objDALObject.Item("ParentSystemOrPrelimNotation")), Nothing, objDALObject.Item("ParentSystemOrPrelimNotation"))
                .ParentKeywordID = If(IsDBNull(objDALObject.Item("ParentKeywordID")), Nothing, objDALObject.Item("ParentKeywordID"))
                ' ValidateGuidanceID matches the column MapValidateGuidance reads for its own ID,
                ' which is how an action is paired with its guidance row.
                .ValidateGuidanceID = If(IsDBNull(objDALObject.Item("ValidateGuidanceID")), Nothing, objDALObject.Item("ValidateGuidanceID"))
                .DateCreated = If(IsDBNull(objDALObject.Item("DateCreated")), Nothing, objDALObject.Item("DateCreated"))
                .DateLastModified = If(IsDBNull(objDALObject.Item("DateLastModified")), Nothing, objDALObject.Item("DateLastModified"))
                .ActionStatus = If(IsDBNull(objDALObject.Item("ActionStatus")), Nothing, objDALObject.Item("ActionStatus"))
                .AdditionalInfo = If(IsDBNull(objDALObject.Item("AdditionalInfo")), Nothing, objDALObject.Item("AdditionalInfo"))
                ' IsParked is loaded like the other flags, so parked actions are returned as well.
                ' Filtering them is left to the query or the caller.
                .IsParked = If(IsDBNull(objDALObject.Item("IsParked")), Nothing, objDALObject.Item("IsParked"))
                .SuppressPropertyChanged = False
            End With
            Return objValidateActionInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.ValidateAction. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.ValidateAction", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one JobDetails row of project description fields.
    ''' </summary>
    Private Function MapJobDetails(objDALObject As IDataReader) As JobDetails Implements IBusinessObjectMapperFactory.MapJobDetails
        Try
            Dim objJobInstance = New JobDetails
            With objJobInstance
                .SuppressPropertyChanged = True
                .ID = If(IsDBNull(objDALObject.Item("ID")), Nothing, objDALObject.Item("ID"))
                .ProjectNumber = If(IsDBNull(objDALObject.Item("ProjectNumber")), Nothing, objDALObject.Item("ProjectNumber"))
                .Title = If(IsDBNull(objDALObject.Item("Title")), Nothing, objDALObject.Item("Title"))
                .SubTitle = If(IsDBNull(objDALObject.Item("SubTitle")), Nothing, objDALObject.Item("SubTitle"))
                .BuildingLocation = If(IsDBNull(objDALObject.Item("BuildingLocation")), Nothing, objDALObject.Item("BuildingLocation"))
                .Description = If(IsDBNull(objDALObject.Item("Description")), Nothing, objDALObject.Item("Description"))
                ' BuildingTypeString and ProjectTypeString are copied as text. Nothing here
                ' converts them to any enum or checks them against a list.
                .BuildingTypeString = If(IsDBNull(objDALObject.Item("BuildingTypeString")), Nothing, objDALObject.Item("BuildingTypeString"))
                .ProjectTypeString = If(IsDBNull(objDALObject.Item("ProjectTypeString")), Nothing, objDALObject.Item("ProjectTypeString"))
                .SuppressPropertyChanged = False
            End With
            Return objJobInstance
        Catch ex As Exception
            ' The log and exception text here name biz.Specification, so a JobDetails failure
            ' appears under that name. Only the stack trace shows which mapper threw.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Specification. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Specification", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one link between a manufacturer and a keyword, with its product details.
    ''' </summary>
    Private Function MapManufacturerLinkInfo(objDALObject As IDataReader) As ManufacturerLinkInfo Implements IBusinessObjectMapperFactory.MapManufacturerLinkInfo
        Try
            Dim objManufacturerLinkInfoInstance = New ManufacturerLinkInfo
            With objManufacturerLinkInfoInstance
                .SuppressPropertyChanged = True
                .ManufacturerID = If(IsDBNull(objDALObject.Item("ManufacturerID")), Nothing, objDALObject.Item("ManufacturerID"))
                .KeywordID = If(IsDBNull(objDALObject.Item("KeywordID")), Nothing, objDALObject.Item("KeywordID"))
                ' QUAVOVEXPlusProductXml is assigned as read, with no parsing, so malformed
                ' content still maps.
                .QUAVOVEXPlusProductXml = If(IsDBNull(objDALObject.Item("QUAVOVEXPlusProductXml")), Nothing, objDALObject.Item("QUAVOVEXPlusProductXml"))
                .ProductReference = If(IsDBNull(objDALObject.Item("ProductReference")), Nothing, objDALObject.Item("ProductReference"))
                .Registration = If(IsDBNull(objDALObject.Item("Registration")), Nothing, objDALObject.Item("Registration"))
                .SuppressPropertyChanged = False
            End With
            Return objManufacturerLinkInfoInstance
        Catch ex As Exception
            ' The text here also names biz.Specification, the same wording MapSpecification,
            ' MapJobDetails, MapLocalSuggestedValue and MapManufacturer use.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Specification. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Specification", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one LocalSuggestedValue row for a keyword.
    ''' </summary>
    Private Function MapLocalSuggestedValue(objDALObject As IDataReader) As LocalSuggestedValue Implements IBusinessObjectMapperFactory.MapLocalSuggestedValue
        Try
            Dim objLocalSuggestedValueInstance = New LocalSuggestedValue
            With objLocalSuggestedValueInstance
                .SuppressPropertyChanged = True

                .KeywordID = If(IsDBNull(objDALObject.Item("KeywordID")), Nothing, objDALObject.Item("KeywordID"))
                ' The Type column goes straight into Type here. In MapEntity the same column name
                ' picks the subclass, and in MapClassificationItem it goes to TypeInternal.
                .Type = If(IsDBNull(objDALObject.Item("Type")), Nothing, objDALObject.Item("Type"))
                .SuggestedValue = If(IsDBNull(objDALObject.Item("SuggestedValue")), Nothing, objDALObject.Item("SuggestedValue"))
                .SuppressPropertyChanged = False
            End With
            Return objLocalSuggestedValueInstance
        Catch ex As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Specification. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Specification", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps one Manufacturer row.
    ''' </summary>
    Private Function MapManufacturer(objDALObject As IDataReader) As Manufacturer Implements IBusinessObjectMapperFactory.MapManufacturer
        Try
            Dim objManufacturerInstance = New Manufacturer
            With objManufacturerInstance
                .SuppressPropertyChanged = True
                ' The column is looked up as ManufacturerId, while the property is ManufacturerID.
                .ManufacturerID = If(IsDBNull(objDALObject.Item("ManufacturerId")), Nothing, objDALObject.Item("ManufacturerId"))
                .QUAVOVEXPlusID = If(IsDBNull(objDALObject.Item("QUAVOVEXPlusID")), Nothing, objDALObject.Item("QUAVOVEXPlusID"))
                .RPSID = If(IsDBNull(objDALObject.Item("RPSID")), Nothing, objDALObject.Item("RPSID"))
                .ManufacturerName = If(IsDBNull(objDALObject.Item("ManufacturerName")), Nothing, objDALObject.Item("ManufacturerName"))
                ' The six address lines load into six separate properties. None are joined,
                ' trimmed or checked here, and any of them may be NULL.
                .AddressLine01 = If(IsDBNull(objDALObject.Item("AddressLine01")), Nothing, objDALObject.Item("AddressLine01"))
                .AddressLine02 = If(IsDBNull(objDALObject.Item("AddressLine02")), Nothing, objDALObject.Item("AddressLine02"))
                .AddressLine03 = If(IsDBNull(objDALObject.Item("AddressLine03")), Nothing, objDALObject.Item("AddressLine03"))
                .AddressLine04 = If(IsDBNull(objDALObject.Item("AddressLine04")), Nothing, objDALObject.Item("AddressLine04"))
                .AddressLine05 = If(IsDBNull(objDALObject.Item("AddressLine05")), Nothing, objDALObject.Item("AddressLine05"))
                .AddressLine06 = If(IsDBNull(objDALObject.Item("AddressLine06")), Nothing, objDALObject.Item("AddressLine06"))
                .PostCode = If(IsDBNull(objDALObject.Item("PostCode")), Nothing, objDALObject.Item("PostCode"))
                .Telephone = If(IsDBNull(objDALObject.Item("Telephone")), Nothing, objDALObject.Item("Telephone"))
                .Fax = If(IsDBNull(objDALObject.Item("Fax")), Nothing, objDALObject.Item("Fax"))
                .Url = If(IsDBNull(objDALObject.Item("Url")), Nothing, objDALObject.Item("Url"))
                .Email = If(IsDBNull(objDALObject.Item("Email")), Nothing, objDALObject.Item("Email"))
                .ManufacturerType = If(IsDBNull(objDALObject.Item("ManufacturerType")), Nothing, objDALObject.Item("ManufacturerType"))
                .SuppressPropertyChanged = False
            End With
            Return objManufacturerInstance
        Catch ex As Exception
            ' The logged text names biz.Specification, so a failure here is recorded under the
            ' same wording as the specification mapper.
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Could not map to biz.Specification. " & ex.Message)
            Throw New DorvaBexException("Could not map to biz.Specification", ex)
        End Try
    End Function

End Class
End Namespace
