Imports QUAVOVEXMultiplayerManager

Partial Public Class Specification

    ''' <summary>
    '''     Event handle when the file is updated on the server
    ''' </summary>
    Public Sub OnServerFileUpdated()
        ' Reset logged in num
        MultiplayerManager.InitializeLoggedInNum()
        ' Both monitors start before the handlers are attached and before listeners are told the
        ' specification is current.
        StartMonitorCheckOutFlag()
        StartMonitorAutoNumberSeed()

        'Register multiplayer events
        AddHandler MultiplayerManager.FileOutOfDate, AddressOf OnFileOutOfDate
        AddHandler MultiplayerManager.FileCheckOutChangedHandler, AddressOf OnCheckOutStatusChanged

        ' Raised last, so listeners see the check-out and auto-number monitors already running.
        RaiseEvent UpSpecificationToDateEvent(Me)
    End Sub

    ''' <summary>
    '''     Event handle when the file is updated by another user
    ''' </summary>
    Private Sub OnFileOutOfDate(ByVal dtModificationDateTime As Date, ByVal strFlagText As String)
        ' If the specificaiton is closed, do nothing
        If MultiplayerManager.IsClosed Then
            ' Once the specification is closed, out-of-date notices are dropped and no listener is
            ' told.
            Exit Sub
        End If

        RaiseEvent NotifyUserOutOfDateSpecificationLock(Me, dtModificationDateTime, strFlagText)
    End Sub

    ''' <summary>
    '''     Event handle when the file is checked in by another user
    ''' </summary>
    Private Sub OnCheckOutStatusChanged()
        ' if specificaiton is closed, do nothing
        If MultiplayerManager.IsClosed Then
            ' Check-out changes arriving after close are dropped in the same way.
            Exit Sub
        End If

        RaiseEvent UpdateCheckedOutStatusOnUI(Me)
    End Sub

End Class
