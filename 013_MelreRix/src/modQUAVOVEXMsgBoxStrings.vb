''' <summary>
''' Supplies fixed message-box texts as read-only properties with no parameters or state. Most
''' messages come as a pair: a Standard property holds the short headline and an Extra property
''' holds the longer explanation shown with it. Each getter returns a literal string, so callers
''' always receive the same text. The OSAndUserLocked pair repeats the UserLocked wording exactly.
''' </summary>
Public Module modQUAVOVEXMsgBoxStrings


    ''' <summary>
    ''' Pair for missing sources. The Extra text depends on the caller showing missing sources in
    ''' red, each with an expandable plus icon.
    ''' </summary>
    Public ReadOnly Property CurrentSourceNotFoundStandard() As String
        Get
            Return "This document has current sources that could not be found."
        End Get
    End Property

    Public ReadOnly Property CurrentSourceNotFoundExtra() As String
        Get
            Return "The missing sources are displayed in red. Click on the plus (+) icon beside the source to see more information on how to rectify this."
        End Get
    End Property

    ''' <summary>
    ''' Introductory pair shown before the Validate Guidance Panel. The Extra text describes the
    ''' panel as sitting to the left of the section editor.
    ''' </summary>
    Public ReadOnly Property AboutValidateDriverStandard() As String
        Get
            Return "You are about to see the Validate Guidance Panel."
        End Get
    End Property

    Public ReadOnly Property AboutValidateDriverExtra() As String
        Get
            Return "The Validate Guidance Panel is there to help you make decisions against clauses in order to keep your document up to date. It is displayed to the left of the section editor and lists the clauses requiring decisions, with guidance explaining the nature of the change."
        End Get
    End Property

    ''' <summary>
    ''' Introductory pair for section revision options, explaining the audit trail that revisions
    ''' give.
    ''' </summary>
    Public ReadOnly Property AboutRevisionsStandard() As String
        Get
            Return "You are about to view section revision options."
        End Get
    End Property

    Public ReadOnly Property AboutRevisionsExtra() As String
        Get
            Return "Section revisions can be used to track changes to clauses. A revision history can be viewed, giving a clear audit trail of the changes throughout the life of the document."
        End Get
    End Property

    ''' <summary>
    ''' Worded as a yes/no question. The Extra text tells the user to click Yes to remove the
    ''' restrictions or No to keep them, so it suits a box with Yes and No buttons.
    ''' </summary>
    Public ReadOnly Property RemoveEditingRestrictionsStandard() As String
        Get
            Return "Are you sure you wish to remove Editing Restrictions for this section?"
        End Get
    End Property

    Public ReadOnly Property RemoveEditingRestrictionsExtra() As String
        Get
            ' The two vbCrLf pairs leave a blank line between the explanation and the
            ' instructions. The last two sentences are separated by a single line break.
            Return "Clauses within this section are locked because it is based on a source other than QUAVOVEX, e.g. an office standard. Included (ticked) clauses and excluded (crossed) clauses cannot be edited by any user." & vbCrLf & vbCrLf & _
                "If you wish to remove these restrictions for this section click 'Yes'." & vbCrLf & _
                "Otherwise, click 'No' to leave the restrictions in place."
        End Get
    End Property

    ''' <summary>
    ''' Pair for the validate tab. The Extra text refers to the 'eye' and 'bin' icons that mark
    ''' clauses needing action.
    ''' </summary>
    Public ReadOnly Property AboutValidateTabStandard() As String
        Get
            Return "You are about to view validate actions for clauses."
        End Get
    End Property

    Public ReadOnly Property AboutValidateTabExtra() As String
        Get
            Return "Some clauses in this section require an action in order to keep the section up to date. This view shows the clauses that require such actions, as indicated by the 'eye' and 'bin' icons."
        End Get
    End Property

    ''' <summary>
    ''' Pair for the reports tab. The Extra text states that there are five report types, which are
    ''' selected through check boxes.
    ''' </summary>
    Public ReadOnly Property AboutReportsTabStandard() As String
        Get
            Return "You are about to view the report flags for clauses."
        End Get
    End Property

    Public ReadOnly Property AboutReportsTabExtra() As String
        Get
            Return "Reports allow you to print a selection of clauses from a section for five different reporting types. The check boxes in the clause details list indicate the clauses included in each particular report."
        End Get
    End Property

    ''' <summary>
    ''' Warning for clauses that carry Editing Restrictions. The Extra text sends the user to Help
    ''' to learn how to lift them.
    ''' </summary>
    Public ReadOnly Property OSLockedWarningStandard() As String
        Get
            Return "Editing Restrictions have been applied to this clause."
        End Get
    End Property

    Public ReadOnly Property OSLockedWarningExtra() As String
        Get
            Return "To maintain Quality Assurance integrity you are not allowed to edit this clause. Please consult the Help to find out how to remove this restriction."
        End Get
    End Property

    ''' <summary>
    ''' Permission warning. The Extra text gives 'Writer' permissions as the reason the clause
    ''' status cannot change.
    ''' </summary>
    Public ReadOnly Property UserLockedWarningStandard() As String
        Get
            Return "You do not have permission to change the clause status."
        End Get
    End Property

    Public ReadOnly Property UserLockedWarningExtra() As String
        Get
            Return "You cannot change the status of this or any other clause because you currently have 'Writer' permissions for this document. To change your permissions for this document contact the document manager or your system administrator."
        End Get
    End Property

    ''' <summary>
    ''' Returns the same two texts as the UserLocked pair word for word, so the combined case reads
    ''' the same as the permission-only case.
    ''' </summary>
    Public ReadOnly Property OSAndUserLockedWarningStandard() As String
        Get
            Return "You do not have permission to change the clause status."
        End Get
    End Property

    Public ReadOnly Property OSAndUserLockedWarningExtra() As String
        Get
            Return "You cannot change the status of this or any other clause because you currently have 'Writer' permissions for this document. To change your permissions for this document contact the document manager or your system administrator."
        End Get
    End Property

End Module
