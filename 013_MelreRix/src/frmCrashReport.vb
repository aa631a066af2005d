' Builds a plain-text crash report for an exception as soon as the form is created, and lets the
' user view it or send it by email. The constructor fills the labels with the product name, fixes
' a temp file path and calls CreateErrorReport. That method gathers the exception, any inner
' exception, caller-supplied key/value pairs, application settings and DLL versions, and WMI
' system data into m_strErrorReport. The send button and the view link both call WriteReportToDisk
' first, which writes that text only if the file is not already there, so both actions share one
' file. The report text is never rebuilt after construction.
Imports System.Management
Imports System.Text
Imports System.IO
Public Class frmCrashReport
    Private m_objException As System.Exception
    Private m_strUpdateNumber As String
    ''' <summary>
    ''' Complete report text, built once by CreateErrorReport during construction; later changes to
    ''' system state are not reflected.
    ''' </summary>
    Private m_strErrorReport As String
    ''' <summary>
    ''' Temp-folder path shared by viewing and sending, so the file written for one is reused by the
    ''' other.
    ''' </summary>
    Private m_strTempReportFile As String
    ''' <summary>
    ''' May be Nothing or empty, in which case the report has no Additional Information section.
    ''' </summary>
    Private m_objAdditionalInfo As Dictionary(Of String, String)
    Private m_strReportProductName As String

    Public Sub New(ByVal objEx As System.Exception, ByVal strUpdateNumber As String, objAdditionalInfo As Dictionary(Of String, String))
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        InitialiseCustom(objEx, strUpdateNumber, objAdditionalInfo)
    End Sub

    ''' <summary>
    ''' Must run after InitializeComponent because it formats label texts that the designer sets up.
    ''' strUpdateNumber must not be Nothing, since ToString is called on it when building the file
    ''' name.
    ''' </summary>
    Private Sub InitialiseCustom(ByVal objEx As System.Exception, ByVal strUpdateNumber As String, objAdditionalinfo As Dictionary(Of String, String))
        Dim strProductName As String

        'Use a new product name which is just like the special strReference below
        'in the GetProductName method.
        'IT SHOULD NOT contain "Specification" or "Preliminary".
        strProductName = GetProductName(ProductType.NotDefined)
        m_strReportProductName = strProductName

        'Labels, Picture and title
        Me.Icon = GetFormIcon()
        Me.Text = strProductName
        picAppIcon.Image = GetFormIcon().ToBitmap()
        ' Each label's designer text is used as a format string, and its {0} placeholder is
        ' replaced with the product name.
        lblTitle.Text = String.Format(lblTitle.Text, strProductName)
        lblInfo1.Text = String.Format(lblInfo1.Text, strProductName)
        lblInfo3.Text = String.Format(lblInfo3.Text, strProductName)

        m_objException = objEx
        m_strUpdateNumber = strUpdateNumber
        ' For a product named "My App" and update "5", this gives the temp folder plus
        ' "My_App_U5_error_report_", a day-month-year and time stamp, and ".txt". Spaces are
        ' replaced so the name has no blanks.
        m_strTempReportFile = String.Format("{0}{1}_U{2}_error_report_{3}.txt", _
            Path.GetTempPath, _
            m_strReportProductName.Replace(" ", "_"), _
            m_strUpdateNumber.ToString, _
            Now.ToString("ddMMyy_hhmmss"))

        m_objAdditionalInfo = objAdditionalinfo

        ' Called last because it reads the exception, update number and additional info stored
        ' just above.
        CreateErrorReport()
    End Sub

    Private Sub pnlTitle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTitle.Paint
        ' Draws a separator line two pixels above the panel's bottom edge on every repaint.
        e.Graphics.DrawLine(SystemPens.ControlDark, 0, pnlTitle.Height - 2, pnlTitle.Width, pnlTitle.Height - 2)
    End Sub

    ''' <summary>
    ''' Section order is an optional error number, the exception, one level of inner exception,
    ''' additional info, application info, and then OS and computer info. Deeper inner exceptions
    ''' are not written.
    ''' </summary>
    Private Sub CreateErrorReport()
        Dim objErrorReport As StringBuilder
        Dim objStrWriter As StringWriter

        objErrorReport = New StringBuilder
        objStrWriter = New StringWriter(objErrorReport)

        With objStrWriter
            If TypeOf m_objException Is clsSpecifierException Then
                .WriteLine("Error Number: " & CType(m_objException, clsSpecifierException).ErrorNumber)
            End If

            .WriteLine("Exception")
            .WriteLine("=========")
            .WriteLine(m_objException.Message)
            ' Write rather than WriteLine is used, so an empty stack trace adds nothing, and the
            ' following WriteLine ends the line.
            .Write(m_objException.StackTrace)
            .WriteLine()
            .WriteLine()

            If Not m_objException.InnerException Is Nothing Then
                .WriteLine("Inner Exception")
                .WriteLine("===============")
                .WriteLine(m_objException.InnerException.Message)
                .Write(m_objException.InnerException.StackTrace)
                .WriteLine()
                .WriteLine()
            End If

            ' Additional information
            .Write(GetAdditionalInfo())

            'Product info
            .Write(GetProductInformation())

            'PC info
            .Write(GetComputerInformation())
        End With

        objStrWriter.Flush()
        objStrWriter.Close()
        ' The writer only wraps the StringBuilder, so the builder's text is still complete after
        ' Close.
        m_strErrorReport = objErrorReport.ToString
    End Sub

    Private Function GetAdditionalInfo() As String
        Dim objBuilder As New StringBuilder
        Dim strKeyName As String

        If Not m_objAdditionalInfo Is Nothing Then
            If m_objAdditionalInfo.Count > 0 Then
                objBuilder.Append("Additional Information" & vbNewLine)
                objBuilder.Append("======================" & vbNewLine)

                For Each strKeyName In m_objAdditionalInfo.Keys
                    ' Each pair becomes one "key: value" line, in the dictionary's key order.
                    objBuilder.Append(strKeyName & ": " & m_objAdditionalInfo(strKeyName) & vbNewLine)
                Next

                objBuilder.Append(vbNewLine)
            End If
        End If

        Return objBuilder.ToString
    End Function

    Private Function GetComputerInformation() As String
        Dim objHardwareSearcher As ManagementObjectSearcher
        Dim objOSSearcher As ManagementObjectSearcher
        Dim objBuilder As New StringBuilder
        Dim obj As ManagementObject
        Dim prop As PropertyData
        Dim strOut As String
        Dim strTemp As String

        objBuilder.Append("OS Information" & vbNewLine)
        objBuilder.Append("==============" & vbNewLine)

        objOSSearcher = New ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem")

        ' Where WMI cannot be queried the section is left empty, like a property that fails.
        Try
        ' Convert.ToString turns a Nothing value into an empty string, so such properties still
        ' appear as "Name: ;".
        For Each obj In objOSSearcher.Get
            For Each prop In obj.Properties
                ' The inner Try skips only the failing property, and the outer Try leaves just the
                ' header when the query itself fails.
                Try
                    objBuilder.Append(prop.Name & ": " & Convert.ToString(prop.Value).TrimEnd & ";" & vbNewLine)
                Catch ex As Exception
                End Try
            Next
        Next
        Catch ex As Exception
        End Try

        objBuilder.Append(vbNewLine)
        objBuilder.Append("Computer Information" & vbNewLine)
        objBuilder.Append("====================" & vbNewLine)

        objHardwareSearcher = New ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem")

        Try
        For Each obj In objHardwareSearcher.Get()
            For Each prop In obj.Properties
                Try
                    ' A Nothing value makes GetType throw, so that property is skipped by the
                    ' Catch below.
                    If prop.Value.GetType Is GetType(String()) Then
                        strOut = prop.Name & ": "

                        For Each strTemp In prop.Value
                            strOut &= strTemp.TrimEnd & ", "
                        Next

                        ' For the array {"A", "B"}, strOut is "Name: A, B, " and trimming gives
                        ' "Name: A, B;".
                        strOut = strOut.TrimEnd(New Char() {","c, " "c}) & ";"
                        objBuilder.Append(strOut & vbNewLine)
                    Else
                        ' UserName is left out only for scalar values; array-valued properties are
                        ' written whatever their name.
                        If prop.Name <> "UserName" Then
                            objBuilder.Append(prop.Name & ": " & Convert.ToString(prop.Value).TrimEnd & ";" & vbNewLine)
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        Next
        Catch ex As Exception
        End Try

        Return objBuilder.ToString
    End Function

    'This returns only Spec-specific dlls this app uses - probably best like this,
    'anyway, as checking the version numbers of all dlls in this app's path 
    'might take far too long.
    Function GetProductInformation() As String
        Dim objBuilder As New StringBuilder
        Dim objAdditionalLibs As ArrayList
        Dim strSystemDir As String

        'Collect some information to add to the report.
        Dim strDLL As String

        strSystemDir = Environment.GetFolderPath(Environment.SpecialFolder.System)
        objAdditionalLibs = New ArrayList()

        With objBuilder
            .Append("Application Information" & vbNewLine)
            .Append("=======================" & vbNewLine)

            .Append("Product Name: " & m_strReportProductName & vbNewLine)
            .Append("Product Version: " & FileVersionInfo.GetVersionInfo(Application.ExecutablePath).ProductVersion.Replace(", ", ".") & vbNewLine)
            .Append("License file: " & GetProductLicFileName(False) & vbNewLine)
            .Append("SMS file: " & GetSecurityFilename() & vbNewLine)
            .Append("GlobalCompactionRecoveryDirectory: " & GlobalCompactionRecoveryDirectory & vbNewLine)
            .Append("GlobalOfficeStandardsPath: " & GlobalOfficeStandardsPath & vbNewLine)
            .Append("GlobalPrelimsPath: " & GlobalPrelimsPath & vbNewLine)
            .Append("GlobalResourcesPath: " & GlobalResourcesPath & vbNewLine)
            .Append("GlobalSpecPath: " & GlobalSpecPath & vbNewLine)
            .Append("HelpFileLocation: " & HelpFileLocation & vbNewLine)
            .Append("IsWindows98: " & IsWindows98 & vbNewLine)
            .Append("LibraryLocation: " & LibraryLocation & vbNewLine)
            .Append("QUAVOVEXPlusFileLocation: " & QUAVOVEXPlusFileLocation & vbNewLine)
            .Append("OfficePrintSettingsFile: " & OfficePrintSettingsFile & vbNewLine)
            .Append("OriginallySpecMan: " & OriginallySpecMan & vbNewLine)
            .Append("OriginallySpecWriter: " & OriginallySpecWriter & vbNewLine)
            .Append("ServiceLevelName: " & ServiceLevelName & vbNewLine)
            .Append(vbNewLine)

            'Add all DLLs from the folder that the executable comes from.
            objAdditionalLibs.AddRange(Directory.GetFiles(Path.GetDirectoryName(Application.ExecutablePath), "*.dll"))

            'Add any extra spec-specific ones missed out above (or those altered by Specification).
            objAdditionalLibs.Add(strSystemDir & "\SpecData2.dll")
            objAdditionalLibs.Add(strSystemDir & "\SpecConv.dll")

            objAdditionalLibs.Add(strSystemDir & "\QUAVOVEXSpecEditor.ocx")

            objAdditionalLibs.Add(strSystemDir & "\NBSOPProt.dll")

            .Append("DLL information" & vbNewLine)
            .Append("===============" & vbNewLine)

            ' A path can appear twice if the executable's folder is the system folder.
            For Each strDLL In objAdditionalLibs
                ' Only files that exist are listed, as in modTraceLog.OutputProductInformation.
                If File.Exists(strDLL) Then
                    .Append(strDLL & ": " & FileVersionInfo.GetVersionInfo(strDLL).ProductVersion.Replace(", ", ".") & vbNewLine)
                End If
            Next

            .Append(vbNewLine)
        End With

        Return objBuilder.ToString
    End Function

    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSend.Click
        Dim objEmail As clsEmail

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Written first so that the attachment added below exists on disk.
            WriteReportToDisk()

            objEmail = New clsEmail(AxMAPISession1, AxMAPIMessages1)
            With objEmail
                .RecipDisplayName = "crash-reports@support.example"
                .Subject = String.Format("{0} U{1} error report", m_strReportProductName, m_strUpdateNumber.ToString)
                .Message = String.Format("The file {0} is attached and ready to send with this message.", Path.GetFileName(m_strTempReportFile))

                If chkContactMe.Checked Then
                    ' Appended only when the user ticked the contact box.
                    .Message &= " QUAVOVEX may contact you about this issue."
                End If

                .AddAttachment(m_strTempReportFile)
                .SendEmail()
            End With

            ' Set only after SendEmail returns without error, so a failed send shows the warning
            ' and leaves the dialog open.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MessageBox.Show("Could not send email using the default email client.", GetProductName(ProductType.NotDefined), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub llViewData_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llViewData.LinkClicked
        Try
            Me.Cursor = Cursors.WaitCursor
            WriteReportToDisk()
            ' Passes the report path to LaunchExternalApp once the file is on disk.
            LaunchExternalApp(m_strTempReportFile, True, Nothing)
        Catch ex As Exception
            MessageBox.Show("Error displaying crash report.", GetProductName(ProductType.NotDefined), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub WriteReportToDisk()
        Dim objStreamWriter As StreamWriter = Nothing

        Try
            ' An existing file is left untouched, so repeated clicks write the report at most
            ' once.
            If Not File.Exists(m_strTempReportFile) Then
                objStreamWriter = New StreamWriter(m_strTempReportFile, False)
                objStreamWriter.Write(m_strErrorReport)
            End If
        Catch ex As Exception
            MessageBox.Show("Error creating crash report.", GetProductName(ProductType.NotDefined), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Rethrows so the calling handler stops before emailing or launching; that handler
            ' then shows its own warning as well.
            Throw
        Finally
            ' The writer is Nothing when the file already existed or creation failed, so only an
            ' opened writer is flushed and closed.
            If Not objStreamWriter Is Nothing Then
                objStreamWriter.Flush()
                objStreamWriter.Close()
            End If
        End Try
    End Sub

End Class
