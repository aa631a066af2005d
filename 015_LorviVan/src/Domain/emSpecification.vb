Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Data.EntityClient

<Assembly: EdmSchemaAttribute()> 
<Assembly: EdmRelationshipAttribute("Domain", "Classification_ClassificationItem_FK1", "Classification", System.Data.Metadata.Edm.RelationshipMultiplicity.ZeroOrOne, GetType(LorviVan.Domain.Classification), "ClassificationItem", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.ClassificationItem), False)> 
<Assembly: EdmRelationshipAttribute("Domain", "ClassificationItem_ClassificationItem_FK1", "ClassificationItem", System.Data.Metadata.Edm.RelationshipMultiplicity.ZeroOrOne, GetType(LorviVan.Domain.ClassificationItem), "ClassificationItem1", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.ClassificationItem), False)> 
<Assembly: EdmRelationshipAttribute("Domain", "ClassificationItem_Entity_FK1", "ClassificationItem", System.Data.Metadata.Edm.RelationshipMultiplicity.ZeroOrOne, GetType(LorviVan.Domain.ClassificationItem), "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.Entity), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "ClassificationItem_UserGuidance_FK1", "ClassificationItem", System.Data.Metadata.Edm.RelationshipMultiplicity.ZeroOrOne, GetType(LorviVan.Domain.ClassificationItem), "UserGuidance", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.UserGuidance), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "LinkEntityToClassificationItem", "ClassificationItem", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.ClassificationItem), "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.Entity), False)> 
<Assembly: EdmRelationshipAttribute("Domain", "FK_LinkClassificationItemToSourceDocument_0", "ClassificationItem", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.ClassificationItem), "LinkClassificationItemToSourceDocument", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkClassificationItemToSourceDocument), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "SourceDocument_LinkClassificationItemToSourceDocument_FK1", "SourceDocument", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.SourceDocument), "LinkClassificationItemToSourceDocument", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkClassificationItemToSourceDocument), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Contract_LinkEntityToContract_FK1", "Contract", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Contract), "LinkEntityToContract", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkEntityToContract), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Entity_LinkEntityToContract_FK1", "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Entity), "LinkEntityToContract", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkEntityToContract), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Cost_LinkItemToCost_FK1", "Cost", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Cost), "LinkItemToCost", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkItemToCost), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Entity_LinkItemToCost_FK1", "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Entity), "LinkItemToCost", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkItemToCost), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Space_LinkItemToCost_FK1", "Space", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Space), "LinkItemToCost", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkItemToCost), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Entity_Keyword_FK1", "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.ZeroOrOne, GetType(LorviVan.Domain.Entity), "Keyword", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.Keyword), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Keyword_Keyword_FK1", "Keyword", System.Data.Metadata.Edm.RelationshipMultiplicity.ZeroOrOne, GetType(LorviVan.Domain.Keyword), "Keyword1", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.Keyword), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Entity_LinkEntityToSourceDocument_FK1", "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Entity), "LinkEntityToSourceDocument", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkEntityToSourceDocument), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "SourceDocument_LinkEntityToSourceDocument_FK1", "SourceDocument", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.SourceDocument), "LinkEntityToSourceDocument", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkEntityToSourceDocument), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Entity_LinkKeywordToEntity_FK1", "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Entity), "LinkKeywordToEntity", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkKeywordToEntity), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Keyword_LinkKeywordToEntity_FK1", "Keyword", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Keyword), "LinkKeywordToEntity", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkKeywordToEntity), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Entity_LinkLabelToEntity_FK1", "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Entity), "LinkLabelToEntity", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkLabelToEntity), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Label_LinkLabelToEntity_FK1", "Label", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Label), "LinkLabelToEntity", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkLabelToEntity), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "LinkEntityToReport", "Report", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.Report), "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.Entity), False)> 
<Assembly: EdmRelationshipAttribute("Domain", "Entity_LinkEntityToSchedule_FK1", "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Entity), "LinkEntityToSchedule", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkEntityToSchedule), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Schedule_LinkEntityToSchedule_FK1", "Schedule", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Schedule), "LinkEntityToSchedule", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkEntityToSchedule), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Entity_UserGuidance_FK1", "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.ZeroOrOne, GetType(LorviVan.Domain.Entity), "UserGuidance", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.UserGuidance), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Keyword_UserGuidance_FK1", "Keyword", System.Data.Metadata.Edm.RelationshipMultiplicity.ZeroOrOne, GetType(LorviVan.Domain.Keyword), "UserGuidance", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.UserGuidance), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Keyword_LinkKeywordToManufacturer_FK1", "Keyword", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Keyword), "LinkKeywordToManufacturer", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkKeywordToManufacturer), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Manufacturer_LinkKeywordToManufacturer_FK1", "Manufacturer", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Manufacturer), "LinkKeywordToManufacturer", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkKeywordToManufacturer), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Keyword_LocalSuggestedValue_FK1", "Keyword", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Keyword), "LocalSuggestedValue", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LocalSuggestedValue), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "LinkKeywordToDrawingAndDocument", "Keyword", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.Keyword), "DrawingAndDocument", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.DrawingAndDocument), False)> 
<Assembly: EdmRelationshipAttribute("Domain", "LinkKeywordToProvisionalSum", "Keyword", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.Keyword), "ProvisionalSum", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.ProvisionalSum), False)> 
<Assembly: EdmRelationshipAttribute("Domain", "ValidateGuidance_ValidateAction_FK1", "ValidateGuidance", System.Data.Metadata.Edm.RelationshipMultiplicity.ZeroOrOne, GetType(LorviVan.Domain.ValidateGuidance), "ValidateAction", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.ValidateAction), True)> 
<Assembly: EdmRelationshipAttribute("Domain", "Entity_LinkEntityToSelectionMode_FK1", "Entity", System.Data.Metadata.Edm.RelationshipMultiplicity.One, GetType(LorviVan.Domain.Entity), "LinkEntityToSelectionMode", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, GetType(LorviVan.Domain.LinkEntityToSelectionMode), True)> 

