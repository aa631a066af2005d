''' <summary>
''' Dialog that lists unpriced items and tells the user their cost will not be tracked. The caller
''' fills the list with SetUnpricedConstructions and may set NotConstructions before showing the
''' form. Load then swaps the wording of three labels from constructions to contract items. The link
''' label opens a cost-tracking topic in the help file.
''' </summary>
Public Class frmUnpricedConstructions

    ''' <summary>
    ''' Defaults to False, so the labels keep their constructions wording unless the caller sets the
    ''' property.
    ''' </summary>
    Private m_boolNotConstructions As Boolean

    Private Sub frmUnpricedConstructions_Load(ByVal sender As System.Object,
            ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Settings.NBSCT_APPLICATION_TITLE

        'Set to system information icon
        picIcon.Image = SystemIcons.Information.ToBitmap

        'Set text
        lblText2.Text = "If you have intentionally left these incomplete select OK to continue." + vbNewLine _
            + "You will still be able to mark them as complete, but you will not be able to" + vbNewLine _
            + "track their cost."

        ' Load reads this flag, so NotConstructions must be set before the form is shown; the
        ' replace is case-sensitive and only changes lowercase "constructions".
        If m_boolNotConstructions Then
            lblText1.Text = lblText1.Text.Replace("constructions", "contract items")
            lblText3.Text = lblText3.Text.Replace("constructions", "contract items")
            llblHelpLink.Text = llblHelpLink.Text.Replace("constructions", "contract items")
        End If
    End Sub

    WriteOnly Property NotConstructions() As Boolean
        Set(ByVal value As Boolean)
            m_boolNotConstructions = value
        End Set
    End Property

    Public Sub SetUnpricedConstructions(ByVal arrCons As ArrayList)
        ' Clearing first means a repeated call replaces the list instead of appending to it.
        listUnpriced.Items.Clear()
        ' Each element is cast to String, so a non-string entry in the ArrayList throws at this
        ' point.
        For Each s As String In arrCons
            listUnpriced.Items.Add(s)
        Next
    End Sub

    Private Sub llblHelpLink_LinkClicked(ByVal sender As System.Object,
            ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs
            ) Handles llblHelpLink.LinkClicked
        ' The help file path comes from MakeResource with an empty second argument; the named page
        ' opens as a topic.
        Help.ShowHelp(Me, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.HelpFile, ""), HelpNavigator.Topic, "CostTrackingProgressPeriods.htm")
    End Sub
End Class
