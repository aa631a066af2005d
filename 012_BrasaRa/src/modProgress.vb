''' <summary>
''' Drives a single shared progress dialog held in m_frmProgress. InitProgress creates the form if
''' needed, sets the bar's range to the stage count and resets the value to zero. UpdateProgress
''' advances one stage, and HideProgress closes, disposes and clears the form. ShowProgress,
''' ProgressCanceled and UpdateProgress do nothing while no form exists. Each DoEvents call lets the
''' form repaint and register a Cancel click while the caller's loop runs.
''' </summary>
Module modProgress

    Private m_frmProgress As frmProgressBar
    Private m_intProgressValue As Integer

    Friend Sub InitProgress(ByVal intStageCount As Integer, _
                            ByVal strDialogTitle As String, _
                            ByVal strStartMessage As String)

        If m_frmProgress Is Nothing Then
            m_frmProgress = New frmProgressBar
        End If

        With m_frmProgress.GetProgressBarUc
            .Minimum = 0
            .Maximum = intStageCount
        End With

        m_frmProgress.Text = strDialogTitle
        m_frmProgress.InfoText = strStartMessage


        ' Each UpdateProgress adds one, so calls should match intStageCount to reach the bar's
        ' Maximum.
        m_intProgressValue = 0
        m_frmProgress.SetPBValue(m_intProgressValue)

        System.Windows.Forms.Application.DoEvents()


    End Sub

    Friend Sub ShowProgress(ByVal owner As System.Windows.Forms.IWin32Window)

        If Not m_frmProgress Is Nothing Then
            m_frmProgress.ShowInTaskbar = False
            m_frmProgress.Show(owner)
            m_frmProgress.BringToFront()
            System.Windows.Forms.Application.DoEvents()
        End If

    End Sub

    Friend Sub HideProgress()
        If Not m_frmProgress Is Nothing Then
            m_frmProgress.Close()
            m_frmProgress.Dispose()
            m_frmProgress = Nothing
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Returns False, the Boolean default, when no dialog exists.
    ''' </summary>
    Friend Function ProgressCanceled() As Boolean

        If Not m_frmProgress Is Nothing Then
            Return m_frmProgress.CancelOperation
        End If

    End Function

    ''' <summary>
    ''' Returns the dialog's cancel flag after advancing, so callers can stop their loop; returns
    ''' False when no dialog exists.
    ''' </summary>
    Friend Function UpdateProgress(ByVal strText As String) As Boolean

        If Not m_frmProgress Is Nothing Then
            m_frmProgress.InfoText = strText
            m_intProgressValue += 1
            m_frmProgress.SetPBValue(m_intProgressValue)
            System.Windows.Forms.Application.DoEvents()

            Return m_frmProgress.CancelOperation
        End If


    End Function

End Module