Namespace Domain
''' <summary>
''' The object context of a job file: one ObjectSet for each table of the model in emSpecification.csdl.
''' </summary>
Partial Public Class emSpecification
    Inherits ObjectContext

    ''' <summary>
    ''' The context runs over a caller-supplied EntityConnection, and every query, AddObject and
    ''' SaveChanges of this instance goes through it.
    ''' </summary>
    Public Sub New(ByVal connection As EntityConnection)
        ' "emSpecification" is the default container name. The set names passed to CreateObjectSet
        ' and AddObject below are resolved inside it, so it must match the container in the
        ' connection's metadata.
        MyBase.New(connection, "emSpecification")
        ' With lazy loading off, reading a navigation property such as
        ' ValidateAction.ValidateGuidance or ValidateGuidance.ValidateActions never queries the
        ' store. Callers must use Include or an explicit Load, or they see Nothing or an empty
        ' collection.
        Me.ContextOptions.LazyLoadingEnabled = False
    End Sub

    ''' <summary>
    ''' The ObjectSet is created on first read and cached in the field for the life of this context,
    ''' so later reads return the same instance. The string must match the container's entity set
    ''' name, and every property below follows this pattern.
    ''' </summary>
    Public ReadOnly Property Manufacturers() As ObjectSet(Of Manufacturer)
        Get
            If (m_Manufacturers Is Nothing) Then m_Manufacturers = MyBase.CreateObjectSet(Of Manufacturer)("Manufacturers")
            Return m_Manufacturers
        End Get
    End Property
    ''' <summary>
    ''' Backing field for the cached set; it stays Nothing until Manufacturers is first read.
    ''' </summary>
    Private m_Manufacturers As ObjectSet(Of Manufacturer)

    ''' <summary>
    ''' A Classification sits on the ZeroOrOne end of Classification_ClassificationItem_FK1, which
    ''' is not declared as a foreign-key association. ClassificationItems may therefore exist
    ''' without a classification.
    ''' </summary>
    Public ReadOnly Property Classifications() As ObjectSet(Of Classification)
        Get
            If (m_Classifications Is Nothing) Then m_Classifications = MyBase.CreateObjectSet(Of Classification)("Classifications")
            Return m_Classifications
        End Get
    End Property
    Private m_Classifications As ObjectSet(Of Classification)

    ''' <summary>
    ''' ClassificationItem_ClassificationItem_FK1 relates this type to itself (ZeroOrOne to Many),
    ''' so items form a tree in which each item has at most one parent item.
    ''' </summary>
    Public ReadOnly Property ClassificationItems() As ObjectSet(Of ClassificationItem)
        Get
            If (m_ClassificationItems Is Nothing) Then m_ClassificationItems = MyBase.CreateObjectSet(Of ClassificationItem)("ClassificationItems")
            Return m_ClassificationItems
        End Get
    End Property
    Private m_ClassificationItems As ObjectSet(Of ClassificationItem)

    ''' <summary>
    ''' Contracts reach entities only through LinkEntityToContract rows, not through a direct
    ''' association.
    ''' </summary>
    Public ReadOnly Property Contracts() As ObjectSet(Of Contract)
        Get
            If (m_Contracts Is Nothing) Then m_Contracts = MyBase.CreateObjectSet(Of Contract)("Contracts")
            Return m_Contracts
        End Get
    End Property
    Private m_Contracts As ObjectSet(Of Contract)

    ''' <summary>
    ''' Each LinkEntityToContract sits on the Many side of two relationships whose other ends are
    ''' One (Contract and Entity). Linking a contract to an entity means adding one of these rows
    ''' with both ends set.
    ''' </summary>
    Public ReadOnly Property LinkEntityToContracts() As ObjectSet(Of LinkEntityToContract)
        Get
            If (m_LinkEntityToContracts Is Nothing) Then m_LinkEntityToContracts = MyBase.CreateObjectSet(Of LinkEntityToContract)("LinkEntityToContracts")
            Return m_LinkEntityToContracts
        End Get
    End Property
    Private m_LinkEntityToContracts As ObjectSet(Of LinkEntityToContract)

    ''' <summary>
    ''' DrawingAndDocument is linked to Keyword by LinkKeywordToDrawingAndDocument, a many-to-many
    ''' association that has no set here. Those links change through the navigation collections on
    ''' either end.
    ''' </summary>
    Public ReadOnly Property DrawingAndDocuments() As ObjectSet(Of DrawingAndDocument)
        Get
            If (m_DrawingAndDocuments Is Nothing) Then m_DrawingAndDocuments = MyBase.CreateObjectSet(Of DrawingAndDocument)("DrawingAndDocuments")
            Return m_DrawingAndDocuments
        End Get
    End Property
    Private m_DrawingAndDocuments As ObjectSet(Of DrawingAndDocument)

    ''' <summary>
    ''' Entity takes part in more of the declared relationships than any other type here, including
    ''' link rows for contracts, costs, source documents, keywords, labels, schedules and selection
    ''' modes.
    ''' </summary>
    Public ReadOnly Property Entities() As ObjectSet(Of Entity)
        Get
            If (m_Entities Is Nothing) Then m_Entities = MyBase.CreateObjectSet(Of Entity)("Entities")
            Return m_Entities
        End Get
    End Property
    Private m_Entities As ObjectSet(Of Entity)

    ''' <summary>
    ''' The assembly-level relationship list declares no association for LinkEntityToParentSystem,
    ''' so any keys it holds are plain values with no navigation.
    ''' </summary>
    Public ReadOnly Property LinkEntityToParentSystems() As ObjectSet(Of LinkEntityToParentSystem)
        Get
            If (m_LinkEntityToParentSystems Is Nothing) Then m_LinkEntityToParentSystems = MyBase.CreateObjectSet(Of LinkEntityToParentSystem)("LinkEntityToParentSystems")
            Return m_LinkEntityToParentSystems
        End Get
    End Property
    Private m_LinkEntityToParentSystems As ObjectSet(Of LinkEntityToParentSystem)

    ''' <summary>
    ''' No declared relationship involves ExternalDocument either, so its rows stand alone in the
    ''' model.
    ''' </summary>
    Public ReadOnly Property ExternalDocuments() As ObjectSet(Of ExternalDocument)
        Get
            If (m_ExternalDocuments Is Nothing) Then m_ExternalDocuments = MyBase.CreateObjectSet(Of ExternalDocument)("ExternalDocuments")
            Return m_ExternalDocuments
        End Get
    End Property
    Private m_ExternalDocuments As ObjectSet(Of ExternalDocument)

    ''' <summary>
    ''' A UserGuidance may point at a ClassificationItem, an Entity and a Keyword, each through its
    ''' own ZeroOrOne foreign-key relationship. Any or all of these may be absent.
    ''' </summary>
    Public ReadOnly Property UserGuidances() As ObjectSet(Of UserGuidance)
        Get
            If (m_UserGuidances Is Nothing) Then m_UserGuidances = MyBase.CreateObjectSet(Of UserGuidance)("UserGuidances")
            Return m_UserGuidances
        End Get
    End Property
    Private m_UserGuidances As ObjectSet(Of UserGuidance)

    ''' <summary>
    ''' Keyword_Keyword_FK1 gives keywords an optional parent keyword, and Entity_Keyword_FK1 an
    ''' optional owning Entity. Both are foreign-key associations.
    ''' </summary>
    Public ReadOnly Property Keywords() As ObjectSet(Of Keyword)
        Get
            If (m_Keywords Is Nothing) Then m_Keywords = MyBase.CreateObjectSet(Of Keyword)("Keywords")
            Return m_Keywords
        End Get
    End Property
    Private m_Keywords As ObjectSet(Of Keyword)

    ''' <summary>
    ''' Link rows between Keyword and Entity; both ends are declared One, so every row needs both.
    ''' </summary>
    Public ReadOnly Property LinkKeywordToEntities() As ObjectSet(Of LinkKeywordToEntity)
        Get
            If (m_LinkKeywordToEntities Is Nothing) Then m_LinkKeywordToEntities = MyBase.CreateObjectSet(Of LinkKeywordToEntity)("LinkKeywordToEntities")
            Return m_LinkKeywordToEntities
        End Get
    End Property
    Private m_LinkKeywordToEntities As ObjectSet(Of LinkKeywordToEntity)

    ''' <summary>
    ''' Labels connect to entities only through LinkLabelToEntity rows.
    ''' </summary>
    Public ReadOnly Property Labels() As ObjectSet(Of Label)
        Get
            If (m_Labels Is Nothing) Then m_Labels = MyBase.CreateObjectSet(Of Label)("Labels")
            Return m_Labels
        End Get
    End Property
    Private m_Labels As ObjectSet(Of Label)

    ''' <summary>
    ''' Each LinkLabelToEntity requires one Label and one Entity (both ends One).
    ''' </summary>
    Public ReadOnly Property LinkLabelToEntities() As ObjectSet(Of LinkLabelToEntity)
        Get
            If (m_LinkLabelToEntities Is Nothing) Then m_LinkLabelToEntities = MyBase.CreateObjectSet(Of LinkLabelToEntity)("LinkLabelToEntities")
            Return m_LinkLabelToEntities
        End Get
    End Property
    Private m_LinkLabelToEntities As ObjectSet(Of LinkLabelToEntity)

    ''' <summary>
    ''' Report and Entity are joined by LinkEntityToReport, a many-to-many association with no link
    ''' set of its own.
    ''' </summary>
    Public ReadOnly Property Reports() As ObjectSet(Of Report)
        Get
            If (m_Reports Is Nothing) Then m_Reports = MyBase.CreateObjectSet(Of Report)("Reports")
            Return m_Reports
        End Get
    End Property
    Private m_Reports As ObjectSet(Of Report)

    ''' <summary>
    ''' No declared relationship involves ObjectStore.
    ''' </summary>
    Public ReadOnly Property ObjectStores() As ObjectSet(Of ObjectStore)
        Get
            If (m_ObjectStores Is Nothing) Then m_ObjectStores = MyBase.CreateObjectSet(Of ObjectStore)("ObjectStores")
            Return m_ObjectStores
        End Get
    End Property
    Private m_ObjectStores As ObjectSet(Of ObjectStore)

    ''' <summary>
    ''' Option is bracketed as [Option] because Option is a Visual Basic keyword; the set name
    ''' string needs no brackets.
    ''' </summary>
    Public ReadOnly Property Options() As ObjectSet(Of [Option])
        Get
            If (m_Options Is Nothing) Then m_Options = MyBase.CreateObjectSet(Of [Option])("Options")
            Return m_Options
        End Get
    End Property
    Private m_Options As ObjectSet(Of [Option])

    ''' <summary>
    ''' No declared relationship involves PrintReport.
    ''' </summary>
    Public ReadOnly Property PrintReports() As ObjectSet(Of PrintReport)
        Get
            If (m_PrintReports Is Nothing) Then m_PrintReports = MyBase.CreateObjectSet(Of PrintReport)("PrintReports")
            Return m_PrintReports
        End Get
    End Property
    Private m_PrintReports As ObjectSet(Of PrintReport)

    ''' <summary>
    ''' Schedules are tied to entities only through LinkEntityToSchedule rows.
    ''' </summary>
    Public ReadOnly Property Schedules() As ObjectSet(Of Schedule)
        Get
            If (m_Schedules Is Nothing) Then m_Schedules = MyBase.CreateObjectSet(Of Schedule)("Schedules")
            Return m_Schedules
        End Get
    End Property
    Private m_Schedules As ObjectSet(Of Schedule)

    ''' <summary>
    ''' Each LinkEntityToSchedule requires one Entity and one Schedule.
    ''' </summary>
    Public ReadOnly Property LinkEntityToSchedules() As ObjectSet(Of LinkEntityToSchedule)
        Get
            If (m_LinkEntityToSchedules Is Nothing) Then m_LinkEntityToSchedules = MyBase.CreateObjectSet(Of LinkEntityToSchedule)("LinkEntityToSchedules")
            Return m_LinkEntityToSchedules
        End Get
    End Property
    Private m_LinkEntityToSchedules As ObjectSet(Of LinkEntityToSchedule)

    ''' <summary>
    ''' Each row requires exactly one ClassificationItem
    ''' (FK_LinkClassificationItemToSourceDocument_0) and one SourceDocument.
    ''' </summary>
    Public ReadOnly Property LinkClassificationItemToSourceDocuments() As ObjectSet(Of LinkClassificationItemToSourceDocument)
        Get
            If (m_LinkClassificationItemToSourceDocuments Is Nothing) Then m_LinkClassificationItemToSourceDocuments = MyBase.CreateObjectSet(Of LinkClassificationItemToSourceDocument)("LinkClassificationItemToSourceDocuments")
            Return m_LinkClassificationItemToSourceDocuments
        End Get
    End Property
    Private m_LinkClassificationItemToSourceDocuments As ObjectSet(Of LinkClassificationItemToSourceDocument)

    ''' <summary>
    ''' Each row requires exactly one Entity and one SourceDocument, both as foreign-key
    ''' associations.
    ''' </summary>
    Public ReadOnly Property LinkEntityToSourceDocuments() As ObjectSet(Of LinkEntityToSourceDocument)
        Get
            If (m_LinkEntityToSourceDocuments Is Nothing) Then m_LinkEntityToSourceDocuments = MyBase.CreateObjectSet(Of LinkEntityToSourceDocument)("LinkEntityToSourceDocuments")
            Return m_LinkEntityToSourceDocuments
        End Get
    End Property
    Private m_LinkEntityToSourceDocuments As ObjectSet(Of LinkEntityToSourceDocument)

    ''' <summary>
    ''' SourceDocument is the shared One end of both source-document link types above.
    ''' </summary>
    Public ReadOnly Property SourceDocuments() As ObjectSet(Of SourceDocument)
        Get
            If (m_SourceDocuments Is Nothing) Then m_SourceDocuments = MyBase.CreateObjectSet(Of SourceDocument)("SourceDocuments")
            Return m_SourceDocuments
        End Get
    End Property
    Private m_SourceDocuments As ObjectSet(Of SourceDocument)

    ''' <summary>
    ''' A Space is one of the three required ends of every LinkItemToCost row.
    ''' </summary>
    Public ReadOnly Property Spaces() As ObjectSet(Of Space)
        Get
            If (m_Spaces Is Nothing) Then m_Spaces = MyBase.CreateObjectSet(Of Space)("Spaces")
            Return m_Spaces
        End Get
    End Property
    Private m_Spaces As ObjectSet(Of Space)

    ''' <summary>
    ''' No declared relationship involves Document.
    ''' </summary>
    Public ReadOnly Property Documents() As ObjectSet(Of Document)
        Get
            If (m_Documents Is Nothing) Then m_Documents = MyBase.CreateObjectSet(Of Document)("Documents")
            Return m_Documents
        End Get
    End Property
    Private m_Documents As ObjectSet(Of Document)

    ''' <summary>
    ''' ValidatePolling has no declared relationships. Rows are matched to guidances only by
    ''' comparing ValidateGuidance.ValidatePollingID with the polling key in a query.
    ''' </summary>
    Public ReadOnly Property ValidatePollings() As ObjectSet(Of ValidatePolling)
        Get
            If (m_ValidatePollings Is Nothing) Then m_ValidatePollings = MyBase.CreateObjectSet(Of ValidatePolling)("ValidatePollings")
            Return m_ValidatePollings
        End Get
    End Property
    Private m_ValidatePollings As ObjectSet(Of ValidatePolling)

    ''' <summary>
    ''' Guidances are the ZeroOrOne end of ValidateGuidance_ValidateAction_FK1, so their actions
    ''' come back with them only if requested through Include or loaded later.
    ''' </summary>
    Public ReadOnly Property ValidateGuidances() As ObjectSet(Of ValidateGuidance)
        Get
            If (m_ValidateGuidances Is Nothing) Then m_ValidateGuidances = MyBase.CreateObjectSet(Of ValidateGuidance)("ValidateGuidances")
            Return m_ValidateGuidances
        End Get
    End Property
    Private m_ValidateGuidances As ObjectSet(Of ValidateGuidance)

    ''' <summary>
    ''' Each row requires one Keyword and one Manufacturer.
    ''' </summary>
    Public ReadOnly Property LinkKeywordToManufacturers() As ObjectSet(Of LinkKeywordToManufacturer)
        Get
            If (m_LinkKeywordToManufacturers Is Nothing) Then m_LinkKeywordToManufacturers = MyBase.CreateObjectSet(Of LinkKeywordToManufacturer)("LinkKeywordToManufacturers")
            Return m_LinkKeywordToManufacturers
        End Get
    End Property
    Private m_LinkKeywordToManufacturers As ObjectSet(Of LinkKeywordToManufacturer)

    ''' <summary>
    ''' Each LocalSuggestedValue requires exactly one Keyword (One end of
    ''' Keyword_LocalSuggestedValue_FK1).
    ''' </summary>
    Public ReadOnly Property LocalSuggestedValues() As ObjectSet(Of LocalSuggestedValue)
        Get
            If (m_LocalSuggestedValues Is Nothing) Then m_LocalSuggestedValues = MyBase.CreateObjectSet(Of LocalSuggestedValue)("LocalSuggestedValues")
            Return m_LocalSuggestedValues
        End Get
    End Property
    Private m_LocalSuggestedValues As ObjectSet(Of LocalSuggestedValue)

    ''' <summary>
    ''' Actions may have no guidance, since the guidance end of their relationship is ZeroOrOne.
    ''' </summary>
    Public ReadOnly Property ValidateActions() As ObjectSet(Of ValidateAction)
        Get
            If (m_ValidateActions Is Nothing) Then m_ValidateActions = MyBase.CreateObjectSet(Of ValidateAction)("ValidateActions")
            Return m_ValidateActions
        End Get
    End Property
    Private m_ValidateActions As ObjectSet(Of ValidateAction)

    ''' <summary>
    ''' Costs attach to items only through LinkItemToCost rows.
    ''' </summary>
    Public ReadOnly Property Costs() As ObjectSet(Of Cost)
        Get
            If (m_Costs Is Nothing) Then m_Costs = MyBase.CreateObjectSet(Of Cost)("Costs")
            Return m_Costs
        End Get
    End Property
    Private m_Costs As ObjectSet(Of Cost)

    ''' <summary>
    ''' Each LinkItemToCost sits under three One ends (Cost, Entity and Space), so a valid row needs
    ''' all three set.
    ''' </summary>
    Public ReadOnly Property LinkItemToCosts() As ObjectSet(Of LinkItemToCost)
        Get
            If (m_LinkItemToCosts Is Nothing) Then m_LinkItemToCosts = MyBase.CreateObjectSet(Of LinkItemToCost)("LinkItemToCosts")
            Return m_LinkItemToCosts
        End Get
    End Property
    Private m_LinkItemToCosts As ObjectSet(Of LinkItemToCost)

    ''' <summary>
    ''' ProvisionalSum is joined to Keyword by LinkKeywordToProvisionalSum, a many-to-many
    ''' association with no link set here.
    ''' </summary>
    Public ReadOnly Property ProvisionalSums() As ObjectSet(Of ProvisionalSum)
        Get
            If (m_ProvisionalSums Is Nothing) Then m_ProvisionalSums = MyBase.CreateObjectSet(Of ProvisionalSum)("ProvisionalSums")
            Return m_ProvisionalSums
        End Get
    End Property
    Private m_ProvisionalSums As ObjectSet(Of ProvisionalSum)

    ''' <summary>
    ''' No declared relationship involves User; string IDs on other entities are not linked to it by
    ''' the model.
    ''' </summary>
    Public ReadOnly Property Users() As ObjectSet(Of User)
        Get
            If (m_Users Is Nothing) Then m_Users = MyBase.CreateObjectSet(Of User)("Users")
            Return m_Users
        End Get
    End Property
    Private m_Users As ObjectSet(Of User)

    ''' <summary>
    ''' Each LinkEntityToSelectionMode requires one Entity; no other relationship is declared for
    ''' it.
    ''' </summary>
    Public ReadOnly Property LinkEntityToSelectionModes() As ObjectSet(Of LinkEntityToSelectionMode)
        Get
            If (m_LinkEntityToSelectionModes Is Nothing) Then m_LinkEntityToSelectionModes = MyBase.CreateObjectSet(Of LinkEntityToSelectionMode)("LinkEntityToSelectionModes")
            Return m_LinkEntityToSelectionModes
        End Get
    End Property
    Private m_LinkEntityToSelectionModes As ObjectSet(Of LinkEntityToSelectionMode)

    ''' <summary>
    ''' AddObject puts the object into the Added state under the named set, and nothing reaches the
    ''' store until SaveChanges. Detached objects reachable through its navigation properties are
    ''' added with it. Every AddTo method below follows this pattern with its own set name.
    ''' </summary>
    Public Sub AddToManufacturers(ByVal manufacturer As Manufacturer)
        MyBase.AddObject("Manufacturers", manufacturer)
    End Sub

    ''' <summary>
    ''' Adding a Classification adds any detached items already in its ClassificationItems
    ''' collection along with it.
    ''' </summary>
    Public Sub AddToClassifications(ByVal classification As Classification)
        MyBase.AddObject("Classifications", classification)
    End Sub

    ''' <summary>
    ''' An item added with a parent item that is also new goes in with that parent as part of the
    ''' same graph.
    ''' </summary>
    Public Sub AddToClassificationItems(ByVal classificationItem As ClassificationItem)
        MyBase.AddObject("ClassificationItems", classificationItem)
    End Sub

    Public Sub AddToContracts(ByVal contract As Contract)
        MyBase.AddObject("Contracts", contract)
    End Sub

    ''' <summary>
    ''' Link rows should have both their Contract and Entity ends set, since both are declared One.
    ''' </summary>
    Public Sub AddToLinkEntityToContracts(ByVal linkEntityToContract As LinkEntityToContract)
        MyBase.AddObject("LinkEntityToContracts", linkEntityToContract)
    End Sub

    Public Sub AddToDrawingAndDocuments(ByVal drawingAndDocument As DrawingAndDocument)
        MyBase.AddObject("DrawingAndDocuments", drawingAndDocument)
    End Sub

    ''' <summary>
    ''' An Entity added with new link rows in its collections brings those rows into the Added state
    ''' too.
    ''' </summary>
    Public Sub AddToEntities(ByVal entity As Entity)
        MyBase.AddObject("Entities", entity)
    End Sub

    Public Sub AddToLinkEntityToParentSystems(ByVal linkEntityToParentSystem As LinkEntityToParentSystem)
        MyBase.AddObject("LinkEntityToParentSystems", linkEntityToParentSystem)
    End Sub

    Public Sub AddToExternalDocuments(ByVal externalDocument As ExternalDocument)
        MyBase.AddObject("ExternalDocuments", externalDocument)
    End Sub

    Public Sub AddToUserGuidances(ByVal userGuidance As UserGuidance)
        MyBase.AddObject("UserGuidances", userGuidance)
    End Sub

    ''' <summary>
    ''' A Keyword with a new parent keyword set adds that parent as well.
    ''' </summary>
    Public Sub AddToKeywords(ByVal keyword As Keyword)
        MyBase.AddObject("Keywords", keyword)
    End Sub

    Public Sub AddToLinkKeywordToEntities(ByVal linkKeywordToEntity As LinkKeywordToEntity)
        MyBase.AddObject("LinkKeywordToEntities", linkKeywordToEntity)
    End Sub

    Public Sub AddToLabels(ByVal label As Label)
        MyBase.AddObject("Labels", label)
    End Sub

    Public Sub AddToLinkLabelToEntities(ByVal linkLabelToEntity As LinkLabelToEntity)
        MyBase.AddObject("LinkLabelToEntities", linkLabelToEntity)
    End Sub

    Public Sub AddToReports(ByVal report As Report)
        MyBase.AddObject("Reports", report)
    End Sub

    Public Sub AddToObjectStores(ByVal objectStore As ObjectStore)
        MyBase.AddObject("ObjectStores", objectStore)
    End Sub

    Public Sub AddToOptions(ByVal [option] As [Option])
        MyBase.AddObject("Options", [option])
    End Sub

    Public Sub AddToPrintReports(ByVal printReport As PrintReport)
        MyBase.AddObject("PrintReports", printReport)
    End Sub

    Public Sub AddToSchedules(ByVal schedule As Schedule)
        MyBase.AddObject("Schedules", schedule)
    End Sub

    Public Sub AddToLinkEntityToSchedules(ByVal linkEntityToSchedule As LinkEntityToSchedule)
        MyBase.AddObject("LinkEntityToSchedules", linkEntityToSchedule)
    End Sub

    ''' <summary>
    ''' The row's ClassificationItem and SourceDocument ends are both required by the declared
    ''' multiplicity.
    ''' </summary>
    Public Sub AddToLinkClassificationItemToSourceDocuments(ByVal linkClassificationItemToSourceDocument As LinkClassificationItemToSourceDocument)
        MyBase.AddObject("LinkClassificationItemToSourceDocuments", linkClassificationItemToSourceDocument)
    End Sub

    Public Sub AddToLinkEntityToSourceDocuments(ByVal linkEntityToSourceDocument As LinkEntityToSourceDocument)
        MyBase.AddObject("LinkEntityToSourceDocuments", linkEntityToSourceDocument)
    End Sub

    Public Sub AddToSourceDocuments(ByVal sourceDocument As SourceDocument)
        MyBase.AddObject("SourceDocuments", sourceDocument)
    End Sub

    Public Sub AddToSpaces(ByVal space As Space)
        MyBase.AddObject("Spaces", space)
    End Sub

    Public Sub AddToDocuments(ByVal document As Document)
        MyBase.AddObject("Documents", document)
    End Sub

    ''' <summary>
    ''' Pairs with ValidatePolling.CreateValidatePolling, which returns an untracked object.
    ''' </summary>
    Public Sub AddToValidatePollings(ByVal validatePolling As ValidatePolling)
        MyBase.AddObject("ValidatePollings", validatePolling)
    End Sub

    ''' <summary>
    ''' A guidance added with new actions in its ValidateActions collection adds those actions too.
    ''' </summary>
    Public Sub AddToValidateGuidances(ByVal validateGuidance As ValidateGuidance)
        MyBase.AddObject("ValidateGuidances", validateGuidance)
    End Sub

    Public Sub AddToLinkKeywordToManufacturers(ByVal linkKeywordToManufacturer As LinkKeywordToManufacturer)
        MyBase.AddObject("LinkKeywordToManufacturers", linkKeywordToManufacturer)
    End Sub

    Public Sub AddToLocalSuggestedValues(ByVal localSuggestedValue As LocalSuggestedValue)
        MyBase.AddObject("LocalSuggestedValues", localSuggestedValue)
    End Sub

    ''' <summary>
    ''' Pairs with ValidateAction.CreateValidateAction. An action may be added with no guidance,
    ''' since ValidateGuidanceID is nullable.
    ''' </summary>
    Public Sub AddToValidateActions(ByVal validateAction As ValidateAction)
        MyBase.AddObject("ValidateActions", validateAction)
    End Sub

    Public Sub AddToCosts(ByVal cost As Cost)
        MyBase.AddObject("Costs", cost)
    End Sub

    ''' <summary>
    ''' The cost link needs its Cost, Entity and Space ends, all declared One.
    ''' </summary>
    Public Sub AddToLinkItemToCosts(ByVal linkItemToCost As LinkItemToCost)
        MyBase.AddObject("LinkItemToCosts", linkItemToCost)
    End Sub

    Public Sub AddToProvisionalSums(ByVal provisionalSum As ProvisionalSum)
        MyBase.AddObject("ProvisionalSums", provisionalSum)
    End Sub

    Public Sub AddToUsers(ByVal user As User)
        MyBase.AddObject("Users", user)
    End Sub

    ''' <summary>
    ''' The selection-mode link needs its Entity end, declared One.
    ''' </summary>
    Public Sub AddToLinkEntityToSelectionModes(ByVal linkEntityToSelectionMode As LinkEntityToSelectionMode)
        MyBase.AddObject("LinkEntityToSelectionModes", linkEntityToSelectionMode)
    End Sub

End Class
End Namespace
