''' <summary>
''' Picks the outstanding validate actions of a set of clauses and marks them up in the XML of a
''' system, preliminary or work section for the host's editor.
''' </summary>
Public NotInheritable Class ValidateActionMinimiser

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The actions not yet accepted or rejected on these clauses or their keywords, leaving out
    ''' those of a polling run still in progress.
    ''' </summary>
    Public Shared Function GetOutstandingValidateActionsForEntities(ByVal objSpec As Specification, ByVal lstEntities As List(Of Entity)) As List(Of ValidateAction)
        Dim hshEntityIDs As New HashSet(Of Guid)(lstEntities.Select(Function(e) e.EntityID))
        Dim objIncompletePollingID As Guid = objSpec.GetIncompleteValidatePollingIDOrEmpty()
        Return objSpec.CacheAccessor.Read(Of ValidateAction)().
            Where(Function(a) Not a.IsComplete AndAlso Not a.IsParked AndAlso a.ValidatePollingID <> objIncompletePollingID AndAlso
                      (hshEntityIDs.Contains(a.ItemID) OrElse hshEntityIDs.Contains(a.ParentEntityID.GetValueOrDefault()))).ToList()
    End Function

    ''' <summary>
    ''' Adds to each Ent element (by its ID) a ValidateActions element listing the actions on that
    ''' clause or its keywords. With bMarkRoot the root also gets HasValidateActions="true".
    ''' </summary>
    Public Shared Sub AddValidateActionsXMLToSystemOrSection(ByVal objDocument As XContainer, ByVal lstValidateActions As List(Of ValidateAction), Optional ByVal bMarkRoot As Boolean = True)
        For Each objEnt As XElement In objDocument.Descendants("Ent").ToList()
            Dim objEntityID As Guid
            If Not Guid.TryParse(objEnt.Elements("ID").Select(Function(x) x.Value).FirstOrDefault(), objEntityID) Then Continue For
            Dim lstForEntity = lstValidateActions.Where(Function(a) a.ItemID = objEntityID OrElse a.ParentEntityID.GetValueOrDefault() = objEntityID).ToList()
            If Not lstForEntity.Any() Then Continue For
            objEnt.Add(New XElement("ValidateActions",
                                    lstForEntity.Select(Function(a) New XElement("Action",
                                                                                 New XAttribute("id", a.ValidateActionID),
                                                                                 New XAttribute("itemID", a.ItemID),
                                                                                 New XAttribute("flag", a.ValidateGuidanceLink.ValidateFlagType.GetValueOrDefault()),
                                                                                 New XAttribute("technicalChange", a.ValidateGuidanceLink.TechnicalChangeType.GetValueOrDefault()),
                                                                                 a.ValidateGuidanceLink.Title))))
        Next
        If bMarkRoot Then
            Dim objRoot As XElement = If(TypeOf objDocument Is XDocument, DirectCast(objDocument, XDocument).Root, TryCast(objDocument, XElement))
            If objRoot IsNot Nothing Then objRoot.SetAttributeValue("HasValidateActions", "true")
        End If
    End Sub

    ''' <summary>
    ''' Adds to the root a PendingAddedClauses element with the clauses validate proposes to add.
    ''' </summary>
    Public Shared Sub AddValidatePendingAddedClauseXML(ByVal objDocument As XContainer, ByVal lstAddedClauses As List(Of ValidateAddedClauseWrapper))
        Dim objRoot As XElement = If(TypeOf objDocument Is XDocument, DirectCast(objDocument, XDocument).Root, TryCast(objDocument, XElement))
        If objRoot Is Nothing Then Exit Sub
        objRoot.Add(New XElement("PendingAddedClauses",
                                 lstAddedClauses.Select(Function(c) New XElement("Clause",
                                                                                New XElement("Notation", c.Notation),
                                                                                New XElement("SourceID", c.SourceID),
                                                                                New XElement("Title", c.Title),
                                                                                New XElement("SourceType", CInt(c.Source)),
                                                                                New XElement("ParentSystemOrPrelimID", c.ParentSystemOrPrelimID)))))
    End Sub

    ''' <summary>
    ''' A Validate element carrying only a title and a message.
    ''' </summary>
    Public Shared Function GetEmptyRoot(ByVal strTitle As String, ByVal strMessage As String) As XElement
        Return New XElement("Validate", New XElement("Title", strTitle), New XElement("Message", strMessage))
    End Function

End Class
