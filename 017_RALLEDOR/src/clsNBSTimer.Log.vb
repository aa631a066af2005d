Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
<ComVisible(False)> _
Public Class clsNBSTimer

    ''' <summary>
    ''' Minus one marks a value not yet read from the counter, and TimeTakenDouble returns 0 while
    ''' any of the three is still minus one.
    ''' </summary>
    Private m_lStartTime As Long = -1
    Private m_lEndTime As Long = -1
    Private m_lFrequency As Long = -1

    ''' <summary>
    ''' Grows by one line per RecordTime call and is emptied only by StartTimer.
    ''' </summary>
    Private m_strLog As String = ""

    Friend ReadOnly Property Log() As String
        Get
            Return m_strLog
        End Get
    End Property

    Friend Sub StartTimer()
        QueryPerformanceCounter(m_lStartTime)
        ' Restarting clears earlier entries, so Log only covers the current run.
        m_strLog = ""
    End Sub

    ''' <summary>
    ''' Start is left unchanged, so each entry is the time since StartTimer, not since the previous
    ''' entry, in seconds to two places: 1.234 s with reason "load" appends "load: 1.23".
    ''' </summary>
    Friend Sub RecordTime(Optional ByVal reason As String = "")
        QueryPerformanceCounter(m_lEndTime)
        QueryPerformanceFrequency(m_lFrequency)
        m_strLog = m_strLog & reason & ": " & Me.TimeTakenDouble(2).ToString & vbNewLine
    End Sub

    Friend Sub StopTimer()
        ' Sets the end point without logging, so later TimeTakenDouble reads use this moment.
        QueryPerformanceCounter(m_lEndTime)
        QueryPerformanceFrequency(m_lFrequency)
    End Sub

    ''' <summary>
    ''' Returns 0 until start, end and frequency are all read. For milliseconds, three places are
    ''' added before rounding: 2.34567 s with 2 places gives 2345.67.
    ''' </summary>
    Friend ReadOnly Property TimeTakenDouble(Optional ByVal noOfDecimalPlaces As Integer = 0, Optional ByVal inMilliSeconds As Boolean = False) As Double
        Get
            If m_lEndTime = -1 Or m_lStartTime = -1 Or m_lFrequency = -1 Then
                Return 0
            ElseIf m_lStartTime > m_lEndTime Then
                Return 0
            ElseIf m_lFrequency = 0 Then
                Return 0
            Else
                Dim multiplier As Integer = 1
                If inMilliSeconds Then
                    multiplier = 1000
                    If Not noOfDecimalPlaces = 0 Then
                        noOfDecimalPlaces += 3
                    End If
                End If

                ' Zero places skips Round entirely and returns the full unrounded ratio, not a
                ' whole number.
                If Not noOfDecimalPlaces = 0 Then
                    Return Round((m_lEndTime - m_lStartTime) / m_lFrequency, noOfDecimalPlaces) * multiplier
                Else
                    Return (m_lEndTime - m_lStartTime) / m_lFrequency * multiplier
                End If
            End If
        End Get
    End Property

    Private Function Round(ByVal nValue As Double, ByVal nDigits As Integer) As Double
        ' Rounds half up. For example, 1.25 to one digit gives Int(12.5 + 0.5) / 10 = 1.3.
        Return Int(nValue * (10 ^ nDigits) + 0.5) / (10 ^ nDigits)
    End Function

    ''' <summary>
    ''' The 64-bit count comes back through the ByRef argument, and the returned success flag is
    ''' ignored.
    ''' </summary>
    Private Declare Function QueryPerformanceCounter Lib "Kernel32" (ByRef X As Long) As Short

    Private Declare Function QueryPerformanceFrequency Lib "Kernel32" (ByRef X As Long) As Short
End Class
