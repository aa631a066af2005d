Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Used to manage a typical Most-Recently-Used file list
''' NOTE: It is snapshot form when initiated, and does not reload on changes!
''' </summary>
''' <remarks>Based off a VB6 article.  Originally written for VB6 but started to port to VB.NET in 2009</remarks>
Friend Class clsMRU

    ''' <summary>
    ''' Newest entry is at index 0; AddMRUItem keeps it to five entries.
    ''' </summary>
    Private m_lstMRU As New List(Of clsMRUItem)

    ''' <summary>
    ''' Each element of objFilePaths must be a file path string. The date is passed as text and parsed back
    ''' by clsMRUItem, and a path that no longer exists throws from clsMRUItem, so construction
    ''' fails.
    ''' </summary>
    Friend Sub New(ByVal objFilePaths As Object)

        For Each strFileName As String In objFilePaths
            Dim fi As New FileInfo(strFileName)


            Dim mru As New clsMRUItem(fi.FullName, fi.LastWriteTime)
            m_lstMRU.Add(mru)
        Next

    End Sub

    Friend ReadOnly Property MRUList() As List(Of clsMRUItem)
        Get
            Return m_lstMRU
        End Get
    End Property


    ''' <summary>
    ''' The new item is built before the list is touched, so a missing file throws and leaves the
    ''' list unchanged. Matching is an exact, case-sensitive string comparison.
    ''' </summary>
    Friend Sub AddMRUItem(ByVal strFileName As String)
        ' Try to find name in list. 
        Dim objMRUitem As New clsMRUItem(strFileName, "")
        Dim objWork As clsMRUItem
        For Each objWork In m_lstMRU
            If objWork.FullName = strFileName Then
                ' Leaving the loop straight after Remove is required, because the For Each
                ' enumerator is invalid once the list changes.
                m_lstMRU.Remove(objWork)
                Exit For
            End If
        Next objWork

        ' Insert new name at top of list
        m_lstMRU.Insert(0, objMRUitem)

        ' Limit the length to 5
        If m_lstMRU.Count = 6 Then
            ' Only one item is inserted per call, so reaching six means dropping the oldest entry
            ' at index 5.
            m_lstMRU.RemoveAt(5)
        End If

    End Sub 'AddMRUItem

    ''' <summary>
    ''' Builds &lt;MRUList imgPath=...&gt; with one mruItem per entry, in list order.
    ''' </summary>
    Friend Function getMruXml() As Xml.XmlDocument
        Dim mruDoc As New Xml.XmlDocument
        Dim el As Xml.XmlElement
        Dim ElMain As Xml.XmlElement
        Dim idNum As Integer = 0
        Dim resourcesPath As String = My.Application.Info.DirectoryPath & "\Resources\"
        mruDoc.LoadXml("<MRUList/>")
        ElMain = mruDoc.DocumentElement

        Dim builderImagePath As String = QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.fldPath, "")
        el = CType(mruDoc.SelectSingleNode("MRUList"), Xml.XmlElement)
        el.SetAttribute("imgPath", builderImagePath)

        For Each mru As clsMRUItem In m_lstMRU

            el = mruDoc.CreateElement("mruItem")
            el.SetAttribute("imagePath", QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.fldPath, mru.Image))
            ' idNum is the item's index in m_lstMRU, so GetFileNameByLocation(idNum) returns the
            ' same file.
            el.SetAttribute("idNum", idNum)
            idNum += 1
            el.SetAttribute("shortName", mru.ShortName)
            el.SetAttribute("lastDate", mru.DateLastUsed)
            ElMain.AppendChild(el)
        Next

        Return mruDoc
    End Function

    ''' <summary>
    ''' Same mruItem elements as getMruXml, but with no imgPath on the root, rendered through the
    ''' xslWelcomeMRU stylesheet.
    ''' </summary>
    Friend Function getMRUStartPageString() As String
        Dim mruDoc As New Xml.XmlDocument
        Dim el As Xml.XmlElement
        Dim ElMain As Xml.XmlElement
        Dim idNum As Integer = 0
        Dim resourcesPath As String = My.Application.Info.DirectoryPath & "\Resources\"
        mruDoc.LoadXml("<MRUList/>")
        ElMain = mruDoc.DocumentElement


        For Each mru As clsMRUItem In m_lstMRU

            el = mruDoc.CreateElement("mruItem")
            el.SetAttribute("imagePath", QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.fldPath, mru.Image))
            el.SetAttribute("idNum", idNum)
            idNum += 1
            el.SetAttribute("shortName", mru.ShortName)
            el.SetAttribute("lastDate", mru.DateLastUsed)
            ElMain.AppendChild(el)
        Next

        Dim xslDoc As New Xml.XmlDocument
        'We need to load the file into a document that an XSLTCOMpiledtranform can manage

        Dim outputDoc As New Xml.XmlDocument
        Dim oTransform As New Xml.Xsl.XslCompiledTransform()

        xslDoc.LoadXml(My.Resources.xslWelcomeMRU)
        oTransform.Load(xslDoc)

        Dim strBuilder As New System.Text.StringBuilder
        Dim writer As Xml.XmlWriter = Xml.XmlWriter.Create(strBuilder)
        oTransform.Transform(mruDoc, writer)

        'Output the transformed string
        writer.Close()
        ' The writer was closed first so its output is flushed into strBuilder. LoadXml throws
        ' unless the transform produced one well-formed root element.
        outputDoc.LoadXml(strBuilder.ToString)

        Return outputDoc.OuterXml
    End Function

    ''' <summary>
    ''' An index outside the list, negative included, returns "" instead of throwing.
    ''' </summary>
    Friend Function GetFileNameByLocation(ByVal intLoc As Integer) As String
        Try
            Return m_lstMRU(intLoc).FullName
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
