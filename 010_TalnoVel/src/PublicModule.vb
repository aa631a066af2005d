Option Strict On
Public Module PublicModule

    ''' <summary>
    ''' Each member has an explicit value, so reordering or inserting members does not change the
    ''' numbers of the others.
    ''' </summary>
    Public Enum SchedulerPriceableItemType
        Construction = 0
        Variation = 1
        AdditionalPayment = 2
    End Enum

    ''' <summary>
    ''' Passed to SpreadSheetTop.Init() when occurs to replace an empty title.
    ''' Empty titles default to a link to help on title. Displaying a link
    ''' re-prints the title on every keystroke which loses the position
    ''' of the cursor once you start typing a character.
    ''' </summary>
    Public Const EMPTY_TITLE_STRING As String = "New Spreadsheet"
End Module
