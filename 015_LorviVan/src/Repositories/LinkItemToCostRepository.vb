' Shared routines that create, delete, update and fetch LinkItemToCost records. Each call opens
' its own context from the connection URL and disposes it before returning. Adds look up the
' owning space or entity and the cost by ID, attach the link to the owner's collection, and save.
' Remove, update and fetch instead find the link by its own ID together with its cost ID. Every
' failure, including a lookup that finds no row, is logged and rethrown as LorviVanException.
Imports System.Data.Objects
Imports QUAVOVEXLogging
Imports LorviVan.Domain

Namespace Repositories
Public MustInherit Class LinkItemToCostRepository

#Region " Public repository functions "

    Public Shared Sub AddLinkItemToCostForSpace(ByVal strConnectionUrl As String, ByVal objSpaceID As Guid, ByVal objCostID As Guid, ByVal objLinkItemToCost As LinkItemToCost)
        Try
            Using objContext = GetObjectContext(strConnectionUrl)

                ' First throws when no space or cost has the given ID. That failure is logged and
                ' rethrown as LorviVanException, and nothing is saved.
                Dim objSpace As Space = objContext.Spaces.Where("it.SpaceID = @id", New ObjectParameter("id", objSpaceID)).First()
                Dim cost As Cost = objContext.Costs.Where("it.CostID = @id", New ObjectParameter("id", objCostID)).First()
                ' The Cost navigation is set before the link joins the space's collection, so a
                ' single SaveChanges writes the link tied to both the cost and the space.
                objLinkItemToCost.Cost = cost
                objSpace.LinkItemToCosts.Add(objLinkItemToCost)

                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error adding LinkItemToCost", ex)
        End Try
    End Sub

    Public Shared Sub AddLinkItemToCostForEntity(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByVal objCostID As Guid, ByVal objLinkItemToCost As LinkItemToCost)
        Try
            Using objContext = GetObjectContext(strConnectionUrl)

                ' Works like the space variant, but the owner is looked up among entities. A
                ' missing entity or cost makes First throw, so nothing is saved.
                Dim objEntity As Entity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).First()
                Dim cost As Cost = objContext.Costs.Where("it.CostID = @id", New ObjectParameter("id", objCostID)).First()
                objLinkItemToCost.Cost = cost
                objEntity.LinkItemToCosts.Add(objLinkItemToCost)

                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error adding LinkItemToCost", ex)
        End Try
    End Sub

    Public Shared Sub RemoveLinkItemToCost(ByVal strConnectionUrl As String, ByVal objLinkItemToCost As LinkItemToCost)
        Try
            Using objContext = GetObjectContext(strConnectionUrl)
                ' The link is matched on its own ID and on the CostID of the passed object, so a
                ' mismatched CostID fails as not found. The object deleted is the copy loaded into
                ' this context, not the one passed in.
                Dim link As LinkItemToCost = objContext.LinkItemToCosts.Where("it.LinkItemToCostID = @linkItemToCostID AND it.CostID = @costID", New ObjectParameter("linkItemToCostID", objLinkItemToCost.LinkItemToCostID),
                                   New ObjectParameter("CostID", objLinkItemToCost.CostID)).First()


                objContext.DeleteObject(link)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error removing LinkItemToCost", ex)
        End Try
    End Sub

    Public Shared Sub UpdateLinkItemToCost(ByVal strConnectionUrl As String, ByVal objLinkItemToCost As LinkItemToCost)
        Try
            Using objContext = GetObjectContext(strConnectionUrl)
                ' This lookup loads the stored row into the context, and ApplyCurrentValues needs
                ' that tracked entity to match by key. Without it, that call throws. The variable
                ' itself is never read.
                Dim link As LinkItemToCost = objContext.LinkItemToCosts.Where("it.LinkItemToCostID = @linkItemToCostID AND it.CostID = @costID", New ObjectParameter("linkItemToCostID", objLinkItemToCost.LinkItemToCostID),
                                   New ObjectParameter("CostID", objLinkItemToCost.CostID)).First()

                ' Copies the scalar values of the passed object onto the tracked copy. The entity
                ' set name given here must match the container's.
                objContext.ApplyCurrentValues("LinkItemToCosts", objLinkItemToCost)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error updating LinkItemToCost", ex)
        End Try
    End Sub

    Public Shared Function GetLinkItemToCostByID(ByVal strConnectionUrl As String, ByVal objLinkItemToCostID As Guid, ByVal objCostID As Guid) As LinkItemToCost
        Try
            Dim linkitem As LinkItemToCost
            Using objContext = GetObjectContext(strConnectionUrl)
                ' First runs the query at once, so the object exists before the Using block
                ' disposes the context and can still be returned.
                linkitem = objContext.LinkItemToCosts.Where("it.LinkItemToCostID = @linkItemToCostID AND it.CostID = @costID", New ObjectParameter("linkItemToCostID", objLinkItemToCostID),
                                   New ObjectParameter("costID", objCostID)).First()
            End Using
            Return linkitem

        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting LinkItemToCost by id", ex)
        End Try
    End Function
#End Region

End Class
End Namespace
