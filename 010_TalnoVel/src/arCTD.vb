''' <summary>
''' Loads its layout from the embedded "arCTD.rpx" resource and stops using the default paper size.
''' </summary>
Public Class arCTD
    Inherits DataDynamics.ActiveReports.ActiveReport

  Public Sub New()
    MyBase.New()
    InitializeReport()
    MyBase.PageSettings.DefaultPaperSize = False

  End Sub

  Private Sub InitializeReport()
    MyBase.LoadLayout(Me.GetType(), "arCTD.rpx")
  End Sub

End Class
