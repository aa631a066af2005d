' Creates, reads, updates and deletes the link rows between labels and entities, and can also link
' one label to many entities described in XML documents. Most public methods open their own
' context from a connection string and dispose it before returning. AddLinkLabelsToEntity instead
' works in a context owned by the caller. It runs BuildupLinkLabelForEntities twice, first over
' the system list and then over the prelim list, then saves once and returns the total length of
' the compressed XML it stored. Every public method logs a failure and rethrows it wrapped in a
' LorviVanException.
Option Strict On
Option Explicit On 
Option Infer Off
Imports System
Imports System.Linq
Imports System.Data
Imports System.Data.Objects
Imports System.Xml.Linq
Imports LorviVan.Domain
Imports QUAVOVEXLogging

Namespace Repositories

    ''' <summary>
    ''' Declared MustInherit with only Shared members, so it is called through the class name.
    ''' </summary>
    Public MustInherit Class LinkLabelToEntityRepository

        ''' <summary>
        ''' Attaches one caller-built link to an existing entity and label. Both parents are looked
        ''' up by the ID arguments, and First throws before anything is added if either is missing.
        ''' </summary>
        Public Shared Sub AddLinkLabelToEntity(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByVal objLabelID As Guid, _
                                               ByVal objLinkLabelToEntity As LinkLabelToEntity)
            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objEntity As Domain.Entity = objContext.Entities.Where("it.EntityID = @id", New ObjectParameter("id", objEntityID)).First()
                    Dim objLabel As Domain.Label = objContext.Labels.Where("it.LabelID = @id", New ObjectParameter("id", objLabelID)).First()

                    ' Setting the label and adding the link to the entity's collection lets the
                    ' context track the new row with both parents before the save.
                    objLinkLabelToEntity.Label = objLabel
                    objEntity.LinkLabelToEntities.Add(objLinkLabelToEntity)

                    'Use the WriteLock string to get a lock and a WriteLock is needed to edit.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding LinkLabelToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Links one label to every entity named in two lists of XML documents. The caller owns
        ''' objContext, and this method never disposes it. The return value sums the lengths of the
        ''' compressed bodies. For example, bodies of 120 and 80 characters return 200.
        ''' </summary>
        Public Shared Function AddLinkLabelsToEntity(ByVal objContext As emSpecification, ByVal objLabelID As Guid, _
                                               ByVal lstSystemEntityXML As List(Of XDocument), _
                                               ByVal lstPrelimEntityXML As List(Of XDocument), _
                                               ByVal strUrl As String) As Integer
            Try
                ' Passed ByRef to both builder calls, so the prelim pass adds to the total that
                ' the system pass left.
                Dim intLabelByteSize As Integer = 0

                ' The label is loaded once and shared by both passes. The second pass reads its
                ' link collection, which now includes the links the first pass attached to it.
                Dim objLabelFromDB As Label = objContext.Labels.Where("it.LabelID = @id", New ObjectParameter("id", objLabelID)).First()

                BuildupLinkLabelForEntities(objContext, objLabelID, objLabelFromDB, lstSystemEntityXML, intLabelByteSize)
                BuildupLinkLabelForEntities(objContext, objLabelID, objLabelFromDB, lstPrelimEntityXML, intLabelByteSize)

                'Use the WriteLock string to get a lock and a WriteLock is needed to edit.
                ' A failure in either list throws before this point, so nothing from the batch is
                ' saved here. Links already added stay pending in the caller's context.
                objContext.SaveChanges(strUrl, True)

                Return intLabelByteSize
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error bulk adding AddLinkLabelsToEntity", ex)
            End Try
        End Function

        ''' <summary>
        ''' Expects each document's root to hold Ents elements containing Ent descendants, each with
        ''' an ID child that holds a GUID. Each Ent that passes the duplicate check becomes one link
        ''' whose BodyXml is the compressed text of the whole Ent element.
        ''' </summary>
        Private Shared Sub BuildupLinkLabelForEntities(ByVal objContext As emSpecification, ByVal objLabelID As Guid, _
                        ByVal objLabelFromDB As Label, _
                        ByVal lstEntityXML As List(Of XDocument), _
                        ByRef intLabelSize As Integer)
            ' The empty namespace matches element names that have no namespace prefix or default
            ' namespace.
            Dim xnsNames As XNamespace = XNamespace.Get("")
            Dim xnmEnts As XName = xnsNames.GetName("Ents")
            Dim xent As XName = xnsNames.GetName("Ent")
            Dim xnmID As XName = xnsNames.GetName("ID")

            Try
                ' Duplicates are tracked per call. An entity repeated within one list gets one
                ' link, and an entity that the system list has already linked is not added again
                ' from the prelim list.
                Dim dctStoredEnts As New Dictionary(Of Guid, Entity)
                For Each objXDocument As XDocument In lstEntityXML
                    ' Descendants finds Ent elements at any depth under each Ents element, not
                    ' only as direct children.
                    For Each objXelm As XElement In objXDocument.Root.Elements(xnmEnts).Descendants(xent)
                        If Not (objXelm Is Nothing) Then
                            'Create the link object
                            Dim objEntityID As Guid = Guid.Parse(objXelm.Elements(xnmID).Value)

                            'Get the entity object
                            Dim objEntityFromDB As Entity = objContext.Entities.Where("it.EntityID = @id", _
                                                                                       New ObjectParameter("id", objEntityID)).First()
                            If dctStoredEnts.ContainsKey(objEntityID) OrElse objLabelFromDB.LinkLabelToEntities.Any(Function(l) l.EntityID = objEntityID) Then
                                Continue For
                            Else
                                dctStoredEnts.Add(objEntityID, objEntityFromDB)
                            End If
                            ' The full Ent element, including its ID child, is compressed and
                            ' stored as the body.
                            Dim strDocBodyXML As String = Compression.Compress(objXelm.ToString())
                            Dim objLinkLabelToEntity As New LinkLabelToEntity With
                            {
                                .EntityID = objEntityID,
                                .LabelID = objLabelID,
                                .BodyXml = strDocBodyXML
                            }
                            ' Only a non-empty compressed string adds to the size. A Nothing or
                            ' empty result adds 0.
                            If Not String.IsNullOrEmpty(strDocBodyXML) Then
                                intLabelSize += strDocBodyXML.Length
                            End If
                            ' Setting the label and adding the link to the entity's collection is
                            ' what makes the later Any check on the label's collection see this
                            ' link.
                            objLinkLabelToEntity.Label = objLabelFromDB
                            objEntityFromDB.LinkLabelToEntities.Add(objLinkLabelToEntity)
                        End If
                    Next
                Next
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                ' Throw with no argument rethrows the original exception with its stack intact.
                ' The caller then logs it again and wraps it.
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Deletes the stored link that matches the EntityID and LabelID of the passed object. Its
        ''' other fields are ignored.
        ''' </summary>
        Public Shared Sub RemoveLinkLabelToEntity(ByVal strConnectionUrl As String, ByVal objLinkLabelToEntity As LinkLabelToEntity)
            Try
                Dim objLinkLabelToEntityFromDB As LinkLabelToEntity
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The row is loaded in this context because DeleteObject needs a tracked
                    ' entity. A missing row makes First throw before any delete.
                    objLinkLabelToEntityFromDB = objContext.LinkLabelToEntities.Where( _
                        "it.EntityID = @entityID AND it.LabelID = @labelID", _
                        New ObjectParameter("entityID", objLinkLabelToEntity.EntityID), _
                        New ObjectParameter("labelID", objLinkLabelToEntity.LabelID)).First()
                    objContext.DeleteObject(objLinkLabelToEntityFromDB)

                    'Use the WriteLock string to get a lock and a WriteLock is needed to edit.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing LinkLabelToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Same deletion as the overload above, but with the key given as two IDs.
        ''' </summary>
        Public Shared Sub RemoveLinkLabelToEntity(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByVal objLabelID As Guid)
            Try
                Dim objLinkLabelToEntity As LinkLabelToEntity

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objLinkLabelToEntity = objContext.LinkLabelToEntities.Where( _
                        "it.EntityID = @entityID AND it.LabelID = @labelID", _
                        New ObjectParameter("entityID", objEntityID), _
                        New ObjectParameter("labelID", objLabelID)).First()
                    objContext.DeleteObject(objLinkLabelToEntity)

                    'Use the WriteLock string to get a lock and a WriteLock is needed to edit.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using

            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing LinkLabelToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Overwrites a stored link with the values of the passed object, matched by EntityID and
        ''' LabelID.
        ''' </summary>
        Public Shared Sub UpdateLinkLabelToEntity(ByVal strConnectionUrl As String, ByVal objLinkLabelToEntity As LinkLabelToEntity)
            Try
                Dim objLinkLabelToEntityFromDB As LinkLabelToEntity

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The fetched row only serves to make the context track an entity with this
                    ' key, which ApplyCurrentValues requires. Its values are then replaced by
                    ' those of the passed object.
                    objLinkLabelToEntityFromDB = objContext.LinkLabelToEntities.Where( _
                        "it.EntityID = @entityID AND it.LabelID = @labelID", _
                        New ObjectParameter("entityID", objLinkLabelToEntity.EntityID), _
                        New ObjectParameter("labelID", objLinkLabelToEntity.LabelID)).First()
                    ' The entity set name is given as a string and must match the model. Only
                    ' scalar values are copied.
                    objContext.ApplyCurrentValues("LinkLabelToEntities", objLinkLabelToEntity)

                    'Use the WriteLock string to get a lock and a WriteLock is needed to edit.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating LinkLabelToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the single link for the entity and label pair, or fails with a LorviVanException
        ''' if there is none.
        ''' </summary>
        Public Shared Function GetLinkLabelToEntityByID(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByVal objLabelID As Guid) As LinkLabelToEntity
            Try
                Dim objLinkLabelToEntity As LinkLabelToEntity

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objLinkLabelToEntity = objContext.LinkLabelToEntities.Where( _
                        "it.EntityID = @entityID AND it.LabelID = @labelID", _
                        New ObjectParameter("entityID", objEntityID), _
                        New ObjectParameter("labelID", objLabelID)).First()
                End Using
                Return objLinkLabelToEntity
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkLabelToEntity by id", ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns all links for one label, or an empty list if there are none.
        ''' </summary>
        Public Shared Function GetLinkLabelToEntityByLabelID(ByVal strConnectionUrl As String, ByVal objLabelID As Guid) As List(Of LinkLabelToEntity)
            Try
                Dim objLinkLabelToEntityList As List(Of LinkLabelToEntity)

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objLinkLabelToEntityList = objContext.LinkLabelToEntities.Where( _
                        "it.LabelID = @id", _
                        New ObjectParameter("id", objLabelID)).ToList()
                End Using
                Return objLinkLabelToEntityList
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkLabelToEntity by label id", ex)
            End Try
        End Function

        ''' <summary>
        ''' Runs one query per entity ID and keeps only the pairs that exist, in the order of the
        ''' input list. Because one context resolves identical keys to one instance, IDs A, B, A
        ''' with only A linked return the same A link twice.
        ''' </summary>
        Public Shared Function GetLinkLabelToEntityByLabelAndEntityIDs(ByVal strConnectionUrl As String, ByVal objLabelID As Guid, _
                                                                       ByVal lstEntityIDs As List(Of Guid)) As List(Of LinkLabelToEntity)
            Try
                Dim lstLinkLabelToEntity As New List(Of LinkLabelToEntity)
                Dim objLinkLabelToEntity As LinkLabelToEntity

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    For Each objEntityID As Guid In lstEntityIDs
                        objLinkLabelToEntity = objContext.LinkLabelToEntities.Where( _
                            "it.LabelID = @id And it.EntityID = @eid", _
                            New ObjectParameter("id", objLabelID), New ObjectParameter("eid", objEntityID)).FirstOrDefault()
                        If (objLinkLabelToEntity IsNot Nothing) Then
                            lstLinkLabelToEntity.Add(objLinkLabelToEntity)
                        End If
                    Next
                End Using
                Return lstLinkLabelToEntity
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkLabelToEntity by label id", ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns all links for one entity across every label, or an empty list if there are none.
        ''' </summary>
        Public Shared Function GetLinkLabelToEntityByEntityID(ByVal strConnectionUrl As String, ByVal objEntityID As Guid) As List(Of LinkLabelToEntity)
            Try
                Dim objLinkLabelToEntityList As List(Of LinkLabelToEntity)

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objLinkLabelToEntityList = objContext.LinkLabelToEntities.Where( _
                        "it.EntityID = @id", _
                        New ObjectParameter("id", objEntityID)).ToList()
                End Using
                Return objLinkLabelToEntityList
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkLabelToEntity by entity id", ex)
            End Try
        End Function

    End Class

End Namespace
