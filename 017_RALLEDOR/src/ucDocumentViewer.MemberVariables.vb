Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports QUAVOVEX.DocumentPublisher
Imports QuadeLix

Partial Public Class ucDocumentViewer
    Inherits System.Windows.Forms.UserControl

#Region "Private member variables"
#End Region
End Class
