-- The schema of a specification (job) file: the tables that Factories/SqlLiteQueryFactory.vb, the
-- repositories and Factories/SqlLiteBusinessObjectMapperFactory.vb read and write, with the column
-- types the mappers expect (GUID, DATETIME and BIT columns come back as Guid, Date and Boolean).
-- A new job file is this script run on an empty SQLite database; the Document row carries the
-- database version that QUAVOVEXSpecMan.OpenSpecification checks.

CREATE TABLE "Manufacturer" (
    "ManufacturerID" GUID,
    "QUAVOVEXPlusID" TEXT,
    "RPSID" INT,
    "ManufacturerName" TEXT,
    "AddressLine01" TEXT,
    "AddressLine02" TEXT,
    "AddressLine03" TEXT,
    "AddressLine04" TEXT,
    "AddressLine05" TEXT,
    "AddressLine06" TEXT,
    "PostCode" TEXT,
    "Telephone" TEXT,
    "Fax" TEXT,
    "Url" TEXT,
    "Email" TEXT,
    "ManufacturerType" INT
);

CREATE TABLE "Classification" (
    "ClassificationID" GUID,
    "ClassificationName" TEXT,
    "Source" TEXT,
    "Edition" TEXT,
    "EditionDate" DATETIME,
    "GuidanceID" TEXT
);

CREATE TABLE "ClassificationItem" (
    "ClassificationItemID" GUID,
    "SourceClassificationItemID" GUID,
    "Title" TEXT,
    "Notation" TEXT,
    "GuidanceID" TEXT,
    "ClassificationID" GUID,
    "ParentID" GUID,
    "Description" TEXT,
    "DescriptionStatus" INT,
    "Type" INT,
    "Excluded" BIT,
    "CreatedDate" DATETIME,
    "LastQUAVOVEXValidatedDate" DATETIME,
    "LastOMValidatedDate" DATETIME,
    "CheckedOutDate" DATETIME,
    "CheckedOutUserID" TEXT,
    "CheckedOutMachine" TEXT,
    "CreatedUserID" TEXT
);

CREATE TABLE "LinkEntityToClassificationItem" (
    "EntityID" GUID,
    "ClassificationItemID" GUID
);

CREATE TABLE "Contract" (
    "ContractID" GUID,
    "ContractNumber" TEXT,
    "ContractName" TEXT
);

CREATE TABLE "LinkEntityToContract" (
    "EntityID" GUID,
    "ContractID" GUID,
    "AlternativeNum" INT
);

CREATE TABLE "DrawingAndDocument" (
    "DocumentID" GUID,
    "Reference" TEXT,
    "Title" TEXT,
    "Type" INT,
    "Location" TEXT,
    "Purpose" INT
);

CREATE TABLE "LinkKeywordToDrawingAndDocument" (
    "KeywordID" GUID,
    "DocumentID" GUID
);

CREATE TABLE "Entity" (
    "EntityID" GUID,
    "PrimaryClassificationItemID" GUID,
    "Suffix" TEXT,
    "IsClassificationVisible" BIT,
    "QUAVOVEXPlusID" TEXT,
    "Title" TEXT,
    "Type" INT,
    "BodyXml" TEXT,
    "IdentifierTextValue" TEXT,
    "IfcEntityID" TEXT,
    "IfcGUID" TEXT,
    "IfcIdentifierName" TEXT,
    "IfcIdentifierValue" TEXT,
    "GuidanceID" TEXT,
    "CostGuidanceID" TEXT,
    "LastModifiedQUAVOVEXAuthorID" TEXT,
    "LastModifiedQUAVOVEXEditorID" TEXT,
    "CreatedUserID" TEXT,
    "LastModifiedUserID" TEXT,
    "LastModifiedDate" DATETIME,
    "BodyLastModifiedDate" DATETIME,
    "CreatedDate" DATETIME,
    "QUAVOVEXPublicationLabel" TEXT,
    "PreviousClauseID" GUID,
    "LinkedClauseID" GUID,
    "AnnotationText" TEXT,
    "SortOrder" INT,
    "Status01" INT,
    "Status02" INT,
    "Status03" INT,
    "Status04" INT,
    "Status05" INT,
    "Excluded" BIT,
    "PrimarySourceDocumentID" GUID,
    "SourceEntityID" GUID,
    "IsHeading" BIT,
    "IsUserClause" BIT,
    "OfficeMasterID" GUID,
    "IsTemporaryValidate" BIT,
    "ValidatePollingID" GUID,
    "CreatedDateQUAVOVEX" DATETIME,
    "LastQUAVOVEXValidatedDate" DATETIME,
    "LastOMValidatedDate" DATETIME,
    "CheckedOutUserId" TEXT,
    "CheckedOutTime" DATETIME,
    "CheckedOutMachine" TEXT,
    "CheckedOutLockCount" INT
);

CREATE TABLE "LinkEntityToParentSystem" (
    "EntityID" GUID,
    "SystemID" GUID,
    "IsExcluded" BIT
);

