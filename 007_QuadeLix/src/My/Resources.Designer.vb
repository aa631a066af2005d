Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The images of the About box and the crash report.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("QuadeLix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function GetBitmap(ByVal name As String) As Global.System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(name), Global.System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property annotator_32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("annotator_32")
            End Get
        End Property

        Friend ReadOnly Property annotator_48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("annotator_48")
            End Get
        End Property

        Friend ReadOnly Property cost_tracking_32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("cost_tracking_32")
            End Get
        End Property

        Friend ReadOnly Property cost_tracking_48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("cost_tracking_48")
            End Get
        End Property

        Friend ReadOnly Property viewer_32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("viewer_32")
            End Get
        End Property

        Friend ReadOnly Property viewer_48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("viewer_48")
            End Get
        End Property
    End Module
End Namespace
