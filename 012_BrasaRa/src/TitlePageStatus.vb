''' <summary>
''' How a report shows its title page: the values of clsPrintStyleSheet.DisplayTitlePage
''' (0 none, 1 the default title page run before the body, 2 a custom title page printed apart).
''' </summary>
Public Enum TitlePageStatus
    None = 0
    Prepended = 1
    Separate = 2
End Enum
