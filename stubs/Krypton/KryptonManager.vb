' Stand-in for ComponentFactory Krypton Toolkit's KryptonManager (a commercial UI toolkit that no
' registry serves). The Viewer only sets the global palette mode on a KryptonManager component;
' here the mode picks the matching renderer for the process's tool strips and menus.
Imports System.ComponentModel

Namespace Toolkit

    Public Enum PaletteModeManager
        ProfessionalSystem
        ProfessionalOffice2003
        Office2007Blue
        Office2007Silver
        Office2007Black
        SparkleBlue
        Custom
    End Enum

    Public Class KryptonManager
        Inherits Component

        Private m_eMode As PaletteModeManager = PaletteModeManager.Office2007Blue

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property GlobalPaletteMode() As PaletteModeManager
            Get
                Return m_eMode
            End Get
            Set(ByVal value As PaletteModeManager)
                m_eMode = value
                If value = PaletteModeManager.ProfessionalSystem Then
                    ToolStripManager.RenderMode = ToolStripManagerRenderMode.System
                Else
                    ToolStripManager.RenderMode = ToolStripManagerRenderMode.Professional
                End If
            End Set
        End Property

    End Class

End Namespace
