''' <summary>
''' Supplies contact details (address, telephone, email, web address) read from an XML document that
''' is loaded once and shared by every instance. The first constructor to succeed loads the file
''' from LibraryLocation; each property then looks up a child of the root element by name and falls
''' back to a built-in default when the document is absent, the node is missing, or the lookup
''' throws.
''' </summary>
Public Class clsContactInfo

#Region "Constants"
    ''' <summary>
    ''' Defaults used by the matching properties; the address joins its lines with CRLF, the same
    ''' form Address builds from the XML.
    ''' </summary>
    Private Const DEFAULT_ADDRESS As String = "Example Ltd" & vbCrLf & _
                                              "1 Example Street" & vbCrLf & _
                                              "Example Lane" & vbCrLf & _
                                              "Exampletown EX1 1AA"
    Private Const DEFAULT_TEL As String = "0000 000 0000"
    Private Const DEFAULT_EMAIL As String = "info@company.example"
    Private Const DEFAULT_WEB As String = "www.company.example"

#End Region

#Region "Member Variables"
    ''' <summary>
    ''' Shared by all instances; stays Nothing after a failed load, so the next constructor tries
    ''' the file again.
    ''' </summary>
    Private Shared m_objContectInfo As Xml.XmlDocument
#End Region

#Region "Properties"

    ' Read-only properties used to collect values from the contactInfo.NBSLIB
    Public ReadOnly Property Address() As String
        Get
            ' Each child element of "address" adds its InnerText and a CRLF, then all trailing CR
            ' and LF characters are trimmed. Example: children "A" and "B" give "A", CRLF, "B". A
            ' missing "address" node or a non-element child throws and the default is returned; an
            ' empty "address" element gives an empty string.
            Try
                If Not m_objContectInfo Is Nothing Then
                    Dim strAddress As String = ""
                    Dim objElm As Xml.XmlElement

                    For Each objElm In m_objContectInfo.DocumentElement.SelectSingleNode("address")
                        strAddress &= objElm.InnerText & vbCrLf
                    Next
                    strAddress = strAddress.TrimEnd(vbCrLf.ToCharArray)
                    Return strAddress
                End If
            Catch ex As Exception
                Return DEFAULT_ADDRESS
            End Try

            Return DEFAULT_ADDRESS
        End Get
    End Property
    Public ReadOnly Property Telephone() As String
        Get

            Try
                If Not m_objContectInfo Is Nothing Then
                    Dim objElm As Xml.XmlElement
                    ' A missing "tel" node gives Nothing and falls through to the default; a
                    ' present but empty element returns an empty string.
                    objElm = DirectCast(m_objContectInfo.DocumentElement.SelectSingleNode("tel"), xml.xmlelement)
                    If Not objElm Is Nothing Then
                        Return objElm.InnerText
                    End If
                End If
            Catch ex As Exception
                Return DEFAULT_TEL
            End Try

            Return DEFAULT_TEL
        End Get
    End Property
    Public ReadOnly Property Email() As String
        Get

            Try
                If Not m_objContectInfo Is Nothing Then
                    Dim objElm As Xml.XmlElement
                    ' Same lookup as Telephone, using the "email" node.
                    objElm = DirectCast(m_objContectInfo.DocumentElement.SelectSingleNode("email"), xml.xmlelement)
                    If Not objElm Is Nothing Then
                        Return objElm.InnerText
                    End If
                End If
            Catch ex As Exception
                Return DEFAULT_EMAIL
            End Try

            Return DEFAULT_EMAIL
        End Get
    End Property
    Public ReadOnly Property WebUrl() As String
        Get

            Try
                If Not m_objContectInfo Is Nothing Then
                    Dim objElm As Xml.XmlElement
                    ' Same lookup as Telephone, using the "web" node.
                    objElm = DirectCast(m_objContectInfo.DocumentElement.SelectSingleNode("web"), xml.xmlelement)
                    If Not objElm Is Nothing Then
                        Return objElm.InnerText
                    End If
                End If
            Catch ex As Exception
                Return DEFAULT_WEB
            End Try

            Return DEFAULT_WEB
        End Get
    End Property
#End Region

#Region "Events"
    ''' <summary>
    ''' Loads only when no document is held yet; on failure the field is reset to Nothing so a
    ''' partly built document is not kept and the properties return defaults. The file name is
    ''' appended with no separator added, so LibraryLocation has to end with one.
    ''' </summary>
    Public Sub New()
        Try
            If m_objContectInfo Is Nothing Then

                m_objContectInfo = New Xml.XmlDocument
                m_objContectInfo.Load(LibraryLocation & "contactInfo.nbslib")

            End If
        Catch ex As Exception
            m_objContectInfo = Nothing
        End Try

    End Sub
#End Region

End Class
