Imports System.IO
Imports System.Text
Imports OpenMcdf

''' <summary>
''' The licence store file: a structured-storage (compound) file with one storage per licence,
''' named ProductID + ServiceLevel. Each holds the licence state in its "Licence" stream, and a
''' LicenceTokenStorage storage with one stream per seat in use, named by the user/machine ID.
''' OpenStore reads the file; nothing written is kept until Commit writes it back, so several
''' machines can share the file.
''' </summary>
Public Class clsLicenceStore

    Private Const STR_LICENCE_STREAM As String = "Licence"
    Private m_strPath As String
    Private m_objBuffer As MemoryStream
    Private m_objRoot As RootStorage

    ''' <summary>Opens the store file, dropping whatever was not committed.</summary>
    Public Sub OpenStore(ByVal strPath As String)
        CloseStore()
        Try
            m_objBuffer = New MemoryStream()
            Dim bytFile As Byte() = File.ReadAllBytes(strPath)
            m_objBuffer.Write(bytFile, 0, bytFile.Length)
            m_objBuffer.Position = 0
            m_objRoot = RootStorage.Open(m_objBuffer, StorageModeFlags.LeaveOpen)
            m_strPath = strPath
        Catch ex As Exception
            CloseStore()
            Throw New clsLicenceManagerException(lmOpenLicenceStoreError, "The licence store " & strPath & " could not be opened.", ex)
        End Try
    End Sub

    Private Sub CloseStore()
        If Not m_objRoot Is Nothing Then m_objRoot.Dispose()
        m_objRoot = Nothing
        m_strPath = Nothing
    End Sub

    ''' <summary>Writes every change since OpenStore back to the store file.</summary>
    Public Sub Commit()
        Root.Flush(False)
        File.WriteAllBytes(m_strPath, m_objBuffer.ToArray())
    End Sub

    Private ReadOnly Property Root() As RootStorage
        Get
            If m_objRoot Is Nothing Then Throw New clsLicenceManagerException(lmOpenLicenceStoreError, "No licence store is open.")
            Return m_objRoot
        End Get
    End Property

    ''' <summary>Creates an empty store file; an existing file is refused.</summary>
    Public Sub CreateLicenceFile(ByVal strPath As String)
        If File.Exists(strPath) Then Throw New clsLicenceManagerException(lmLicenceStoreExists, "The licence store " & strPath & " already exists.")
        Try
            Using objNew As RootStorage = RootStorage.Create(strPath)
                objNew.Flush(False)
            End Using
        Catch ex As Exception
            Throw New clsLicenceManagerException(lmErrorCreatingLicenceStore, "The licence store " & strPath & " could not be created.", ex)
        End Try
    End Sub

    ''' <summary>Adds the storage for a licence and its tokens, unless it is there already.</summary>
    Public Sub CreateLicenceStorage(ByVal strLicenceName As String)
        Dim objLicence As Storage = Nothing
        If Not Root.TryOpenStorage(strLicenceName, objLicence) Then objLicence = Root.CreateStorage(strLicenceName)
        Dim objTokens As Storage = Nothing
        If Not objLicence.TryOpenStorage(STR_LICTOKENSTORAGE_NAME, objTokens) Then objLicence.CreateStorage(STR_LICTOKENSTORAGE_NAME)
    End Sub

    Private Function LicenceStorage(ByVal strLicenceName As String) As Storage
        Dim objLicence As Storage = Nothing
        If Not Root.TryOpenStorage(strLicenceName, objLicence) Then
            Throw New clsLicenceManagerException(lmLicenceDetailsNotFound, "No licence for " & strLicenceName & " is in the licence store.")
        End If
        Return objLicence
    End Function

    Private Function TokenStorage(ByVal strLicenceName As String) As Storage
        Return LicenceStorage(strLicenceName).OpenStorage(STR_LICTOKENSTORAGE_NAME)
    End Function

    Private Shared Function ReadText(ByVal objParent As Storage, ByVal strName As String) As String
        Using objStream As CfbStream = objParent.OpenStream(strName)
            Dim bytText(CInt(objStream.Length) - 1) As Byte
            objStream.Read(bytText, 0, bytText.Length)
            Return Encoding.UTF8.GetString(bytText)
        End Using
    End Function

    Private Shared Sub WriteText(ByVal objParent As Storage, ByVal strName As String, ByVal strText As String)
        Dim bytText As Byte() = Encoding.UTF8.GetBytes(strText)
        Using objStream As CfbStream = If(objParent.ContainsEntry(strName), objParent.OpenStream(strName), objParent.CreateStream(strName))
            objStream.SetLength(0)
            objStream.Write(bytText, 0, bytText.Length)
        End Using
    End Sub

    ''' <summary>The named licence; a name with no licence throws.</summary>
    Public Function GetLicenceFromStore(ByVal strLicenceName As String) As clsLicence
        Dim objStorage As Storage = LicenceStorage(strLicenceName)
        If Not objStorage.ContainsEntry(STR_LICENCE_STREAM) Then
            Throw New clsLicenceManagerException(lmLicenceDetailsNotFound, "No licence for " & strLicenceName & " is in the licence store.")
        End If
        Dim objLicence As New clsLicence
        objLicence.State = clsQUAVOVEXEncrypt.Decrypt(ReadText(objStorage, STR_LICENCE_STREAM))
        Return objLicence
    End Function

    Public Sub SetLicenceInStore(ByVal strLicenceName As String, ByVal objLicence As clsLicence)
        WriteText(LicenceStorage(strLicenceName), STR_LICENCE_STREAM, clsQUAVOVEXEncrypt.Encrypt(objLicence.State))
    End Sub

    ''' <summary>The token held by the user/machine ID, or Nothing when it holds none.</summary>
    Public Function GetLicenceTokenFromStore(ByVal strLicenceName As String, ByVal strMachineID As String) As clsLicenceToken
        Dim objTokens As Storage = TokenStorage(strLicenceName)
        If Not objTokens.ContainsEntry(strMachineID) Then Return Nothing
        Dim objToken As New clsLicenceToken
        objToken.State = ReadText(objTokens, strMachineID)
        Return objToken
    End Function

    ''' <summary>
    ''' Writes the token for the user/machine ID and stamps it as polled now. The result tells
    ''' whether the token was already in the store; False means it was missing (new or flushed).
    ''' </summary>
    Public Function SetLicenceTokenInStore(ByVal strLicenceName As String, ByVal objToken As clsLicenceToken, ByVal strMachineID As String) As Boolean
        Dim objTokens As Storage = TokenStorage(strLicenceName)
        Dim bExisted As Boolean = objTokens.ContainsEntry(strMachineID)
        objToken.TimeLastPolled = myNow()
        WriteText(objTokens, strMachineID, objToken.State)
        Return bExisted
    End Function

    Public Sub DeleteLicenceTokenStream(ByVal strLicenceName As String, ByVal strMachineID As String)
        Dim objTokens As Storage = TokenStorage(strLicenceName)
        If objTokens.ContainsEntry(strMachineID) Then objTokens.Delete(strMachineID)
    End Sub

    ''' <summary>The number of seats in use for the licence.</summary>
    Public Function TokenCount(ByVal strLicenceName As String) As Short
        Return CShort(GetAllLicenceTokenNames(strLicenceName).Count)
    End Function

    ''' <summary>
    ''' Removes the tokens of machines that have not polled for longer than the allowed
    ''' discrepancy time (they were switched off or crashed without returning the seat).
    ''' </summary>
    Public Sub FlushZombies(ByVal strLicenceName As String)
        Dim objTokens As Storage = TokenStorage(strLicenceName)
        For Each strName As String In GetAllLicenceTokenNames(strLicenceName)
            Dim objToken As New clsLicenceToken
            Dim bZombie As Boolean
            Try
                objToken.State = ReadText(objTokens, strName)
                bZombie = DateDiff(DateInterval.Minute, CDate(objToken.TimeLastPolled), CDate(myNow())) > INT_ALLOWED_DISCREPANCY_TIME_MINUTES
            Catch ex As Exception
                ' A token that cannot be read holds no seat.
                bZombie = True
            End Try
            If bZombie Then objTokens.Delete(strName)
        Next
    End Sub

    Public Function GetAllLicenceNames() As Collection
        Return EntryNames(Root, EntryType.Storage)
    End Function

    Public Function GetAllLicenceTokenNames(ByVal strLicenceName As String) As Collection
        Return EntryNames(TokenStorage(strLicenceName), EntryType.Stream)
    End Function

    Private Shared Function EntryNames(ByVal objParent As Storage, ByVal enType As EntryType) As Collection
        Dim colNames As New Collection
        For Each objEntry As EntryInfo In objParent.EnumerateEntries()
            If objEntry.Type = enType Then colNames.Add(objEntry.Name)
        Next
        Return colNames
    End Function

End Class