CREATE TABLE "ExternalDocument" (
    "ExternalDocumentId" GUID,
    "ReferenceID" TEXT,
    "LinkId" TEXT,
    "VisibleText" TEXT,
    "SourceDB" SMALLINT,
    "Tpe" TEXT,
    "Tpe2" TEXT,
    "GroupKey" TEXT,
    "SubGroupKey" TEXT,
    "WorkSectionKey" TEXT,
    "ClauseKey" TEXT,
    "Location" INT
);

CREATE TABLE "UserGuidance" (
    "UserGuidanceID" GUID,
    "EntityID" GUID,
    "KeywordID" GUID,
    "ClassificationItemID" GUID,
    "Type" INT,
    "ExternalURL" TEXT,
    "BodyXml" TEXT,
    "Priority" INT,
    "AddedBy" TEXT,
    "DateAdded" DATETIME,
    "Title" TEXT,
    "Private" TEXT,
    "UpdatedBy" TEXT,
    "DateUpdated" DATETIME,
    "Important" BIT,
    "AddedByDID" TEXT,
    "UpdatedByDID" TEXT,
    "Notation" TEXT
);

CREATE TABLE "Keyword" (
    "KeywordID" GUID,
    "QUAVOVEXKeywordID" TEXT,
    "KeywordName" TEXT,
    "KeywordValue" TEXT,
    "SortOrder" INT,
    "SelectionMode" INT,
    "IsEditableByDefault" BIT,
    "GuidanceID" TEXT,
    "Constraint" INT,
    "ParentEntityID" GUID,
    "ParentKeywordID" GUID,
    "HasSVals" BIT,
    "IsComponent" BIT,
    "KeywordType" SMALLINT,
    "LastModifiedQUAVOVEXAuthorID" TEXT,
    "LastModifiedQUAVOVEXEditorID" TEXT,
    "LastModifiedUserID" TEXT,
    "LastModifiedDate" DATETIME,
    "NumericValue" NUMERIC,
    "DateValue" DATETIME,
    "IsIdentifier" BIT,
    "Status01" INT,
    "Status02" INT,
    "Status03" INT,
    "Status04" INT,
    "Status05" INT,
    "Excluded" BIT,
    "SourceKeywordID" GUID,
    "PrimarySourceDocumentID" GUID,
    "AuthEnvID" TEXT,
    "IsTemporaryValidate" BIT,
    "ValidatePollingID" GUID,
    "OfficeMasterID" GUID,
    "CreatedDate" DATETIME,
    "CompilerID" TEXT,
    "LastQUAVOVEXValidatedDate" DATETIME,
    "LastOMValidatedDate" DATETIME,
    "CheckedOutUserId" TEXT,
    "CheckedOutTime" DATETIME,
    "CheckedOutMachine" TEXT,
    "CheckedOutLockCount" INT
);

CREATE TABLE "LinkKeywordToEntity" (
    "ParentKeywordID" GUID,
    "ChildEntityID" GUID,
    "Excluded" BIT,
    "LinkTitle" TEXT,
    "SortOrder" INT
);

CREATE TABLE "Label" (
    "LabelID" GUID,
    "Reason" TEXT,
    "RIBAPlanOfWorkStage" TEXT,
    "SnapshotLocation" TEXT,
    "BodyXML" TEXT,
    "Prefix" TEXT,
    "ForDocument" TEXT,
    "Label" TEXT,
    "CreatedUserID" TEXT,
    "DateCreated" DATETIME,
    "Size" INT
);

CREATE TABLE "LinkLabelToEntity" (
    "EntityId" GUID,
    "LabelID" GUID,
    "Status" INT,
    "lastModifiedDate" DATETIME,
    "BodyLastModifiedDate" DATETIME,
    "IsDeleted" BIT,
    "Number" TEXT,
    "Suffix" TEXT,
    "Title" TEXT,
    "IsNumberVisible" BIT,
    "LastModifiedUserID" TEXT,
    "BodyXml" TEXT,
    "IdentifierTextValue" TEXT
);

CREATE TABLE "Report" (
    "ReportID" GUID,
    "ReportName" TEXT,
    "ReportEnum" INT,
    "CreatedUserID" TEXT,
    "LastModifiedUserID" TEXT,
    "CreatedDate" DATETIME,
    "LastModifedDate" DATETIME
);

CREATE TABLE "LinkEntityToReport" (
    "ReportID" GUID,
    "EntityID" GUID
);

CREATE TABLE "ObjectStore" (
    "ObjectID" GUID,
    "Reference" TEXT,
    "Title" TEXT,
    "OriginalFilename" TEXT,
    "Content" TINYINT
);

CREATE TABLE "Options" (
    "OptionKey" TEXT,
    "OptionValue" TEXT
);

CREATE TABLE "PrintReport" (
    "ReportID" GUID,
    "Title" TEXT,
    "XML" TEXT,
    "CreatedUserID" TEXT,
    "CreatedDate" DATETIME,
    "LastModifiedUserID" TEXT,
    "LastModifiedDate" DATETIME
);

