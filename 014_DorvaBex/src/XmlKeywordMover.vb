Imports DorvaBex.KeywordChanges
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Linq
Imports QUAVOVEXSpecificationUtil
<Obsolete("This needs refactoring for 1.5 - calls deprecated functionality", True)>
Public Class XmlKeywordMover
Public Sub New()
End Sub
Public Sub SetKeyword(xKeyword As XElement)
    If xKeyword Is Nothing Then Throw New KeywordUpdateException("Cannot use a null keyword.")
    m_idStartingID = New NBSID(ExtractQUAVOVEXKeywordID(xKeyword))
    ' Captured before any move; promotions use it to find the keywords that followed.
    ' Integer.Parse throws on a missing or non-numeric sortOrder.
    m_intOldSortOrder = Integer.Parse(xKeyword.Elements("sortOrder").Value)
    m_xKeyword = xKeyword
End Sub
Public Sub SetEntityXml(xEntity As XElement)
    m_xEntity = xEntity
End Sub
Public Sub SetFlag(xFlagData As XElement, enmFlagType As ValidateUtil.ActionType)
    Dim blnFlagDataProcessed As Boolean = False
    Dim kwValData As KeywordValidateData = Nothing
    Dim guidTemp As Guid
    If ValidActions.Contains(enmFlagType) Then
        kwValData = New KeywordValidateData
        kwValData.FlagType = enmFlagType
        kwValData.NewID = xFlagData.Elements("NBSID").Value
        kwValData.NewParentID = Guid.Empty
        ' An absent or unparsable parent id leaves Guid.Empty, whereas a bad PrevKeyword ID
        ' throws in Guid.Parse.
        If (xFlagData.Elements("NewParent").Any() AndAlso Guid.TryParse(xFlagData.Elements("NewParent").Elements("ID").Value, guidTemp)) Then
            kwValData.NewParentID = guidTemp
        End If
        If (xFlagData.Elements("PrevKeyword").Any()) Then
            kwValData.PreviousID = Guid.Parse(xFlagData.Elements("PrevKeyword").Elements("ID").Value)
            ' Takes the slot after the previous keyword, e.g. SO 4 gives 5.
            kwValData.NewSortOrder = Integer.Parse(xFlagData.Elements("PrevKeyword").Elements("SO").Value) + 1
        End If
    End If
    m_kwCurrentValData = kwValData
End Sub
Public Sub ProcessMovement()
    ' SetKeyword and SetEntityXml must run first.
    If m_kwCurrentValData Is Nothing OrElse Not ValidActions.Contains(m_kwCurrentValData.FlagType) Then Return
    Dim newID As New NBSID(m_kwCurrentValData.NewID)
    Dim mtMoveType As MoveType = m_idStartingID.CalculateMovementType(newID)
    Select Case mtMoveType
        Case MoveType.PROMOTE_ONE, MoveType.PROMOTE_TWO
            ProcessPromoted(mtMoveType, m_idStartingID, newID)
        Case MoveType.DEMOTE_ONE, MoveType.DEMOTE_TWO
            ProcessDemoted(mtMoveType, m_idStartingID, newID)
        Case MoveType.PARENT_CHANGED
            ProcessParentChanged(mtMoveType, newID)
        Case MoveType.SORT_ORDER_CHANGED
            ProcessSortOrderChanged()
        Case MoveType.KEYWORD_CHANGED
            ProcessKeywordChanged(newID)
    End Select
    ' Rewritten last, after the descendants are handled; a pure sort order change keeps its id.
    If mtMoveType <> MoveType.SORT_ORDER_CHANGED Then ChangeQUAVOVEXKeywordID(m_xKeyword, newID.ToString())
