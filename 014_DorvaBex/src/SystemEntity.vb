' Represents a system outline entity within a specification. It answers structural questions by
' reading link records from the specification's cache, and it hands saving to the save list
' manager. GetAllChildEntities and GetChildEntityLinkCount both filter the cached system links on
' this entity's ID and skip excluded links, and GetSystemOutline builds on the child list. Clone
' runs on a background worker: it refreshes check-out state, primes the cache and makes the
' copies. It then posts a notification and saves the structure, or, if cancelled, discards the
' cache instead.
Imports System.ComponentModel
Imports DorvaBex.Factories
Imports QUAVOVEXSpecificationUtil.SpecificationUtility
Imports System.Data.SQLite

Partial Public Class SystemEntity
    Inherits Entity

    Public Sub New(objParent As QUAVOVEXSpecObject)
        MyBase.New(objParent)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Looks among the linked children for the one whose Type is SystemOutline. It returns Nothing
    ''' when none is linked, and SingleOrDefault throws if more than one is.
    ''' </summary>
    Public Function GetSystemOutline() As Entity
        Return GetAllChildEntities.SingleOrDefault(Function(x) x.Type = enumEntityType.SystemOutline)
    End Function

    Public ReadOnly Property IsDirtySpidered As Boolean
        Get
            ' The result is True only when something is both dirty and queued. That means at least
            ' one dirty entity in the parent-and-child set or a dirty keyword, and also a save
            ' item for this EntityID or this object itself in the save list. For example, a dirty
            ' child with an empty save list gives False.
            Dim blnEntChildren = GetParentAndChildEntites.Where(Function(f) f.IsDirty).Any

            Dim blnEntKeywords = Me.GetAllKeywords.Where(Function(f) f.IsDirty).Any

            Dim blnAnySaveItems = ParentSpec.SaveListManager.HasSaveItems(EntityID)
            Dim blnAnySaveItemsOnSelf = ParentSpec.SaveListManager.IsInSaveList(Me)

            If (blnEntChildren OrElse blnEntKeywords) AndAlso (blnAnySaveItems OrElse blnAnySaveItemsOnSelf) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gives the new system a fresh GUID and the local (not UTC) creation time.
    ''' </summary>
    Public Shared Function CreateNewEntity(objParent As QUAVOVEXSpecObject) As SystemEntity
        Dim newEntity As New SystemEntity(objParent)
        newEntity.EntityID = Guid.NewGuid
        newEntity.CreatedDate = DateTime.Now
        Return newEntity
    End Function

    ''' <summary>
    ''' Always reports SystemOutline, whatever the instance's state.
    ''' </summary>
    Public Overrides ReadOnly Property Type As enumEntityType
        Get
            Return enumEntityType.SystemOutline
        End Get
    End Property

    ''' <summary>
    ''' Calls the base implementation explicitly through MyBase, so this same-named member does not
    ''' call itself.
    ''' </summary>
    Public Function GetSystemXML() As XDocument
        Return MyBase.GetSystemXML()
    End Function

    Public Function GetSystemScopeXML() As XElement
        Return MyBase.GetScopeXML()
    End Function

    Public Function GetSystemXMLForRevision() As XDocument
        Return MyBase.GetSystemXMLForRevision()
    End Function

    Public Function GetAllChildEntities() As Entity()
        ' Reads every cached system link and filters them in memory below, so the result reflects
        ' the cache's contents. It is an empty array when nothing matches.
        Dim systemLinks = ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)()

        Dim links = From l In systemLinks
                    Where l.SystemID = EntityID AndAlso l.IsExcluded = False
                    Select l.EntityLink


        Return links.ToArray
    End Function

    ''' <summary>
    ''' childEntityID must hold a boxed Guid, because CType throws InvalidCastException for any
    ''' other type. Excluded links are not counted, so a child linked twice with one link excluded
    ''' gives 1.
    ''' </summary>
    Public Function GetChildEntityLinkCount(childEntityID As Object) As Integer

        Dim systemLinks = ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)()

        Dim linkCount = Aggregate l In systemLinks _
                     Where l.SystemID = EntityID _
                       AndAlso l.EntityID = CType(childEntityID, Guid) _
                       AndAlso l.IsExcluded = False _
                     Into Count()

        Return linkCount
    End Function

    ''' <summary>
    ''' The signature matches a BackgroundWorker DoWork handler. e is not used, and the removal runs
    ''' with fixed arguments.
    ''' </summary>
    Public Sub RemoveAsync(sender As BackgroundWorker, e As DoWorkEventArgs)
        Me.Remove(sender, False, 0, 0D, True, 25)
    End Sub

    ''' <summary>
    ''' Clones the structure of the system
    ''' </summary>
    Public Function Clone(sender As Object, e As System.ComponentModel.DoWorkEventArgs) As List(Of SystemEntity)
        ' e.Argument must be indexable, with the progress reporter at index 0 and the number of
        ' copies at index 1.
        Dim iCacheProgress As ICacheProgress = e.Argument(0)
        Dim numOfTimes As Integer = e.Argument(1)

        Dim lstClones As New List(Of SystemEntity)

        iCacheProgress.Worker.ReportProgress(10, {String.Format("Duplicating {0} {1}", FormatedNotation, ClauseTitleFull), "Duplicating..."})

        ' Refreshes the check-out details before the comparison below reads CheckedOutMachine and
        ' CheckedOutUserId.
        UpdateCheckedOutInformation()

        ' Reloads this entity into the cache only when both the check-out machine and the
        ' check-out user differ from the current ones.
        If Not CheckedOutMachine = Environment.MachineName AndAlso Not CheckedOutUserId = UserUtility.LoggedInUserID Then
            ParentSpec.CacheAccessor.LoadEntityIntoCache(Me, True, False, False)
        End If

        ' The connection is opened only for priming, and Finally disposes it even if Open or the
        ' priming throws.
        Dim objConn As IDbConnection = ConnectionFactory.GetIDBConnection(ParentSpec.URL)
        Try
            objConn.Open()
            ParentSpec.CacheAccessor.PrimeCacheForUniversalKeyword(objConn)
            objConn.Close()
        Finally
            If objConn IsNot Nothing Then objConn.Dispose()
        End Try

        ' Runs once, before the loop, so the suffix is visible before any copy is made.
        If ShowSuffix = False Then
            Entity.MakeSuffixVisible(Me, SaveListItemType.Structural, Nothing, False)
        End If

        For i = 1 To numOfTimes

            Dim objClone = CloneEntity()
            ' Spreads the loop's progress over the range above 10 up to 86. With numOfTimes = 4,
            ' pass 1 reports 29 and pass 4 reports 86. With numOfTimes = 0 the loop body never
            ' runs, and an empty list goes on to the notification.
            Dim percentage = ((76 / numOfTimes) * i) + 10

            iCacheProgress.Worker.ReportProgress(percentage, {String.Format("Duplicating {0} {1}", FormatedNotation, ClauseTitleFull), String.Format("Duplicating: {0} of {1} ({2})", i, numOfTimes, objClone.Suffix)})

            ' Cancellation is checked after the copy is made, so a copy created on the cancelling
            ' pass is not added to the list.
            If iCacheProgress.Cancel Then
                Exit For
            End If

            lstClones.Add(objClone)
        Next

        If Not iCacheProgress.Cancel Then
            iCacheProgress.Worker.ReportProgress(95, {String.Format("Duplicating {0} {1}", FormatedNotation, ClauseTitleFull), "Finalising..."})

            Dim hashArgs As New System.Collections.Hashtable
            hashArgs.Add("Specification", ParentSpec)
            hashArgs.Add("OriginalSystemEntity", Me)
            hashArgs.Add("NumOfTimes", numOfTimes)

            ' Receivers get the clones along with the specification, the source system and the
            ' count. This is posted before SaveStructure runs.
            NotificationCentre.DefaultCentre.PostNotification("EntityDataMapper.CloneSystemEntity", lstClones, hashArgs)

            ParentSpec.SaveListManager.SaveStructure()

            iCacheProgress.Worker.ReportProgress(99, {String.Format("Duplicating {0} {1}", FormatedNotation, ClauseTitleFull), "Finalising..."})
            Return lstClones
        Else
            ' On cancel, the worker result is flagged as cancelled, Discard is called on the cache
            ' and Nothing is returned in place of a list.
            e.Cancel = True
            ParentSpec.CacheAccessor.Discard()
            Return Nothing
        End If
    End Function

End Class
