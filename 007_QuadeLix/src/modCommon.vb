''' <summary>
''' Helpers the programs share: the key string of this computer and the product a specification
''' file belongs to.
''' </summary>
Public Module modCommon

    Private Const EXT_SPEC As String = ".spec"
    Private Const EXT_OS_SPEC As String = ".stdspec"
    Private Const EXT_ES_SPEC As String = ".esspec"
    Private Const EXT_ES_OS_SPEC As String = ".esstdspec"
    Private Const EXT_L_SPEC As String = ".lspec"
    Private Const EXT_L_OS_SPEC As String = ".lstdspec"
    Private Const EXT_PRLM As String = ".prlm"
    Private Const EXT_OS_PRLM As String = ".stdprlm"
    Private Const EXT_ES_PRLM As String = ".esprlm"
    Private Const EXT_ES_OS_PRLM As String = ".esstdprlm"
    Private Const EXT_L_PRLM As String = ".lprlm"
    Private Const EXT_L_OS_PRLM As String = ".lstdprlm"

    Public Enum SpecFileTypes
        BUILDING_SPEC = 0
        LAND_SPEC = 1
        ES_SPEC = 2
        NOT_SPEC = 3
    End Enum

    ''' <summary>
    ''' The serial number of a volume (drive C when none is given), read through WMI. Where WMI
    ''' cannot answer, "NoVolSerialNumber" is returned.
    ''' </summary>
    Public Function GetVolumeSerial(Optional ByVal strDriveLetter As String = "") As String
        Try
            If String.IsNullOrEmpty(strDriveLetter) Then strDriveLetter = "C"
            Dim obj As New Management.ManagementObject("win32_logicaldisk.deviceid=""" & strDriveLetter & ":""")
            obj.Get()
            Return obj("VolumeSerialNumber").ToString
        Catch ex As Exception
            Return "NoVolSerialNumber"
        End Try
    End Function

    ''' <summary>
    ''' The product of a specification or preliminaries file, from its extension.
    ''' </summary>
    Public Function GetSpecType(ByVal strFileName As String) As SpecFileTypes
        Try
            Select Case New System.IO.FileInfo(strFileName).Extension.ToLower
                Case EXT_SPEC, EXT_OS_SPEC, EXT_PRLM, EXT_OS_PRLM
                    Return SpecFileTypes.BUILDING_SPEC
                Case EXT_ES_SPEC, EXT_ES_OS_SPEC, EXT_ES_PRLM, EXT_ES_OS_PRLM
                    Return SpecFileTypes.ES_SPEC
                Case EXT_L_SPEC, EXT_L_OS_SPEC, EXT_L_PRLM, EXT_L_OS_PRLM
                    Return SpecFileTypes.LAND_SPEC
                Case Else
                    Return SpecFileTypes.NOT_SPEC
            End Select
        Catch ex As Exception
            Return SpecFileTypes.NOT_SPEC
        End Try
    End Function

End Module
