' Wraps one schedule or preliminaries file for a tree view that works through the iQUAVOVEXDoc
' interface. The document is opened lazily: GetTreeFormatXML calls OpenDoc when m_objSchedDoc is
' Nothing, builds the node XML, then closes the document again through CloseDoc, so each call
' re-reads the file. GetNodeImage maps the NodeType attribute of that XML to an icon.
' GetGuidancePath and GetManufPath turn a selected tree node into help or web addresses, and
' Dispose releases any document still open.
Imports SchedData
Imports SchedData.clsSchedConstants

Friend Class clsSchedDoc
    Implements iQUAVOVEXDoc

#Region "Class Variables"

    ''' <summary>
    ''' Path given to the constructor; OpenDoc uses its extension to pick the document class, and
    ''' GetGuidancePath uses it to pick the help file.
    ''' </summary>
    Private m_strFileName As String

    ''' <summary>
    ''' Holds the open document, or Nothing while closed; OpenDoc sets it and CloseDoc disposes and
    ''' clears it.
    ''' </summary>
    Private m_objSchedDoc As iQUAVOVEXDocument

#End Region

#Region "Events"

    Friend Event progressBarUpdate(ByVal intValue As Integer, ByVal intMax As Integer) Implements iQUAVOVEXDoc.progressBarUpdate

#End Region

#Region "Class Properties"

    Public ReadOnly Property FileName() As String Implements iQUAVOVEXDoc.FileName
        Get
            Return m_strFileName
        End Get
    End Property

    Public ReadOnly Property QuavovexPerspectiveWorkspace() As Object Implements iQUAVOVEXDoc.QuavovexPerspectiveWorkspace
        Get
            ' Always Nothing; this document type exposes no workspace object.
            Return Nothing
        End Get
    End Property

#End Region

#Region "Private Methods"

#End Region

