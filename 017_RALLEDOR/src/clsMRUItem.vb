' Wraps one recently used file. The path and a last-edited date are fixed at construction, and
' read-only properties derive a display name, date text and an icon file name from them.
' Construction fails with ArgumentException when the file is not on disk, so every instance refers
' to a file that existed at that moment.
Imports RALLEDOR.modGlobals

Friend Class clsMRUItem
    Private m_strFileName As String
    Private m_dateLastEdited As Date

    Friend Sub New(ByVal strFileName As String, Optional ByVal strDate As String = "")
        MyBase.New()
        ' This precondition makes callers such as clsMRU.AddMRUItem fail before they change any
        ' state.
        If Not My.Computer.FileSystem.FileExists(strFileName) Then Throw New System.ArgumentException("clsMRUItem Exception, could not find file on disk")
        m_strFileName = strFileName
        ' The default empty strDate, or any unparseable text, fails TryParse, so the date falls
        ' back to the file's current last write time.
        If (Not Date.TryParse(strDate, m_dateLastEdited)) Then
            m_dateLastEdited = IO.File.GetLastWriteTime(strFileName)
            FormatDateTime(m_dateLastEdited, DateFormat.LongDate)
        End If

    End Sub

    Public ReadOnly Property ShortName() As String
        Get
            ' Returns only the final path component. For example, "C:\Jobs\Main.spec" gives
            ' "Main.spec".
            ShortName = My.Computer.FileSystem.GetName(m_strFileName)
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            FullName = m_strFileName
        End Get
    End Property

    Public ReadOnly Property DateLastUsed() As String
        Get
            ' Formatted with the current culture's default date and time pattern, so the text
            ' differs between machines.
            DateLastUsed = m_dateLastEdited.ToString
        End Get
    End Property

    Public ReadOnly Property Image() As String
        Get
            ' This check is case-sensitive and is tested before any type lookup, so a name ending
            ' in "jobdata.xml" falls through to GetDocType instead.
            If m_strFileName.EndsWith("JobData.xml") Then
                Image = "ca.gif"
            Else
                Select Case GetDocType(m_strFileName)
                    Case FileTypes.Specifier
                        Select Case GetSpecType(m_strFileName)
                            Case SpecFileTypes.Building
                                Image = "building.gif"
                            Case SpecFileTypes.ES
                                Image = "engineering_services.gif"
                            Case SpecFileTypes.Landscape
                                Image = "landscape.gif"
                            Case Else
                                Image = "doc_toc.gif"
                        End Select
                    Case FileTypes.Scheduler
                        Image = "scheduler.gif"
                    Case Else
                        Image = "doc_toc.gif"
                End Select
            End If
        End Get
    End Property
End Class
