' Manages the link rows that join an entity to a contract, a link being identified by the pair
' EntityID and ContractID rather than by a single ID. Each shared method opens its own object
' context, works inside it and disposes it, so no state is shared between calls. Add methods load
' both ends and attach the new link through the entity's LinkEntityToContracts collection, while
' remove, update and get look the link up by its key pair. Most failures are logged and rethrown
' as LorviVanException, except the alternative-number lookup, which logs and returns Nothing.
Imports LorviVan.Domain
Namespace Repositories
    Public MustInherit Class LinkEntityToContractRepository

#Region "Public Methods"
        ''' <summary>
        ''' The link's ends come from objEntityID and objContractID, not from any IDs already set on
        ''' the passed link. If either lookup finds nothing, First throws before anything is saved.
        ''' </summary>
        Public Shared Sub AddLinkEntityToContract(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByVal objContractID As Guid, ByVal objLinkEntityToContract As LinkEntityToContract)
            Try

                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objEntity = context.Entities.Where("it.EntityID = @id", New System.Data.Objects.ObjectParameter("id", objEntityID)).First()
                    Dim objContract = context.Contracts.Where("it.ContractID = @id", New System.Data.Objects.ObjectParameter("id", objContractID)).First()

                    ' Setting the Contract reference and adding the link to the entity's
                    ' collection attaches it to this context as a new row with both foreign keys
                    ' filled in from the loaded objects.
                    objLinkEntityToContract.Contract = objContract
                    objEntity.LinkEntityToContracts.Add(objLinkEntityToContract)

                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error adding LinkEntityToContract", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Unlike the single add, each link's own EntityID and ContractID choose its ends, so they
        ''' must be set before the call. An empty array performs no lookups and saves nothing.
        ''' </summary>
        Public Shared Sub AddRangeOfLinkEntityToContract(ByVal strConnectionUrl As String, ByVal objLinkEntityToContract() As LinkEntityToContract)
            Try

                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    For Each objLink In objLinkEntityToContract
                        ' Two links naming the same entity resolve to the same tracked instance,
                        ' because the context returns objects it already holds for a key it has
                        ' loaded.
                        Dim objEntity = context.Entities.Where("it.EntityID = @id", New System.Data.Objects.ObjectParameter("id", objLink.EntityID)).First()
                        Dim objContract = context.Contracts.Where("it.ContractID = @id", New System.Data.Objects.ObjectParameter("id", objLink.ContractID)).First()
                        objLink.Contract = objContract
                        objLink.Entity = objEntity
                        objEntity.LinkEntityToContracts.Add(objLink)

                    Next
                    ' One save after the loop commits all links together; a missing entity or
                    ' contract in any element throws during the loop, so no link from the batch is
                    ' saved.
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error adding range of LinkKeywordToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Only the two key values of the passed link are read; the stored row matching both is
        ''' loaded and deleted, and First throws when no such pair exists.
        ''' </summary>
        Public Shared Sub RemoveLinkEntityToContract(ByVal strConnectionUrl As String, ByVal objLinkEntityToContract As LinkEntityToContract)
            Try

                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objCurrentLinkEntityToContract = context.LinkEntityToContracts.Where("it.EntityID = @entityID AND it.ContractID = @contractID", New System.Data.Objects.ObjectParameter("entityID", objLinkEntityToContract.EntityID), New System.Data.Objects.ObjectParameter("contractID", objLinkEntityToContract.ContractID)).First()
                    context.DeleteObject(objCurrentLinkEntityToContract)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error removing LinkEntityToContract", ex)
            End Try
        End Sub


        ''' <summary>
        ''' Same as the overload above, with the key pair given directly.
        ''' </summary>
        Public Shared Sub RemoveLinkEntityToContract(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByVal objContractID As Guid)
            Try

                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objCurrentLinkEntityToContract = context.LinkEntityToContracts.Where("it.EntityID = @entityID AND it.ContractID = @contractID", New System.Data.Objects.ObjectParameter("entityID", objEntityID), New System.Data.Objects.ObjectParameter("contractID", objContractID)).First()
                    context.DeleteObject(objCurrentLinkEntityToContract)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error removing LinkEntityToContract", ex)
            End Try
        End Sub

        Public Shared Sub UpdateLinkEntityToContract(ByVal strConnectionUrl As String, ByVal objLinkEntityToContract As LinkEntityToContract)
            Try

                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Loads the stored link so ApplyCurrentValues has a tracked entity with the
                    ' same composite key to copy onto; without it that call throws.
                    Dim objCurrentLinkEntityToContract = context.LinkEntityToContracts.Where("it.EntityID = @entityID AND it.ContractID = @contractID", New System.Data.Objects.ObjectParameter("entityID", objLinkEntityToContract.EntityID), New System.Data.Objects.ObjectParameter("contractID", objLinkEntityToContract.ContractID)).First()
                    ' Copies the non-key values of the passed link, such as AlternativeNum, onto
                    ' the stored row. EntityID and ContractID cannot be changed here, because they
                    ' select the row.
                    context.ApplyCurrentValues(Of LinkEntityToContract)("LinkEntityToContracts", objLinkEntityToContract)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error updating LinkLabelToEntity", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the single link for the pair, and throws, wrapped, when the pair is absent.
        ''' </summary>
        Public Shared Function GetLinkEntityToContractByID(ByVal strConnectionUrl As String, ByVal objEntityID As System.Guid, ByVal objContractID As System.Guid) As Domain.LinkEntityToContract
            Try

                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Return context.LinkEntityToContracts.Where("it.EntityID = @entityID AND it.ContractID = @contractID", New System.Data.Objects.ObjectParameter("entityID", objEntityID), New System.Data.Objects.ObjectParameter("contractID", objContractID)).First()
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error getting LinkEntityToContract by id", ex)
            End Try
        End Function

        Public Shared Function GetLinkEntityToContractByContractID(ByVal strConnectionUrl As String, ByVal objContractID As System.Guid) As List(Of Domain.LinkEntityToContract)
            Try

                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Returns every link for the contract, or an empty list when there are none.
                    Return context.LinkEntityToContracts.Where("it.ContractID = @id", New System.Data.Objects.ObjectParameter("id", objContractID)).ToList()
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error getting LinkEntityToContract by contract id", ex)
            End Try
        End Function

        ''' <summary>
        ''' Runs one query per entity ID and keeps only the pairs that exist, so the result can be
        ''' shorter than the input. Order follows lstEntityIDs, and repeated IDs repeat the link:
        ''' for IDs [A, B, A] where only A is linked, the result is [linkA, linkA]. A Nothing list
        ''' throws when the loop starts and is wrapped like any other failure.
        ''' </summary>
        Public Shared Function GetLinkEntityToContractByContractAndEntityIDs(ByVal strConnectionUrl As String, ByVal objContractID As Guid, ByVal lstEntityIDs As List(Of Guid)) As List(Of LinkEntityToContract)
            Dim lstEnts As New List(Of LinkEntityToContract)
            Try

                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    For Each enID As Guid In lstEntityIDs
                        ' FirstOrDefault, unlike First elsewhere, returns Nothing for a missing
                        ' pair, so one unlinked entity does not abort the whole lookup.
                        Dim linkEntToCon As LinkEntityToContract = context.LinkEntityToContracts.Where("it.ContractID = @id And it.EntityID = @eid", New System.Data.Objects.ObjectParameter("id", objContractID), New System.Data.Objects.ObjectParameter("eid", enID)).FirstOrDefault()
                        If linkEntToCon IsNot Nothing Then
                            lstEnts.Add(linkEntToCon)
                        End If
                    Next

                End Using
                ' Returned after the Using block ends; the list holds objects that are already
                ' materialised, so disposing the context does not empty it.
                Return lstEnts
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error getting LinkEntityToContract by label id", ex)
            End Try
        End Function

        Public Shared Function GetLinkEntityToContractByEntityID(ByVal strConnectionUrl As String, ByVal objEntityID As System.Guid) As List(Of Domain.LinkEntityToContract)
            Try

                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Returns every contract link for the entity, or an empty list when there are
                    ' none.
                    Return context.LinkEntityToContracts.Where("it.EntityID = @id", New System.Data.Objects.ObjectParameter("id", objEntityID)).ToList()
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVan.LorviVanException("Error getting LinkEntityToContract by entity id", ex)
            End Try
        End Function

        Public Shared Function GetAlternativeNumberByEntityIDAndContractNumber(ByVal strConnectionUrl As String, ByVal objEntityID As Guid, ByVal strContractNumber As String) As Integer?
            Try
                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The filter follows the Contract navigation in Entity SQL, matching on the
                    ' contract's ContractNumber rather than its ID.
                    Dim objLink As LinkEntityToContract = context.LinkEntityToContracts.Where("it.EntityID = @id AND it.Contract.ContractNumber = @contractNum", New System.Data.Objects.ObjectParameter("id", objEntityID), New System.Data.Objects.ObjectParameter("contractNum", strContractNumber)).FirstOrDefault()
                    If objLink IsNot Nothing Then
                        ' A link whose AlternativeNum is null yields 0 here, whereas no matching
                        ' link yields Nothing from the last line. For example, a linked pair with
                        ' no number gives 0, and an unknown contract number gives Nothing.
                        Return objLink.AlternativeNum.GetValueOrDefault()
                    End If
                End Using
            Catch ex As Exception
                ' This handler logs and does not rethrow, so a failed query also ends in the
                ' Return Nothing below and looks to the caller like a missing link.
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)

            End Try
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
