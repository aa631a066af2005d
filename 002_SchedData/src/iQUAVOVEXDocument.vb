''' <summary>
''' Contract for a disposable document of one of four kinds. It exposes its file name and type, and
''' it gets, replaces or saves named print style sheets.
''' </summary>
Public Interface iQUAVOVEXDocument
    Inherits System.IDisposable
    Enum QUAVOVEXDocumentType
        PrintSettings = 0
        Schedule = 1
        Prelims = 2
        Library = 3
    End Enum

    ReadOnly Property FileName() As String
    ReadOnly Property documentType() As QUAVOVEXDocumentType
    Function GetNamedPrintStyleSheet(ByVal strName As String) As clsPrintStyleSheet
    Sub ReplaceNamedPrintStyleSheet(ByVal strName As String, ByVal sSheetNew As clsPrintStyleSheet)
    Sub SavePrintSettings(ByVal sSheetNew As clsPrintStyleSheet)

End Interface
