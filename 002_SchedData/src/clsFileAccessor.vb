' Reads and writes named text streams inside a transacted structured storage file, reaching nested
' storages by slash-separated paths from the root. The constructor opens the file. Each path
' lookup pushes every storage it opens onto a shared stack, and CleanUp pops and commits them and
' then commits the root. Dispose runs CleanUp and releases the root. A stream holds a length value
' written with VariantPut followed by the text, and StreamLoad reads that length to size its
' buffer. Lookup errors whose message contains STG_E_FILENOTFOUND become False or Nothing, and
' other errors are rethrown.
Imports Desaware.StorageTools.dwStg

Public Class clsFileAccessor
    Implements IDisposable

    ''' <summary>
    ''' The instance created by the initializer is replaced by the storage the constructor opens.
    ''' </summary>
    Private m_objRoot As dStorage = New dStorageClass
    ''' <summary>
    ''' Every storage opened by StoreExists or StoreGet is pushed here and stays open until CleanUp.
    ''' Repeated lookups of the same path add more entries.
    ''' </summary>
    Private m_objStack As New Stack(Of dStorage)

    Friend Sub New(ByVal strFileName As String)
        ' Transacted mode holds changes until Commit is called. Deny-none sharing does not block
        ' other opens of the same file.
        Dim storage As dwStorage = New dwStorageClass
        m_objRoot = storage.OpenStorageFile(strFileName, STGM.STGM_TRANSACTED Or STGM.STGM_SHARE_DENY_NONE _
            Or STGM.STGM_READWRITE)
    End Sub

    ''' <summary>
    ''' Storages are committed in reverse order of opening, innermost first, then the root. A
    ''' transacted child's commit goes into its parent, and only the root's commit reaches the file.
    ''' </summary>
    Friend Sub CleanUp()
        While m_objStack.Count > 0
            Dim objTemp As dStorage = m_objStack.Pop
            objTemp.Commit(0)
            objTemp.Finalize()
            objTemp = Nothing
        End While
        If Not m_objRoot Is Nothing Then m_objRoot.Commit(0)
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Walks the path one name at a time from the root, and an empty path means the root itself.
    ''' For "A/B" it opens A, then B inside A, and pushes both.
    ''' </summary>
    Friend Function StoreExists(ByVal strPath As String) As Boolean
        Try
            Dim objTemp As dStorage = m_objRoot
            If strPath <> "" Then
                For Each strName As String In strPath.Split("/"c)
                    objTemp = objTemp.OpenStorage(strName, STGM.STGM_TRANSACTED Or STGM.STGM_SHARE_EXCLUSIVE _
                        Or STGM.STGM_READWRITE)
                    m_objStack.Push(objTemp)
                Next
            End If
            If Not objTemp Is Nothing Then Return True
            Return False
        Catch ex As Exception
            If ex.Message.Contains("STG_E_FILENOTFOUND") = True Then Return False
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Uses the same walk as StoreExists but returns the innermost storage, which is still held on
    ''' the stack for CleanUp to commit.
    ''' </summary>
    Friend Function StoreGet(ByVal strPath As String) As dStorage
        Try
            Dim objTemp As dStorage = m_objRoot
            If strPath <> "" Then
                For Each strName As String In strPath.Split("/"c)
                    objTemp = objTemp.OpenStorage(strName, STGM.STGM_TRANSACTED Or STGM.STGM_SHARE_EXCLUSIVE _
                        Or STGM.STGM_READWRITE)
                    m_objStack.Push(objTemp)
                Next
            End If
            If Not objTemp Is Nothing Then Return objTemp
            Return Nothing
        Catch ex As Exception
            If ex.Message.Contains("STG_E_FILENOTFOUND") = True Then Return Nothing
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Creates strStoreName under the storage at strPath, then commits that parent and the root.
    ''' Returns False when the parent path is not found.
    ''' </summary>
    Friend Function StoreCreate(ByVal strPath As String, ByVal strStoreName As String) As Boolean
        Dim objTemp As dStorage = StoreGet(strPath)
        If Not objTemp Is Nothing Then
            objTemp.CreateStorage(strStoreName, STGM.STGM_TRANSACTED Or STGM.STGM_SHARE_EXCLUSIVE _
                Or STGM.STGM_READWRITE)
            objTemp.Commit(0)
            m_objRoot.Commit(0)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The stream is opened only to prove it exists and is released at once. It is opened
    ''' share-exclusive, so a handle left open would make the next open of the same stream fail.
    ''' </summary>
    Friend Function StreamExists(ByVal strPath As String, ByVal strStreamName As String) As Boolean
        Try
            Dim objStore As dStorage = StoreGet(strPath)
            If Not objStore Is Nothing Then
                Dim objStream As dStream = objStore.OpenStream(strStreamName, STGM.STGM_READWRITE _
                    Or STGM.STGM_SHARE_EXCLUSIVE)
                objStream.Finalize()
                objStream = Nothing
                System.GC.Collect()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If ex.Message.Contains("STG_E_FILENOTFOUND") = True Then Return False
            Throw ex
        End Try
    End Function

    Friend Function StreamGet(ByVal strPath As String, ByVal strStreamName As String) As dStream
        Try
            Dim objStore As dStorage = StoreGet(strPath)
            If Not objStore Is Nothing Then
                Return objStore.OpenStream(strStreamName, STGM.STGM_READWRITE _
                    Or STGM.STGM_SHARE_EXCLUSIVE)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            If ex.Message.Contains("STG_E_FILENOTFOUND") = True Then Return Nothing
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Overload for a storage the caller already holds. A Nothing storage gives Nothing.
    ''' </summary>
    Friend Function StreamGet(ByVal objStore As dStorage, ByVal strStreamName As String) As dStream
        Try
            If Not objStore Is Nothing Then
                Return objStore.OpenStream(strStreamName, STGM.STGM_READWRITE _
                    Or STGM.STGM_SHARE_EXCLUSIVE)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            If ex.Message.Contains("STG_E_FILENOTFOUND") = True Then Return Nothing
            Throw ex
        End Try
    End Function

    Friend Function StreamLoad(ByVal strPath As String, ByVal strStreamName As String) As String
        Dim varSize As Object = ""
        Dim objStream As dStream = StreamGet(strPath, strStreamName)
        If Not objStream Is Nothing Then
            objStream.VariantGet(0, varSize)
            ' The stored length sizes a space-filled buffer for Get to fill. For example, a stored
            ' length of 12 gives a 12-space string that receives the 12 characters of text.
            Dim vStringSize As Object = New String(" "c, Integer.Parse(CStr(varSize)))
            objStream.Get(-1, vStringSize)
            objStream.Finalize()
            objStream = Nothing
            System.GC.Collect()
            Return vStringSize.ToString
        End If
        ' Reached when the path or the stream is not found.
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the stream if it exists and creates it otherwise, writes the length and then the text,
    ''' and commits the root.
    ''' </summary>
    Friend Function StreamSave(ByVal strPath As String, ByVal strStreamName As String, ByVal strData As String) _
    As Boolean
        Dim objStream As dStream = Nothing
        Dim objStore As dStorage = StoreGet(strPath)
        objStream = StreamGet(objStore, strStreamName)
        If objStream Is Nothing Then
            objStream = objStore.CreateStream(strStreamName, STGM.STGM_READWRITE _
                Or STGM.STGM_SHARE_EXCLUSIVE)
        End If
        ' The length goes in before the text so StreamLoad can size its buffer before reading the
        ' text back.
        objStream.VariantPut(0, strData.Length)
        objStream.Put(-1, strData)
        m_objRoot.Commit(0)
        objStream.Finalize()
        objStream = Nothing
        Return True
    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call does any work. CleanUp commits pending changes before the root is
        ' released.
        If Not Me.disposedValue Then
            If disposing Then
                Me.CleanUp()
                m_objRoot.Finalize()
                m_objRoot = Nothing
                System.GC.Collect()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic adds this code to allow proper implementation of the IDisposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
