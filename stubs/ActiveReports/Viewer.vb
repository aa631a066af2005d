' Part of the ActiveReports stand-in (see ActiveReport.vb): the preview control. It shows the
' recorded pages' text, the bookmarks as a table of contents and a toolbar of tools.
Imports System.Collections.ObjectModel

Namespace Toolbar

    Public Enum ButtonStyle
        Icon
        TextOnly
        TextAndIcon
    End Enum

    Public Class Tool
        Public Property Id As Integer
        Public Property Caption As String = ""
        Public Property ToolTip As String = ""
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property ImageIndex As Integer = -1
        Public Property ButtonStyle As ButtonStyle = ButtonStyle.Icon
    End Class

    Public Class Button
        Inherits Tool
    End Class

    Public Class Separator
        Inherits Tool
    End Class

    Public Class ToolClickEventArgs
        Inherits EventArgs
        Public Sub New(ByVal tool As Tool)
            Me.Tool = tool
        End Sub
        Public ReadOnly Property Tool As Tool
    End Class

    Public Delegate Sub ToolClickEventHandler(ByVal sender As Object, ByVal e As ToolClickEventArgs)

    Public Class ToolsCollection
        Inherits Collection(Of Tool)

        Friend Event Changed As EventHandler

        Public Function ToolById(ByVal id As Integer) As Tool
            For Each t As Tool In Me
                If t.Id = id Then Return t
            Next
            Return Nothing
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Tool)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class Toolbar
        Public ReadOnly Property Tools As New ToolsCollection()
        Public Property Font As Font = SystemFonts.DefaultFont
        Public Property Visible As Boolean = True
    End Class

End Namespace