End Sub
Private Sub ProcessPromoted(enmMovementType As MoveType, idOldId As NBSID, idNewId As NBSID)
    If enmMovementType = MoveType.PROMOTE_ONE AndAlso idOldId.KeywordLevel = 1 Then
        Throw New KeywordUpdateException("Cannot promote a first level keyword.")
    ElseIf enmMovementType = MoveType.PROMOTE_TWO AndAlso idOldId.KeywordLevel < 3 Then
        Throw New KeywordUpdateException(
            "Cannot double-promote a " & If(idOldId.KeywordLevel = 1, "first", "second") & " level keyword.")
    End If
    'set the parent and determine how to change the part that was changed
    Dim blnParentKeywordChanged As Boolean = idOldId.IsChildOf(idNewId)
    ' ToArray snapshots the old parent's descendants before SetValidateParent moves anything,
    ' keeping only those after the old sort order, ascending. A level 1 keyword has no parent,
    ' so this is empty.
    Dim lstKeywords As XElement() =
            GetChildKeywordsFromParentKeyword(ParentKeyword(m_xKeyword)).Where(Function(xKw) ExtractSortOrder(xKw) > m_intOldSortOrder).OrderBy(Function(xKw) ExtractSortOrder(xKw)).ToArray()
    Dim blnSiblingsAffected As Boolean = False
    ' Starting at the moved keyword makes the first re-parented keyword its first child,
    ' because ReparentKeyword adds first when previous equals parent.
    Dim xPrevious As XElement = m_xKeyword
    SetValidateParent()
    'A.) move old parent down a level
    'B.) change self to sibling
    'C.) change siblings based on whether or not we're a section change
    'D.) strolling through the entire keyword base re-setting any grandchildren to children of self
    For Each xKw As XElement In lstKeywords
        Dim blnKeywordGrabbed As Boolean = False
        Dim strKeywordID As String = ExtractQUAVOVEXKeywordID(xKw)
        Dim idKeyword As New NBSID(strKeywordID)
        If idKeyword.IsChildOf(idOldId) Then
            idKeyword.SetNewParentAtLevel(idNewId, 2)
            blnKeywordGrabbed = True
        ElseIf blnParentKeywordChanged Then
            blnSiblingsAffected = True
            ActOnSiblingOrNephew(idKeyword, idNewId, xKw, xPrevious)
            blnKeywordGrabbed = True
        End If
        ' Advances only for keywords directly under the promoted keyword, so each moved one lands
        ' after the last of them.
        If ParentKeyword(xKw) Is m_xKeyword Then xPrevious = xKw
        If blnKeywordGrabbed Then ChangeQUAVOVEXKeywordID(xKw, idKeyword.ToString())
    Next
    ' Marked only when keywords were moved beneath it.
    If blnSiblingsAffected Then MakeComponent(m_xKeyword)
End Sub
Private Sub ActOnSiblingOrNephew(idRelative As NBSID, idNew As NBSID, xKwSiblingOrNephew As XElement, _
                                 xKwPrevious As XElement)
    ' Level 1 keywords stay; level 2 ones move under the promoted keyword; level 3 ones travel
    ' inside their parent, so only their id changes.
    If idRelative.KeywordLevel = 1 Then Return
    If idRelative.KeywordLevel = 2 Then ReparentKeyword(xKwSiblingOrNephew, m_xKeyword, xKwPrevious)
    idRelative.ChangeHigherKeyword(idNew)
