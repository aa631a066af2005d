' Lookup methods of the Specification class that return keywords, labels, object stores, systems,
' reports, documents, spaces and other entities. Most of them read typed collections from
' CacheAccessor and filter or sort them with LINQ. Several first call a PrimeCache method so the
' cache holds the needed rows before it is read. A few fall back to the database, or to a
' prime-by-ID call, when the cache misses. The broken-link check parses each keyword's XML value
' and tests every link id against the cached link records and entities, reporting progress to an
' optional background-worker listener.
Imports DorvaBex.Factories
Imports System.Data.SQLite
Imports System.Xml
Imports System.Xml.XPath
Imports QUAVOVEXSpecificationUtil
Imports DorvaBex.Enumerations
Imports System.ComponentModel
Imports QUAVOVEXMultiplayerManager.MultiplayerManager
Imports QUAVOVEXLogging

''' <summary>
''' The Specification class.
''' </summary>
''' <remarks></remarks>
Partial Public Class Specification
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable

#Region "Properties"

#End Region

#Region "Methods"

    Public Function GetKeywordByQUAVOVEXKeywordID(ByVal strQUAVOVEXKeywordID As String, ByVal objParentEntityID As Guid) As Keyword
        ' The ID match uses LCase on both sides, so it ignores case, and the keyword must also
        ' belong to the given parent entity; FirstOrDefault yields Nothing when the cache has no
        ' such keyword.
        Dim objKeyword As Keyword = (From tmpKeyword As Keyword In Me.CacheAccessor.Read(Of Keyword)()
                                     Where LCase(tmpKeyword.QUAVOVEXKeywordID) = LCase(strQUAVOVEXKeywordID) AndAlso
                                         (tmpKeyword.ParentGuid = objParentEntityID) Select tmpKeyword).FirstOrDefault()

        ' On a cache miss the keyword is read from the database behind URL through a
        ' KeywordRepository bound to this specification; the repository result is returned as is
        ' and may still be Nothing.
        If objKeyword Is Nothing Then
            Using conConnection As IDbConnection = ConnectionFactory.GetIDBConnection(URL)
                conConnection.Open()
                Using repTmp As New KeywordRepository(Me, conConnection)
                    objKeyword = repTmp.GetKeywordByQUAVOVEXKeywordID(strQUAVOVEXKeywordID, objParentEntityID)
                End Using
                conConnection.Close()
            End Using
        End If
        Return objKeyword
    End Function

    Public Function GetAllRevisionLabels() As Label()
        ' Priming comes before the read so that the labels are in the cache when it is enumerated.
        Me.CacheAccessor.PrimeCacheForLabels()
        Return Me.CacheAccessor.Read(Of Label)().ToArray()
    End Function


    Public Function GetLabelByID(ByVal objID As System.Guid) As Label
        Dim intKey As Integer

        ' The cache is indexed by an integer entity key, so the Guid is first mapped to that key
        ' with GetEntityKey.
        intKey = GetEntityKey(Of Label)(objID)
        Return Me.CacheAccessor.Read(Of Label)(intKey)
    End Function

    Public Function GetObjectStoreByID(ByVal objID As System.Guid) As ObjectStore
        Dim intKey As Integer
        Dim objObjectStore As ObjectStore

        objObjectStore = Nothing

        intKey = GetEntityKey(Of ObjectStore)(objID)
        objObjectStore = Me.CacheAccessor.Read(Of ObjectStore)(intKey)
        ' When the cache does not hold the object store, PrimeObjectStoreByID is asked for it by
        ' Guid, and its result is returned as is.
        If objObjectStore Is Nothing Then
            objObjectStore = Me.CacheAccessor.PrimeObjectStoreByID(objID)
        End If
        Return objObjectStore
    End Function

    Public Function GetAllObjectStoreItemsDB() As System.Collections.Generic.List(Of ObjectStore)
        Dim objObjectStoreList As System.Collections.Generic.List(Of ObjectStore)
        ' The list comes straight from the prime call instead of a cache read.
        objObjectStoreList = Me.CacheAccessor.PrimeObjectStoreItems()
        Return objObjectStoreList
    End Function

    Public Function GetContractByNumber(ByVal strContractNumber As String) As Contract
        ' Returns the first cached contract whose number equals the argument, or Nothing if none
        ' does.
        Return (From tmpContract As Contract In Me.CacheAccessor.Read(Of Contract)()
                Where tmpContract.ContractNumber = strContractNumber Select tmpContract).FirstOrDefault()
    End Function

    Public Function GetScheduleByID(ByVal objID As System.Guid) As Schedule
        Dim intKey As Integer
        Dim objSchedule As Schedule

        intKey = GetEntityKey(Of Schedule)(objID)
        objSchedule = Me.CacheAccessor.Read(Of Schedule)(intKey)

        Return objSchedule
    End Function

    Public Function DrawingsAndDocumentsViewModel() As DrawingAndDocumentViewModel
        Dim objNewViewModel As DrawingAndDocumentViewModel

        ' The view model is obtained through Instance with this specification as its argument.
        objNewViewModel = DrawingAndDocumentViewModel.Instance(Me)
        Return objNewViewModel
    End Function

    ''' <summary>
    ''' Version 1.5 onwards uses SpacesViewModel and SpacesReportViewModel.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SpacesViewModel() As SpaceViewModel
        Return SpaceViewModel.Instance(Me)
    End Function

    Public Function OutlineSpecViewModel() As OutlineSpecViewModel
        Return Global.DorvaBex.OutlineSpecViewModel.Instance(Me)
    End Function

    Public Function ContractViewModel() As ContractViewModel
        Return Global.DorvaBex.ContractViewModel.Instance(Me)
    End Function

    Public Sub ChangeSpecTitle(ByVal title As String)
        ' Handlers of ChangeTitle receive the new title.
        RaiseEvent ChangeTitle(title)
    End Sub

    Public Sub CreateBackup(ByVal strBackupLocation As String)

        Try
            ' File.Copy without an overwrite flag throws when strBackupLocation already exists;
            ' the catch rethrows with Throw, so the original stack trace reaches the caller.
            System.IO.File.Copy(Me.URL, strBackupLocation)
        Catch objEx As Exception

            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Fetches all keywords that makes the object including in the report. NOTE: It is imperative
    ''' that this runs as fast as possible. Not making the code any more efficient might cause hanging.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetKeywordsBySelectionModeList(ByVal intMasks As List(Of Integer)) As Keyword()
        Dim arrRet As Keyword()

        ' The cache is primed with the same mask list before reading.
        Me.CacheAccessor.PrimeCacheForSpecialValuesAndContractorsChoiceReport(intMasks)

        ' BinarySearch needs intMasks sorted ascending: with {1, 4, 8}, SelectionMode 4 gives
        ' index 1 and is kept, while 5 gives a negative result and is dropped.
        arrRet = (From objKeyword As Keyword In Me.CacheAccessor.Read(Of Keyword)()
                  Where intMasks.BinarySearch(objKeyword.SelectionMode) >= 0).ToArray
        Return arrRet
    End Function

    <Obsolete("Not used in 1.5 - however code has been greatly optimized compared to 1.4.7")>
    Public Function EmptyKeywordValuesCount() As Integer
        Dim intReturn As Integer
        Dim arrEntities As Entity()
        Dim lstKeywords As List(Of Keyword)
        Dim objKeywords As System.Collections.Generic.IEnumerable(Of Keyword)

        ' Counts only what is already in the cache, since this method does no priming.
        intReturn = 0

        lstKeywords = New List(Of Keyword)
        objKeywords = Me.CacheAccessor.Read(Of Keyword)()
        ' A value counts as empty when it is Nothing, blank, whitespace, or "<Txt />" once
        ' trimmed; for example "  <Txt />  " is empty.
        lstKeywords = (From objKeyword In objKeywords Where String.IsNullOrWhiteSpace(objKeyword.KeywordValue) OrElse
                       String.IsNullOrWhiteSpace(objKeyword.KeywordValue.Trim()) OrElse
                       objKeyword.KeywordValue.Trim = "<Txt />").ToList()
        arrEntities = Me.CacheAccessor.Read(Of Entity)().ToArray()

        ' Returns 0 at once when no cached keyword has an empty value.
        If lstKeywords Is Nothing OrElse lstKeywords.Any() = False Then
            Return 0
        End If

        Dim arrKeywords As Keyword()
        arrKeywords = (From objKeyword In lstKeywords
                       Where (String.IsNullOrWhiteSpace(objKeyword.KeywordValue) OrElse
                           String.IsNullOrWhiteSpace(objKeyword.KeywordValue.Trim()) OrElse
                           (objKeyword.KeywordValue.Trim() = "<Txt />")) AndAlso
                       (Not IgnoreFilteredKeywordsInReport(objKeyword))).ToArray()
        intReturn = arrKeywords.Count

        Return intReturn
    End Function

    ''' <summary>
    ''' Returns True only when the value has non-whitespace content other than "&lt;Txt /&gt;";
    ''' Nothing, blank and "&lt;Txt /&gt;" values all give False.
    ''' </summary>
    Private Function IgnoreFilteredKeywordsInReport(ByVal objKeyword As Keyword) As Boolean
        If String.IsNullOrWhiteSpace(objKeyword.KeywordValue) Then
            Return False
        End If
        Dim strKeywordValue As String = objKeyword.KeywordValue.Trim()
        If String.IsNullOrWhiteSpace(strKeywordValue) Then
            Return False
        End If
        If String.Compare(strKeywordValue, "<Txt />") = 0 Then
            Return False
        End If

        Return True
    End Function

    Public Function GetEmptyKeywordValues() As Keyword()
        Dim lstKeywords As List(Of Keyword)
        Dim arrKeywords As Keyword()
        Dim objKeywords As System.Collections.Generic.IEnumerable(Of Keyword)

        ' Priming for empty values comes before the read, so the filter below runs over the
        ' keywords that priming placed in the cache.
        Me.CacheAccessor.PrimeCacheForEmptyValues()
        arrKeywords = Nothing
        lstKeywords = New List(Of Keyword)
        objKeywords = Me.CacheAccessor.Read(Of Keyword)()
        lstKeywords = (From objKeyword In objKeywords Where String.IsNullOrWhiteSpace(objKeyword.KeywordValue) OrElse
                       String.IsNullOrWhiteSpace(objKeyword.KeywordValue.Trim()) OrElse
                       objKeyword.KeywordValue.Trim = "<Txt />").ToList()
        arrKeywords = (From objKeyword In lstKeywords
                       Where (String.IsNullOrWhiteSpace(objKeyword.KeywordValue) OrElse
                           String.IsNullOrWhiteSpace(objKeyword.KeywordValue.Trim()) OrElse
                           (objKeyword.KeywordValue.Trim() = "<Txt />")) AndAlso
                       (Not IgnoreFilteredKeywordsInReport(objKeyword))).ToArray()

        Return arrKeywords
    End Function

    Public Function GetSpecObjectsBasedOnStringSearch(ByVal searchTerm As Object) As Keyword()
        ' Matching is a case-insensitive substring test. Because AndAlso binds tighter than
        ' OrElse, a hit on the parent section's TagValue counts even when the parent is omitted,
        ' whereas a hit on the parent Tag, the keyword value or the KeywordID needs Omit = False.
        ' A keyword with no Parent or no ParentSection never matches. For example, the term "door"
        ' finds keywords in a section tagged "Doors", whatever the parent's Omit flag.
        Return (From Keyword As Keyword In Me.CacheAccessor.Read(Of Keyword)()
                Where Keyword.Parent IsNot Nothing AndAlso
                    (Keyword.Parent.ParentSection IsNot Nothing AndAlso (InStr(LCase(Keyword.Parent.ParentSection.TagValue), LCase(searchTerm)) > 0 OrElse
                    Keyword.Parent.Omit = False AndAlso
                    (InStr(LCase(Keyword.Parent.Tag), LCase(searchTerm)) > 0 OrElse
                    (Keyword.KeywordValue IsNot Nothing AndAlso InStr(LCase(Keyword.KeywordValue), LCase(searchTerm)) > 0) OrElse
                    InStr(LCase(Keyword.KeywordID.ToString()), LCase(searchTerm)) > 0))) Select Keyword).ToArray()
    End Function

    ''' <summary>
    ''' DoWork handler for a BackgroundWorker: e.Argument must be an array holding the
    ''' ICacheProgress listener at index 0 and the specification name at index 1.
    ''' </summary>
    Public Sub GetKeywordsWithBrokenLinksAsync(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Dim objCacheProgress As ICacheProgress = DirectCast(e.Argument(0), ICacheProgress)
        Dim strSpecName As String = CStr(e.Argument(1))

        Try
            ' Progress starts at 5, before GetKeywordsWithBrokenLinks reports from 10 to 20.
            objCacheProgress.Worker.ReportProgress(5, {strSpecName, "Initialising..."})

            'Do the action
            e.Result = Me.GetKeywordsWithBrokenLinks(objCacheProgress)

            'Finish and get out so free up event
            objCacheProgress.Cancel = True
        Catch exUnhandled As Exception
            'Just let the user try doing their action again
            QUAVOVEXLogging.Logging.WriteLogEntry(exUnhandled)
        End Try
    End Sub

    ''' <summary>
    ''' Progress runs from 10 to 20 across the keyword loop when a listener is given. Any exception
    ''' is logged with its message and replaced by a new Exception that carries only the method
    ''' name.
    ''' </summary>
    Public Function GetKeywordsWithBrokenLinks(Optional ByVal listener As ICacheProgress = Nothing) As List(Of Keyword)
        Dim lstKeywords As New List(Of Keyword)
        Dim objKeywords As List(Of Keyword)
        Dim lstLinkInfos As List(Of KeywordLinkInfo)
        Dim objXElement As XElement
        Dim objGUID As Guid
        Dim decIncrement, decProgress As Decimal
        Dim intCountKeyword As Integer

        Try
            If listener IsNot Nothing Then
                listener.Worker.ReportProgress(10, {Nothing, "Getting clause links..."})
            End If

            Me.CacheAccessor.PrimeCacheForMissingLinks()

            ' Skips keywords whose parent is excluded or omitted, those already carrying an
            ' RLLinkMissingFromClause value, and those with no value. Every cached keyword needs a
            ' Parent, since a Nothing parent throws here and ends up in the catch.
            objKeywords = (From objKeyword As Keyword In Me.CacheAccessor.Read(Of Keyword)()
                               Where Not (objKeyword.Parent.Excluded OrElse
                                   objKeyword.Parent.Omit OrElse
                                   Not String.IsNullOrEmpty(objKeyword.RLLinkMissingFromClause) OrElse
                                   objKeyword.KeywordValue Is Nothing OrElse
                                   objKeyword.KeywordValue.Length = 0) Select objKeyword).ToList()

            'Really I should have flagged which links were missing links to clause and then
            'updated that in the database
            ' But I want to leave the database table alone
            ' So I am having to copy all the link information so I can look into it in memory
            lstLinkInfos = (From objKeyLinkInfo As KeywordLinkInfo In Me.CacheAccessor.Read(Of KeywordLinkInfo)()
                            Where objKeyLinkInfo.Parent.Excluded = False AndAlso
                                String.IsNullOrWhiteSpace(objKeyLinkInfo.ClauseGuid) = False
                            Select objKeyLinkInfo).ToList()

            objGUID = Guid.Empty

            intCountKeyword = 0

            If objKeywords.Count > 0 Then
                ' Spreads 10 progress points over the keywords: with 40 keywords each step adds
                ' 0.25, so the reported value climbs from 10 toward 20; with no keywords the loop
                ' never runs.
                decIncrement = CType(10 / objKeywords.Count, Decimal)
            Else
                decIncrement = 10
            End If
            decProgress = 0

            For Each objKeyword As Keyword In objKeywords

                If listener IsNot Nothing Then
                    listener.Worker.ReportProgress(CInt(10 + decProgress), {Nothing, String.Format("Checking for broken links: {0} of {1}", intCountKeyword, objKeywords.Count)})
                    intCountKeyword = intCountKeyword + 1
                    decProgress = decProgress + decIncrement
                End If

                ' KeywordValue must be well-formed XML; a parse failure aborts the whole search
                ' through the catch.
                objXElement = System.Xml.Linq.XElement.Parse(objKeyword.KeywordValue)

                ' Each RlEnt descendant is a link; ToList takes a snapshot of them before the
                ' loop.
                For Each linkElement As XElement In objXElement.Descendants("RlEnt").ToList()

                    ' Get the links data.
                    If Guid.TryParse(linkElement.@id, objGUID) Then
                        Dim blnIsBroken As Boolean = False
                        ' Check the link information to see if the link has been lost.
                        If Not (From objLinkInfo As KeywordLinkInfo In lstLinkInfos
                                Where (objLinkInfo.ClauseGuid = objGUID.ToString) Select objLinkInfo).Any() Then
                            blnIsBroken = True
                        Else
                            Dim objEntity As Entity
                            ' Even with a link record present, the link still counts as broken if
                            ' the target entity cannot be found or is excluded.
                            objEntity = Me.GetEntityByID(objGUID)
                            If objEntity Is Nothing OrElse objEntity.Excluded Then
                                blnIsBroken = True
                            End If
                        End If

                        ' The reference check keeps a keyword with several broken links to one
                        ' entry in the result.
                        If blnIsBroken AndAlso Not (From objDuplicate As Keyword In lstKeywords
                                                    Where objDuplicate Is objKeyword).Any() Then
                            lstKeywords.Add(objKeyword)
                        End If

                    End If
                Next
            Next objKeyword
            Return lstKeywords
        Catch exCaught As Exception
            Logging.WriteLogEntry(Logging.enumItemSeverity.Error, exCaught.Message)
            Throw New Exception("GetKeywordsWithBrokenLinks")
        End Try

    End Function

    Public Function GetSystems() As SystemEntity()
        ' Keeps systems that are not excluded or omitted and whose XParent, if any, is not
        ' excluded, sorted by system type, then tag, then section title.
        Return (From objSystem As SystemEntity In Me.CacheAccessor.Read(Of SystemEntity)()
                Where objSystem.Excluded = False AndAlso
        (objSystem.XParent Is Nothing OrElse objSystem.XParent.Excluded = False) AndAlso
        objSystem.Omit = False Order By objSystem.SystemTypeID, objSystem.Tag, objSystem.SectionTitle).ToArray()
    End Function

    ''' <summary>
    ''' Returns all the systems in the specification which have at least one element inside.
    ''' Could be an invalid element but it must exist.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSystemOutlines() As Entity()
        ' Returns every entity whose ParentSystem property is set, whatever that system's state.
        Return (From objSystem As Entity In Me.CacheAccessor.Read(Of Entity)()
                Where objSystem.ParentSystem IsNot Nothing).ToArray()
    End Function

    ''' <summary>
    ''' Returns true if there exists at least one system which has not been marked as omitted
    ''' or excluded and whose parent is not marked as excluded.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasSystems() As Boolean
        ' Uses the same conditions as GetSystems, so it is True exactly when GetSystems would
        ' return at least one system.
        Return Me.CacheAccessor.Read(Of SystemEntity)().Any(Function(pr) pr.Omit = False AndAlso
       (pr.XParent Is Nothing OrElse pr.XParent.Excluded = False) AndAlso
       pr.Excluded = False)
    End Function

    Public Function GetAllEntities() As Entity()
        Return Me.CacheAccessor.Read(Of Entity)().ToArray()
    End Function

    Public Function GetAllUniversalKeywords() As Keyword()
        ' Only keywords whose Tag equals "Univ" are returned.
        Return (From objKeyword As Keyword In Me.CacheAccessor.Read(Of Keyword)()
                Where objKeyword.Tag = "Univ").ToArray()
    End Function

    Public Function GetClassifications() As Classification()

        Return Me.CacheAccessor.Read(Of Classification)().ToArray()
    End Function

    Public Function GetAllActiveKeywordLinks() As KeywordLinkInfo()
        ' Link records flagged Excluded are left out.
        Return (From objLink As KeywordLinkInfo In Me.CacheAccessor.Read(Of KeywordLinkInfo)()
                Where objLink.Excluded = False).ToArray()
    End Function

    Public Function GetAllClassificationItems() As ClassificationItem()

        ' Sorting by parent classification and then AddedInVersion puts each classification's
        ' items together, in version order.
        Return (From objClassificationItem As ClassificationItem In Me.CacheAccessor.Read(Of ClassificationItem)()
                Order By objClassificationItem.ParentClassificationID Ascending, objClassificationItem.AddedInVersion Ascending).ToArray()
    End Function

    Public Function GetDrawingsAndDocuments() As List(Of DrawingAndDocument)
        ' Get data from db.
        Me.CacheAccessor.PrimeCacheForDrawingsAndDocuments()
        ' After priming, every DrawingAndDocument held in the cache is returned, sorted by
        ' Coordinator, read through the m_objCacheAccesor field directly.
        Return (From tmpDrawingAndDocument As DrawingAndDocument In m_objCacheAccesor.Read(Of DrawingAndDocument)()
                Order By tmpDrawingAndDocument.Coordinator).ToList()
    End Function

    Public Function GetDocumentsForReport() As List(Of DrawingAndDocument)
        ' Get data from db.
        Me.CacheAccessor.PrimeCacheForDocumentsReport()
        ' Same read and sort as GetDrawingsAndDocuments, but after the documents-report prime.
        Return (From tmpDrawingAndDocument As DrawingAndDocument In m_objCacheAccesor.Read(Of DrawingAndDocument)()
                Order By tmpDrawingAndDocument.Coordinator).ToList()
    End Function

    Public Function GetDrawingsAndDocument(ByVal uidDocumentID As System.Guid) As DrawingAndDocument
        Dim intKey As Integer
        Dim objDrawingAndDocument As DrawingAndDocument

        ' Get data from db.
        intKey = GetEntityKey(Of DrawingAndDocument)(uidDocumentID)
        ' Returns Nothing when no document with that Guid is cached.
        objDrawingAndDocument = m_objCacheAccesor.Read(Of DrawingAndDocument)(intKey)
        Return objDrawingAndDocument
    End Function

    Public Sub AddDrawingAndDocument(ByVal objNewItem As DrawingAndDocument)
        ' The new item goes into the cache under its own EntityKey.
        m_objCacheAccesor.Add(Of DrawingAndDocument)(objNewItem.EntityKey, objNewItem, False)
    End Sub

    Public Function GetSchedules() As Schedule()
        Return Me.CacheAccessor.Read(Of Schedule)().ToArray()
    End Function

    Public Function GetPrintReports() As PrintReport()
        Return Me.CacheAccessor.Read(Of PrintReport)().ToArray()
    End Function

    Public Function GetReports() As Report()
        Return Me.CacheAccessor.Read(Of Report)().ToArray()
    End Function

    Public Function GetReport(ByVal reportKey As Guid) As Report
        Dim intKey As Integer
        ' Report Guids map to the cache's integer key through the shared GetEntityKey.
        intKey = Specification.GetEntityKey(Of Report)(reportKey)
        Return CacheAccessor.Read(Of Report)(intKey)
    End Function

    Public Function GetExternalDocuments() As ExternalDocument()
        Dim objExternalDocList As List(Of ExternalDocument)
        ' Priming comes before the external documents are read, and the list is then copied into
        ' an array.
        Me.CacheAccessor.PrimeCacheForExternalDocumentsReport()

        objExternalDocList = (From objDoc As ExternalDocument In Me.CacheAccessor.Read(Of ExternalDocument)()
                              Select objDoc).ToList()
        Return objExternalDocList.ToArray()
    End Function

    Public Function GetUserGuidance() As UserGuidance()
        Dim strLoggedInUser As String
        ' The guidance cache is cleared before priming, so each call reloads guidance rather than
        ' reusing earlier entries.
        Me.CacheAccessor.ClearCache(Of UserGuidance)()
        Me.CacheAccessor.PrimeCacheForUserGuidance()
        strLoggedInUser = UserUtility.LoggedInUserID

        ' Only guidance whose User equals the logged-in user ID is returned.
        Return (From tmpGuidance As UserGuidance In Me.CacheAccessor.Read(Of UserGuidance)()
                Where tmpGuidance.User = strLoggedInUser).ToArray()
    End Function

