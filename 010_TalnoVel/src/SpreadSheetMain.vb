' Keeps the main spreadsheet's HTML document and reads or writes an amount-due number through the
' value attribute of a stored input element. The two-argument Init also moves keyboard focus to
' the "aAddContractItem" element when the sheet is in specifier mode.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

<ComVisible(True) _
 , PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
Public Class SpreadSheetMain


    Private WithEvents m_objDocument As HtmlDocument
    Private m_inpAmountDue As HtmlElement
    
    Friend Property HTMLDocument() As HtmlDocument
        Get
            Return m_objDocument
        End Get
        Set(ByVal Value As HtmlDocument)
            m_objDocument = Value
        End Set
    End Property

    ''' <summary>
    ''' CStr and CDbl both follow the current culture, so a value written here reads back the same;
    ''' an empty or non-numeric value attribute makes CDbl throw.
    ''' </summary>
    Friend Property AmountDue() As Double
        Get
            Return CDbl(m_inpAmountDue.GetAttribute("value"))
        End Get
        Set(ByVal Value As Double)
            m_inpAmountDue.SetAttribute("value", CStr(Value))
        End Set
    End Property


    Friend Sub Init(ByVal oDoc As HtmlDocument)

        m_objDocument = oDoc
    End Sub
    Friend Sub Init(ByVal oDoc As HtmlDocument, ByVal isSpecifierSpreadSheet As Boolean)

        m_objDocument = oDoc
        If isSpecifierSpreadSheet Then
            m_objDocument.GetElementById("aAddContractItem").Focus()
        End If
        
    End Sub



    Friend Sub Resize()

 
    End Sub
End Class
