''' <summary>
''' This module has no access modifier, so it is Friend. Code outside the assembly reaches these
''' texts only through the GetQUAVOVEXMsg properties in modPublicValues.
''' </summary>
Module modQUAVOVEXMsgBoxStrings

    ''' <summary>
    ''' Texts come in Standard and Extra pairs. The Get properties in modPublicValues return them
    ''' unchanged, so any edit here changes what every caller shows.
    ''' </summary>
    Public ReadOnly Property CurrentSourceNotFoundStandard() As String
        Get
            ' The Get takes no arguments and reads no state, so every call returns the same
            ' literal; nothing in this module ties it to its Extra partner below, so a caller must
            ' fetch each half by its own name.
            Return "QUAVOVEX source material cannot be found on your equipment. You may use QUAVOVEX Plus online via the Update tab."
        End Get
    End Property

    Public ReadOnly Property CurrentSourceNotFoundExtra() As String
        Get
            ' This second half of the CurrentSourceNotFound pair is one sentence with no line
            ' breaks, so it displays as a single paragraph wherever it is shown.
            Return "Working online could result in additional charges being incurred; contact your computer network administrator for more information."
        End Get
    End Property

    ''' <summary>
    ''' The result has four paragraphs: the three vbNewLine pairs split it after "competitors.",
    ''' "correctly." and "general.". So each of the first three paragraphs ends with the space or
    ''' spaces that sit before its line break.
    ''' </summary>
    Public ReadOnly Property AboutValidateDriverStandard() As String
        Get
            ' Fragments are joined with no separator, so each must end with a space or a
            ' vbNewLine. Two vbNewLine in a row leave an empty line between paragraphs.
            Return "Manufacturers want their products to be clearly specified and differentiated from their competitors. " & vbNewLine & vbNewLine & _
                   "Therefore, they often provide guidance as to how their product should be specified, used and what ancilary or related " & _
                    "products need to be brought together to ensure that their product is integrated into the end-construction correctly.  " & vbNewLine & vbNewLine & _
                    "The QUAVOVEX will normally incorporate this manufacturer-specific guidance in to a wide range of relevant clauses in each " & _
                    "QUAVOVEX Building specification; unless this manufacturer-specific guidance is very general. " & vbNewLine & vbNewLine & _
                    "QUAVOVEX will only reject a manufacturers guidance to individually specify a product or group of products where the guidance contains " & _
                    "so little technical information that it is not possible for QUAVOVEX to see how it might be of use to you in specifying their " & _
                    "product or product group. As a general rule, QUAVOVEX accepts almost all guidance content from manufacturers and presents " & _
                    "this as helpfully as it possibly can through validate and direct direct coverage of the products."
        End Get
    End Property
    ''' <summary>
    ''' Unlike its Standard partner, this text has no vbNewLine, so it comes out as one paragraph.
    ''' Its trailing space is also part of the returned value, so it shows if anything is appended
    ''' to it.
    ''' </summary>
    Public ReadOnly Property AboutValidateDriverExtra() As String
        Get
            ' Each fragment ends with a space because the next one follows directly. Keep that
            ' when rewording.
            Return "Due to the complexity of integrating a number of product-rich sections (such as finishes, furniture, fittings and equipment " & _
                    "and protective coatings) in to a specification, QUAVOVEX has taken a decision not to incorporate the guidance to specify or " & _
                    "direct coverage of the products on core architectural clauses on the basis that, in doing so, would be likely to obscure " & _
                    "their important management-based features. Therefore, QUAVOVEX would not be able to incorporate a manufacturers' " & _
                    "guidance should it simply advise the specifier to 'call QUAVOVEX for information how to use our products' on the liability messages. "
        End Get
    End Property
    ''' <summary>
    ''' Traced through, fragments one and two form the first paragraph ("...will NOT change. This
    ''' minimises..."), then a blank line follows, and fragments three and four form the second
    ''' paragraph.
    ''' </summary>
    Public ReadOnly Property AboutRevisionsStandard() As String
        Get
            ' The two vbNewLine splits this text into two paragraphs, and the other fragments rely
            ' on their trailing spaces.
            Return "A revision is a new version of an existing specification and is a mechanism that allows you to set time periods during which the specification will NOT change. " & _
                    "This minimises any risk of confusion to the specification users. " & vbNewLine & vbNewLine & _
                    "You will need to Create a New Revision for every new time period during which the specification will NOT change. " & _
                    "Each Revision has a unique version reference or number, the latest version of a specification is shown at the top of the list of custom specifications."
        End Get
    End Property
    Public ReadOnly Property AboutRevisionsExtra() As String
        Get
            ' Here the first fragment ends at "menu." with no trailing space and goes straight
            ' into the two vbNewLine, so the line break alone separates the sentences. Any text
            ' added after "menu." needs its own spacing.
            Return "When a revision is produced, the previous version is archived and only the most recent version can be 'opened' from the Custom Specifications option under the File menu." & vbNewLine & vbNewLine & _
                    "An archived version of the specification will also exist on the Revisions tab. It will show the revision number and clicking the expand box will allow you to open the archived document in Read-only format."
        End Get
    End Property
    Public ReadOnly Property RemoveEditingRestrictionsStandard() As String
        Get
            ' This is a single literal with no concatenation. Like most of the Standard texts from
            ' here on, it needs none of the separator rules that apply to the multi-fragment
            ' properties above.
            Return "Document permissions set at the system level can be removed."
        End Get
    End Property
    Public ReadOnly Property RemoveEditingRestrictionsExtra() As String
        Get
            Return "If you want to remove document permissions set by other users then you will need to log on as the system manager e.g. using another name or password and follow the instructions in Help."
        End Get
    End Property

    Public ReadOnly Property AboutValidateTabStandard() As String
        Get
            ' The single quotes around Validate need no escaping inside a double-quoted Visual
            ' Basic literal; only a double quote would have to be written twice.
            Return "'Validate', as a process, is used to link in updated guidance and sections to make sure that your document includes the latest content information."
        End Get
    End Property

    ''' <summary>
    ''' Empty, the same value QUAVOVEXMsgBox uses when no extra message is passed.
    ''' </summary>
    Public ReadOnly Property AboutValidateTabExtra() As String
        Get
            ' Because the value is an empty string rather than Nothing, string members such as
            ' Length work on it and report zero.
            Return ""
        End Get
    End Property
    Public ReadOnly Property AboutReportsTabStandard() As String
        Get
            Return "The reports produced by QUAVOVEX Plus uses guidance. If project information is input on the clauses that have guidance attached then this will be automatically incorporated into reports."
        End Get
    End Property
    Public ReadOnly Property AboutReportsTabExtra() As String
        Get
            ' The whole text is one literal with no vbNewLine, so any wrapping of this long
            ' sentence is left to whatever displays it.
            Return "These reports are designed to save time when completing a project and are intended to be used as a starting point. Because of the number of variables and the complexity of Library Construction, careful checking will always be required before the final report is sent out."
        End Get
    End Property
    ''' <summary>
    ''' The three lock-warning pairs that follow are plain literals. Nothing in this module chooses
    ''' between them, so the choice of pair for a given lock state rests entirely with the caller.
    ''' </summary>
    Public ReadOnly Property OSLockedWarningStandard() As String
        Get
            Return "This clause has been locked by the system manager or other superior administrator."
        End Get
    End Property
    Public ReadOnly Property OSLockedWarningExtra() As String
        Get
            ' The single-quoted option name is stored exactly as written, so the quoted wording
            ' should be kept matching the option name it refers to.
            Return "If you need to edit the clause you will need to display the Office Standards View and select the section you need to edit and write your changes in the OS format, this is usually the option 'Remove these words'."
        End Get
    End Property
    Public ReadOnly Property UserLockedWarningStandard() As String
        Get
            Return "This clause has been locked by another user who has place 'Editing Restrictions' on it for their own editing convenience."
        End Get
    End Property
    Public ReadOnly Property UserLockedWarningExtra() As String
        Get
            ' Like its Standard partner, this is a single literal with no line breaks. The
            ' parenthesised aside and the single quotes are part of the returned text.
            Return "If you need to edit it, remember to un-tick the 'Editing Restriction' (if you are able to) within the clause properties, once you have made your edits."
        End Get
    End Property
    Public ReadOnly Property OSAndUserLockedWarningStandard() As String
        Get
            ' This Standard text is a single short sentence. Its Extra partner below carries the
            ' steps and is built from two fragments.
            Return "This clause has been locked by the system manager."
        End Get
    End Property
    Public ReadOnly Property OSAndUserLockedWarningExtra() As String
        Get
            ' The two fragments meet at "view ", so the trailing space must stay when the text is
            ' edited.
            Return "If you need to edit it you will need to display the Office Standard view and select the section which needs to be changed within that view " & _
                    "Once opened go back to Document Navigator view and you can then Remove Editing Restrictions."
        End Get
    End Property


End Module
