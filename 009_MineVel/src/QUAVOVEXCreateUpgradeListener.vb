''' <summary>
''' Implements the upgrade-progress interface so that an upgrade check can report back, but only one
''' callback does real work. Message, progress, error, start and finish callbacks are ignored. When
''' UpgradeRequired is called, it shows the upgrade dialog for the named file and then raises the
''' Cancel flag, which the caller reads through Cancel.
''' </summary>
Public Class QUAVOVEXCreateUpgradeListener
    Implements DorvaBex.IUpgradeSpecProgress

    Private m_objRequiredVersion As Version
    Private m_boolCancelUpgrade As Boolean

    Public Event ProgressBarClosed() Implements DorvaBex.IUpgradeSpecProgress.ProgressBarClosed

    ''' <summary>
    ''' The caller reads this flag to decide whether to go on; UpgradeRequired sets it to True.
    ''' </summary>
    Public Property Cancel() As Boolean Implements DorvaBex.IUpgradeSpecProgress.Cancel
        Get
            Return m_boolCancelUpgrade
        End Get
        Set(value As Boolean)
            m_boolCancelUpgrade = value
        End Set
    End Property

    Public Sub DisplayMessage(strMessage As String) Implements DorvaBex.IUpgradeSpecProgress.DisplayMessage

    End Sub

    Public Sub DisplayMessageWithProgress(strMessage As String, intValue As Integer, intOfTotal As Integer) Implements DorvaBex.IUpgradeSpecProgress.DisplayMessageWithProgress

    End Sub

    Public Sub ErrorOccurred(ex As Exception) Implements DorvaBex.IUpgradeSpecProgress.ErrorOccurred

    End Sub

    Public Sub Finished() Implements DorvaBex.IUpgradeSpecProgress.Finished

    End Sub

    Public Property RequiredVersion As Version Implements DorvaBex.IUpgradeSpecProgress.RequiredVersion
        Get
            Return m_objRequiredVersion
        End Get
        Set(value As Version)
            m_objRequiredVersion = value
        End Set
    End Property

    Public Sub Started(strMessage As String) Implements DorvaBex.IUpgradeSpecProgress.Started

    End Sub

    Public Sub UpgradeRequired(strFileName As String, objRequiredVersion As Version) Implements DorvaBex.IUpgradeSpecProgress.UpgradeRequired
        ' This global option is switched on before the dialog opens, and this class never switches
        ' it back off.
        GlobalOptions.SuppressVersionError = True
        ' The Using block disposes the form once the modal dialog returns.
        Using objUpgradeSpec As New frmUpgradeSpec(strFileName)
            objUpgradeSpec.ShowDialog()
        End Using
        ' The flag is set after the dialog closes, whatever the user did there, because the dialog
        ' result is not checked.
        m_boolCancelUpgrade = True
    End Sub

    Public Property CurrentVersion As Version Implements DorvaBex.IUpgradeSpecProgress.CurrentVersion
        Get
            ' The getter always returns Nothing, and the setter discards any value it is given.
            Return Nothing
        End Get
        Set(value As Version)

        End Set
    End Property

    Public Property DoAdditionalWork As DorvaBex.UpgradeSpecAdditionalWorkDeletgate Implements DorvaBex.IUpgradeSpecProgress.DoAdditionalWork
        Get
            Return Nothing
        End Get
        Set(value As DorvaBex.UpgradeSpecAdditionalWorkDeletgate)

        End Set
    End Property

    Public Function SoftwareUpgradeRequired(strFileName As String, objRequiredVersion As Version) As Boolean Implements DorvaBex.IUpgradeSpecProgress.SoftwareUpgradeRequired
        ' This always returns False, so no software upgrade is ever reported as needed.
        Return False
    End Function
End Class