End Sub
Private Sub ProcessDemoted(enmMovementType As MoveType, idOld As NBSID, idNew As NBSID)
    'after we cut out the moved element, we still need to handle its children like this...
    If enmMovementType = MoveType.DEMOTE_ONE AndAlso idOld.KeywordLevel = 3 Then
        Throw New KeywordUpdateException("Cannot demote a third level keyword.")
    ElseIf enmMovementType = MoveType.DEMOTE_TWO Then
        Throw New KeywordUpdateException("Cannot double-demote any items.")
    End If
    Dim xParentAfterValidate As XElement = SetValidateParent()
    Dim xReference As XElement
    ' A level 3 keyword holds no children, so its descendants follow it under the new parent
    ' and it loses the component mark; otherwise they stay beneath it.
    If (idNew.KeywordLevel = 3) Then
        xReference = xParentAfterValidate
        RemoveComponent(m_xKeyword)
    Else
        xReference = m_xKeyword
    End If
    Dim xPrevious As XElement = m_xKeyword
    ' A materialized list, so ReparentKeyword can move these nodes during the loop.
    Dim lstKeywords As IEnumerable(Of XElement) = GetChildKeywords()
    ' A reference with no id, such as an unmatched parent, throws in the NBSID constructor.
    Dim idCurrentParent As NBSID = If(xReference Is m_xKeyword, idNew, New NBSID(ExtractQUAVOVEXKeywordID(xReference)))
    For Each xKw As XElement In lstKeywords
        Dim idChild As New NBSID(ExtractQUAVOVEXKeywordID(xKw))
        ' Children take the reference's level plus one, e.g. level 3 under a level 2
        ' reference.
        idChild.SetNewParentAtLevel(idCurrentParent, idCurrentParent.KeywordLevel + 1)
        ReparentKeyword(xKw, xReference, xPrevious)
        ' Chaining on the last placed child keeps the children in list order.
        xPrevious = xKw 'could be dangerous to have this here - think about it again :)
        ChangeQUAVOVEXKeywordID(xKw, idChild.ToString())
    Next
End Sub
Private Sub ProcessParentChanged(enmMovementType As MoveType, idNew As NBSID)
    If enmMovementType = MoveType.GRANDPARENT_CHANGED Then
        Throw New KeywordUpdateException("Attempted to change the grandparent of a keyword directly.")
    ElseIf idNew.KeywordLevel = 1 Then
        Throw New KeywordUpdateException("Attempted to reparent a level one keyword.")
    End If
    'get those children
    Dim lstKeywords As IEnumerable(Of XElement) = GetChildKeywords()

    ' Only each descendant's grandparent segment changes; they stay inside the moved keyword.
    ' Any descendant not at level 3 throws. E.g. "s_s_s_c_A_K_X" with new id "s_s_s_c_P_K"
    ' becomes "s_s_s_c_P_K_X".
    For Each xKw As XElement In lstKeywords
        'change their grandparent
        Dim strKeywordID As String = ExtractQUAVOVEXKeywordID(xKw)
        Dim idKeyword As New NBSID(strKeywordID)
        idKeyword.ChangeGrandParentKeyword(idNew)
        'apply changes back to the form
        ChangeQUAVOVEXKeywordID(xKw, idKeyword.ToString())
    Next
    SetValidateParent()
    FixEntitySortOrder()
End Sub
Private Sub ProcessKeywordChanged(idNewID As NBSID)
    ' A same-level rename moves nothing; only descendant ids take the new higher segments.
    Dim lstKeywords As IEnumerable(Of XElement) = GetChildKeywords()
    For Each xKw As XElement In lstKeywords
        Dim strKeywordID As String = ExtractQUAVOVEXKeywordID(xKw)
        Dim idKeyword As New NBSID(strKeywordID)
        idKeyword.ChangeHigherKeyword(idNewID)
        ChangeQUAVOVEXKeywordID(xKw, idKeyword.ToString())
    Next
End Sub
Private Sub ProcessSortOrderChanged()
    SetValidateParent()
End Sub
Private Function GetChildKeywords() As IEnumerable(Of XElement)
    Return GetChildKeywordsFromParentKeyword(m_xKeyword)
