<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZipViewer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ZipControl = New Xceed.Grid.GridControl
        Me.colPathname = New Xceed.Grid.DataBoundColumn
        Me.colFilename = New Xceed.Grid.DataBoundColumn
        Me.colTime = New Xceed.Grid.DataBoundColumn
        Me.colApplication = New Xceed.Grid.DataBoundColumn
        Me.colSize = New Xceed.Grid.DataBoundColumn
        Me.colPacked = New Xceed.Grid.DataBoundColumn
        Me.colFileType = New Xceed.Grid.DataBoundColumn
        Me.colRatio = New Xceed.Grid.DataBoundColumn
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow
        Me.celldataRowTemplate1Pathname3 = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Filename4 = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Time2 = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Application2 = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Size = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Packed = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1FileType = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Ratio = New Xceed.Grid.DataCell
        Me.ZipItemsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ZipFile = New WELRONOR.Perspective.ZipViewer.dsZipFile
        Me.GroupByRow1 = New Xceed.Grid.GroupByRow
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow
        Me.cellColumnManagerRow1Pathname2 = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Filename2 = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Time2 = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Application2 = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Size = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Packed = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1FileType = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Ratio = New Xceed.Grid.ColumnManagerCell
        Me.Group1 = New Xceed.Grid.Group
        Me.GroupManagerRow1 = New Xceed.Grid.GroupManagerRow
        Me.cmsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem
        Me.celldataRowTemplate1Pathname1 = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Filename2 = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1ZipFileIndex = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Date = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Time = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Application = New Xceed.Grid.DataCell
        Me.cellColumnManagerRow1ZipFileIndex = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Date = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Time = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Application = New Xceed.Grid.ColumnManagerCell
        Me.celldataRowTemplate1Filename1 = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Filename = New Xceed.Grid.DataCell
        Me.cellColumnManagerRow1Filename = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Pathname = New Xceed.Grid.ColumnManagerCell
        Me.celldataRowTemplate1Pathname = New Xceed.Grid.DataCell
        Me.cellColumnManagerRow1Pathname1 = New Xceed.Grid.ColumnManagerCell
        Me.celldataRowTemplate1Pathname2 = New Xceed.Grid.DataCell
        Me.cellColumnManagerRow1Filename1 = New Xceed.Grid.ColumnManagerCell
        Me.celldataRowTemplate1Filename3 = New Xceed.Grid.DataCell
        Me.cellColumnManagerRow1ZipFileIndex1 = New Xceed.Grid.ColumnManagerCell
        Me.celldataRowTemplate1ZipFileIndex1 = New Xceed.Grid.DataCell
        Me.cellColumnManagerRow1Date1 = New Xceed.Grid.ColumnManagerCell
        Me.celldataRowTemplate1Date1 = New Xceed.Grid.DataCell
        Me.cellColumnManagerRow1Time1 = New Xceed.Grid.ColumnManagerCell
        Me.celldataRowTemplate1Time1 = New Xceed.Grid.DataCell
        Me.cellColumnManagerRow1Application1 = New Xceed.Grid.ColumnManagerCell
        Me.celldataRowTemplate1Application1 = New Xceed.Grid.DataCell
        CType(Me.ZipControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ZipItemsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ZipFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ZipControl
        '
        Me.ZipControl.AllowCellNavigation = False
        Me.ZipControl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ZipControl.Columns.Add(Me.colPathname)
        Me.ZipControl.Columns.Add(Me.colFilename)
        Me.ZipControl.Columns.Add(Me.colTime)
        Me.ZipControl.Columns.Add(Me.colApplication)
        Me.ZipControl.Columns.Add(Me.colSize)
        Me.ZipControl.Columns.Add(Me.colPacked)
        Me.ZipControl.Columns.Add(Me.colFileType)
        Me.ZipControl.Columns.Add(Me.colRatio)
        Me.ZipControl.ContextMenuStrip = Me.cmsMenu
        Me.ZipControl.Cursor = System.Windows.Forms.Cursors.Default
        Me.ZipControl.DataRowTemplate = Me.dataRowTemplate1
        Me.ZipControl.DataSource = Me.ZipItemsBindingSource
        Me.ZipControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ZipControl.FixedHeaderRows.Add(Me.GroupByRow1)
        Me.ZipControl.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.ZipControl.GridLineColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.ZipControl.GroupTemplates.Add(Me.Group1)
        Me.ZipControl.Location = New System.Drawing.Point(0, 0)
        Me.ZipControl.Margin = New System.Windows.Forms.Padding(2)
        Me.ZipControl.Name = "ZipControl"
        Me.ZipControl.ReadOnly = True
        Me.ZipControl.RowSelectorPane.Visible = False
        Me.ZipControl.ScrollBars = Xceed.Grid.GridScrollBars.Both
        Me.ZipControl.SelectionMode = System.Windows.Forms.SelectionMode.One
        Me.ZipControl.ShowFocusRectangle = False
        Me.ZipControl.ShowTreeLines = False
        Me.ZipControl.Size = New System.Drawing.Size(688, 457)
        Me.ZipControl.TabIndex = 0
        Me.ZipControl.UIStyle = Xceed.UI.UIStyle.Standard
        '
        'colPathname
        '
        Me.colPathname.SortDirection = Xceed.Grid.SortDirection.None
        Me.colPathname.Title = "Pathname"
        Me.colPathname.Visible = False
        Me.colPathname.VisibleIndex = 2
        Me.colPathname.Width = 0
        Me.colPathname.Initialize("Pathname")
        '
        'colFilename
        '
        Me.colFilename.MinWidth = 300
        Me.colFilename.SortDirection = Xceed.Grid.SortDirection.None
        Me.colFilename.Title = "Filename"
        Me.colFilename.VisibleIndex = 1
        Me.colFilename.Width = 360
        Me.colFilename.Initialize("Filename")
        '
        'colTime
        '
        Me.colTime.FormatSpecifier = "t"
        Me.colTime.SortDirection = Xceed.Grid.SortDirection.None
        Me.colTime.Title = "Modified"
        Me.colTime.VisibleIndex = 4
        Me.colTime.Width = 140
        Me.colTime.Initialize("Time")
        '
        'colApplication
        '
        Me.colApplication.SortDirection = Xceed.Grid.SortDirection.None
        Me.colApplication.Tag = ""
        Me.colApplication.Title = ""
        Me.colApplication.VisibleIndex = 0
        Me.colApplication.Width = 20
        Me.colApplication.Initialize("Application")
        '
        'colSize
        '
        Me.colSize.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right
        Me.colSize.SortDirection = Xceed.Grid.SortDirection.None
        Me.colSize.Title = "Size"
        Me.colSize.VisibleIndex = 5
        Me.colSize.Initialize("Size")
        '
        'colPacked
        '
        Me.colPacked.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right
        Me.colPacked.SortDirection = Xceed.Grid.SortDirection.None
        Me.colPacked.Title = "Packed"
        Me.colPacked.VisibleIndex = 6
        Me.colPacked.Initialize("Packed")
        '
        'colFileType
        '
        Me.colFileType.SortDirection = Xceed.Grid.SortDirection.None
        Me.colFileType.Title = "Type"
        Me.colFileType.VisibleIndex = 3
        Me.colFileType.Width = 170
        Me.colFileType.Initialize("FileType")
        '
        'colRatio
        '
        Me.colRatio.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right
        Me.colRatio.SortDirection = Xceed.Grid.SortDirection.None
        Me.colRatio.Title = "Ratio"
        Me.colRatio.VisibleIndex = 7
        Me.colRatio.Initialize("Ratio")
        '
        'dataRowTemplate1
        '
        Me.dataRowTemplate1.AutoHeightMode = Xceed.Grid.AutoHeightMode.None
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Pathname3)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Filename4)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Time2)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Application2)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Size)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Packed)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1FileType)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Ratio)
        Me.dataRowTemplate1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dataRowTemplate1.Height = 21
        Me.dataRowTemplate1.RowSelector.Visible = False
        Me.dataRowTemplate1.VerticalAlignment = Xceed.Grid.VerticalAlignment.Center
        Me.dataRowTemplate1.WordWrap = False
        '
        'celldataRowTemplate1Pathname3
        '
        Me.celldataRowTemplate1Pathname3.Initialize("Pathname")
        '
        'celldataRowTemplate1Filename4
        '
        Me.celldataRowTemplate1Filename4.Initialize("Filename")
        '
        'celldataRowTemplate1Time2
        '
        Me.celldataRowTemplate1Time2.Initialize("Time")
        '
        'celldataRowTemplate1Application2
        '
        Me.celldataRowTemplate1Application2.Initialize("Application")
        '
        'celldataRowTemplate1Size
        '
        Me.celldataRowTemplate1Size.Initialize("Size")
        '
        'celldataRowTemplate1Packed
        '
        Me.celldataRowTemplate1Packed.Initialize("Packed")
        '
        'celldataRowTemplate1FileType
        '
        Me.celldataRowTemplate1FileType.Initialize("FileType")
        '
        'celldataRowTemplate1Ratio
        '
        Me.celldataRowTemplate1Ratio.Initialize("Ratio")
        '
        'ZipItemsBindingSource
        '
        Me.ZipItemsBindingSource.DataMember = "ZipItems"
        Me.ZipItemsBindingSource.DataSource = Me.ZipFile
        '
        'ZipFile
        '
        Me.ZipFile.DataSetName = "ZipFile"
        Me.ZipFile.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'GroupByRow1
        '
        Me.GroupByRow1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.GroupByRow1.Visible = False
        '
        'ColumnManagerRow1
        '
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Pathname2)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Filename2)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Time2)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Application2)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Size)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Packed)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1FileType)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Ratio)
        Me.ColumnManagerRow1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnManagerRow1.RowSelector.Visible = False
        '
        'cellColumnManagerRow1Pathname2
        '
        Me.cellColumnManagerRow1Pathname2.Initialize("Pathname")
        '
        'cellColumnManagerRow1Filename2
        '
        Me.cellColumnManagerRow1Filename2.Initialize("Filename")
        '
        'cellColumnManagerRow1Time2
        '
        Me.cellColumnManagerRow1Time2.Initialize("Time")
        '
        'cellColumnManagerRow1Application2
        '
        Me.cellColumnManagerRow1Application2.Initialize("Application")
        '
        'cellColumnManagerRow1Size
        '
        Me.cellColumnManagerRow1Size.Initialize("Size")
        '
        'cellColumnManagerRow1Packed
        '
        Me.cellColumnManagerRow1Packed.Initialize("Packed")
        '
        'cellColumnManagerRow1FileType
        '
        Me.cellColumnManagerRow1FileType.Initialize("FileType")
        '
        'cellColumnManagerRow1Ratio
        '
        Me.cellColumnManagerRow1Ratio.Initialize("Ratio")
        '
        'Group1
        '
        Me.Group1.GroupBy = "Pathname"
        Me.Group1.HeaderRows.Add(Me.GroupManagerRow1)
        Me.Group1.SideMargin.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        '
        'GroupManagerRow1
        '
        Me.GroupManagerRow1.AutoHeightMode = Xceed.Grid.AutoHeightMode.None
        Me.GroupManagerRow1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.GroupManagerRow1.CanBeSelected = False
        Me.GroupManagerRow1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupManagerRow1.Height = 24
        Me.GroupManagerRow1.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
        Me.GroupManagerRow1.RowSelector.Visible = False
        Me.GroupManagerRow1.TitleFormat = "%GroupTitle% %DataRowCount%  file(s)"
        Me.GroupManagerRow1.VerticalAlignment = Xceed.Grid.VerticalAlignment.Center
        '
        'cmsMenu
        '
        Me.cmsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuView})
        Me.cmsMenu.Name = "cmsMenu"
        Me.cmsMenu.ShowImageMargin = False
        Me.cmsMenu.Size = New System.Drawing.Size(83, 26)
        '
        'mnuView
        '
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(82, 22)
        Me.mnuView.Text = "View"
        '
        'cellColumnManagerRow1Date
        '
        Me.cellColumnManagerRow1Date.FormatSpecifier = ""
        '
        'ZipViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ZipControl)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ZipViewer"
        Me.Size = New System.Drawing.Size(688, 457)
        CType(Me.ZipControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ZipItemsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ZipFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupByRow1 As Xceed.Grid.GroupByRow
    Friend WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Friend WithEvents ZipFile As WELRONOR.Perspective.ZipViewer.dsZipFile
    Friend WithEvents ZipItemsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ZipControl As Xceed.Grid.GridControl
    Friend WithEvents colFilename As Xceed.Grid.DataBoundColumn
    Friend WithEvents cellColumnManagerRow1Filename As Xceed.Grid.ColumnManagerCell
    Friend WithEvents Group1 As Xceed.Grid.Group
    Friend WithEvents GroupManagerRow1 As Xceed.Grid.GroupManagerRow
    Friend WithEvents celldataRowTemplate1Filename As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1Pathname As Xceed.Grid.ColumnManagerCell
    Friend WithEvents celldataRowTemplate1Filename1 As Xceed.Grid.DataCell
    Friend WithEvents colPathname As Xceed.Grid.DataBoundColumn
    Friend WithEvents celldataRowTemplate1Pathname As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Pathname1 As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Filename2 As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1ZipFileIndex As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Date As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1ZipFileIndex As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Date As Xceed.Grid.ColumnManagerCell
    Friend WithEvents colTime As Xceed.Grid.DataBoundColumn
    Friend WithEvents celldataRowTemplate1Time As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1Time As Xceed.Grid.ColumnManagerCell
    Friend WithEvents colApplication As Xceed.Grid.DataBoundColumn
    Friend WithEvents celldataRowTemplate1Application As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1Application As Xceed.Grid.ColumnManagerCell
    Friend WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Friend WithEvents celldataRowTemplate1Pathname3 As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Filename4 As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Time2 As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Application2 As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1Pathname2 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Filename2 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Time2 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Application2 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Pathname1 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents celldataRowTemplate1Pathname2 As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1Filename1 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents celldataRowTemplate1Filename3 As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1ZipFileIndex1 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents celldataRowTemplate1ZipFileIndex1 As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1Date1 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents celldataRowTemplate1Date1 As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1Time1 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents celldataRowTemplate1Time1 As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1Application1 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents celldataRowTemplate1Application1 As Xceed.Grid.DataCell
    Friend WithEvents colSize As Xceed.Grid.DataBoundColumn
    Friend WithEvents colPacked As Xceed.Grid.DataBoundColumn
    Friend WithEvents colFileType As Xceed.Grid.DataBoundColumn
    Friend WithEvents colRatio As Xceed.Grid.DataBoundColumn
    Friend WithEvents celldataRowTemplate1Size As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Packed As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1FileType As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Ratio As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow1Size As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Packed As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1FileType As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Ratio As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cmsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem

End Class