Namespace Viewer

    Public Enum ViewType
        Normal
        Continuous
        Multipage
    End Enum

    Public Enum DisplayUnits
        Classic
        Metric
    End Enum

    Public Class ZoomChangedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal zoom As Single)
            Me.Zoom = zoom
        End Sub
        Public ReadOnly Property Zoom As Single
    End Class

    Public Delegate Sub ZoomChangedEventHandler(ByVal sender As Object, ByVal e As ZoomChangedEventArgs)

    Public Class TableOfContents
        Public Property Visible As Boolean
        Public Property Text As String = ""
        Public Property Width As Integer = 200
        Public Property SelectedIndex As Integer
    End Class

    ''' <summary>Page navigation and view settings of the viewer.</summary>
    Public Class ReportViewer
        Private ReadOnly m_owner As Viewer
        Private m_zoom As Single = 1
        Private m_page As Integer

        Friend Sub New(ByVal owner As Viewer)
            m_owner = owner
        End Sub

        ''' <summary>
        ''' These view settings are only stored. Nothing in this stub reads them, so the display
        ''' stays one page of text whatever layout they name.
        ''' </summary>
        Public Property AllowSplitter As Boolean
        Public Property MultiplePageCols As Integer = 1
        Public Property MultiplePageRows As Integer = 1
        Public Property ViewType As ViewType = ViewType.Normal
        Public Property DisplayUnits As DisplayUnits = DisplayUnits.Classic
        Public Property RulerVisible As Boolean

        ''' <summary>One-based page shown.</summary>
        Public Property CurrentPage As Integer
            Get
                Return m_page
            End Get
            Set(ByVal value As Integer)
                m_page = value
                m_owner.ShowPage()
            End Set
        End Property

        Public Property Zoom As Single
            Get
                Return m_zoom
            End Get
            Set(ByVal value As Single)
                ' A change only raises ZoomChanged. The page text shown does not scale, unlike the
                ' real viewer, which redraws the page at the new zoom.
                If value = m_zoom Then Return
                m_zoom = value
                m_owner.OnZoomChanged(value)
            End Set
        End Property

        Public Sub MoveToBookmark(ByVal bookmark As Document.Bookmark)
            CurrentPage = bookmark.PageNumber
        End Sub
    End Class

    ''' <summary>Shows a Document's pages as text with a toolbar and a table of contents.</summary>
    Public Class Viewer
        Inherits UserControl

        Public Event ToolClick As Toolbar.ToolClickEventHandler
        Public Event ZoomChanged As ZoomChangedEventHandler

        Private ReadOnly m_toolbar As New Toolbar.Toolbar()
        Private ReadOnly m_toc As New TableOfContents()
        Private ReadOnly m_reportViewer As ReportViewer
        Private ReadOnly m_strip As New ToolStrip()
        Private ReadOnly m_list As New ListBox() With {.Dock = DockStyle.Left, .Width = 200, .Visible = False}
        Private ReadOnly m_text As New System.Windows.Forms.TextBox() With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False}
        Private m_document As Document.Document

        Public Sub New()
            m_reportViewer = New ReportViewer(Me)
            Dim captions As String() = {"Contents", "", "Print", "", "Copy", "Find", "PDF", "Word", "", "Zoom out", "Zoom in", "", "Previous page", "Next page"}
            For i As Integer = 0 To captions.Length - 1
                Dim t As Toolbar.Tool = If(captions(i) = "", New Toolbar.Separator(), New Toolbar.Button() With {.Caption = captions(i)})
                t.Id = i + 1
                m_toolbar.Tools.Add(t)
            Next
            AddHandler m_toolbar.Tools.Changed, AddressOf RebuildToolbar
            AddHandler m_list.SelectedIndexChanged, AddressOf TocSelected
            Controls.Add(m_text)
            Controls.Add(m_list)
            Controls.Add(m_strip)
            RebuildToolbar(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Toolbar As Toolbar.Toolbar
            Get
                Return m_toolbar
            End Get
        End Property

        Public ReadOnly Property TableOfContents As TableOfContents
            Get
                Return m_toc
            End Get
        End Property

        Public ReadOnly Property ReportViewer As ReportViewer
            Get
                Return m_reportViewer
            End Get
        End Property

        Public Property Document As Document.Document
            Get
                Return m_document
            End Get
            Set(ByVal value As Document.Document)
                m_document = value
                m_list.Items.Clear()
                If value IsNot Nothing Then
                    For Each b As Document.Bookmark In value.Bookmarks
                        m_list.Items.Add(b.Label)
                    Next
                End If
                m_reportViewer.CurrentPage = If(value Is Nothing OrElse value.Pages.Count = 0, 0, 1)
            End Set
        End Property

        ''' <summary>The text shown: the current page's recorded text.</summary>
        Public ReadOnly Property PageText As String
            Get
                Return m_text.Text
            End Get
        End Property

        Friend Sub ShowPage()
            m_list.Visible = m_toc.Visible
            m_list.Width = m_toc.Width
            Dim n As Integer = m_reportViewer.CurrentPage
            If m_document Is Nothing OrElse n < 1 OrElse n > m_document.Pages.Count Then
                m_text.Text = ""
            Else
                m_text.Text = "Page " & n & " of " & m_document.Pages.Count & vbCrLf & vbCrLf & m_document.Pages(n - 1).Text.Replace(vbLf, vbCrLf).Replace(vbCr & vbCr, vbCr)
            End If
        End Sub

        Friend Sub OnZoomChanged(ByVal zoom As Single)
            RaiseEvent ZoomChanged(Me, New ZoomChangedEventArgs(zoom))
        End Sub

        ''' <summary>Raises ToolClick for a tool, as a click on its button does.</summary>
        Public Sub PerformToolClick(ByVal tool As Toolbar.Tool)
            If tool Is Nothing OrElse Not tool.Enabled Then Return
            ' Only the page-step tools and Print act here. The zoom and find tools just raise
            ' ToolClick, whereas the real viewer's built-in buttons zoom and search themselves.
            Select Case tool.Id
                Case 13 : If m_reportViewer.CurrentPage > 1 Then m_reportViewer.CurrentPage -= 1
                Case 14 : If m_document IsNot Nothing AndAlso m_reportViewer.CurrentPage < m_document.Pages.Count Then m_reportViewer.CurrentPage += 1
                Case 3 : If m_document IsNot Nothing Then m_document.Print()
            End Select
            RaiseEvent ToolClick(Me, New Toolbar.ToolClickEventArgs(tool))
        End Sub

        Private Sub TocSelected(ByVal sender As Object, ByVal e As EventArgs)
            If m_document Is Nothing OrElse m_list.SelectedIndex < 0 OrElse m_list.SelectedIndex >= m_document.Bookmarks.Count Then Return
            m_reportViewer.MoveToBookmark(m_document.Bookmarks(m_list.SelectedIndex))
        End Sub

        Private Sub RebuildToolbar(ByVal sender As Object, ByVal e As EventArgs)
            m_strip.Items.Clear()
            For Each t As Toolbar.Tool In m_toolbar.Tools
                Dim tool As Toolbar.Tool = t
                If TypeOf t Is Toolbar.Separator Then
                    m_strip.Items.Add(New ToolStripSeparator())
                Else
                    Dim b As New ToolStripButton(t.Caption.Replace("&", "")) With {.ToolTipText = t.ToolTip}
                    AddHandler b.Click, Sub() PerformToolClick(tool)
                    m_strip.Items.Add(b)
                End If
            Next
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' Tool and contents flags may change after the tools were added.
            For i As Integer = 0 To Math.Min(m_strip.Items.Count, m_toolbar.Tools.Count) - 1
                m_strip.Items(i).Visible = m_toolbar.Tools(i).Visible
                m_strip.Items(i).Enabled = m_toolbar.Tools(i).Enabled
            Next
            m_strip.Visible = m_toolbar.Visible
            ShowPage()
        End Sub
    End Class

End Namespace

Namespace DataSources

    ''' <summary>A list as a report's data source: the report walks its items as records.</summary>
    Public Class ListDataSource
        Implements IEnumerable

        Private ReadOnly m_list As IEnumerable

        Public Sub New(ByVal list As IEnumerable)
            m_list = list
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return If(m_list, New Object() {}).GetEnumerator()
        End Function
    End Class

End Namespace
