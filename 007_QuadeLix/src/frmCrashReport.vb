' Shows a crash dialog for an exception and turns it into a plain-text error report. The
' constructor fills the form's captions and icon, then builds the report text once from the
' exception, the product details and WMI queries, and keeps it in a field. Sending or viewing
' first writes that text to a temporary file. The file is then either attached to a message
' composed through clsEmail and the form's MAPI controls, or opened by the shell. Failures while
' sending or viewing end in a warning box rather than escaping the click handlers.
Imports System.Management
Imports System.IO
Imports System.Text


Public Class frmCrashReport

    Private m_objException As Exception
    ''' <summary>
    ''' Filled from the executable's product version, not from the constructor argument of the same
    ''' name.
    ''' </summary>
    Private m_strUpdateNumber As String ' ie. version number
    Private m_strErrorReport As String
    ''' <summary>
    ''' Named once per form, so every write and view targets the same file.
    ''' </summary>
    Private m_strTempReportFile As String ' temp file used for the error report

    Private m_strProduct As String ' the name of the product


    Public Sub New(ByVal objEx As System.Exception, ByVal strUpdateNumber As String, ByVal strProduct As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitialiseCustom(objEx, strUpdateNumber, strProduct)
    End Sub

    ''' <summary>
    ''' Order matters: the product name is stored before the captions and file name use it, and the
    ''' report is built last, after the exception is stored.
    ''' </summary>
    Private Sub InitialiseCustom(ByVal objEx As System.Exception, ByVal strUpdateNumber As String, ByVal strProduct As String)
        m_strProduct = strProduct
        Me.Text = m_strProduct

        'Set the app icon
        Select Case m_strProduct
            ' Only these three product names get an icon; any other name leaves the picture box as
            ' designed.
            Case "Annotator"
                picAppIcon.Image = My.Resources.annotator_32
            Case "Cost Tracking"
                picAppIcon.Image = My.Resources.cost_tracking_32
            Case "Viewer"
                picAppIcon.Image = My.Resources.viewer_32
        End Select
        picAppIcon.SizeMode = PictureBoxSizeMode.StretchImage

        'Set the app name
        lblTitle.Text = String.Format(lblTitle.Text, m_strProduct)
        ' Label texts act as format templates, with {0} in the designer text replaced by the
        ' product name.
        lblInfo1.Text = String.Format(lblInfo1.Text, m_strProduct)
        lblInfo3.Text = String.Format(lblInfo3.Text, m_strProduct)

        'Set report variables
        m_objException = objEx
        m_strUpdateNumber = FileVersionInfo.GetVersionInfo(Application.ExecutablePath).ProductVersion.Replace(", ", ".")
        m_strTempReportFile = String.Format("{0}{1}_{2}_error_report_{3}.txt", _
                                            IO.Path.GetTempPath, _
                                            m_strProduct.Replace(" ", "_"), _
                                            m_strUpdateNumber, _
                                            Now.ToString("ddMMyy_hhmmss"))

        CreateErrorReport()
    End Sub

    Private Sub pnlTitle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTitle.Paint
        ' Draws a separator two pixels above the panel's bottom edge, across its full width.
        e.Graphics.DrawLine(SystemPens.ControlDark, 0, pnlTitle.Height - 2, pnlTitle.Width, pnlTitle.Height - 2)
    End Sub

    ''' <summary>
    ''' Sections go in this order: exception, inner exception if any, application, then OS and
    ''' computer. Only one level of inner exception is written.
    ''' </summary>
    Private Sub CreateErrorReport()
        Dim strReport As New StringBuilder
        Dim swReport As New StringWriter(strReport)
        With swReport
            .WriteLine("Exception")
            .WriteLine("=========")
            .WriteLine(m_objException.Message)
            ' Write followed by WriteLine ends the trace with a line break even when the trace is
            ' empty.
            .Write(m_objException.StackTrace)
            .WriteLine()
            .WriteLine()
            If Not (m_objException.InnerException Is Nothing) Then
                .WriteLine("Inner Exception")
                .WriteLine("===============")
                .WriteLine(m_objException.InnerException.Message)
                .Write(m_objException.InnerException.StackTrace)
            End If
            .Write(GetProductInformation())
            .Write(GetComputerInformation())
        End With
        swReport.Flush()
        swReport.Close()
        m_strErrorReport = strReport.ToString()
    End Sub

    Private Function GetComputerInformation() As String
        Dim strComputerInfo As New StringBuilder

        strComputerInfo.Append("OS Information" & vbCrLf)
        strComputerInfo.Append("==============" & vbCrLf)

        Dim query As New ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem")
        ' Where WMI cannot be queried the section is left empty, as a bad property is.
        Try
        For Each queryObj As ManagementObject In query.Get()
            For Each objProp As PropertyData In queryObj.Properties
                Try
                    ' Convert.ToString turns a Nothing value into an empty string, so such
                    ' properties still appear, with no value.
                    strComputerInfo.Append(objProp.Name & ": " & Convert.ToString(objProp.Value).TrimEnd() & ";" & vbCrLf)
                Catch ex As Exception
                    'Eat the error
                End Try
            Next
        Next
        Catch ex As Exception
            'Eat the error
        End Try

        strComputerInfo.Append(vbCrLf)
        strComputerInfo.Append("Computer Information" & vbCrLf)
        strComputerInfo.Append("====================" & vbCrLf)

        query = New ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem")
        Try
        For Each queryObj As ManagementObject In query.Get()
            For Each objProp As PropertyData In queryObj.Properties
                Try
                    ' A Nothing value makes GetType throw, and the inner Catch then drops just
                    ' that property.
                    If objProp.Value.GetType Is GetType(String()) Then
                        Dim strValue As String = objProp.Name & ": "

                        For Each value As String In CType(objProp.Value, IEnumerable)
                            strValue &= value.TrimEnd() & ", "
                        Next

                        ' Example: values A and B build "Name: A, B, ", which is trimmed to "Name:
                        ' A, B;".
                        strValue = strValue.TrimEnd(","c, " "c) & ";"

                        strComputerInfo.Append(strValue & vbCrLf)
                    Else
                        ' The signed-in user name is left out of the report; array-valued
                        ' properties are not filtered this way.
                        If objProp.Name <> "UserName" Then
                            strComputerInfo.Append(objProp.Name & ": " & Convert.ToString(objProp.Value).TrimEnd() & ";" & vbCrLf)
                        End If
                    End If
                Catch ex As Exception
                    'Eat the error
                End Try
            Next
        Next
        Catch ex As Exception
            'Eat the error
        End Try
        Return strComputerInfo.ToString
    End Function

    ''' <summary>
    ''' Called while the report is built; the Library Information heading is followed only by blank
    ''' lines.
    ''' </summary>
    Public Function GetProductInformation() As String
        Dim strProductInfo As New StringBuilder

        strProductInfo.Append(vbCrLf)
        strProductInfo.Append(vbCrLf)

        strProductInfo.Append("Application Information" & vbCrLf)
        strProductInfo.Append("=======================" & vbCrLf)

        strProductInfo.Append("Product Name: " & m_strProduct & vbCrLf)
        strProductInfo.Append("Product Version: " & FileVersionInfo.GetVersionInfo(Application.ExecutablePath).ProductVersion.Replace(", ", ".") & vbCrLf)

        strProductInfo.Append(vbCrLf)
        strProductInfo.Append("Library Information" & vbCrLf)
        strProductInfo.Append("=======================" & vbCrLf)

        strProductInfo.Append(vbCrLf)
        strProductInfo.Append(vbCrLf)
        strProductInfo.Append(vbCrLf)

        Return strProductInfo.ToString
    End Function

    ''' <summary>
    ''' Any failure, including a write failure rethrown by WriteReportToDisk, ends in the warning
    ''' below and leaves DialogResult unset. Setting it to OK closes a form that was shown modally.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click

        Try
            Cursor = Cursors.WaitCursor

            'Write the error report to attach
            WriteReportToDisk()

            'Display email for user to send confidentially
            Dim objEmail As New clsEmail(Me.AxMAPISession1, Me.AxMAPIMessages1)

            With objEmail
                .RecipDisplayName = "error.reports@vendor.example"
                .Subject = m_strProduct & " " & m_strUpdateNumber & " error report"
                .Message = String.Format("The file {0} is attached and ready to send with this message.", _
                                         IO.Path.GetFileName(m_strTempReportFile))

                ' The contact note is appended only when the user ticked the box.
                If chkContactMe.Checked Then
                    .Message &= vbCrLf
                    .Message &= "QUAVOVEX may contact you about this issue."
                End If

                .AddAttachment(m_strTempReportFile)
                .SendEmail()
            End With

            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            MessageBox.Show("Could not send email using the default email client.", m_strProduct, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Writes the file first because the shell can only open a file that exists on disk.
    ''' </summary>
    Private Sub llViewData_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llViewData.LinkClicked
        Try
            Cursor = Cursors.WaitCursor
            WriteReportToDisk()
            LaunchExternalApp(m_strTempReportFile)
        Catch ex As Exception
            MessageBox.Show("Error displaying crash report.", m_strProduct, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub LaunchExternalApp(ByVal path As String)
        Dim prgView As New Process

        prgView.StartInfo.FileName = path
        ' Shell execution opens the .txt file in whatever program is associated with that
        ' extension.
        prgView.StartInfo.UseShellExecute = True
        prgView.StartInfo.CreateNoWindow = False
        prgView.Start()
    End Sub

    ''' <summary>
    ''' Writes only once: if the file already exists, e.g. after an earlier send or view, it is
    ''' reused and not overwritten. On failure the user sees a warning here and the exception is
    ''' rethrown, so the caller shows a second message.
    ''' </summary>
    Private Sub WriteReportToDisk()
        Dim swWriter As StreamWriter = Nothing
        Try
            If Not File.Exists(m_strTempReportFile) Then
                swWriter = New StreamWriter(m_strTempReportFile, False)
                swWriter.Write(m_strErrorReport)
            End If
        Catch ex As Exception
            MessageBox.Show("Error creating crash report.", m_strProduct, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Throw
        Finally
            ' The writer is Nothing when the file already existed or could not be opened, so only
            ' an opened writer is flushed and closed.
            If Not swWriter Is Nothing Then
                swWriter.Flush()
                swWriter.Close()
            End If
        End Try
    End Sub

End Class
