' Declares, inside Entity, the kinds that entity subclasses return from Type, and a three-state
' status: excluded, visible or parked.
Imports System.Data.SqlClient

Imports QUAVOVEXLogging.Logging
Imports QUAVOVEXSpecificationUtil.Utils

Partial Public MustInherit Class Entity
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable, IHasUserGuidance

    Public Enum enumEntityType
        Generic = -1
        SystemOutline = 0
        SystemPerformance = 1
        ManufacturerProduct = 2
        Fabrication = 3
        Execution = 4
        SystemCompletion = 5
        FacilitiesManagement = 6
        Preliminary = 8
        ''' <summary>
        ''' Product and Performance are aliases for 2 and 1. No member has value 7, and Generic is
        ''' -1.
        ''' </summary>
        Product = ManufacturerProduct
        Performance = SystemPerformance
        Level = 20
        Outline = 21
        Section = 22
        User = 23
        Description = 24
        Legal = 25
        AdditionalInformation = 26
        SuperGuidance = 27
        Keyword = 28
    End Enum

    Public Enum EntityStatus
        Excluded = -1
        Visible = 0
        Parked = 1
    End Enum
End Class
