-- The tables of a job file that only this data layer uses, run after the job-file schema that
-- 014_DorvaBex ships (014_DorvaBex/src/Schema/Specification.sql). Their columns are the ones the
-- repositories query; the join table holds the keyword links to provisional sums.
-- Schedules are checked out like classification items, in three more columns.

ALTER TABLE "Schedule" ADD COLUMN "CheckedOutDate" DATETIME;
ALTER TABLE "Schedule" ADD COLUMN "CheckedOutUserID" TEXT;
ALTER TABLE "Schedule" ADD COLUMN "CheckedOutMachine" TEXT;

CREATE TABLE IF NOT EXISTS "Cost" (
    "CostID" GUID,
    "Quantity" REAL,
    "Unit" TEXT,
    "Rate" REAL,
    "Cost" REAL
);

CREATE TABLE IF NOT EXISTS "LinkItemToCost" (
    "LinkItemToCostID" GUID,
    "CostID" GUID
);

CREATE TABLE IF NOT EXISTS "ProvisionalSum" (
    "ProvisionalSumID" GUID
);

CREATE TABLE IF NOT EXISTS "LinkKeywordToProvisionalSum" (
    "KeywordID" GUID,
    "ProvisionalSumID" GUID
);

CREATE TABLE IF NOT EXISTS "User" (
    "UserID" GUID
);

CREATE TABLE IF NOT EXISTS "LinkEntityToSelectionMode" (
    "EntityID" GUID,
    "SelectionModeID" GUID,
    "SelectionModeType" INT
);
