Option Strict On
Option Explicit On

Imports QuadeLix

Public Class SpreadSheetInfo
#Region " Class Variables "
    Public Title As String
    Public FilePath As String

    Public TitleTextBox As TextBox
    Public FilePathTextBox As TextBox

    Private m_objCostTrackingSpreadSheet As CostTrackingSpreadSheet

    ''' <summary>
    ''' -1 marks the cost as not yet worked out. A sum that really is -1 is therefore recalculated
    ''' on every call.
    ''' </summary>
    Private m_dblContractCost As Double = -1
#End Region

#Region " Class Methods "
    ''    Summary:    Returns the Total Contract Cost of the Spreadsheet.
    ''                (Calls ReturnContractSum).
    ''                (Stores this value in a class variable.)
    ''    Returns:    Contract Cost Total
    Public Function ReturnContractCost() As Double
        ' With no spreadsheet the cost is 0 and nothing is cached, so a spreadsheet assigned later
        ' is still summed.
        If Me.m_objCostTrackingSpreadSheet Is Nothing Then
            Return 0
        Else
            'only calculate contract cost if we don't have it yet
            If m_dblContractCost = -1 Then _
                m_dblContractCost = m_objCostTrackingSpreadSheet.ReturnContractSum()
            Return m_dblContractCost
        End If
    End Function
#End Region

#Region " Properties "
    Public Property CTSpreadSheet() As CostTrackingSpreadSheet
        Get
            Return Me.m_objCostTrackingSpreadSheet
        End Get
        Set(ByVal Value As CostTrackingSpreadSheet)
            Me.m_objCostTrackingSpreadSheet = Value
            Me.m_dblContractCost = -1
        End Set
    End Property
#End Region


#Region " Constructor/Destructor "
    Public Sub New()
        ' Starts with a new spreadsheet so CTSpreadSheet is not Nothing until it is replaced.
        Me.m_objCostTrackingSpreadSheet = New CostTrackingSpreadSheet()
    End Sub
#End Region

End Class
