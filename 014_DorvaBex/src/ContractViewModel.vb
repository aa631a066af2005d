' Exposes the specification's contract information through one shared view model and turns it,
' together with the current check-out details, into a page XML document. Callers get the object
' from Instance, which builds it for the first specification passed and returns that same object
' until RemoveInstance clears it. GetXML first refreshes the check-out properties from the
' multiplayer manager's contract check-out flag. It then parses the stored contract info string
' and places it after a PInf header that carries those check-out values.
Imports System.Xml.Linq
Imports QUAVOVEXMultiplayerManager

Public Class ContractViewModel
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable
    Private Shared _instance As ContractViewModel = Nothing
    ''' <summary>
    ''' The specification argument is used only when no instance exists yet. Later calls with a
    ''' different specification still return the object bound to the first one, so RemoveInstance
    ''' must run before switching specifications.
    ''' </summary>
    Public Shared Function Instance(specification As Specification) As ContractViewModel
        If _instance Is Nothing Then _instance = New ContractViewModel(specification)
        Return _instance
    End Function
    Public Shared Sub RemoveInstance()
        _instance = Nothing
    End Sub
    Private Sub New(specification As Specification)
        ParentSpec = specification
    End Sub

#Region "Properties"

    Public ReadOnly Property ContractInfo As String
        Get
            Return ParentSpec.ContractInfo
        End Get
    End Property
    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' The key depends only on the contracts editor id, prefixed with "ProjectDetails", so
            ' two view models built over specifications with the same editor id get the same key.
            Dim strResult As String = "ProjectDetails" & ParentSpec.ContractsEditorId.ToString()
            Return strResult.GetHashCode()
        End Get
    End Property

#End Region

#Region "XML Functions"
    Public Function GetXML(bCheckOut As Boolean) As XDocument
        ' Refreshing first makes the header reflect the flag as it is now, not as it was at the
        ' last call.
        UpdateCheckedOutInformation()
        ' XElement.Parse throws if ContractInfo is not well-formed XML with a single root element,
        ' so a bad string fails here before any document is built.
        Dim objContractInfo As XElement = XElement.Parse(ContractInfo)
        Return <?xml version="1.0" encoding="utf-8"?>
               <QUAVOVEXPage xmlns="">
                   <PInf>
                       <Tpe>CONTRACTS</Tpe>
                       <ClsT></ClsT>
                       <Ttl></Ttl>
                       <checkedOutUserId><%= CheckedOutUserId %></checkedOutUserId>
                       <checkedOutTime><%= If(CheckedOutTime.HasValue, CheckedOutTime.Value.ToString("G"), "") %></checkedOutTime>
                       <checkedOutMachine><%= CheckedOutMachine %></checkedOutMachine>
                       <checkedOutLockCount><%= CheckedOutLockCount %></checkedOutLockCount>
                   </PInf>
                   <%= objContractInfo %>
               </QUAVOVEXPage>
    End Function
#End Region

#Region "Multiplayer Functions"

    ''' <summary>
    ''' Returns True and copies user, machine and time when the contract check-out flag exists;
    ''' otherwise clears those three and returns False. The flag must also implement
    ''' IBinaryFileItem, or DirectCast throws. The lock count is never touched here.
    ''' </summary>
    Public Function UpdateCheckedOutInformation() As Boolean
        Dim objCheckOutInfo As IFlagItem = ParentSpec.MultiplayerManager.GetFlag(BinaryFlagType.ContractCheckout)
        If objCheckOutInfo IsNot Nothing Then
            CheckedOutUserId = DirectCast(objCheckOutInfo, IBinaryFileItem).User
            CheckedOutMachine = DirectCast(objCheckOutInfo, IBinaryFileItem).MachineName
            CheckedOutTime = objCheckOutInfo.TimeStamp
            Return True
        End If
        CheckedOutUserId = Nothing
        CheckedOutMachine = Nothing
        CheckedOutTime = Nothing
        Return False
    End Function

    Private m_strCheckedOutUserId As String
    Public Overridable Property CheckedOutUserId As String Implements iCheckOutable.CheckedOutUserId
        Get
            Return m_strCheckedOutUserId
        End Get
        Set(value As String)
            ' VB's string <> treats Nothing and "" as equal, so changing between them leaves the
            ' stored value as it was.
            If value <> m_strCheckedOutUserId Then
                Dim strOldCheckedOutUserId As String = m_strCheckedOutUserId
                m_strCheckedOutUserId = value
            End If
        End Set
    End Property

    Private m_strCheckedOutMachine As String
    Public Overridable Property CheckedOutMachine As String Implements iCheckOutable.CheckedOutMachine
        Get
            Return m_strCheckedOutMachine
        End Get
        Set(value As String)
            If value <> m_strCheckedOutMachine Then
                Dim strOldCheckedOutMachine As String = m_strCheckedOutMachine
                m_strCheckedOutMachine = value
            End If
        End Set
    End Property

    Private m_objCheckedOutTime As Date?
    Public Overridable Property CheckedOutTime As Date? Implements iCheckOutable.CheckedOutTime
        Get
            Return m_objCheckedOutTime
        End Get
        Set(value As Date?)
            ' Nullable Equals counts two empty values as equal and an empty value as different
            ' from any date, so clearing a held time does store Nothing.
            If Not m_objCheckedOutTime.Equals(value) Then
                Dim objOldCheckedOutTime As Date? = m_objCheckedOutTime
                m_objCheckedOutTime = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts at 1, and nothing in this class changes it apart from the setter, so GetXML writes 1
    ''' unless a caller sets another count.
    ''' </summary>
    Private m_intCheckedOutLockCount As Integer = 1
    Public Property CheckedOutLockCount As Integer? Implements iCheckoutable.CheckedOutLockCount
        Get
            Return m_intCheckedOutLockCount
        End Get
        Set(value As Integer?)
            If Not m_intCheckedOutLockCount.Equals(value) Then
                Dim intOldCheckedOutLockCount As Integer? = m_intCheckedOutLockCount
                m_intCheckedOutLockCount = value
            End If
        End Set
    End Property

#End Region
End Class