#End Region

#Region "New overriden properties"

    Public ReadOnly Property GetSpaces() As System.Collections.Generic.List(Of Space)
        Get
            ' Each access builds a new list from the cache.
            Return Me.CacheAccessor.Read(Of Space)().ToList()
        End Get
    End Property

    Public Function GetSpace(ByVal objGuid As Guid) As Space
        Dim intKey As Integer
        intKey = Specification.GetEntityKey(Of Space)(objGuid)
        Return Me.CacheAccessor.Read(Of Space)(intKey)
    End Function

    Public Function GetProjectInfoDrawingAndDocumentNewestRowXML(ByVal DocumentId As Guid) As System.Xml.Linq.XElement

        ' The document may be Nothing if its Guid is not cached; it is handed as is to the view
        ' model's row builder.
        Dim objDrawingAndDocument As DrawingAndDocument = Me.GetDrawingsAndDocument(DocumentId)

        Return DrawingAndDocumentViewModel.ReturnProjectInfoDrawingAndDocumentRowXML(objDrawingAndDocument)

    End Function

    Public Function ProjectInfoSpacesNewestRowXML(ByVal SpaceId As Guid) As System.Xml.Linq.XElement

        ' The space may be Nothing if its Guid is not cached; it is handed as is to the view
        ' model's row builder.
        Dim objSpace As Space = Me.GetSpace(SpaceId)

        Return SpaceViewModel.ReturnProjectInfoSpacesRowXML(objSpace)

    End Function

    ''' <summary>
    ''' Get empty project info xml reports. These reports are used by the publishing project.
    ''' We need this as we might then print a blank project review and edit it as a word document.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetEmptyProjectInfoXML() As XDocument
        ' Calls the Boolean overload with False, the variant that does not check out.
        Return GetEmptyProjectInfoXML(False)
    End Function

    ''' <summary>
    ''' Get empty project info xml reports. These reports are used by the publishing project.
    ''' We need this as we might then print a blank project review and edit it as a word document.
    ''' Can check out and reload after in the event of failure
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetEmptyProjectInfoXMLAndCheckout() As XDocument
        ' Calls the Boolean overload with True to take the checkout path.
        Return GetEmptyProjectInfoXML(True)
    End Function

#End Region

End Class
