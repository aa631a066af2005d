''' <summary>
''' Main application window. The constructor checks for a licence and either restores the saved
''' window state or sets a closing flag. Load then shuts the form down if that flag is set, or
''' otherwise opens a spreadsheet path passed on the command line. Closing asks the embedded control
''' to close the spreadsheet, saves the window position and releases the licence token. Losing
''' licence contact forces the control to close. Unhandled exceptions show a crash report and then
''' exit the application.
''' </summary>
Public Class frmMain
    Dim WithEvents m_licenceMan As clsLicenceMan
    ''' <summary>
    ''' Set in New when no licence is found and read in Load, because the form cannot be closed from
    ''' inside its own constructor.
    ''' </summary>
    Private m_boolClosing As Boolean

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Prompt to save if needed
        If Me.UcMain1.CloseSpreadSheet(False) = False Then
            ' Cancels the close when the control reports that the spreadsheet was not closed.
            e.Cancel = True
            Exit Sub
        End If

        ' MUST FLUSH MESSAGE QUEUE------------------------------
        System.Windows.Forms.Application.DoEvents()

        ' A minimized window matches neither case, so no position is saved.
        Select Case Me.WindowState
            Case FormWindowState.Maximized
                Me.UcMain1.PersistWindowPosition(True)
            Case FormWindowState.Normal
                Me.UcMain1.PersistWindowPosition(Me.Width, Me.Height, Me.Left, Me.Top)
        End Select

        ' Any failure while releasing the token is ignored so that closing still finishes.
        Try
            If Not m_licenceMan Is Nothing Then
                m_licenceMan.ReleaseToken()
            End If
        Catch ex As Exception
        End Try
        m_licenceMan = Nothing
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_boolClosing = True Then
            Me.Hide()
            Me.Close()
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If

        Me.Text = My.Settings.NBSCT_APPLICATION_TITLE

        Dim strArg() As String
        strArg = System.Environment.GetCommandLineArgs

        ' Element 0 is the executable's path, so a length of 0 or 1 means no file was given.
        Select Case strArg.Length
            Case 0, 1
                Exit Sub
        End Select

        Try
            Dim strFile As String
            strFile = ""
            ' Arguments are joined with spaces until one contains ".sdlx", which rebuilds an
            ' unquoted path that contains spaces, e.g. "C:\My" and "Data\a.sdlx" become "C:\My
            ' Data\a.sdlx".
            For i As Integer = 1 To strArg.Length - 1
                strFile += strArg(i) & " "
                If strArg(i).Contains(".sdlx") Then
                    Exit For
                End If
            Next
            If strFile = "" Then Exit Sub
            strFile = strFile.TrimEnd(" "c)
            ' A path that does not exist is skipped without any message.
            If My.Computer.FileSystem.FileExists(strFile) Then
                Me.UcMain1.HideWelcomeScreen()
                Me.UcMain1.OpenSpreadSheet(strFile)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Public Sub New()
        ' Both handlers are registered before InitializeComponent, so designer setup errors also
        ' reach HandleError.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf ThreadExceptionHandler
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_licenceMan = New clsLicenceMan
        ' When no licence is found, execution falls through to set m_boolClosing.
        If m_licenceMan.CheckForLicence Then
            Me.UcMain1.ParentWindow = Me

            If Me.UcMain1.FormStartUpIsMaximised = True Then
                Me.WindowState = FormWindowState.Maximized
                Exit Sub
            Else
                Me.WindowState = FormWindowState.Normal

                Dim pntStartUpPosition As System.Drawing.Point
                Dim pntStartUpSize As System.Drawing.Point

                pntStartUpPosition = Me.UcMain1.FormStartUpPosition
                pntStartUpSize = Me.UcMain1.FormStartUpSize

                ' A zero size means no size was saved, so Windows chooses where to place the
                ' window.
                If pntStartUpSize = New System.Drawing.Point(0, 0) Then
                    Me.StartPosition() = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
                Else
                    Me.StartPosition() = System.Windows.Forms.FormStartPosition.Manual
                    Me.Location() = pntStartUpPosition
                    ' The stored Point is reused as a Size, with X as the width and Y as the
                    ' height.
                    Me.Size() = CType(pntStartUpSize, System.Drawing.Size)
                End If
                Exit Sub
            End If
        End If
        m_boolClosing = True
    End Sub

    Private Sub m_licenceMan_LostContactWithLicence() Handles m_licenceMan.LostContactWithLicence
        Me.UcMain1.ForceClose()
    End Sub

    Private Sub UcMain1_ChangeTitleBar(ByVal strText As String) Handles UcMain1.ChangeTitleBar
        Me.Text = strText
    End Sub

    Private Sub UcMain1_CloseApplication() Handles UcMain1.CloseApplication
        Me.Close()
    End Sub

#Region "Exception Handling"
    Private Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        HandleError(CType(e.ExceptionObject, Exception))
    End Sub

    Private Sub ThreadExceptionHandler(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        HandleError(e.Exception)
    End Sub

    Private Sub HandleError(ByVal objException As Exception)
        Try
            ' The dialog is given the assembly version, and any failure in it is swallowed so that
            ' Application.Exit always runs.
            Dim fSLCrash As New QuadeLix.frmCrashReport(objException, _
            Reflection.Assembly.GetExecutingAssembly().GetName.Version.ToString, "Cost Tracking")
            fSLCrash.ShowDialog(Me)
        Catch ex As Exception
            'Guard the error handling code
        End Try
        Application.Exit()
    End Sub
#End Region
End Class
