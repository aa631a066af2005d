Public Module modConsts

    Public Enum FontAlign
        Left
        Centre
        Right
        Justified
    End Enum

    Public Const TWIPS_TOINCHES As Integer = 1440
    Public Const TWIPS_TOCM As Integer = 567

    Public Enum PrintDocumentType
        RefSpec
        ScheduleOfWork
        Prelims
    End Enum

    Public Const MOD_SECTION_COLLECTIONS As Integer = 33

    ' The reporting key provided by Data Dynamics is valid for a registered domain only.
    ' If you are deploying the application please create a key from Data Dynamics
    ' and use it in the following Constant:

    Private Const AR_WEB_KEY As String = ""

    Public Function GetArWebKey() As String
        Dim rtn As String = System.Text.Encoding.ASCII.GetString(System.Convert.FromBase64String(AR_WEB_KEY))
        Return rtn
    End Function

    Public Enum DataFormat
        LongYear
        ShortYear
        Hypen
        Slash
    End Enum

End Module