End Function
''' <summary>
''' Collects every descendant, looking only in each keyword's first "PrV". Stack order means the
''' result is not document order.
''' </summary>
Private Function GetChildKeywordsFromParentKeyword(xParentKeyword As XElement) As IEnumerable(Of XElement)
    If xParentKeyword Is Nothing Then Return New List(Of XElement)
    'let's do this the bad way, the really bad way - a frickin DFS (depth-first-search)
    '|.) initialize a stack and a list
    Dim stkKeywordsLeft As New Stack(Of XElement)
    Dim lstKeywordChildren As New List(Of XElement)
    '|.) push the seed (our starting parent node)
    stkKeywordsLeft.Push(xParentKeyword)
    '|.) while the stack is not yet empty:
    '|.1.) pop a keyword
    '|.2.) iterate through all children, adding them to the list if necessary
    '|.3.) push each child onto the stack
    While stkKeywordsLeft.Any()
        Dim xKeyword As XElement = stkKeywordsLeft.Pop()
        If ChildrenElements(xKeyword).Any() Then
            For Each xChild As XElement In Children(xKeyword)
                lstKeywordChildren.Add(xChild)
                stkKeywordsLeft.Push(xChild)
            Next
        End If
    End While
    '|.) return the list of keywords found
    Return lstKeywordChildren
End Function
Private Function GetXMLKeywordBySourceID(strSearchSourceId As String,
                                         lstKeywordsToSearch As IEnumerable(Of XElement)) As XElement
    ' Every "Pr" in the entity needs a "tpe" attribute, or this throws. The first match in
    ' document order wins.
    Dim xTarget As XElement = lstKeywordsToSearch.Where(
        Function(k) (k.Attribute("tpe").Value = "2" AndAlso ExtractSourceKeywordId(k) = strSearchSourceId)
        ) _
        .FirstOrDefault()

    Return xTarget
End Function
Private Function GetXMLKeywordBySourceID(strSearchSourceId As String) As XElement
    Dim lstKeywordsToSearch As IEnumerable(Of XElement) = EntityItems()
    Return GetXMLKeywordBySourceID(strSearchSourceId, lstKeywordsToSearch)
End Function
'change the keyword ID of the given keyword
Private Sub ChangeQUAVOVEXKeywordID(xKeyword As XElement, strNewQuavovexId As String)
    If xKeyword Is Nothing Then Return
    xKeyword.Elements("quavovexKeywordID").Value = strNewQuavovexId
    xKeyword.Elements("GncID").Value = strNewQuavovexId
    xKeyword.@id = strNewQuavovexId
End Sub
Private Function SetValidateParent() As XElement
    Dim strParentID As String = m_kwCurrentValData.NewParentID.ToString()
    Dim strPreviousID As String = m_kwCurrentValData.PreviousID.ToString()
    Dim xParent As XElement = GetXMLKeywordBySourceID(strParentID)
    Dim xPrevious As XElement = GetXMLKeywordBySourceID(strPreviousID)
    'here we need to change parents and stuff;
    If xParent Is Nothing Then
        If xPrevious IsNot Nothing Then
            MoveDirectlyAfterKeyword(xPrevious)
        Else
            AddAtFirstPositionInClause(m_xKeyword)
        End If
    Else
        ReparentKeyword(m_xKeyword, xParent, xPrevious)
    End If
    Return xParent
End Function
Private Sub MoveDirectlyAfterKeyword(xPreviousKeyword As XElement)
    ' Must run before Remove, while the keyword still has siblings and a parent.
    MarkParentNotComponentIfOnlyChild(m_xKeyword)
    m_xKeyword.Remove()
    ' The last "Pr" ancestor is the outermost, so the keyword lands after that whole top-level
    ' branch.
    Dim xKeywordLevel1Base As XElement = xPreviousKeyword.AncestorsAndSelf("Pr").LastOrDefault()
    xKeywordLevel1Base.AddAfterSelf(m_xKeyword)
End Sub
Private Sub AddAtFirstPositionInClause(xKeyword As XElement)
    ' Taken before Remove, since a detached keyword has no ancestors.
    Dim xOldClause As XElement = xKeyword.Ancestors("EBdy").FirstOrDefault()
    MarkParentNotComponentIfOnlyChild(xKeyword)
    xKeyword.Remove()
    xOldClause.AddFirst((xKeyword))