CREATE TABLE "Schedule" (
    "ScheduleID" GUID,
    "Title" TEXT,
    "IsVertical" BIT,
    "ScheduleType" INT,
    "ReferenceID" TEXT,
    "CreatedUserID" TEXT,
    "CreatedDate" DATETIME,
    "ModifiedByUserID" TEXT,
    "ModifiedByDate" DATETIME,
    "Excluded" BIT,
    "CAWSNoation" TEXT
);

CREATE TABLE "LinkEntityToSchedule" (
    "EntityID" GUID,
    "ScheduleID" GUID,
    "Excluded" BIT
);

CREATE TABLE "LinkClassificationItemToSourceDocument" (
    "SourceID" GUID,
    "ClassificationItemID" GUID,
    "DateModified" DATETIME
);

CREATE TABLE "LinkEntityToSourceDocument" (
    "EntityID" GUID,
    "SourceID" GUID,
    "ParentEntityID" GUID,
    "Level" INT
);

CREATE TABLE "SourceDocument" (
    "SourceID" GUID,
    "ProjectNumber" TEXT,
    "Title" TEXT,
    "Path" TEXT,
    "LastModifiedDate" DATETIME,
    "ServiceLevel" INT
);

CREATE TABLE "Space" (
    "SpaceID" GUID,
    "SortOrder" INT,
    "Title" TEXT,
    "IfcGUID" TEXT,
    "BodyXML" TEXT
);

CREATE TABLE "LinkSpaceToEntity" (
    "SpaceID" GUID,
    "EntityID" GUID
);

CREATE TABLE "Document" (
    "ID" INT,
    "Suffix" TEXT,
    "DatabaseVersion" TEXT,
    "SoftwareVersionCreated" TEXT,
    "SoftwareVersionLastModified" TEXT,
    "HeaderLeft" TEXT,
    "HeaderMiddle" TEXT,
    "HeaderRight" TEXT,
    "FooterLeft" TEXT,
    "FooterMiddle" TEXT,
    "FooterRight" TEXT,
    "PrintSettings" TEXT,
    "BuildingFunction" INT,
    "RIBAPlanOfWorkStage" TEXT,
    "IsDocumentProtected" BIT,
    "Currency" INT,
    "ProjectStartDate" DATETIME,
    "ProjectCompletionDate" DATETIME,
    "Stage" INT,
    "ContractNumber" TEXT,
    "ContractInfo" TEXT,
    "DateCreated" DATETIME,
    "CreatedUserID" TEXT,
    "IsNewBuild" BIT,
    "BuildingType" INT,
    "ProjectType" INT,
    "ProjectNumber" TEXT,
    "Title" TEXT,
    "SubTitle" TEXT,
    "BuildingLocation" TEXT,
    "Description" TEXT,
    "BuildingTypeString" TEXT,
    "ProjectTypeString" TEXT,
    "CheckedOutUserID" TEXT,
    "CheckedOutMachine" TEXT,
    "CheckedOutTime" DATETIME,
    "CheckedOutLockCount" INT
);

CREATE TABLE "ValidatePolling" (
    "ValidatePollingID" GUID,
    "StartDate" DATETIME,
    "StartedByUserID" TEXT,
    "Complete" BIT,
    "ServerID" TEXT
);

CREATE TABLE "ValidateGuidance" (
    "ValidateGuidanceID" GUID,
    "SourceItemID" GUID,
    "DocumentItemID" GUID,
    "ValidateFlagType" INT,
    "TechnicalChangeType" INT,
    "Title" TEXT,
    "GuidanceXML" TEXT,
    "AuthorID" TEXT,
    "EditorID" TEXT,
    "LastModifiedDate" DATETIME,
    "ValidatePollingID" GUID,
    "UpdateID" GUID,
    "SourceType" INT
);

CREATE TABLE "LinkKeywordToManufacturer" (
    "KeywordID" GUID,
    "ManufacturerID" GUID,
    "ProductReference" TEXT,
    "Registration" TEXT,
    "QUAVOVEXPlusProductXml" TEXT
);

CREATE TABLE "LocalSuggestedValue" (
    "KeywordID" GUID,
    "Type" INT,
    "SuggestedValue" TEXT
);

CREATE TABLE "ValidateAction" (
    "ValidateActionID" GUID,
    "ItemID" GUID,
    "ParentEntityID" GUID,
    "ParentSystemOrPrelimID" GUID,
    "ParentSystemOrPrelimNotation" TEXT,
    "ParentKeywordID" GUID,
    "ValidateGuidanceID" GUID,
    "DateCreated" DATETIME,
    "DateLastModified" DATETIME,
    "ActionStatus" INT,
    "AdditionalInfo" TEXT,
    "IsParked" BIT
);

INSERT INTO "Document" ("ID", "DatabaseVersion", "Stage") VALUES (1, '1.5', 1);
