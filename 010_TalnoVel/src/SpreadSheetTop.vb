Option Strict On

''' <summary>
''' Wraps the header elements of the spreadsheet frame. Init must run before AmountDue,
''' ScheduleTitle or LockTitle are used, because the cached elements stay Nothing until then.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class SpreadSheetTop
    ' Local access to the frame's document, containing the spreadsheet.
    Private WithEvents m_objDocument As HtmlDocument

    ' Local access to objects in the frames main document.
    Private m_tdTitle As HtmlElement
    Private m_tdAmountDue As HtmlElement
    Private m_bIsSpecifierMode As Boolean


    ''' <summary>
    ''' Allows direct access to the spreadsheet frame's 
    ''' HTML DOM.
    ''' </summary>
    Friend Property HTMLDocument() As HtmlDocument
        Get
            Return m_objDocument
        End Get
        Set(ByVal Value As HtmlDocument)
            m_objDocument = Value
        End Set
    End Property


    ''' <summary>
    ''' Initialises the spreadsheet frame.
    ''' </summary>
    ''' <param name="oDoc">Document of the spreadsheet frame.</param>
    ''' <param name="strTitle">New title for the spreadsheet.</param>
    Friend Sub Init(ByVal oDoc As HtmlDocument, ByVal strTitle As String, ByVal bIsSpecifierMode As Boolean, Optional ByVal boolEnteredConstructionPhase As Boolean = True)
        m_objDocument = oDoc
        With m_objDocument
            ' Before the construction phase a given title is also discarded, so the editable
            ' aTitle element always starts with the placeholder text.
            If String.IsNullOrEmpty(strTitle) OrElse (Not boolEnteredConstructionPhase) Then
                m_tdTitle = .GetElementById("aTitle")
                strTitle = EMPTY_TITLE_STRING ' <-- If we init the top with an empty string then the cursor will not be displayed when the user selects the title.
            Else
                m_tdTitle = .GetElementById("tdTitle")
            End If
            m_tdAmountDue = .GetElementById("spnContractSum")
        End With
        ' GetElementById returns Nothing for an absent id, so the page must contain the chosen
        ' title element or this line throws.
        m_tdTitle.InnerHtml = strTitle

        If (bIsSpecifierMode) Then
            SetValuesForBuildingHeading()
        End If
    End Sub


    Friend Sub LockTitle()
        ' The title is read from the current element before it is rebound to tdTitle, so all
        ' later title reads and writes use tdTitle instead of aTitle.
        Dim strTitle As String = ScheduleTitle
        m_tdTitle = m_objDocument.GetElementById("tdTitle")
        m_tdTitle.InnerHtml = strTitle
    End Sub
     

    ''' <summary>
    ''' Gets/sets the amount that is due.
    ''' </summary>
    Friend Property AmountDue() As String
        Get
            Return m_tdAmountDue.InnerText
        End Get
        Set(ByVal Value As String)
            m_tdAmountDue.InnerText = Value
        End Set
    End Property


    ''' <summary>
    ''' Gets/sets the title of the schedule.
    ''' </summary>
    Friend Property ScheduleTitle() As String
        Get
            ' Reads text but writes HTML, so a value containing markup is rendered and does
            ' not come back unchanged.
            Return m_tdTitle.InnerText
        End Get
        Set(ByVal Value As String)
            m_tdTitle.InnerHtml = Value
        End Set
    End Property


    ''' <summary>
    ''' Displays the name of the schedule's pricing profile.
    ''' </summary>
    ''' <value>Name of pricing profile; Nothing to not display any name.</value>
    Friend WriteOnly Property PPName() As String
        Set(ByVal Value As String)
            ' Nothing hides the span, but an empty string still leaves it displayed. A missing
            ' element or any other error is ignored.
            Try
                Dim spnAmountDuePPName As HtmlElement = m_objDocument.GetElementById("spnAmountDuePPName")
                If Value IsNot Nothing Then
                    spnAmountDuePPName.InnerText = Value
                    spnAmountDuePPName.Style = "display: inline;"
                Else
                    spnAmountDuePPName.InnerText = ""
                    spnAmountDuePPName.Style = "display: none;"
                End If
            Catch ex As NullReferenceException
                ' Doesn't matter.
            Catch ex As Exception
                ' Doesn't matter.
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Always makes the value visible, even after SetHeadingText(False) hid it, so set the
    ''' value before calling SetHeadingText when it must stay hidden.
    ''' </summary>
    Friend WriteOnly Property AmountToDate() As String
        Set(ByVal Value As String)
            Try
                Dim spnAmountToDate As HtmlElement = m_objDocument.GetElementById("spnAmountToDate")
                spnAmountToDate.InnerText = Value
                spnAmountToDate.Style = "display: inline;"
            Catch ex As NullReferenceException
                ' Doesn't matter.
            Catch ex As Exception
                ' Doesn't matter.
            End Try
        End Set
    End Property
    Friend WriteOnly Property RevisedContractSum() As String
        Set(ByVal Value As String)
            Try
                Dim spnAmountEstimated As HtmlElement = m_objDocument.GetElementById("spnAmountEstimated")
                spnAmountEstimated.InnerText = Value
                spnAmountEstimated.Style = "display: inline;"
            Catch ex As NullReferenceException
                ' Doesn't matter.
            Catch ex As Exception
                ' Doesn't matter.
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Unlike the value setters this has no error handling, so a missing label element throws.
    ''' Outside the construction stage only the amount due is shown, labelled as the contract
    ''' sum.
    ''' </summary>
    Friend Sub SetHeadingText(Optional ByVal boolConstructionStage As Boolean = False, Optional ByVal boolIsRevised As Boolean = False)
        If boolConstructionStage Then
            With m_objDocument
                ' The label ends with an opening quote, and spnAmountDueLabelEnd is shown only
                ' in this branch.
                .GetElementById("spnAmountDueLabel").InnerText = "Total for '"
                .GetElementById("spnAmountDueLabelEnd").Style = "display: inline"
                .GetElementById("spnAmountToDateLabel").InnerText = "Amount certified to date"
                If boolIsRevised Then
                    .GetElementById("spnAmountEstimatedLabel").InnerText = "Revised estimated contract sum"
                Else
                    .GetElementById("spnAmountEstimatedLabel").InnerText = "Contract sum"
                End If
            End With
        Else
            With m_objDocument
                .GetElementById("spnAmountDueLabel").InnerText = "Contract sum"
                .GetElementById("spnAmountDueLabelEnd").Style = "display: none;"
                .GetElementById("spnAmountToDateLabel").InnerText = ""
                .GetElementById("spnAmountEstimatedLabel").InnerText = ""
                .GetElementById("spnAmountToDate").Style = "display: none;"
                .GetElementById("spnAmountEstimated").Style = "display: none;"
            End With
        End If
    End Sub

    ''' <summary>
    ''' Init calls this in specifier mode. It relabels the contract items and hides
    ''' spnViewSched.
    ''' </summary>
    Public Sub SetValuesForBuildingHeading()
        With m_objDocument
            .GetElementById("spnConstructions").InnerText = "Contract items "
            .GetElementById("spnViewSched").Style = "display:none;"
        End With
    End Sub

End Class
