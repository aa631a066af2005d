Imports System.Data.EntityClient
Imports System.Threading
Imports System.IO
Imports System.Data
Imports LorviVan.Domain

Namespace Repositories

	''' <summary>
	''' Shared caches keyed by the lower-cased, quote-escaped URL: one for connection strings and
	''' two for open connections. Each thread holds at most one lock file at a time, for any database.
	''' </summary>
	Public MustInherit Class ConnectionFactory
		Private Shared m_objConnectionStrings As Dictionary(Of String, String)
		Private Shared m_objConnections As Dictionary(Of String, EntityConnection)
		Private Shared m_objConnectionsBackgroundValidate As Dictionary(Of String, EntityConnection) 'Special Connections for Background Validation imports
		<ThreadStatic> Private Shared m_objLockFile As FileStream

		Public Shared Function GetObjectContext(ByVal strUrl As String) As emSpecification
			If String.IsNullOrEmpty(strUrl) Then Throw New ArgumentException("Connection string cannot be blank")
			' The URL sits inside a single-quoted provider connection string, so each ' is
			' doubled, e.g. Site's.spex becomes Site''s.spex.
			strUrl = strUrl.Replace("'", "''")

			'Get a database connection			
			Dim strConnectionString = GetConnectionString(strUrl)
			Dim objConnection As EntityConnection
			Dim bIsBackgroundValidate As Boolean = False
			Dim bIsEmptyValues As Boolean = False

			' The background validation thread gets a connection cache of its own; a thread named
			' "EmptyValues" gets a fresh, uncached connection on every call.
			If Not String.IsNullOrEmpty(Thread.CurrentThread.Name) And Thread.CurrentThread.Name = ValidateBackgroundPollingOptions.CurrentOptions.ThreadID Then
				'If Background Validation thread - then ues different cache
				bIsBackgroundValidate = True
			ElseIf Not String.IsNullOrEmpty(Thread.CurrentThread.Name) AndAlso Thread.CurrentThread.Name = "EmptyValues" Then
				'Special Connection for just getting and dealing with empty values - use a special non-cached connection
				bIsEmptyValues = True
			End If

			If Not bIsEmptyValues Then
				If Not bIsBackgroundValidate Then
					' Cached connections are opened once and stay open across contexts until
					' RemoveConnection.
					objConnection = GetEntityConnectionFromCache(strUrl, strConnectionString, m_objConnections)
				Else
					objConnection = GetEntityConnectionFromCache(strUrl, strConnectionString, m_objConnectionsBackgroundValidate)
				End If
			Else
				objConnection = New EntityConnection(strConnectionString)
			End If

			Return New emSpecification(objConnection)
		End Function

		''' <summary>
		''' ByRef so a dictionary created here when the field is Nothing is stored back into the
		''' shared field.
		''' </summary>
		Private Shared Function GetEntityConnectionFromCache(ByVal strUrl As String, _
									  ByVal strConnectionString As String, _
									  ByRef objConnections As Dictionary(Of String, EntityConnection)) As EntityConnection
			SyncLock (GetType(ConnectionFactory))
				If (objConnections Is Nothing) Then objConnections = New Dictionary(Of String, EntityConnection)

				Dim objConnection As EntityConnection
				If objConnections.ContainsKey(strUrl.ToLower) Then
					objConnection = objConnections.Item(strUrl.ToLower)
				Else
					objConnection = New EntityConnection(strConnectionString)
					objConnection.Open()
					objConnections.Add(strUrl.ToLower, objConnection)
				End If
				Return objConnection
			End SyncLock
		End Function

		Private Shared Function GetConnectionString(ByVal strUrl As String) As String
			SyncLock (GetType(ConnectionFactory))
				If m_objConnectionStrings Is Nothing Then m_objConnectionStrings = New Dictionary(Of String, String)
				Dim strConnectionString As String
				If m_objConnectionStrings.ContainsKey(strUrl.ToLower) Then
					strConnectionString = m_objConnectionStrings.Item(strUrl.ToLower)
				Else
					' Any URL containing '|' ends in ArgumentException; only SQLite file paths get a
					' connection string.
					If strUrl.Contains("|") Then
						'Is Sql Server Url
						Dim strFields() As String = strUrl.Split("|"c)

						strConnectionString = _
							String.Format("metadata=res://*/Domain.emSpecification.ssdl|res://*/Domain.emSpecification.csdl|res://*/Domain.emSpecification.msl;provider=System.Data.SqlClient;provider connection string='Data Source={0};Initial Catalog=""{1}"";User ID={2};Password={3}'", strFields(0), strFields(1), strFields(2), strFields(3))

						Throw New ArgumentException("Sql Server connection no longer supported")
					Else
						' FailIfMissing makes opening fail when the file does not exist instead of
						' creating an empty database.
						strConnectionString = String.Format("metadata=res://*/Domain.emSpecification.ssdl|res://*/Domain.emSpecification.csdl|res://*/Domain.emSpecification.msl;provider=System.Data.SQLite;provider connection string='Data Source=""{0}"";FailIfMissing=True'", strUrl)
						If Not m_objConnectionStrings.ContainsKey(strUrl.ToLower) Then m_objConnectionStrings.Add(strUrl.ToLower, strConnectionString)
					End If
				End If
				Return strConnectionString
			End SyncLock

		End Function

		''' <summary>
		''' Returns True only when a cached connection string was removed, whether or not a
		''' connection was open.
		''' </summary>
		Public Shared Function RemoveConnection(ByVal strUrl As String, Optional ByVal bIsBackgroundValidateConnection As Boolean = False) As Boolean
			If Not bIsBackgroundValidateConnection Then
				Return RemoveConnectionFromCache(strUrl, m_objConnections)
			Else
				Return RemoveConnectionFromCache(strUrl, m_objConnectionsBackgroundValidate)
			End If
		End Function

		Private Shared Function RemoveConnectionFromCache(ByVal strUrl As String, ByVal objConnections As Dictionary(Of String, EntityConnection)) As Boolean
			Dim bResult As Boolean = False
			If String.IsNullOrEmpty(strUrl) Then Throw New ArgumentException("Connection string cannot be blank")
			SyncLock (GetType(ConnectionFactory))
				Dim strKey As String = strUrl.Replace("'", "''").ToLower
				If objConnections IsNot Nothing AndAlso objConnections.ContainsKey(strKey) Then
					Dim objConnection As EntityConnection = objConnections.Item(strKey)
					If objConnection.State = ConnectionState.Open Then
						objConnection.Close()
					End If
					objConnection.Dispose()
					objConnection = Nothing
					objConnections.Remove(strKey)
				End If
				If m_objConnectionStrings IsNot Nothing AndAlso m_objConnectionStrings.ContainsKey(strKey) Then
					bResult = m_objConnectionStrings.Remove(strKey)
				End If
			End SyncLock
			Return bResult
		End Function

		Public Shared Sub GetWriteLock(ByVal strUrl As String)
			If Not strUrl.Contains("|") Then
				'Only need write locks for SQLite databases on a shared file system
				If WinAPI.PathIsNetworkPath(strUrl) = True Then
					' A lock left by an earlier write on this thread is released first.
					If (m_objLockFile IsNot Nothing) Then
						m_objLockFile.Close()
						m_objLockFile.Dispose()
						m_objLockFile = Nothing
					End If

					' e.g. Job.spex gives Job.lock beside it. Replace is case-sensitive and
					' changes every ".spex" in the path.
					Dim strLockFile As String = strUrl.Replace(".spex", ".lock")
					If String.Equals(Path.GetExtension(strLockFile), ".spex", StringComparison.OrdinalIgnoreCase) Then strLockFile = Path.ChangeExtension(strLockFile, ".lock")

					' Waits up to one minute, also while another thread saves; Nothing means the lock
					' file could not be opened.
					m_objLockFile = TryOpenFile.WaitAndOpenFileForWriting(strLockFile, TimeSpan.FromMinutes(1))
					If (m_objLockFile Is Nothing) Then Throw New LorviVanException("Could not obtain lock on database")
				End If
			End If
		End Sub

		''' <summary>
		''' Releases the lock this thread holds, for any database; does nothing when none is held and
		''' ignores close errors.
		''' </summary>
		Public Shared Sub CloseLockFile()
			SyncLock (GetType(ConnectionFactory))
				Try
					If (m_objLockFile IsNot Nothing) Then
						m_objLockFile.Close()
						m_objLockFile.Dispose()
						m_objLockFile = Nothing
					End If
				Catch ex As Exception
					'Nothing
				End Try
			End SyncLock
		End Sub


	End Class


End Namespace
