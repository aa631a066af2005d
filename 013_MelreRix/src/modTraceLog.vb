Imports System.Reflection
Imports System.Management

Public Module modTraceLog

    ''' <summary>
    ''' The switch is read from the application configuration under the name "TraceLog", and its
    ''' level decides two things: whether RegisterTraceListener creates a log file at all, and which
    ''' messages WriteTraceMessage lets through.
    ''' </summary>
    Private objTraceSwitch As New TraceSwitch("TraceLog", "Application log setting")
    ''' <summary>
    ''' Owned by this module, and a non-Nothing value means a file is already attached, so a second
    ''' RegisterTraceListener call does nothing until UnregisterTraceListener clears it.
    ''' </summary>
    Private objListener As System.Diagnostics.TextWriterTraceListener
    ''' <summary>
    ''' Set only when registration is asked to echo trace output to Console.Out.
    ''' </summary>
    Private objDebugListener As System.Diagnostics.TextWriterTraceListener
    ''' <summary>
    ''' The alias members share values with the first three, so a message logged as FATAL or
    ''' ErrorLevel passes the same check as Error, and Normal passes the same check as Info.
    ''' </summary>
    Enum TraceLevel
        [Error] = 0
        Warning = 1
        Info = 2
        ' Names other parts use for the same levels.
        FATAL = [Error]
        ErrorLevel = [Error]
        Normal = Info
    End Enum
    ''' <summary>
    ''' Creates the file listener first, then writes the start-up line and the machine details, so
    ''' that those first lines land in the new file.
    ''' </summary>
    Public Sub RegisterTraceListener(Optional ByVal bRegisterConsole As Boolean = False)
        If objListener Is Nothing Then
            Try
                ' With the switch Off no file is made and objListener stays Nothing, so a later
                ' call checks the switch again.
                If objTraceSwitch.Level = Diagnostics.TraceLevel.Off Then Exit Sub
                Dim strLibLocation As String = LibraryLocation & "\Log\"
                If Not (System.IO.Directory.Exists(strLibLocation)) Then System.IO.Directory.CreateDirectory(strLibLocation)
                ' The timestamp goes down to the second, so runs started in different seconds get
                ' separate files, while a second run within the same second replaces the earlier
                ' file through the delete below.
                Dim strFileName As String = String.Format("{0}TraceLog_{1}.log", strLibLocation, Now.ToString("dd_MM_yyyy_HH_mm_ss"))

                If IO.File.Exists(strFileName) Then
                    System.IO.File.Delete(strFileName)
                End If
                objListener = New TextWriterTraceListener(strFileName)

                System.Diagnostics.Trace.Listeners.Add(objListener)

                ' Flushes after each write, so lines reach the file even if the process ends
                ' without unregistering.
                System.Diagnostics.Trace.AutoFlush = True

                ' Passes through the level check, so with the switch at Warning or Error the file
                ' exists but this line is not written.
                WriteTraceMessage(modTraceLog.TraceLevel.Info, "Trace log initialised")

                OutputComputerInformation()

                ' The console listener is added after the computer dump, so that dump only goes to
                ' the file.
                If bRegisterConsole = True Then
                    objDebugListener = New TextWriterTraceListener(Console.Out, "Debug")
                    System.Diagnostics.Trace.Listeners.Add(objDebugListener)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Flushes before each removal so buffered text is written out; the file listener is also
    ''' closed and set to Nothing, which lets RegisterTraceListener open a new file later.
    ''' </summary>
    Public Sub UnregisterTraceListener()
        Try
            If objListener IsNot Nothing Then
                If System.Diagnostics.Trace.Listeners.Contains(objListener) Then
                    System.Diagnostics.Trace.Flush()
                    System.Diagnostics.Trace.Listeners.Remove(objListener)
                End If
                objListener.Close()
                objListener = Nothing
            End If
            If objDebugListener IsNot Nothing Then
                If System.Diagnostics.Trace.Listeners.Contains(objDebugListener) Then
                    System.Diagnostics.Trace.Flush()
                    System.Diagnostics.Trace.Listeners.Remove(objDebugListener)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Sub WriteTraceMessage(ByVal objTraceLevel As TraceLevel, ByVal strMessage As String, Optional ByVal strCaller As String = "")
        Dim boolCondition As Boolean = False
        ' TraceSwitch levels are cumulative, so a switch at Info passes all three levels; with the
        ' switch at Warning, an Info message finds TraceInfo False and leaves at the Else branch.
        If objTraceSwitch.TraceError And objTraceLevel = TraceLevel.Error Then
            boolCondition = True
        ElseIf objTraceSwitch.TraceWarning And objTraceLevel = TraceLevel.Warning Then
            boolCondition = True
        ElseIf objTraceSwitch.TraceInfo And objTraceLevel = TraceLevel.Info Then
            boolCondition = True
        Else
            Exit Sub
        End If

        ' Normalises the caller name, so "Load" becomes "Load()" and "Load()" is kept as it is.
        If strCaller <> "" AndAlso Not strCaller.EndsWith("()") Then
            strCaller = strCaller & "()"
        End If
        Dim objDateTime As DateTime = Now
        ' Without a caller name, the first column holds the name of the assembly whose code called
        ' this method.
        If strCaller = "" Then
            Dim objAssembly As Assembly = Assembly.GetCallingAssembly
            strCaller = objAssembly.GetName().Name
        End If
        ' The line is tab-separated in this order: caller, day-first timestamp, level name,
        ' message.
        Dim strLog As String = strCaller & vbTab & objDateTime.ToString("dd/MM/yyyy HH:mm:ss") & vbTab & objTraceLevel.ToString & vbTab & strMessage

        ' boolCondition is True on every path that reaches this line, because the False case has
        ' already exited.
        System.Diagnostics.Trace.WriteLineIf(boolCondition, strLog)

    End Sub

    ''' <summary>
    ''' Lists every property of the WMI Win32_OperatingSystem and Win32_ComputerSystem instances,
    ''' each indented under a heading, and does nothing unless Info tracing is on.
    ''' </summary>
    Private Sub OutputComputerInformation()
        If Not objTraceSwitch.TraceInfo Then
            Exit Sub
        End If

        Dim msObjectS As ManagementObject
        Dim osObjectS As ManagementObject
        Dim msProperty As PropertyData
        Dim oSProperty As PropertyData
        Dim s As String
        Dim objSearcherOS As New ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem")

        System.Diagnostics.Trace.WriteLine("OS Information: ")
        System.Diagnostics.Trace.Indent()

        For Each osObjectAsObject As ManagementObject In objSearcherOS.Get()
            osObjectS = osObjectAsObject
            For Each oSProperty In osObjectS.Properties
                ' A per-property Try means one value that fails to convert does not stop the
                ' remaining properties from being listed.
                Try
                    System.Diagnostics.Trace.WriteLine(oSProperty.Name & ": " & System.Convert.ToString(oSProperty.Value).TrimEnd & ";")
                Catch ex As Exception
                End Try
            Next
        Next
        System.Diagnostics.Trace.Unindent()
        System.Diagnostics.Trace.WriteLine("Computer Information:")
        System.Diagnostics.Trace.Indent()

        Dim objSearcher As New ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem")
        For Each objectAsObject As ManagementObject In objSearcher.Get()
            msObjectS = objectAsObject
            For Each msProperty In msObjectS.Properties
                Try
                    ' String-array values are joined, so {"a ", "b"} gives "Name: a, b;". A
                    ' Nothing value throws on GetType, and the property is then skipped by the
                    ' Catch.
                    If msProperty.Value.GetType Is GetType(String()) Then
                        s = msProperty.Name & ": "
                        For Each item As String In msProperty.Value
                            s &= item.TrimEnd & ", "
                        Next
                        s = s.TrimEnd(","c, " "c) & ";"
                        System.Diagnostics.Trace.WriteLine(s)
                    ElseIf Not msProperty.Name = "UserName" Then
                        System.Diagnostics.Trace.WriteLine(msProperty.Name & ": " & System.Convert.ToString(msProperty.Value).TrimEnd & ";")

                    End If

                Catch ex As Exception
                End Try
            Next
        Next

        System.Diagnostics.Trace.Unindent()


    End Sub

    Public Sub OutputProductInformation(ByVal strExePath As String, ByVal strUpdateNumber As String)
        If Not objTraceSwitch.TraceInfo Then
            Exit Sub
        End If
        Dim strWindowsSystemFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.System)


        System.Diagnostics.Trace.WriteLine("Application Information: ")
        System.Diagnostics.Trace.Indent()
        System.Diagnostics.Trace.WriteLine("Product Name: " & GetProductName(ProductType.NotDefined))
        System.Diagnostics.Trace.WriteLine("Product Version: " & System.Diagnostics.FileVersionInfo.GetVersionInfo(strExePath).ProductVersion.Replace(", ", "."))
        System.Diagnostics.Trace.WriteLine("Update: " & strUpdateNumber)
        System.Diagnostics.Trace.WriteLine("License file: " & GetProductLicFileName(False))
        System.Diagnostics.Trace.WriteLine("SMS file: " & GetSecurityFilename())
        System.Diagnostics.Trace.WriteLine("GlobalCompactionRecoveryDirectory: " & GlobalCompactionRecoveryDirectory)
        System.Diagnostics.Trace.WriteLine("GlobalOfficeStandardsPath: " & GlobalOfficeStandardsPath)
        System.Diagnostics.Trace.WriteLine("GlobalPrelimsPath: " & GlobalPrelimsPath)
        System.Diagnostics.Trace.WriteLine("GlobalResourcesPath: " & GlobalResourcesPath)
        System.Diagnostics.Trace.WriteLine("GlobalSpecPath: " & GlobalSpecPath)
        System.Diagnostics.Trace.WriteLine("HelpFileLocation: " & HelpFileLocation)
        System.Diagnostics.Trace.WriteLine("IsWindows98: " & IsWindows98)
        System.Diagnostics.Trace.WriteLine("LibraryLocation: " & LibraryLocation)
        System.Diagnostics.Trace.WriteLine("QUAVOVEXPlusFileLocation: " & QUAVOVEXPlusFileLocation)
        System.Diagnostics.Trace.WriteLine("OfficePrintSettingsFile: " & OfficePrintSettingsFile)
        System.Diagnostics.Trace.WriteLine("OriginallySpecMan: " & OriginallySpecMan)
        System.Diagnostics.Trace.WriteLine("OriginallySpecWriter: " & OriginallySpecWriter)
        System.Diagnostics.Trace.WriteLine("ServiceLevelName: " & ServiceLevelName)

        System.Diagnostics.Trace.Unindent()
        Dim varFiles As New ArrayList()
        ' GetFiles without a search option returns only DLLs directly in the executable's folder,
        ' not those in subfolders.
        varFiles.AddRange(System.IO.Directory.GetFiles(System.IO.Path.GetDirectoryName(strExePath), "*.dll"))

        varFiles.Add(strWindowsSystemFolder & "\SpecData2.dll")
        varFiles.Add(strWindowsSystemFolder & "\SpecConv.dll")
        varFiles.Add(strWindowsSystemFolder & "\QUAVOVEXSpecEditor.ocx")
        varFiles.Add(strWindowsSystemFolder & "\NBSOPProt.dll")

        System.Diagnostics.Trace.WriteLine("DLL information: ")
        System.Diagnostics.Trace.Indent()

        For Each varFile As String In varFiles
            ' Missing files are skipped, and appending "" turns a Nothing ProductVersion into an
            ' empty string before Replace is called.
            If System.IO.File.Exists(varFile) Then
                System.Diagnostics.Trace.WriteLine(varFile & ": " & (System.Diagnostics.FileVersionInfo.GetVersionInfo(varFile).ProductVersion & "").Replace(", ", "."))
            End If
        Next

        System.Diagnostics.Trace.Unindent()

    End Sub
End Module
