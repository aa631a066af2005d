' Reads and writes classification rows through a context from GetObjectContext, finding rows by
' ClassificationID or ClassificationName with parameterised Entity SQL. Delete and update first
' reload the row by ID, so they act on an entity that this context tracks. The passed object
' supplies only the key and, for update, the new values. Reads ask for NoTracking, so callers get
' entities detached from the context that each call disposes. A name lookup for "CAWS" creates and
' saves that classification when it is missing.
Imports QUAVOVEXLogging
Imports LorviVan.Repositories.ConnectionFactory

Namespace Repositories

	''' <summary>
	''' Shared-only data access for classifications. Each call opens its own context, and every
	''' failure is logged as Critical and rethrown as LorviVanException with the original as inner
	''' exception.
	''' </summary>
	Public MustInherit Class ClassificationRepository

#Region "Add"

		''' <summary>
		''' A null or empty name skips the duplicate check, so such a classification is always
		''' inserted. The argument object itself is added to the new context and saved.
		''' </summary>
		Public Shared Sub AddClassification(ByVal strConnectionUrl As String, ByVal objClassification As Domain.Classification)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					If Not String.IsNullOrEmpty(objClassification.ClassificationName) Then
						' A matching name returns without adding or raising. The name is compared
						' for equality, so % or _ in it are plain characters.
						If context.Classifications.Where("it.ClassificationName = @name", New System.Data.Objects.ObjectParameter("name", objClassification.ClassificationName)).Any Then Return
					End If
					context.AddToClassifications(objClassification)
					context.SaveChanges(strConnectionUrl, True)
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error adding classification", ex)
			End Try
		End Sub

#End Region

#Region "Remove"

		Public Shared Sub RemoveClassification(ByVal strConnectionUrl As String, ByVal objClassification As Domain.Classification)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					' First throws when no row has this ID, which surfaces as LorviVanException.
					Dim objClass = context.Classifications.Where("it.ClassificationID = @id", New System.Data.Objects.ObjectParameter("id", objClassification.ClassificationID)).First

					' Deletes the instance this context loaded, not the argument, which only
					' supplies the ID.
					context.DeleteObject(objClass)
					context.SaveChanges(strConnectionUrl, True)
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error removing classification", ex)
			End Try
		End Sub

#End Region

#Region "Update"


		Public Shared Sub UpdateClassification(ByVal strConnectionUrl As String, ByVal objClassification As Domain.Classification)
			Try
				Using context = GetObjectContext(strConnectionUrl)
					' Loading the row makes the context track an entity with this key.
					' ApplyCurrentValues copies the argument's scalar values onto that entity and
					' throws if none is tracked, so this query must run first. An unknown ID fails
					' here at First.
					Dim objClass = context.Classifications.Where("it.ClassificationID = @id", New System.Data.Objects.ObjectParameter("id", objClassification.ClassificationID)).First

					context.ApplyCurrentValues("Classifications", objClassification)
					context.SaveChanges(strConnectionUrl, True)
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error updating classification", ex)
			End Try
		End Sub

#End Region

#Region "Get"

		Public Shared Function GetClassificationByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As Domain.Classification
			Try
				Using context = GetObjectContext(strConnectionUrl)
					' NoTracking returns an entity detached from the context that End Using
					' disposes. First throws when the ID is absent.
					Return context.Classifications.Where("it.ClassificationID = @id", New System.Data.Objects.ObjectParameter("id", objID)).Execute(Objects.MergeOption.NoTracking).First
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error getting classification by id", ex)
			End Try
		End Function

		Public Shared Function GetClassifications(ByVal strConnectionUrl As String) As List(Of Domain.Classification)
			Try

				Using context = GetObjectContext(strConnectionUrl)
					' Returns an empty list when the table has no rows.
					Return context.Classifications.Execute(Objects.MergeOption.NoTracking).ToList()
				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error getting classifications", ex)
			End Try
		End Function

		Public Shared Function GetClassificationByName(ByVal strConnectionUrl As String, ByVal strName As String) As Domain.Classification
			Try

				Using context = GetObjectContext(strConnectionUrl)
					' FirstOrDefault gives Nothing for an unknown name. For any name other than
					' "CAWS", that Nothing is returned unchanged.
					Dim objClassification = context.Classifications.Where("it.ClassificationName = @name", New System.Data.Objects.ObjectParameter("name", strName)).Execute(Objects.MergeOption.NoTracking).FirstOrDefault

					' Only the exact name "CAWS" is created on demand. A row with fixed values and
					' a new GUID is added and saved, so later lookups find it instead of creating
					' another. Unlike the lookup result, this returned object was added to the
					' context.
					If objClassification Is Nothing AndAlso strName = "CAWS" Then
						'Create the New CAWS Classification
						objClassification = Domain.Classification.CreateClassification(Guid.NewGuid())
						With objClassification
							.ClassificationName = "CAWS"
							.Edition = "2nd Edition"
							.EditionDate = New Date(1997, 12, 31)
							.GuidanceID = Nothing
							.Source = "Construction Project Information Committee (CPIC)"
						End With
						context.Classifications.AddObject(objClassification)
						context.SaveChanges(strConnectionUrl, True)
					End If


					Return objClassification

				End Using
			Catch ex As Exception
				Logging.WriteLogEntry(Logging.enumItemSeverity.Critical, "Error receiving notification " & ex.Message)
				Throw New LorviVanException("Error getting classification by name", ex)
			End Try
		End Function

#End Region


	End Class
End Namespace
