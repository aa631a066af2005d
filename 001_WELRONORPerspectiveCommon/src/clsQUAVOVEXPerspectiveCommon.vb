' Shared helpers for a Windows Forms application: starting a program or document through the
' shell, deleting stale files from a folder tree, reading a file type's display name from the
' registry, formatting byte counts, building paths under the folder of the executing assembly, and
' expanding two folder placeholders. The members are independent, except that the help file path
' is built on the resources path, which is built on the application folder. The only shared state
' is the proxy field, which is read and written solely through its property.
Imports System.ApplicationException
Imports System.Diagnostics

Imports Microsoft
Imports Microsoft.Win32
Imports System.Reflection
Imports System.IO
Imports System.Net
Imports System.Windows.Forms

Public Class clsQUAVOVEXPerspectiveCommon

    ''' <summary>
    ''' Shared by all callers for the life of the process, and Nothing until someone assigns
    ''' ProxyInformation.
    ''' </summary>
    Private Shared m_objProxy As IWebProxy

    Public Shared Function LaunchExternalApp(ByVal path As String, _
                                    Optional ByVal bShowErrorMessage As Boolean = True, _
                                    Optional ByRef objException As Exception = Nothing, _
                                    Optional ByVal objOwner As System.Windows.Forms.Form = Nothing) As Boolean
        ' Passes an empty argument string to the overload that does the work.
        Return LaunchExternalApp(path, "", bShowErrorMessage, objException, objOwner)
    End Function

    Public Shared Function LaunchExternalApp(ByVal strFileName As String, _
                                  ByVal strArguments As String, _
                                  Optional ByVal bShowErrorMessage As Boolean = True, _
                                  Optional ByRef objException As Exception = Nothing, _
                                  Optional ByVal objOwner As System.Windows.Forms.Form = Nothing)

        Dim p As Process = New Process

        Try

            'Set up the start information
            p.StartInfo.FileName = strFileName
            p.StartInfo.Arguments = strArguments
            ' Shell execution lets strFileName be a document as well as an executable, so the
            ' shell opens it with its associated program.
            p.StartInfo.UseShellExecute = True
            p.StartInfo.CreateNoWindow = False

            'Start
            p.Start()

            Return True

        Catch ex As Exception

            ' objException is ByRef, so the caller gets the failure back. On success the caller's
            ' variable is left as it was.
            objException = ex

            If bShowErrorMessage Then
                MessageBox.Show("Error launching application. Error message: " & ex.Message, _
                                System.Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If

            ' False is returned whether or not the message box was shown.
            Return False

        End Try

    End Function

    Public Shared Sub HouseKeepFolder(ByVal strPath As String)

        Try

            Dim objDI As DirectoryInfo = New DirectoryInfo(strPath)
            Dim objFile As FileInfo
            Dim objTimeSpan As TimeSpan
            ' AllDirectories returns every file in the whole subtree in one array before any
            ' deletion starts.
            For Each objFile In objDI.GetFiles("*.*", SearchOption.AllDirectories)
                ' Age is measured against local time. A file last written 25 hours ago gives
                ' TotalDays of about 1.04 and is deleted, while one written exactly 24 hours ago
                ' gives 1 and is kept.
                objTimeSpan = DateTime.Now.Subtract(objFile.LastWriteTime)
                'files that have not been modified for more than 24 hours are deleted
                If objTimeSpan.TotalDays > 1 Then
                    ' Each file has its own Try, so a locked or read-only file is skipped and the
                    ' loop continues.
                    Try
                        objFile.Delete()
                        'if parent folder is empty, then delete it too
                        If Not objFile.Directory Is Nothing Then
                            If objFile.Directory.Exists Then
                                ' Only the deleted file's own folder is checked. This can remove
                                ' strPath itself when its last file goes, but emptied grandparent
                                ' folders are left in place.
                                If objFile.Directory.GetFileSystemInfos.Length = 0 Then
                                    objFile.Directory.Delete()
                                End If
                            End If
                        End If
                    Catch objEx As Exception
                        'Do nothing
                    End Try
                End If
            Next

        Catch objEx As Exception
            'Do Nothing 
        End Try

    End Sub

    ''' <summary>
    ''' Returns a friendly extension name. Something like "Microsoft Word 2004 Document" for .doc
    ''' </summary>
    ''' <param name="strExtension">Extension that will be used to derive the friendly name</param>
    ''' <returns>Friendly extension name</returns>
    Public Shared Function GetFileTypeName(ByVal strExtension As String) As String

        ' Fallback result: every dot is removed and the rest is upper-cased, so ".pdf" becomes
        ' "PDF".
        Dim strFileTypeName As String = strExtension.Replace(".", "").ToUpper

        Try

            Dim regExtension As RegistryKey
            Dim regProgName As RegistryKey

            regExtension = Registry.ClassesRoot
            regProgName = Registry.ClassesRoot

            ' The check looks for a dot anywhere in the string, so "tar.gz" is left as it is and
            ' does not get a leading dot.
            If Not strExtension.Contains(".") Then
                strExtension = "." & strExtension
            End If

            regExtension = regExtension.OpenSubKey(strExtension)
            ' The default value of the extension key names the program key. If either key is
            ' missing, OpenSubKey returns Nothing, the next call throws, and the Catch leaves the
            ' fallback in place.
            regProgName = regProgName.OpenSubKey(regExtension.GetValue(""))

            ' The readable type description is the default value of the program key.
            If Not String.IsNullOrEmpty(regProgName.GetValue("").ToString) Then
                strFileTypeName = regProgName.GetValue("")
            End If

        Catch objEx As Exception
            'Do nothing
        End Try

        Return strFileTypeName

    End Function

    Public Shared Function FormattedFileSize(ByVal lngSizeInBytes As Int64, _
                                      Optional ByVal bRoundUp As Boolean = False) As String

        Dim strFormattedSize As String = ""

        Try

            ' The thresholds are 1024^3 and 1024^2. For example, 1,572,864 bytes gives "1.50 MB",
            ' or "2 MB" when bRoundUp is set, because the "#0" format rounds 1.5 up.
            If lngSizeInBytes >= 1073741824 Then 'greater than of equal to 1 gigabyte

                If Not bRoundUp Then
                    strFormattedSize = String.Format("{0:#0.00} GB", lngSizeInBytes / 1024 / 1024 / 1024)
                Else
                    strFormattedSize = String.Format("{0:#0} GB", lngSizeInBytes / 1024 / 1024 / 1024)
                End If

            ElseIf lngSizeInBytes >= 1048576 Then           'is greater than of equal to 1 megabyte

                If Not bRoundUp Then
                    strFormattedSize = String.Format("{0:#0.00} MB", lngSizeInBytes / 1024 / 1024)
                Else
                    strFormattedSize = String.Format("{0:#0} MB", lngSizeInBytes / 1024 / 1024)
                End If

            ElseIf lngSizeInBytes >= 1024 Then               'is greater than or equal to 1 kilobyte

                ' Kilobytes are always whole numbers whatever bRoundUp says, so 1,536 bytes gives
                ' "2 KB".
                strFormattedSize = String.Format("{0:#0} KB", lngSizeInBytes / 1024)

            ElseIf lngSizeInBytes < 1024 Then                'less than 1 kilobyte

                ' Negative sizes also land in this branch, because they are below 1024.
                strFormattedSize = lngSizeInBytes.ToString("N0") & " bytes"

            Else                                            'format it with no decimal places

                strFormattedSize = lngSizeInBytes.ToString("N0") & " bytes"

            End If

        Catch objEx As Exception

            ' Any formatting failure falls back to a plain byte count.
            strFormattedSize = lngSizeInBytes.ToString("N0") & " bytes"

        End Try

        Return strFormattedSize

    End Function

    Public Shared ReadOnly Property PerspectiveApplicationFolder As String
        Get
            ' This is the folder of the assembly containing this class, which need not be the
            ' folder of the running executable.
            Dim strPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

            If Directory.Exists(strPath) Then
                Return strPath
            Else
                ' When this is empty, ResourcesFolderPath becomes the relative path "Resources".
                Return String.Empty
            End If

        End Get
    End Property

    Public Shared ReadOnly Property ResourcesFolderPath() As String
        Get
            Return Path.Combine(PerspectiveApplicationFolder, "Resources")
        End Get
    End Property

    Public Shared ReadOnly Property HelpFileLocation As String
        Get
            Return Path.Combine(ResourcesFolderPath, "QUAVOVEXPerspective.chm")
        End Get
    End Property

    Public Shared Property ProxyInformation As IWebProxy
        Get
            Return m_objProxy
        End Get
        Set(ByVal value As IWebProxy)
            m_objProxy = value
        End Set
    End Property

    ''' <summary>
    ''' Resolves any special folder names to actual file path
    ''' </summary>
    ''' <param name="strFolderName">strFolderName</param>
    ''' <returns>string</returns>
    Public Shared Function ResolveFolderName(ByVal strFolderName As String) As String

        Dim strResolvedFolderName As String = strFolderName

        ' Because of the ElseIf, only the first matching placeholder is expanded when both are
        ' present. Matching is case-sensitive.
        If strResolvedFolderName.Contains("%PROGRAMFILES%") Then

            strResolvedFolderName = strResolvedFolderName.Replace("%PROGRAMFILES%", _
                                                Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles))

        ElseIf strResolvedFolderName.Contains("%MYDOCS_QUAVOVEX%") Then

            ' SpecialFolder.Personal is the user's documents folder.
            strResolvedFolderName = strResolvedFolderName.Replace("%MYDOCS_QUAVOVEX%", _
                                               Environment.GetFolderPath(Environment.SpecialFolder.Personal))

        End If

        Return strResolvedFolderName

    End Function

End Class
