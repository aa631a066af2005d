' Two private enumerations number the print style elements, one for title, contents, clause and
' cash text and one for header and footer positions.
Option Explicit On
Imports ActiveReports
Imports System.Security.Permissions
Imports SpecData2
Imports MelreRix.modSpecConstants
Imports MelreRix
Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values run without gaps from 0 to 18, with All as the last value.
    ''' </summary>
    Private Enum m_StyleElements
        SpecificationTitle = 0
        SpecificationDate = 1
        ContentsTitle = 2
        ContentsTitleBar = 3
        ContentsGroup = 4
        ContentsWorksection = 5
        GroupId = 6
        GroupTitle = 7
        WorksectionTitle = 8
        SectionRevision = 9
        WorksectionHeading = 10
        ClauseNumber = 11
        ClauseTitle = 12
        ClauseBody = 13
        ClauseInsert = 14
        ClauseRevision = 15
        CashColumn = 16
        FinancialSummary = 17
        All = 18
    End Enum
    ''' <summary>
    ''' Here All is 0 and Selection is 1, ahead of the six header and footer positions.
    ''' </summary>
    Private Enum m_HeaderFooterStyleElements
        All = 0
        Selection = 1
        HeaderLeft = 2
        HeaderCentre = 3
        HeaderRight = 4
        FooterLeft = 5
        FooterCentre = 6
        FooterRight = 7
    End Enum
End Class
