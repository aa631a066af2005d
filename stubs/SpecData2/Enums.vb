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

''' <summary>Print report types. Callers of different versions name the same report in
''' different ways; the aliases share a value. A clause takes part in a report when the
''' report's name is in its Reports attribute; None (and its aliases) prints every clause.</summary>
Public Enum smReportType
    None = 0
    AllClauses = 0
    smReportNone = 0
    smRTDefault = 0
    smRTUnknown = 0
    smSpecification = 0
    smNone = 0
    cwCustomReport = 0
    specCover = 0
    smReportIndex = 1
    smReportEStat = 2
    smReportLFMLReport = 3
    smReportComplete = 4
    smReportQASheet = 5
    ' Contract administrator's action report
    CAsActions = 6
    smRTContractAdmin = 6
    smRTContractAdminAction = 6
    smAAR = 6
    smCAAR = 6
    cwCARActionReport = 6
    ' Main contractor's actions report
    MCsActions = 7
    smRTContractor = 7
    smRTContractorAction = 7
    smAR = 7
    smMAR = 7
    cwFMActionReport = 7
    ' Maintenance log
    MaintenanceLog = 8
    smRTMaintenance = 8
    smRTMaintenanceLog = 8
    smML = 8
    cwFMHandoverReport = 8
    ' Manufacturer's product report
    Manufacturer = 9
    smRTManufacturer = 9
    smRTManufacturersProduct = 9
    smMPR = 9
    smPR = 9
    cwFMO_Report = 9
    ' Health and safety considerations
    HealthAndSafety = 10
    smRTHealthAndSafety = 10
    smHSC = 10
    smHS = 10
    cwHandSReport = 10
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