#Region "Public Methods"

    Friend Sub New(strFileName As String)

        m_strFileName = strFileName

        ' Starts closed; nothing touches the file until OpenDoc runs.
        m_objSchedDoc = Nothing

    End Sub

    Friend Sub CloseDoc() Implements iQUAVOVEXDoc.CloseDoc

        If Not m_objSchedDoc Is Nothing Then

            m_objSchedDoc.Dispose()
            ' Clearing the field makes a repeated CloseDoc do nothing and lets GetTreeFormatXML
            ' reopen the file on its next call.
            m_objSchedDoc = Nothing

            ' Forces a collection straight after the release, so memory no longer referenced is
            ' collected at once.
            GC.Collect()

        End If

    End Sub


    ''' <summary>
    ''' The Finally block always closes the document, so a later call opens it again. The result is
    ''' Nothing when the document cannot be opened or when any step throws.
    ''' </summary>
    Friend Function GetTreeFormatXML() As System.Xml.XmlDocument Implements iQUAVOVEXDoc.GetTreeFormatXML

        Dim objTreeDoc As Xml.XmlDocument

        Try

            ' If OpenDoc fails the field stays Nothing, and the outer Else returns Nothing.
            If m_objSchedDoc Is Nothing Then OpenDoc()

            If Not m_objSchedDoc Is Nothing Then

                ' Only schedule documents take this branch; every other type reaches the cast in
                ' the Else, which treats it as preliminaries.
                If TypeOf m_objSchedDoc Is clsScheduleDocument Then

                    Dim objXMLDoc As New Xml.XmlDocument
                    objXMLDoc.LoadXml("<TreeNodes/>")

                    Dim objOutputNode As Xml.XmlElement = objXMLDoc.DocumentElement

                    For Each objHead As SDHeading In DirectCast(m_objSchedDoc, clsScheduleDocument).GetHeadings
                        ' GetAsXML is passed the output document and its result is appended
                        ' directly, whereas the preliminaries branch must import foreign nodes
                        ' first.
                        Dim objSecNode As Xml.XmlElement = objHead.GetAsXML(objXMLDoc)
                        objOutputNode.AppendChild(objSecNode)
                    Next

                    Dim objXSLTDoc As New Xml.XmlDocument
                    Dim objXSLTTransDoc As New Xml.XmlDocument
                    Dim objXSLTProc As New System.Xml.Xsl.XslCompiledTransform


                    ' Both branches run the same stylesheet from the NBStNConvert resource over
                    ' the TreeNodes element, so the returned tree comes from the transform output,
                    ' not from the raw headings.
                    objXSLTDoc.LoadXml(My.Resources.NBStNConvert)
                    objXSLTProc.Load(objXSLTDoc)

                    Dim objStringBuilder As New System.Text.StringBuilder
                    Dim objWriter As Xml.XmlWriter = Xml.XmlWriter.Create(objStringBuilder)

                    objXSLTProc.Transform(objXMLDoc, objWriter)

                    ' Closing flushes the writer; reading the StringBuilder before this could give
                    ' incomplete text and make LoadXml throw.
                    objWriter.Close()

                    ' Reparsing the text gives the caller a full XmlDocument whose root is
                    ' whatever the stylesheet emits.
                    objXSLTTransDoc.LoadXml(objStringBuilder.ToString)

                    objTreeDoc = objXSLTTransDoc

                Else

                    Dim objXMLDoc As New Xml.XmlDocument
                    objXMLDoc.LoadXml("<TreeNodes/>")

                    Dim objOutputNode As Xml.XmlElement = objXMLDoc.DocumentElement

                    ' If the object is neither a schedule nor a preliminaries document, this cast
                    ' throws and the Catch returns Nothing.
                    For Each objSection As clsPrelimSection In DirectCast(m_objSchedDoc, clsPrelimDocument).AllSections

                        ' The leading // searches the whole document that owns SectionXML and
                        ' takes the first SectionHeading in document order; ImportNode copies it
                        ' deeply into objXMLDoc, since a node from another XmlDocument cannot be
                        ' appended directly.
                        Dim objSecTitleNode As Xml.XmlElement = CType(objXMLDoc.ImportNode(objSection.SectionXML.SelectSingleNode("//SectionHeading"), True), Xml.XmlElement)

                        objOutputNode.AppendChild(objSecTitleNode)

                    Next

                    Dim objXSLTDoc As New Xml.XmlDocument
                    Dim objXSLTTransDoc As New Xml.XmlDocument
                    Dim objXSLTProc As New System.Xml.Xsl.XslCompiledTransform


                    objXSLTDoc.LoadXml(My.Resources.NBStNConvert)
                    objXSLTProc.Load(objXSLTDoc)

                    Dim objStringBuilder As New System.Text.StringBuilder
                    Dim objWriter As Xml.XmlWriter = Xml.XmlWriter.Create(objStringBuilder)

                    objXSLTProc.Transform(objXMLDoc, objWriter)

                    objWriter.Close()

                    objXSLTTransDoc.LoadXml(objStringBuilder.ToString)

                    objTreeDoc = objXSLTTransDoc

                End If

            Else

                objTreeDoc = Nothing

            End If

        Catch ex As Exception

            ' A failure in opening, casting, selecting or transforming returns Nothing rather than
            ' partial XML.
            objTreeDoc = Nothing

        Finally

            Me.CloseDoc()

        End Try


        Return objTreeDoc

    End Function

    Friend Function OpenDoc() As Boolean Implements iQUAVOVEXDoc.OpenDoc

        Try

            ' A missing file returns False and leaves m_objSchedDoc as it was.
            If My.Computer.FileSystem.FileExists(m_strFileName) = False Then

                OpenDoc = False
                Exit Function

            End If

            ' The match ignores case, so ".SDL" opens as a schedule and every other extension
            ' opens as preliminaries.
            If m_strFileName.EndsWith(".sdl", StringComparison.OrdinalIgnoreCase) Then

                m_objSchedDoc = New clsScheduleDocument(m_strFileName, False)

            Else

                m_objSchedDoc = New clsPrelimDocument(m_strFileName)

            End If

            If Not m_objSchedDoc Is Nothing Then

                OpenDoc = True

            End If

        Catch ex As Exception

            ' A constructor that throws leaves no half-built document in the field.
            m_objSchedDoc = Nothing

            OpenDoc = False

        Finally

        End Try

    End Function

    Friend Function GetNodeImage(objNode As System.Xml.XmlElement) As ImageIndexes Implements iQUAVOVEXDoc.GetNodeImage

        ' GetAttribute returns an empty string when NodeType is absent, which falls to Case Else
        ' and the blank image.
        Select Case objNode.GetAttribute("NodeType")

            Case "SchedHeading"
                ' HasChildNodes counts every kind of child node, text included, so a heading with
                ' only text content still gets the closed-folder icon.
                If objNode.HasChildNodes = True Then
                    GetNodeImage = ImageIndexes.SchedFolderClose
                Else
                    GetNodeImage = ImageIndexes.SchedFolderNoChildren
                End If

            Case "SchedConstruction"
                GetNodeImage = ImageIndexes.ConstructionSmall

            Case "SchedSectionHeading"
                GetNodeImage = ImageIndexes.SchedPrelimFolderClose

            Case "SchedClause"
                GetNodeImage = ImageIndexes.PrelimPie

            Case Else
                GetNodeImage = ImageIndexes.Blank

        End Select

    End Function


#End Region