End Sub
'Given the XMLKeyword to be moved, the current parent, and the parent to move itunder, takes care of any issues that might
'               arise:  adding in an "empty" child keyword (like VIA, PRA, etc) and making that keyword a component if necessary
'               Setting the parent should be taken care of in the calling method based on given information
Private Sub ReparentKeyword(xNewChildKeyword As XElement, xNewParentKeyword As XElement,
                            xPreviousKeyword As XElement)
    'make sure there's a child element with elements in the parent keyword
    Dim xChild As XElement = ChildrenElements(xNewParentKeyword).FirstOrDefault()
    If xChild Is Nothing Then
        xNewParentKeyword.Add(EmptyChildElement)
        xChild = ChildrenElements(xNewParentKeyword).First()
    End If
    'make sure that the keyword has child elements and make sure it's marked as a component if it has any children
    If Not xChild.Descendants(XName.Get("Pr", "")).Any() Then
        MakeComponent(xNewParentKeyword)
    End If

    'cut out the old keyword and put it into position
    'first we have to actually find it though
    MarkParentNotComponentIfOnlyChild(xNewChildKeyword)
    xNewChildKeyword.Remove()
    ' Reference comparison; previous missing or equal to the new parent makes the keyword its
    ' first child, otherwise it follows previous wherever that sits.
    If xPreviousKeyword Is Nothing OrElse xPreviousKeyword.Equals(xNewParentKeyword) Then 'handles demotes-to-first-child
        xChild.AddFirst(xNewChildKeyword)
    Else
        xPreviousKeyword.AddAfterSelf(xNewChildKeyword)
    End If
    'NOTE: There's a thing to be said here that if they try to swap keywords that don't go in the same place
    'currently they just move down - in the future, if XML needs to be fixed, switching N first-level keywords 
    'through the QUAVOVEX form is not possible
End Sub
' <summary>
'    Marks the given keyword as a component.  Actually, it sets the "iscomp" attribute true and nothing else.
'    </summary>
'<param name="xKeyword">The keyword to mark as a component.</param>
Private Sub MakeComponent(xKeyword As XElement)
    If xKeyword Is Nothing Then Return
    xKeyword.SetAttributeValue("iscomp", "true")
End Sub
' <summary>
'   Removes the "iscomp" attribuite from the given keyword - method of removal as of now is rough, but should work.</summary>
'<param name="xKeyword">The keyword to remove the "iscomp" attribute from.</param>
Private Sub RemoveComponent(xKeyword As XElement)
    If xKeyword Is Nothing Then Return
    xKeyword.SetAttributeValue("iscomp", Nothing)
End Sub
' <summary>
'    Marks the parent keyword of the given keyword as not a component if it is the parent's only child.</summary>
'<param name="xKeyword">The keyword possibly only child of the parent to mark as a non-component.</param>
Private Sub MarkParentNotComponentIfOnlyChild(xKeyword As XElement)
    If xKeyword Is Nothing Then Return
    'Make sure the previous doesn't have an "abandoned" state
    If Not xKeyword.ElementsBeforeSelf().Any() AndAlso Not xKeyword.ElementsAfterSelf().Any() Then
        Dim xParent As XElement = ParentKeyword(xKeyword)
        If xParent IsNot Nothing Then RemoveComponent(xParent)
    End If
End Sub
Private Sub FixEntitySortOrder()
    'start with the lowest sort order and work up the list until we've gotten through all the groups
    Dim lstChildren As IEnumerable(Of XElement) = EntityItems()
    ' Numbering starts from the first keyword's value, e.g. 3 gives 3, 4, 5 in document order.
    ' An unparsable first value leaves everything unchanged.
    Dim intNextIndex As Integer = ExtractSortOrder(lstChildren.FirstOrDefault())
    If intNextIndex <> Integer.MinValue Then
        For Each xKeyword As XElement In lstChildren
            xKeyword.Elements("sortOrder").Value = intNextIndex.ToString()
            intNextIndex += 1
        Next
    End If
