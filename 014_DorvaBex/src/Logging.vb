Public MustInherit Class Logging

    ''' <summary>
    '''     An enumeration of severity types for message filtering,
    '''     to keep from showing too many messages
    ''' </summary>
    Public Enum enumItemSeverity
        Information = 0
        Warning = 1
        [Error] = 2
    End Enum

    ''' <summary>
    '''     Writes a log entry
    ''' </summary>
    ''' <param name="objSeverity">Type of log item</param>
    ''' <param name="strMessage">Message to show</param>
    ''' <remarks>This function doesn't necessarily depend on the instance of the logging object</remarks>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Sub WriteLogEntry(
        ByVal objSeverity As enumItemSeverity, ByVal strMessage As String)
        ' Frame 1 is the caller of WriteLogEntry, so the entry names the method that logged rather
        ' than this one.
        Dim objPrevious As New System.Diagnostics.StackFrame(1)

        ' Get information about the call
        Dim strCallee As String =
            objPrevious.GetMethod().DeclaringType.FullName &
            "." &
            objPrevious.GetMethod().Name

        ' Example payload: "[<now>] [Warning] [DorvaBex.Specification.OnFileOutOfDate] text".
        Dim strMessagePayload As String = String.Format("[{0}] [{1}] [{2}] {3}", {DateTime.Now.ToString, objSeverity.ToString, strCallee, strMessage})

        If objSeverity = enumItemSeverity.Information Then
            ' Information goes only to Debug listeners, whose calls are left out of builds without
            ' DEBUG; warnings and errors use Trace.
            System.Diagnostics.Debug.WriteLine(strMessagePayload)
        Else
            System.Diagnostics.Trace.WriteLine(strMessagePayload)
        End If

    End Sub

End Class
