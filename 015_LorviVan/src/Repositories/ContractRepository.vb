' Stores and retrieves Contract rows, one context per call from GetObjectContext, with lookups by
' ContractID or ContractNumber written as parameterised Entity SQL. Remove and update reload the
' row by ID, so they act on an entity that the context tracks. The argument carries only the ID
' and, for update, the new values. Unlike the classification reads, these queries use the default
' merge option, so returned entities were tracked by a context that is already disposed when the
' call returns. First throws on a missing ID or number, and callers receive that as
' LorviVanException.
Imports QUAVOVEXLogging
Imports LorviVan.Repositories.ConnectionFactory

Namespace Repositories

	''' <summary>
	''' Same pattern as the classification repository: a context per call, the write lock around
	''' each save, failures logged and rethrown as LorviVanException.
	''' </summary>
	Public MustInherit Class ContractRepository

#Region "Add"

		Public Shared Sub AddContract(ByVal strConnectionUrl As String, ByVal objContract As Domain.Contract)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					context.AddToContracts(objContract)
					context.SaveChanges(strConnectionUrl, True)
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error adding contact", ex)
			End Try
		End Sub

		''' <summary>
		''' All contracts are added to one context and written by a single SaveChanges call. An
		''' empty array adds nothing. A Nothing array throws at For Each and is wrapped like any
		''' other failure.
		''' </summary>
		Public Shared Sub AddRangeOfContracts(ByVal strConnectionUrl As String, ByVal objContracts() As Domain.Contract)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					For Each objContract As Domain.Contract In objContracts
						context.AddToContracts(objContract)
					Next
					context.SaveChanges(strConnectionUrl, True)
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error adding range of contracts", ex)
			End Try
		End Sub

#End Region

#Region "Remove"

		Public Shared Sub RemoveContract(ByVal strConnectionUrl As String, ByVal objContract As Domain.Contract)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					Dim objCurrentContract = context.Contracts.Where("it.ContractID = @id", New System.Data.Objects.ObjectParameter("id", objContract.ContractID)).First

					' Clear only affects links already present in the collection, so the
					' collection is loaded first. Clearing it before DeleteObject removes the
					' contract's relationships to link entities in the same save.
					If Not objCurrentContract.LinkEntityToContracts.IsLoaded Then
						objCurrentContract.LinkEntityToContracts.Load()
					End If
					objCurrentContract.LinkEntityToContracts.Clear()

					context.DeleteObject(objCurrentContract)
					context.SaveChanges(strConnectionUrl, True)
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error removing contract", ex)
			End Try
		End Sub

#End Region

#Region "Update"


		Public Shared Sub UpdateContract(ByVal strConnectionUrl As String, ByVal objContract As Domain.Contract)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					' The query makes the context track the row with this ID. ApplyCurrentValues
					' needs that row before it copies the argument's scalar values onto it, and it
					' throws otherwise.
					Dim objCurrentContract = context.Contracts.Where("it.ContractID = @id", New System.Data.Objects.ObjectParameter("id", objContract.ContractID)).First
					context.ApplyCurrentValues("Contracts", objContract)
					context.SaveChanges(strConnectionUrl, True)
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error updating contract", ex)
			End Try
		End Sub

#End Region

#Region "Get"

		Public Shared Function GetContractByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As Domain.Contract
			Try
				Using context = GetObjectContext(strConnectionUrl)
					' An unknown ID makes First throw. The returned contract stays attached to the
					' disposed context because no NoTracking option is given.
					Return context.Contracts.Where("it.ContractID = @id", New System.Data.Objects.ObjectParameter("id", objID)).First
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error getting contract by id", ex)
			End Try
		End Function

		Public Shared Function GetContractByCode(ByVal strConnectionUrl As String, ByVal strContractCode As String) As Domain.Contract
			Try
				Using context = GetObjectContext(strConnectionUrl)
					' Matches ContractNumber exactly through a parameter. When several contracts
					' share a number, First returns one of them with no order specified.
					Return context.Contracts.Where("it.ContractNumber = @num", New System.Data.Objects.ObjectParameter("num", strContractCode)).First()
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error getting contract by num", ex)
			End Try
		End Function

		Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of Domain.Contract)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					' Reads every contract into a list before the context is disposed. An empty
					' table gives an empty list.
					Return context.Contracts().ToList
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error getting contract by id", ex)
			End Try
		End Function

#End Region


	End Class
End Namespace
