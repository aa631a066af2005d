Partial Class ucAnnotationControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents mnuToolsManuf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLine2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tvFilePreview As QUAVOVEXTreeView
    Friend WithEvents mnuToolsHideExcluded As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pnlFindToolBar As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCheckForUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSupport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sc_Main As System.Windows.Forms.SplitContainer
    Friend WithEvents btn_ShowHideGuMa As System.Windows.Forms.ToolStripButton
    Friend WithEvents cms_treeView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmi_ExpandAllNodes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmi_CollapseAllNodes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmi_ViewInParentDoc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tpManuf As System.Windows.Forms.TabPage
    Friend WithEvents pnlWebManufacturer As System.Windows.Forms.Panel
    Friend WithEvents pnlWebManuf As System.Windows.Forms.Panel
    Friend WithEvents wbManuf As System.Windows.Forms.WebBrowser
    Friend WithEvents pnlTsManuf As System.Windows.Forms.Panel
    Friend WithEvents tsManufNav As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbGoBackManuf As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbGoForwardManuf As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbGoHomeManuf As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSearchManuf As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbSyncManuf As System.Windows.Forms.ToolStripButton
    Friend WithEvents tpGuidance As System.Windows.Forms.TabPage
    Friend WithEvents pnlWebGuidance As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents wbGuidance As System.Windows.Forms.WebBrowser
    Friend WithEvents pnlGuidanceTs As System.Windows.Forms.Panel
    Friend WithEvents tsGuidanceNav As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbGoBackGuidance As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbGoForwardGuidance As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbGoHomeGuidance As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSearchGuidance As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbSyncGuidance As System.Windows.Forms.ToolStripButton
    Friend WithEvents tcGuMa As System.Windows.Forms.TabControl
    Friend WithEvents miniToolStrip As System.Windows.Forms.ToolStrip

    Public Event AnnotationSelected As AnnotationSelectedEventHandler
End Class