#Region "IDisposable Support"

    Private disposedValue As Boolean = False

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not Me.disposedValue Then

            If disposing Then

                If Not m_objSchedDoc Is Nothing Then

                    Me.CloseDoc()

                End If

            End If

        End If

        ' This is set even when disposing is False, so a later Dispose(True) will not close the
        ' document.
        Me.disposedValue = True

    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    Friend Function GetGuidancePath(objNode As System.Windows.Forms.TreeNode) As String Implements iQUAVOVEXDoc.GetGuidancePath

        Try

            Dim objNodeTag As clsNodeTag = Nothing

            If Not objNode Is Nothing Then

                ' DirectCast throws if Tag holds another type, and the outer Catch then returns an
                ' empty string. A Nothing Tag leaves objNodeTag as Nothing, which fails later at
                ' XmlAttributes and also ends in an empty string.
                objNodeTag = DirectCast(objNode.Tag, clsNodeTag)

            End If

            Dim strGuID As String

            Dim strGuidanceURL As String = ""
            Dim strfilename As String = ""
            Dim strRegkey As String = ""

            ' Only the two file types reported by modAnnot.GetSchedType get a help address; any
            ' other type returns an empty string.
            Select Case modAnnot.GetSchedType(m_strFileName)

                Case modAnnot.SchedFileTypes.Scheduler

                    strRegkey = "Software\QUAVABEX Ltd.\QUAVOVEXScheduler\Operation"

                    Try

                        Using objRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegkey, False)

                        If objRegKey Is Nothing Then

                            Throw New System.Exception("The registry key: " & strRegkey & " doesn't exist")

                        End If


                        ' A missing key or value is swallowed, leaving the prefix empty, so only
                        ' the relative page name is returned. For a library path of "C:\Lib Dir",
                        ' this gives "mk:@MSITStore:C:\Lib%20Dir\QUAVOVEXGuidance_S.chm::/".
                        strGuidanceURL = "mk:@MSITStore:" & objRegKey.GetValue("QUAVOVEXLibraryPath") & "\" & "QUAVOVEXGuidance_S.chm::/"
                        strGuidanceURL = strGuidanceURL.Replace(" ", "%20")

                        End Using

                    Catch ex As Exception

                    End Try

                    If objNode Is Nothing Then

                        ' With no node selected the contents page is returned before objNodeTag,
                        ' still Nothing here, is read.
                        Return strGuidanceURL & "QUAVOVEXScheduler_contents.htm"

                    End If

                    If objNodeTag.XmlAttributes("GuID") Is Nothing Then

                        strfilename = "QUAVOVEXScheduler_contents.htm"

                    Else

                        strGuID = CType(objNodeTag.XmlAttributes("GuID"), String)

                        ' Scheduler pages sit in a Guidance folder inside the help file, so a GuID
                        ' of G1 gives the prefix followed by Guidance/G1.htm.
                        strfilename = "Guidance/" & strGuID & ".htm"

                    End If

                    Return strGuidanceURL & strfilename

                Case modAnnot.SchedFileTypes.Preliminaries

                    strRegkey = "Software\QUAVABEX Ltd.\QUAVOVEXScheduler\Operation"

                    Try

                        Using objRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegkey, False)

                        If objRegKey Is Nothing Then

                            Throw New System.Exception("The registry key: " & strRegkey & " doesn't exist")

                        End If


                        strGuidanceURL = "mk:@MSITStore:" & objRegKey.GetValue("QUAVOVEXLibraryPath") & "\" & "QUAVOVEXGuidance_P.chm::/"

                        'Change any white space to %20 so the URL works
                        strGuidanceURL = strGuidanceURL.Replace(" ", "%20")

                        End Using

                    Catch ex As Exception

                        ' Unlike the scheduler branch, a registry failure here is shown to the
                        ' user, and the page name is then still returned with an empty prefix.
                        MsgBox(ex.Message)

                    End Try

                    If objNode Is Nothing Then

                        Return strGuidanceURL & "sched_contents_A.htm"

                    End If

                    If objNodeTag.XmlAttributes("GuID") Is Nothing Then

                        strfilename = "sched_contents_A.htm"

                    Else

                        strGuID = CType(objNodeTag.XmlAttributes("GuID"), String)

                        ' Preliminaries pages sit at the root of the help file, so a GuID of G1
                        ' gives the prefix followed by G1.htm.
                        strfilename = strGuID & ".htm"

                    End If

                    Return strGuidanceURL & strfilename

                Case Else

                    Return ""

            End Select

        Catch ex As Exception

            Return ""

        End Try

    End Function

    Friend Function GetManufPath(objNode As System.Windows.Forms.TreeNode) As String Implements iQUAVOVEXDoc.GetManufPath

        ' objNode is ignored, so every node gets the same address: g_strQUAVOVEXPlusURL followed
        ' by a fixed page and query string.
        GetManufPath = g_strQUAVOVEXPlusURL & "/DefaultLive.aspx?&ll=QUAVOVEXScheduler"

    End Function

End Class
