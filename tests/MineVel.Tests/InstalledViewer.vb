Imports System.IO

''' <summary>
''' A Viewer registered as installed (its install folder under HKLM), whose PrisaNex.exe is a
''' script that writes each argument it receives as [argument].
''' </summary>
Friend Module InstalledViewer

    Private Const VIEWER_KEY As String = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Tools"

    ''' <summary>Runs act with the Viewer installed and returns the arguments it was started with.</summary>
    Friend Function ViewerArguments(ByVal act As Action) As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "ViewerTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Dim strOut As String = Path.Combine(strFolder, "args.txt")
        File.WriteAllText(Path.Combine(strFolder, "PrisaNex.exe"), "#!/bin/sh" & vbLf & "printf '[%s]' ""$@"" > '" & strOut & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(strFolder, "PrisaNex.exe")).WaitForExit()
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(VIEWER_KEY)
            key.SetValue("InstallLocation", strFolder)
        End Using
        Try
            act()
            Threading.SpinWait.SpinUntil(Function() File.Exists(strOut) AndAlso File.ReadAllText(strOut) <> "", 10000)
            Return If(File.Exists(strOut), File.ReadAllText(strOut), "")
        Finally
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(VIEWER_KEY, False)
        End Try
    End Function

End Module