End Sub
' <summary>
' Extract the source keyword ID directly from a keyword.
'    </summary>
'<param name="xKeyword">The keyword containing the source keyword ID</param>
'<returns>A string filled with the source keyword ID or an empty string if the keyword is null or not an QUAVOVEX keyword..</returns>
Private Function ExtractSourceKeywordId(xKeyword As XElement) As String
    If xKeyword Is Nothing Then Return String.Empty
    'note: l3 keywords aren't saved as quavovex keywords right now, so this doesn't work - so the way
    'this belongs in xmlkeyword with validatexml, it'snot very expandable.  however, fundamentally,
    'there is no expandability anywhere, so i'll give up on pointing that out - much.
    Return xKeyword.Elements("sourceKeywordID").Value
End Function
' <summary>
' Extract the QUAVOVEX keyword ID directly from the keyword.
'    </summary>
'<param name="xKeyword">The keyword containing the QUAVOVEX keyword ID</param>
'<returns>A string filled with the QUAVOVEX keyword ID or an empty string if the keyword is null or not an QUAVOVEX keyword..</returns>
Private Function ExtractQUAVOVEXKeywordID(xKeyword As XElement) As String
    If xKeyword Is Nothing Then Return String.Empty
    Return xKeyword.Elements("quavovexKeywordID").Value
End Function
' <summary>
' Extract the sort order directly from the keyword.
'    </summary>
'<param name="xKeyword">The keyword containing the sort order</param>
'<returns>An integer representing the sort order of the given keyword or an int.min if it can't be found.</returns>
Private Function ExtractSortOrder(xKeyword As XElement) As Integer
    Dim intSortOrder As Integer
    If xKeyword Is Nothing OrElse Not Integer.TryParse(xKeyword.Elements("sortOrder").Value, intSortOrder) _
        Then Return Integer.MinValue
    Return intSortOrder
End Function
' <summary>
' Return the base PrV element(S) from the given keyword - note that the elements are returned in reverse order, due to stack
' </summary>
Private Function ChildrenElements(xKeyword As XElement) As IEnumerable(Of XElement)
    ' Only the first of these is used as the child container.
    If xKeyword Is Nothing Then Return {}
    Dim rgxPrevElements As IEnumerable(Of XElement) = xKeyword.Elements("PrV").ToArray()
    Return rgxPrevElements
End Function
Private Function Children(xKeywordParent As XElement) As IEnumerable(Of XElement)
    Dim xBase As XElement = ChildrenElements(xKeywordParent).FirstOrDefault()
    If xBase IsNot Nothing Then Return xBase.Elements("Pr").ToArray()
    Return {}
End Function
Private Function ParentKeyword(xKeywordChild As XElement) As XElement
    If xKeywordChild Is Nothing Then Return Nothing
    Return xKeywordChild.Ancestors("Pr").FirstOrDefault()
End Function
' <summary>
' Returns the child keywords contained by the current QUAVOVEX entity .
'    </summary>
Private Function EntityItems() As IEnumerable(Of XElement)
    If m_xEntity Is Nothing Then Return {}
    ' Document order across all levels, which FixEntitySortOrder relies on.
    Return m_xEntity.Descendants("Pr").ToArray()
End Function
Private Function EmptyChildElement() As XElement
    'map as though from xml directly to avoid any wierdness created here
    Dim xStandIn As New XElement(XName.Get("PrV"))
    xStandIn.Add("")
    Return New XElement(xStandIn)
End Function

Private m_idStartingID As NBSID
Private m_kwCurrentValData As KeywordValidateData

Private m_intOldSortOrder As Integer

Private m_xKeyword As XElement

Private m_xEntity As XElement

''' <summary>
''' Other action types make SetFlag store Nothing, so ProcessMovement does nothing.
''' </summary>
Private Shared ReadOnly ValidActions As HashSet(Of ValidateUtil.ActionType) = _
        New HashSet(Of ValidateUtil.ActionType)({ValidateUtil.ActionType.UPDATE_CI_MOVED, ValidateUtil.ActionType.UPDATE_CI_RENAMED_QUAVOVEX})

End Class
