' Stand-in for the commercial Desaware StorageTools (OLE structured storage), which no registry
' serves. Only the members that 002 SchedData and 017 RALLEDOR call. The compound file work is
' handed on to OpenMcdf. A stream written with VariantPut and Put holds a typed value (2-byte
' VARTYPE, then the data) and UTF-16 text, read back with VariantGet and Get.
Imports System.IO
Imports System.Runtime.InteropServices
Imports OpenMcdf

Namespace dwStg

    ''' <summary>Open flags, as the Windows STGM constants.</summary>
    Public Enum STGM
        STGM_READWRITE = &H2
        STGM_SHARE_EXCLUSIVE = &H10
        STGM_SHARE_DENY_NONE = &H40
        STGM_TRANSACTED = &H10000
    End Enum

    Public Enum stgOpen
        STGM_READ = &H0
        STGM_DIRECTREAD = &H0
        STGM_SHARE_DENY_NONE = &H40
    End Enum

    Public Enum smRW
        READ = &H0
    End Enum

    ''' <summary>Opens a compound file.</summary>
    Public Class dwStorage

        Public Function OpenStorageFile(ByVal strFileName As String, ByVal nMode As Integer) As dStorage
            If Not File.Exists(strFileName) Then Throw NotFound(strFileName)
            Dim bWrite As Boolean = (nMode And STGM.STGM_READWRITE) <> 0
            Dim objFile As New FileStream(strFileName, FileMode.Open, If(bWrite, FileAccess.ReadWrite, FileAccess.Read), _
                If((nMode And STGM.STGM_SHARE_EXCLUSIVE) <> 0, FileShare.None, FileShare.ReadWrite))
            Dim nFlags As StorageModeFlags = If((nMode And STGM.STGM_TRANSACTED) <> 0, StorageModeFlags.Transacted, StorageModeFlags.None)
            Try
                Return New dStorageClass(RootStorage.Open(objFile, nFlags), Nothing)
            Catch ex As Exception
                objFile.Dispose()
                Throw New COMException("STG_E_FILEALREADYEXISTS: not a compound file: " & strFileName, ex)
            End Try
        End Function

        Friend Shared Function NotFound(ByVal strName As String) As COMException
            Return New COMException("STG_E_FILENOTFOUND: " & strName, &H80030002)
        End Function

    End Class

    Public Class dwStorageClass
        Inherits dwStorage
    End Class

    ''' <summary>A storage (folder) of the compound file; the root one owns the file.</summary>
    Public Class dStorage

        Private m_objStorage As Storage
        Private m_objRoot As RootStorage

        Public Sub New()
        End Sub

        Friend Sub New(ByVal objStorage As Storage, ByVal objRoot As RootStorage)
            m_objStorage = objStorage
            m_objRoot = objRoot
        End Sub

        Public Function OpenStorage(ByVal strName As String, ByVal nMode As Integer) As dStorage
            Dim objChild As Storage = Nothing
            If Not m_objStorage.TryOpenStorage(strName, objChild) Then Throw dwStorage.NotFound(strName)
            Return New dStorageClass(objChild, If(m_objRoot, DirectCast(m_objStorage, RootStorage)))
        End Function

        Public Function CreateStorage(ByVal strName As String, ByVal nMode As Integer) As dStorage
            Return New dStorageClass(m_objStorage.CreateStorage(strName), If(m_objRoot, DirectCast(m_objStorage, RootStorage)))
        End Function

        Public Function OpenStream(ByVal strName As String, ByVal nMode As Integer) As dStream
            Dim objStream As CfbStream = Nothing
            If Not m_objStorage.TryOpenStream(strName, objStream) Then Throw dwStorage.NotFound(strName)
            Return New dStreamClass(objStream)
        End Function

        Public Function CreateStream(ByVal strName As String, ByVal nMode As Integer) As dStream
            Return New dStreamClass(m_objStorage.CreateStream(strName))
        End Function

        ''' <summary>
        ''' All storages of a file share one transaction, so only the root's commit writes; a child's
        ''' commit has nothing of its own to hand on.
        ''' </summary>
        Public Sub Commit(ByVal nFlags As Integer)
            Dim objRoot As RootStorage = TryCast(m_objStorage, RootStorage)
            If objRoot Is Nothing Then Return
            If objRoot.CanCommit Then objRoot.Commit() Else If objRoot.CanWrite Then objRoot.Flush(False)
        End Sub

        ''' <summary>Releases the storage; the root closes the file, dropping what was not committed.</summary>
        Public Shadows Sub Finalize()
            Dim objRoot As RootStorage = TryCast(m_objStorage, RootStorage)
            If objRoot IsNot Nothing Then
                Dim objFile As Stream = objRoot.BaseStream
                objRoot.Dispose()
                objFile.Dispose()
            End If
            m_objStorage = Nothing
        End Sub

    End Class

    Public Class dStorageClass
        Inherits dStorage

        Public Sub New()
        End Sub

        Friend Sub New(ByVal objStorage As Storage, ByVal objRoot As RootStorage)
            MyBase.New(objStorage, objRoot)
        End Sub
    End Class

    ''' <summary>A stream of a storage, read and written from a current position.</summary>
    Public Class dStream

        Private Const VT_I4 As Short = 3
        Private Const VT_BSTR As Short = 8
        Private m_objStream As CfbStream

        Public Sub New()
        End Sub

        Friend Sub New(ByVal objStream As CfbStream)
            m_objStream = objStream
        End Sub

        ''' <summary>An offset of -1 keeps the current position.</summary>
        Private Sub MoveTo(ByVal nOffset As Integer)
            If nOffset >= 0 Then m_objStream.Position = nOffset
        End Sub

        Public Sub VariantPut(ByVal nOffset As Integer, ByVal varValue As Object)
            MoveTo(nOffset)
            Dim objWriter As New BinaryWriter(m_objStream)
            If TypeOf varValue Is String Then
                objWriter.Write(VT_BSTR)
                objWriter.Write(CStr(varValue).Length)
                objWriter.Write(System.Text.Encoding.Unicode.GetBytes(CStr(varValue)))
            Else
                objWriter.Write(VT_I4)
                objWriter.Write(CInt(varValue))
            End If
            m_objStream.Flush()
        End Sub

        Public Sub VariantGet(ByVal nOffset As Integer, ByRef varValue As Object)
            MoveTo(nOffset)
            Dim objReader As New BinaryReader(m_objStream)
            Select Case objReader.ReadInt16()
                Case VT_I4
                    varValue = objReader.ReadInt32()
                Case VT_BSTR
                    varValue = System.Text.Encoding.Unicode.GetString(objReader.ReadBytes(objReader.ReadInt32() * 2))
                Case Else
                    Throw New COMException("DISP_E_BADVARTYPE", &H80020008)
            End Select
        End Sub

        Public Sub Put(ByVal nOffset As Integer, ByVal varValue As Object)
            MoveTo(nOffset)
            Dim abytData As Byte() = System.Text.Encoding.Unicode.GetBytes(CStr(varValue))
            m_objStream.Write(abytData, 0, abytData.Length)
            m_objStream.Flush()
        End Sub

        ''' <summary>Fills the string buffer passed in with as many characters as it holds.</summary>
        Public Sub [Get](ByVal nOffset As Integer, ByRef varValue As Object)
            MoveTo(nOffset)
            Dim abytData(CStr(varValue).Length * 2 - 1) As Byte
            Dim nRead As Integer = 0
            Dim nLast As Integer = -1
            While nRead < abytData.Length AndAlso nLast <> 0
                nLast = m_objStream.Read(abytData, nRead, abytData.Length - nRead)
                nRead += nLast
            End While
            varValue = System.Text.Encoding.Unicode.GetString(abytData, 0, nRead)
        End Sub

        Public Shadows Sub Finalize()
            If m_objStream IsNot Nothing Then m_objStream.Dispose()
            m_objStream = Nothing
        End Sub

    End Class

    Public Class dStreamClass
        Inherits dStream

        Public Sub New()
        End Sub

        Friend Sub New(ByVal objStream As CfbStream)
            MyBase.New(objStream)
        End Sub
    End Class

End Namespace
