' Reads and writes single registry values under a caller-supplied parent key, opening the named
' subkey for each call and closing it in a Finally block. WriteRegistry opens the subkey for
' writing, creating it when missing, then sets the value. The Object ReadRegistry opens it
' read-only and hands the value back through its ByRef argument. The String, Integer and Boolean
' overloads call it and convert the result. Exceptions in the two core routines are swallowed, so
' when the key or value is missing the typed overloads leave the caller's variable unchanged,
' which lets callers preset a default.
Imports Microsoft
Imports Microsoft.Win32

Module modWin32
    Public Sub WriteRegistry(ByVal ParentKey As Microsoft.Win32.RegistryKey, _
ByVal SubKey As String, _
ByVal ValueName As String, _
ByVal Value As Object)

        Dim Key As RegistryKey = Nothing
        Try
            ' Open the key
            Key = ParentKey.OpenSubKey(SubKey, True)
            ' If it does not yet exist, create the key
            If Key Is Nothing Then
                Key = ParentKey.CreateSubKey(SubKey)
            End If
            ' Set the value
            Key.SetValue(ValueName, Value)
        Catch exp As Exception
        Finally
            If Key IsNot Nothing Then Key.Close()
        End Try
    End Sub

    Public Sub ReadRegistry(ByVal ParentKey As Microsoft.Win32.RegistryKey, _
ByVal SubKey As String, _
ByVal ValueName As String, _
ByRef Value As Object)

        Dim Key As RegistryKey = Nothing
        Try
            'Open the key
            Key = ParentKey.OpenSubKey(SubKey, False)
            ' If key is nothing then raise an exception
            If Key Is Nothing Then
                ' Thrown only to reach the empty Catch, so Value is left as passed in.
                Throw New Exception("The registry key doesn't exist")
            End If
            ' return the value
            Value = Key.GetValue(ValueName)
        Catch exp As Exception
        Finally
            If Key IsNot Nothing Then Key.Close()
        End Try
    End Sub

    Public Sub ReadRegistry(ByVal ParentKey As Microsoft.Win32.RegistryKey, _
                            ByVal SubKey As String, _
                            ByVal ValueName As String, _
                            ByRef Value As String)

        Dim objVal As Object = Nothing

        ReadRegistry(ParentKey, SubKey, ValueName, objVal)

        If Not objVal Is Nothing Then
            ' A value stored with a non-string type makes DirectCast throw here, and this overload
            ' doesn't catch it.
            Value = DirectCast(objVal, String)
        End If

    End Sub

    Public Sub ReadRegistry(ByVal ParentKey As Microsoft.Win32.RegistryKey, _
                            ByVal SubKey As String, _
                            ByVal ValueName As String, _
                            ByRef Value As Integer)

        Dim objVal As Object = Nothing

        ReadRegistry(ParentKey, SubKey, ValueName, objVal)

        If Not objVal Is Nothing Then
            Value = DirectCast(objVal, Integer)
        End If

    End Sub

    Public Sub ReadRegistry(ByVal ParentKey As Microsoft.Win32.RegistryKey, _
                            ByVal SubKey As String, _
                            ByVal ValueName As String, _
                            ByRef Value As Boolean)

        Dim objVal As Object = Nothing

        ReadRegistry(ParentKey, SubKey, ValueName, objVal)

        If Not objVal Is Nothing Then
            ' Text is parsed with Convert.ToBoolean, which throws on text other than True or
            ' False. A stored value of any other type leaves Value unchanged.
            If objVal.GetType Is GetType(System.String) Then
                Value = Convert.ToBoolean(DirectCast(objVal, String))
            ElseIf objVal.GetType Is GetType(System.Boolean) Then
                Value = DirectCast(objVal, Boolean)
            End If

        End If

    End Sub

End Module
