Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class ucDocumentView
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lvSections As System.Windows.Forms.ListView
    Friend WithEvents chTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents imlSpecNav As System.Windows.Forms.ImageList
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucDocumentView))
        Me.lvSections = New System.Windows.Forms.ListView()
        Me.chTitle = New System.Windows.Forms.ColumnHeader()
        Me.imlSpecNav = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'lvSections
        '
        Me.lvSections.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvSections.CheckBoxes = True
        Me.lvSections.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chTitle})
        Me.lvSections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvSections.FullRowSelect = True
        Me.lvSections.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvSections.Location = New System.Drawing.Point(0, 0)
        Me.lvSections.Name = "lvSections"
        Me.lvSections.Size = New System.Drawing.Size(184, 176)
        Me.lvSections.SmallImageList = Me.imlSpecNav
        Me.lvSections.TabIndex = 3
        Me.lvSections.View = System.Windows.Forms.View.Details
        '
        'chTitle
        '
        Me.chTitle.Width = 200
        '
        'imlSpecNav
        '
        Me.imlSpecNav.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlSpecNav.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlSpecNav.ImageStream = CType(resources.GetObject("imlSpecNav.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlSpecNav.TransparentColor = System.Drawing.Color.Transparent
        '
        'ucDocumentView
        '
        Me.Controls.Add(Me.lvSections)
        Me.Name = "ucDocumentView"
        Me.Size = New System.Drawing.Size(184, 176)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
