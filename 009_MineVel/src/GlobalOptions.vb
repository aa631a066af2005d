Imports Microsoft.Win32

''' <summary>
''' Options shared by the whole annotator while it runs.
''' </summary>
Friend NotInheritable Class GlobalOptions
    ''' <summary>
    ''' Set while a job file is being upgraded or refused for its version, so that OpenFile does
    ''' not add its own "cannot open" message. OpenFile clears it after each open.
    ''' </summary>
    Friend Shared Property SuppressVersionError As Boolean
End Class

Friend Module modPlatform
    ''' <summary>
    ''' The HKLM path of a 32-bit program's key: under SOFTWARE\Wow6432Node on a 64-bit system
    ''' when the key is there, else the path as given.
    ''' </summary>
    Friend Function GetRegistryPathForPlatform(ByVal strPath As String) As String
        Const SOFTWARE As String = "SOFTWARE\"
        If Environment.Is64BitOperatingSystem AndAlso strPath.StartsWith(SOFTWARE, StringComparison.OrdinalIgnoreCase) Then
            Dim strWow As String = SOFTWARE & "Wow6432Node\" & strPath.Substring(SOFTWARE.Length)
            Using reg As RegistryKey = Registry.LocalMachine.OpenSubKey(strWow)
                If reg IsNot Nothing Then Return strWow
            End Using
        End If
        Return strPath
    End Function
End Module

''' <summary>
''' The flat look of the find bar and browser navigation tool strips.
''' </summary>
Friend Class QUAVOVEXColorTable
    Inherits ProfessionalColorTable

    Public Overrides ReadOnly Property ToolStripGradientBegin() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientMiddle() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripBorder() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property
End Class

''' <summary>
''' The folder images of the bold-search tree, as positions in the tree's image list.
''' </summary>
Friend Enum ImageTypeTreeView
    ClosedFolder = ImageIndexes.SchedFolderClose
    OpenFolder = ImageIndexes.SchedFolderOpen
    ClosedRestrictFolder = ImageIndexes.SchedPrelimFolderClose
    OpenRestrictFolder = ImageIndexes.SchedPrelimFolderOpen
End Enum
