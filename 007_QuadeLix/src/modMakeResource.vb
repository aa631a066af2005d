Imports System.IO

''' <summary>
''' Turns the name of a page, style sheet, image or help file that a program ships into its full
''' path. Every program ships these files in the Resources folder beside its executable; the help
''' file there is named after the executable (for example Resources\TalnoVel.chm).
''' </summary>
Public Module modMakeResource

    ''' <summary>
    ''' The kind of resource asked for. Every kind but the help kinds names a file in the Resources
    ''' folder, or the folder itself when no name is given.
    ''' </summary>
    Public Enum enResType
        ' Pages, style sheets and scripts
        Styles
        RES_PAGE
        enrtHTML
        enHTMLRes
        ReadFileString
        frmShowHTML
        ' Images and other files
        Images
        fldPath
        RES_FILE
        enrtDataWithPath
        enHTMLImages
        enImages
        enPubFiles
        ' The program's help file
        Help
        resPath
        HelpFile
        HelpFilePath
        RES_HELP
        enHelpPath
    End Enum

    Private m_strResourcePath As String = ""

    ''' <summary>
    ''' True once InitResources has found the Resources folder.
    ''' </summary>
    Public ReadOnly Property IsSetup() As Boolean
        Get
            Return m_strResourcePath <> ""
        End Get
    End Property

    ''' <summary>
    ''' Sets the Resources folder beside the running program.
    ''' </summary>
    Public Sub InitResources()
        m_strResourcePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources")
    End Sub

    ''' <summary>
    ''' The folder that holds the program's resources and system files, with no closing separator.
    ''' </summary>
    Public Function QUAVOVEXSystemPath() As String
        If Not IsSetup Then InitResources()
        Return m_strResourcePath
    End Function

    ''' <summary>
    ''' The full path of a shipped file. With no name, the Resources folder with a closing separator
    ''' is returned, or for the help kinds the program's help file.
    ''' </summary>
    Public Function MakeResource(ByVal enType As enResType, ByVal strName As String) As String
        Dim strFolder As String = QUAVOVEXSystemPath()
        If String.IsNullOrEmpty(strName) Then
            If enType >= enResType.Help Then
                strName = Path.GetFileNameWithoutExtension(Application.ExecutablePath) & ".chm"
            Else
                Return strFolder & Path.DirectorySeparatorChar
            End If
        End If
        Return Path.Combine(strFolder, strName)
    End Function

End Module
