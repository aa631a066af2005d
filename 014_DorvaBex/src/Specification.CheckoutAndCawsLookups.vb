' Adds checkout and checkin of the specification, an empty project-details page, and lookups of
' classification items and entities by underscore-separated CAWS notations. Checkout and checkin
' each send one "Specification" item with an empty Guid through ParentSpec.MultiplayerManager,
' then copy the returned user, time, machine and lock count onto this object's checked-out
' properties. GetEmptyProjectInfoXML reads those properties after an optional checkout, so the
' page reflects the new lock. Entity lookups read the ParentSpec cache, and the plural ones also
' query the database and union both results.
Imports System.Linq

Imports DorvaBex.DTOs
Imports DorvaBex.BaseClasses
Imports DorvaBex.EventArguments
Imports DorvaBex.Exceptions
Imports DorvaBex.Factories
Imports DorvaBex.Interfaces
Imports DorvaBex.Repositories
Imports QUAVOVEXSpecificationUtil
Imports System.Data
Imports System.IO.IsolatedStorage
Imports QUAVOVEXMultiplayerManager
Imports QUAVOVEXLogging

Partial Public Class Specification
	Inherits QUAVOVEXSpecObject

	''' <summary>
	''' When bCheckout is True, the checkout runs before the document is built, so PInf shows the
	''' lock it just took; otherwise PInf shows whatever checked-out values the object already
	''' holds.
	''' </summary>
	Private Function GetEmptyProjectInfoXML(ByVal bCheckout As Boolean) As XDocument
		If bCheckout Then
			CheckoutSpec()
		End If

		Dim ents As New List(Of XElement)

		' Group "0" holds seven parked General Details entries with ids of the form
		' "GenDet|index|key" and empty values; the first five are also isExcluded, but building
		' type and project type are not. Project Type's PrV holds an empty string directly instead
		' of a Txt element.
		ents.Add(New XElement("Ents", _
			New XAttribute("cde", "0"), _
			New XAttribute("ttl", "General Details"), _
			New XElement("Ent", _
				New XAttribute("id", "GenDet|0|Ref"), _
				New XElement("isParked", "true"), _
				New XElement("EBdy", New XElement("Pr", _
					New XElement("isExcluded", "true"), _
					New XElement("PrN", New XElement("Txt", "Reference")), _
					New XElement("PrV", New XElement("Txt", ""))))), _
			New XElement("Ent", _
				New XAttribute("id", "GenDet|1|Title"), _
				New XElement("isParked", "true"), _
				New XElement("EBdy", New XElement("Pr", _
					New XElement("isExcluded", "true"), _
					New XElement("PrN", New XElement("Txt", "Title")), _
					New XElement("PrV", New XElement("Txt", ""))))), _
			New XElement("Ent", _
				New XAttribute("id", "GenDet|2|SubTitle"), _
				New XElement("isParked", "true"), _
				New XElement("EBdy", New XElement("Pr", _
					New XElement("isExcluded", "true"), _
					New XElement("PrN", New XElement("Txt", "Subtitle")), _
					New XElement("PrV", New XElement("Txt", ""))))), _
			New XElement("Ent", _
				New XAttribute("id", "GenDet|3|Loc"), _
				New XElement("isParked", "true"), _
				New XElement("EBdy", New XElement("Pr", _
					New XElement("isExcluded", "true"), _
					New XElement("PrN", New XElement("Txt", "Location")), _
					New XElement("PrV", New XElement("Txt", ""))))), _
			New XElement("Ent", _
				New XAttribute("id", "GenDet|4|Desc"), _
				New XElement("isParked", "true"), _
				New XElement("EBdy", New XElement("Pr", _
					New XElement("isExcluded", "true"), _
					New XElement("PrN", New XElement("Txt", "Description")), _
					New XElement("PrV", New XElement("Txt", ""))))), _
			New XElement("Ent", _
				New XAttribute("id", "GenDet|5|BldTyp"), _
				New XElement("isParked", "true"), _
				New XElement("EBdy", New XElement("Pr", _
					New XElement("PrN", New XElement("Txt", "Building type")), _
					New XElement("PrV", New XElement("Txt", ""))))), _
			New XElement("Ent", _
				New XAttribute("id", "GenDet|6|ProTyp"), _
				New XElement("isParked", "true"), _
				New XElement("EBdy", New XElement("Pr", _
					New XElement("PrN", New XElement("Txt", "Project Type")), _
					New XElement("PrV", ""))))))

		' Group "1" has no entries; the "" content gives it an empty text node, so it serialises
		' with an explicit closing tag rather than self-closing.
		ents.Add(New XElement("Ents", _
			New XAttribute("cde", "1"), _
			New XAttribute("ttl", "External Documents"), ""))

		' checkedOutTime uses the "G" general date/time format of the current culture, or is empty
		' when no time is set.
		Dim result As New XDocument( _
			New XDeclaration("1.0", "utf-8", Nothing), _
			New XElement("QUAVOVEXPage", _
			New XAttribute("xmlns", ""), _
			New XElement("PInf", _
				New XElement("Tpe", "PROJECTDETAILS"), _
				New XElement("ClsT", ""), _
				New XElement("Ttl", ""), _
				New XElement("checkedOutUserId", Me.CheckedOutUserId), _
				New XElement("checkedOutTime", If(Me.CheckedOutTime.HasValue, Me.CheckedOutTime.Value.ToString("G"), "")), _
				New XElement("checkedOutMachine", Me.CheckedOutMachine), _
				New XElement("checkedOutLockCount", Me.CheckedOutLockCount)), _
			ents))

		Return result
	End Function

#Region "Checkout / Checkin"

	''' <summary>
	''' Runs only when a user is logged in. It checks out one item and copies the first returned
	''' item's lock details onto this object.
	''' </summary>
	Private Sub CheckoutSpec()
		Dim sCurrUser As String = UserUtility.LoggedInUserID
		Dim dtNow As DateTime = DateTime.Now

		If Not String.IsNullOrEmpty(sCurrUser) Then
			Dim newItems As New List(Of ICheckoutItem)()
			newItems.Add(ParentSpec.MultiplayerManager.CreateCheckoutItem(Guid.Empty, "Specification"))
			newItems = ParentSpec.MultiplayerManager.DoCheckout(newItems).ToList()

			' First() throws if DoCheckout returns an empty sequence; nothing here catches it, so
			' the exception reaches the caller, including GetEmptyProjectInfoXML.
			Dim item As ICheckoutItem = newItems.First()
			Me.CheckedOutUserId = item.User
			Me.CheckedOutTime = item.LastModified
			Me.CheckedOutMachine = item.MachineName
			Me.CheckedOutLockCount = item.LockCount
		End If
	End Sub

	''' <summary>
	''' Acts only for a logged-in user and a persisted specification. It checks in the same single
	''' "Specification" item, passing False as DoCheckin's second argument.
	''' </summary>
	Public Sub UnCheckout()
		Dim sCurrUser As String = UserUtility.LoggedInUserID
		Dim dtNow As DateTime = DateTime.Now
		Dim sMachine As String = Environment.MachineName

		If Not String.IsNullOrEmpty(sCurrUser) Then
			If Me.IsPersisted Then
				Dim newItems As New List(Of ICheckoutItem)()
				newItems.Add(ParentSpec.MultiplayerManager.CreateCheckoutItem(Guid.Empty, "Specification"))
				newItems = ParentSpec.MultiplayerManager.DoCheckin(newItems, False).ToList()

				' FirstOrDefault lets an empty result clear the state: user, time and machine
				' become Nothing and the lock count becomes 0.
				Dim item As ICheckoutItem = newItems.FirstOrDefault()

				Me.CheckedOutUserId = item?.User
				Me.CheckedOutTime = item?.LastModified
				Me.CheckedOutMachine = item?.MachineName
				Me.CheckedOutLockCount = If(item Is Nothing, 0, item.LockCount)
			End If
		End If
	End Sub

#End Region

#Region " Get Locked Items "

	Public Function GetAllLockedItems() As List(Of LockedItemWrapper)

		' Any failure in building the list is rethrown as a DorvaBexException, with the cause kept
		' as the inner exception.
		Try
			' The builder receives this specification and does all the gathering.
			Dim builder As New BuildListOfLockedItems(Me)
			Return builder.GetAllLockedItems
		Catch ex As Exception
			Throw New DorvaBexException("Could not retrieve all locked entities", ex)
		End Try

	End Function

#End Region

#Region " Get Groups List "

	''' <summary>
	''' Returns the items of the first Uniclass classification with TypeCode "U", sorted by
	''' notation.
	''' </summary>
	Public Function GetGroups() As ClassificationItem()

		' Without a Uniclass classification, uniClass is Nothing and the next line raises a
		' NullReferenceException, which is not caught here.
		Dim uniClass As Classification = (From c As Classification In Me.GetClassifications Where c.Type = ClassificationType.Uniclass).FirstOrDefault()
		Return (From ci As ClassificationItem In uniClass.GetClassificationItems() Where ci.TypeCode = "U" Order By ci.Notation).ToArray()

	End Function

#End Region

#Region " Get Classification Item Methods "

	Public Function GetClassificationItemByNotation(ByVal notation As String) As ClassificationItem
		' Exact match against this object's own cache, not ParentSpec's. Returns Nothing when
		' there is no match, and the first in cache order when several match.
		Return (From i As ClassificationItem In Me.CacheAccessor.Read(Of ClassificationItem)() Where i.Notation = notation).FirstOrDefault()
	End Function

	''' <summary>
	''' Resolves the notation level by level. For "X10_20_30", token 0 finds the top item, token 1
	''' its subgroup "20" and token 2 the work section "30". The loop stops at the first step that
	''' yields Nothing. Every pass from the fourth token on replaces the result with a lookup of the
	''' whole string. Exceptions, such as those from a null input, are logged and turn into Nothing.
	''' </summary>
	Public Function GetClassificationItemByCawsNotation(ByVal strCawsNotation As String) As ClassificationItem
		Dim parentClassification As ClassificationItem = Nothing
		Try
			' RemoveEmptyEntries ignores repeated and leading underscores, so "_A__B" gives two
			' tokens. An empty string gives none, so the method returns Nothing.
			Dim classificationTokens As String() = strCawsNotation.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)

			For i As Integer = 0 To classificationTokens.Length - 1
				Select Case i
					Case 0
						parentClassification = GetClassificationItemByNotation(classificationTokens(0))
					Case 1
						parentClassification = parentClassification.GetSubGroup(classificationTokens(1))
					Case 2
						parentClassification = parentClassification.GetWorkSection(classificationTokens(2))
					Case Else
						parentClassification = ClassificationItem.GetCAWSClassificationByNotation(Me, strCawsNotation)
				End Select

				If parentClassification Is Nothing Then
					Exit For
				End If
			Next
			Return parentClassification
		Catch ex As Exception
			Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("Error in GetClassificationItemByCawsNotation() : {0}", ex.ToString()))
		End Try

		Return Nothing
	End Function

	Public Function GetClassificationItemByID(ByVal objID As Guid) As ClassificationItem
		Dim parentClassification As ClassificationItem = Nothing

		Try
			' Any failure in the lookup is logged and turns into Nothing rather than being
			' rethrown.
			Return ClassificationItem.GetCAWSClassificationByid(Me, objID)
		Catch ex As Exception
			Logging.WriteLogEntry(Logging.enumItemSeverity.Error, String.Format("Error in GetClassificationItemByID() : {0}", ex.ToString()))
		End Try

		Return Nothing
	End Function

#End Region

#Region " Get Entity Methods "

	''' <summary>
	''' Searches the ParentSpec cache and chooses a branch by token count. When several entities
	''' match, the lowest Title wins.
	''' </summary>
	Public Function GetEntityByCawsNotation(ByVal strCawsNotation As String) As Entity
		Try
			Dim strTokens As String() = strCawsNotation.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)

			Dim match As Entity = Nothing
			' Covers one to four tokens. Zero tokens, for example from an empty input, fall to the
			' Else branch, where strTokens(0) fails and the caller gets a DorvaBexException.
			If strTokens.Length > 0 AndAlso strTokens.Length < 5 Then
				' When the fourth token ends in a letter, that letter is a type suffix.
				' "G10_1_2_3b" splits into Notation "G10_1_2_3" and Type "type b".
				If strTokens.Length = 4 AndAlso Char.IsLetter(strTokens(3), strTokens(3).Length() - 1) Then
					Dim strPropertyValue As String = strCawsNotation.Substring(0, strCawsNotation.Length() - 1)
					Dim strSuffix As String = "type " & strCawsNotation.Substring(strCawsNotation.Length() - 1)

					match = (From ent As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity)() Where ent.GetPropertyValue(("Type")) = strSuffix AndAlso ent.GetPropertyValue(("Notation")) = strPropertyValue _
						Order By ent.Title _
						Select ent).FirstOrDefault()
				Else
					' Otherwise Notation must equal the whole input exactly.
					match = (From ent As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity)() Where ent.GetPropertyValue(("Notation")) = strCawsNotation _
						Order By ent.Title _
						Select ent).FirstOrDefault()
				End If
			Else
				' With five or more tokens, "G10_1_2_3_X" searches for Notation "G10_1_2_3" with
				' Type "X". Tokens after the fifth are ignored.
				Dim strNotation As String = String.Format("{0}_{1}_{2}_{3}", strTokens(0), strTokens(1), strTokens(2), strTokens(3))
				Dim strSuffix As String = strTokens(4)

				Dim filteredItems As IEnumerable(Of Entity) = (From ent As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity)() Where ent.GetPropertyValue(("Notation")) = strNotation Order By ent.Title)

				If Not String.IsNullOrEmpty(strSuffix) Then
					filteredItems = From item In filteredItems Where item.GetPropertyValue("Type") = strSuffix
				End If

				match = filteredItems.FirstOrDefault()

			End If

			Return match

		Catch ex As Exception
			Throw New DorvaBexException("Could not get entity by CAWS notation", ex)
		End Try
	End Function

	''' <summary>
	''' A Nothing suffix also equals "" in Visual Basic comparison, so it falls back to the
	''' one-argument form. Otherwise "_suffix" is appended, which reaches the five-token branch when
	''' the notation has four tokens.
	''' </summary>
	Public Function GetEntityByCawsNotation(ByVal strCawsNotation As String, ByVal strSuffix As String) As Entity

		Dim result As Entity = Nothing
		Try

			If strSuffix = "" Then
				Return GetEntityByCawsNotation(strCawsNotation)
			End If

			Return GetEntityByCawsNotation(strCawsNotation & "_" & strSuffix)

		Catch ex As Exception
			Throw New DorvaBexException("Could not get entity by CAWS notation", ex)
		End Try

	End Function

	Public Function GetEntitiesByCawsNotation(ByVal strCawsNotation As String) As List(Of Entity)
		Dim entitiesByNotation As List(Of Entity) = Nothing
		Try
			' Exact Notation matches from the cache come first, sorted by Title.
			entitiesByNotation = (From ent As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity)() Where ent.GetPropertyValue(("Notation")) = strCawsNotation).ToList()

			entitiesByNotation = (From ent As Entity In entitiesByNotation Order By ent.Title).ToList()

			'Now search the database.
			Using dataBaseConnection As IDbConnection = ConnectionFactory.GetIDBConnection(Me.URL)
				dataBaseConnection.Open()
				Using entityRepository As New EntityRepository(Me, dataBaseConnection)
					Dim entitiesByNotationFromDB As IEnumerable(Of Entity) = entityRepository.GetByNotations(New String() {strCawsNotation})

					' Union drops database entities already present by Entity's default equality,
					' and appends the rest after the cached ones in repository order, unsorted.
					' Deleted entities are removed from both sources after the union.
					entitiesByNotation = (From ent As Entity In entitiesByNotation.Union(entitiesByNotationFromDB) Where Not ent.IsDeleted).ToList()
				End Using
				dataBaseConnection.Close()
			End Using


		Catch ex As Exception
			' Cache, connection and repository failures all surface as the same DorvaBexException.
			Throw New DorvaBexException("Could not get entity by CAWS notation", ex)
		End Try
		Return entitiesByNotation
	End Function

	Public Function GetEntitiesByPartialMatchCawsNotation(ByVal strCawsNotation As String) As List(Of Entity)

		Dim entitiesByNotation As List(Of Entity) = Nothing

		Try

			' This uses the Notation property rather than GetPropertyValue. StartsWith makes it a
			' prefix match, so an empty input matches every cached entity.
			entitiesByNotation = (From ent As Entity In Me.ParentSpec.CacheAccessor.Read(Of Entity)() Where ent.Notation.StartsWith(strCawsNotation)).ToList()

			entitiesByNotation = (From ent As Entity In entitiesByNotation Order By ent.Title).ToList()

			'Now search the database.
			Using dataBaseConnection As IDbConnection = ConnectionFactory.GetIDBConnection(Me.URL)
				dataBaseConnection.Open()
				Using entityRepository As New EntityRepository(Me, dataBaseConnection)
					Dim entitiesByNotationFromDB As IEnumerable(Of Entity) = entityRepository.GetByNotation(strCawsNotation)

					' The merge and the removal of deleted entities work the same way as in
					' GetEntitiesByCawsNotation, but the database side comes from GetByNotation.
					entitiesByNotation = (From ent As Entity In entitiesByNotation.Union(entitiesByNotationFromDB) Where Not ent.IsDeleted).ToList()
				End Using
				dataBaseConnection.Close()
			End Using


		Catch ex As Exception
			Throw New DorvaBexException("Could not get entity by CAWS notation", ex)
		End Try
		Return entitiesByNotation
	End Function

#End Region

End Class
