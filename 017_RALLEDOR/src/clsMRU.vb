' Keeps a most-recently-used list of files as clsMRUItem objects, newest first, and exposes it as
' a list, by position and as XML. The constructor seeds it from a collection of paths. AddMRUItem
' moves or inserts a file at the front and trims the tail. Every path must exist on disk when it
' is added, because clsMRUItem.New throws otherwise.
Imports System.Xml

Friend Class clsMRU
    Inherits Object
    Private m_lstMRU As New List(Of clsMRUItem)
    ''' <summary>
    ''' objFilePaths is late-bound, so it must be enumerable and each element must convert to
    ''' String. A missing file makes clsMRUItem.New throw, which aborts the whole construction.
    ''' </summary>
    Friend Sub New(ByVal objFilePaths As Object)
        MyBase.New()
        For Each strFile As String In objFilePaths
            Dim fiFile As IO.FileInfo
            Dim item As clsMRUItem
            fiFile = New IO.FileInfo(strFile)
            ' The Date is converted to a string for the optional parameter and parsed back with
            ' Date.TryParse inside clsMRUItem.New.
            item = New clsMRUItem(fiFile.FullName, fiFile.LastWriteTime)
            m_lstMRU.Add(item)
        Next
    End Sub

    Friend ReadOnly Property MRUList() As List(Of clsMRUItem)
        Get
            Return m_lstMRU
        End Get
    End Property

    ''' <summary>
    ''' Only an entry whose FullName matches strFileName exactly, including letter case, is
    ''' replaced. A path differing only in case becomes a second entry.
    ''' </summary>
    Friend Sub AddMRUItem(ByVal strFileName As String)
        ' The item is built before the list is touched, so a missing file throws here and leaves
        ' the list unchanged.
        Dim Item As New clsMRUItem(strFileName)

        For Each itemCur As clsMRUItem In m_lstMRU
            If itemCur.FullName = strFileName Then
                ' Exit For is needed because removing an element while a For Each is still
                ' enumerating would make the next iteration throw InvalidOperationException.
                m_lstMRU.Remove(itemCur)
                Exit For
            End If
        Next
        m_lstMRU.Insert(0, Item)

        ' This caps the list at five. For example, five entries plus the insert make six, and
        ' index 5, the oldest, is dropped. The trim runs only when the count is exactly six.
        If m_lstMRU.Count = 6 Then
            m_lstMRU.RemoveAt(5)
        End If

    End Sub

    ''' <summary>
    ''' Returns a new document that holds only an empty MRUList root element.
    ''' </summary>
    Friend Function getMruXml() As XmlDocument
        Dim xtrTransformation As XmlDocument
        Dim strResourceDir As String

        strResourceDir = My.Application.Info.DirectoryPath & "\Resources\"

        xtrTransformation = New XmlDocument()
        xtrTransformation.LoadXml("<MRUList/>")

        getMruXml = xtrTransformation
    End Function
    Friend Sub getMRUStartPageString()
        Dim MRUsXML As New XmlDocument()
        Dim xtrTransformation As XmlDocument
        Dim MRUListXmlElement As XmlElement
        Dim mruItemXmlElement As XmlElement
        Dim intI As Integer = 0
        Dim strResourceDir As String

        strResourceDir = My.Application.Info.DirectoryPath & "\Resources\"

        MRUsXML.LoadXml("<MRUList/>")
        MRUListXmlElement = MRUsXML.DocumentElement
        ' idNum runs 0, 1, 2 in list order, so it matches the index that GetFileNameByLocation
        ' accepts.
        For Each item As clsMRUItem In m_lstMRU
            mruItemXmlElement = MRUsXML.CreateElement("mruItem")
            mruItemXmlElement.SetAttribute("idNum", intI)
            intI += 1
            mruItemXmlElement.SetAttribute("shortName", item.ShortName())
            mruItemXmlElement.SetAttribute("lastDate", item.DateLastUsed())
            MRUListXmlElement.AppendChild(mruItemXmlElement)
        Next

        xtrTransformation = New XmlDocument
        Dim xslTemplate As New XmlDocument

        Dim xslTrans As New System.Xml.Xsl.XslCompiledTransform

        Exit Sub

    End Sub

    ''' <summary>
    ''' An index outside 0 to Count-1 throws inside Item and is turned into an empty string. With
    ''' five entries, for example, intLoc 5 returns "".
    ''' </summary>
    Friend Function GetFileNameByLocation(ByVal intLoc As Integer) As String
        Try
            GetFileNameByLocation = m_lstMRU.Item(intLoc).FullName
        Catch x As Exception
            GetFileNameByLocation = ""
        End Try
    End Function

End Class
