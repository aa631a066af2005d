' Part of the SpecData2 stand-in (see SpecData2.vb): the enumerations the parts use.
' Callers built against different versions use different names for one value; the
' aliases carry the same number.

Public Enum smProductID
    smpStandardSpec = 1
    idBuilding = 1
    smProductBuilding = 1
    Building = 1
    smpESSpec = 2
    idEngineeringServices = 2
    smProductES = 2
    EngServices = 2
    smpLandscapeSpec = 3
    idLandscape = 3
    smProductLandscape = 3
    Landscape = 3
    smpStandardAgent = 4
End Enum

''' <summary>Print report types. A clause takes part in a report when the report's name is in
''' its "reports" attribute; None (and its aliases) prints every clause.</summary>
Public Enum smReportType
    None = 0
    AllClauses = 0
    smReportNone = 0
    smRTDefault = 0
    smReportIndex = 1
    smReportEStat = 2
    smReportLFMLReport = 3
    smReportComplete = 4
    smReportQASheet = 5
    smRTContractAdmin = 6
    CAsActions = 6
    cwCARActionReport = 6
    smRTContractor = 7
    smRTMaintenance = 8
    MaintenanceLog = 8
    cwFMHandoverReport = 8
    smRTManufacturer = 9
    Manufacturer = 9
    smRTHealthAndSafety = 10
    HealthAndSafety = 10
    cwHandSReport = 10
    MCsActions = 11
    cwFMActionReport = 11
    cwFMO_Report = 12
    cwCustomReport = 13
End Enum

Public Enum smValidateStatus
    smvsNotValidated = 0
    smvsRequired = 1
    smvsCannotOpenLinkedFile = 2
    smvsCannotFindLinkedSection = 3
    smvsUpToDate = 4
    smvsOutOfDate = 5
    smvsInProgress = 6
End Enum

Public Enum smGuidanceType
    smguQUAVOVEXLibrary_PartAGuidance = 1
    smguQUAVOVEXLibrary_PartBGuidance = 2
    smguQUAVOVEXLibrary_PartCGuidance = 3
    smguQUAVOVEXLibrary_PartDGuidance = 4
    smguQUAVOVEXLibrary_PartEGuidance = 5
    smguQUAVOVEXPlus_Firefighting = 6
    smguQUAVOVEXPlusMaintenanceInstructions = 7
    smguQUAVOVEXPlusMiscellaneous = 8
End Enum
