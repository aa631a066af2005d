''' <summary>
''' The title page choices that clsPrintStyleSheet.DisplayTitlePage holds.
''' </summary>
Public Enum PrintTitlePageEnum
    none
    onAll
    onFirst
    all
End Enum
