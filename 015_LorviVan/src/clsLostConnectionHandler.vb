''' <summary>
''' Shared LostConnection event that any code can raise through RaiseLostConnection for listeners.
''' </summary>
Public Class clsLostConnectionHandler

#Region " Events "

    '-- New event.
    Public Shared Event LostConnection()

#End Region

#Region " Methods "

    Public Shared Sub RaiseLostConnection()
        RaiseEvent LostConnection()
    End Sub

#End Region

End Class
