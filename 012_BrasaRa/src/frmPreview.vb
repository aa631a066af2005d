''' <summary>
''' Shows an ActiveReports document in a viewer window whose position, size and maximised state are
''' restored from user settings when it opens and saved again when it closes. Load appends Export
''' and Close buttons to the viewer toolbar, and ToolClick tells them apart by their Ids. Export
''' raises the Export event before closing, so handlers run while the document still exists.
''' </summary>
Public Class frmPreview

    Public Event ClosingDisposeCall()
    Public Event Export()

    Public Sub New()

        InitializeComponent()

        Me.Icon = My.Resources.quavovex_scheduler

        ' An empty saved point means no position has been stored yet, so Windows chooses where to
        ' place the form.
        If My.Settings.previewPosition = Point.Empty Then
            Me.StartPosition = FormStartPosition.WindowsDefaultLocation
        Else
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = My.Settings.previewPosition
        End If
        Me.Size = My.Settings.previewSize
        If My.Settings.previewMaximised Then
            Me.WindowState = FormWindowState.Maximized
        End If

    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor so icon and placement are applied before the
    ''' document is attached.
    ''' </summary>
    Public Sub New(ByVal arDoc As DataDynamics.ActiveReports.Document.Document)
        Me.New()
        Viewer1.Document = arDoc
    End Sub

    Private Sub frmPreview_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Viewer1.Document.Dispose()
        Viewer1.Document = Nothing
        Viewer1.Dispose()
        Viewer1 = Nothing

        ' When maximised, the last normal location and size are left in place so the window
        ' restores to them; a minimised form changes no setting.
        If Me.WindowState = FormWindowState.Normal Then
            My.Settings.previewPosition = Me.Location
            My.Settings.previewSize = Me.Size
            My.Settings.previewMaximised = False
        ElseIf Me.WindowState = FormWindowState.Maximized Then
            My.Settings.previewMaximised = True
        End If
        My.Settings.Save()
    End Sub

    Private Sub frmPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim tSeparator As New DataDynamics.ActiveReports.Toolbar.Separator
        Dim btnExport As New DataDynamics.ActiveReports.Toolbar.Button
        Viewer1.Toolbar.Tools.Add(tSeparator)

        btnExport.Enabled = False
        btnExport.Caption = "&Export..."
        btnExport.ToolTip = "Export document to different file formats"
        btnExport.ImageIndex = 2
        btnExport.ButtonStyle = DataDynamics.ActiveReports.Toolbar.ButtonStyle.TextOnly
        ' These Ids are the values matched in Viewer1_ToolClick.
        btnExport.Id = 5001
        Viewer1.Toolbar.Tools.Add(btnExport)

        Dim btnClose As New DataDynamics.ActiveReports.Toolbar.Button
        btnClose.Enabled = True
        btnClose.Caption = "&Close"
        btnClose.ToolTip = "Close the print preview without printing"
        btnClose.ImageIndex = 2
        btnClose.ButtonStyle = DataDynamics.ActiveReports.Toolbar.ButtonStyle.TextOnly
        btnClose.Id = 5002
        Viewer1.Toolbar.Tools.Add(btnClose)

        ' Show the table of contents
        Me.Viewer1.TableOfContents.Visible = True
        ' Tools are hidden by position in the collection, so adding or reordering tools before
        ' this line changes which ones disappear.
        Me.Viewer1.Toolbar.Tools(6).Visible = False
        Me.Viewer1.Toolbar.Tools(7).Visible = False

        Dim toolExport As DataDynamics.ActiveReports.Toolbar.Tool
        toolExport = Me.Viewer1.Toolbar.Tools.ToolById(5001)
        toolExport.Enabled = True

    End Sub

    Private Sub Viewer1_ToolClick(ByVal sender As Object, ByVal e As DataDynamics.ActiveReports.Toolbar.ToolClickEventArgs) Handles Viewer1.ToolClick

        Select Case e.Tool.Id
            Case 5001
                RaiseEvent Export()
                ' Closing runs FormClosing, which disposes the document, so Export handlers must
                ' finish their work first.
                Me.Close()
            Case 5002
                Me.Close()
        End Select
    End Sub
End Class
