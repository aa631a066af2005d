' Adds, deletes, updates and fetches Cost rows keyed by CostID, each call in its own context from
' GetObjectContext. Delete and update reload the row by ID, so the context tracks it before
' DeleteObject or ApplyCurrentValues acts. Failures are logged as Critical with the exception
' message and rethrown as LorviVanException carrying the original.
Imports QUAVOVEXLogging
Imports LorviVan.Repositories.ConnectionFactory

Namespace Repositories

	Public MustInherit Class CostRepository

#Region "Add"

		Public Shared Sub AddCost(ByVal strConnectionUrl As String, ByVal objCost As Domain.Cost)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					context.AddToCosts(objCost)
					context.SaveChanges(strConnectionUrl, True)
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error adding cost", ex)
			End Try
		End Sub

#End Region

#Region "Remove"

		Public Shared Sub RemoveCost(ByVal strConnectionUrl As String, ByVal objCost As Domain.Cost)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					Dim objCurrentCost = context.Costs.Where("it.CostID = @id", New System.Data.Objects.ObjectParameter("id", objCost.CostID)).First
					' Deletes the loaded instance. The argument supplies only CostID, and an
					' unknown ID makes First throw before anything is deleted.
					context.DeleteObject(objCurrentCost)
					context.SaveChanges(strConnectionUrl, True)
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error removing cost", ex)
			End Try
		End Sub

#End Region

#Region "Update"


		Public Shared Sub UpdateCost(ByVal strConnectionUrl As String, ByVal objCost As Domain.Cost)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					Dim objCurrentCost = context.Costs.Where("it.CostID = @id", New System.Data.Objects.ObjectParameter("id", objCost.CostID)).First
					' ApplyCurrentValues copies the argument's scalar values onto the row tracked
					' by the query above. It fails if no entity with that key is tracked.
					context.ApplyCurrentValues("Costs", objCost)
					context.SaveChanges(strConnectionUrl, True)
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error updating cost", ex)
			End Try
		End Sub

#End Region

#Region "Get"

		Public Shared Function GetCostByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As Domain.Cost
			Try
				Using context = GetObjectContext(strConnectionUrl)
					' Uses the default merge option, so the returned cost was tracked by the
					' context disposed on return. A missing ID makes First throw.
					Return Context.Costs.Where("it.CostID = @id", New System.Data.Objects.ObjectParameter("id", objID)).First
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error getting cost by id", ex)
			End Try
		End Function

#End Region


	End Class
End Namespace
