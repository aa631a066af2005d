' Keeps the HTML document of the spreadsheet's bottom section, and in specifier mode relabels its
' "spnConstructions" element to read "Contract items ". Init must run before the document property
' returns anything useful.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

<ComVisible(True) _
 , PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
Public Class SpreadSheetBottom



    Private WithEvents m_objDocument As HtmlDocument
    Friend Property HTMLDocument() As HtmlDocument
        Get
            Return m_objDocument
        End Get
        Set(ByVal Value As HtmlDocument)
            m_objDocument = Value
        End Set
    End Property

    Friend Sub Init(ByVal oDoc As HtmlDocument, ByVal bIsSpecifierMode As Boolean)

        m_objDocument = oDoc
        If bIsSpecifierMode Then
            ' GetElementById returns Nothing when the page has no element with this id, so a page
            ' missing it makes this line throw.
            m_objDocument.GetElementById("spnConstructions").InnerText = "Contract items "
        End If
    End Sub


End Class
