Option Strict Off
Option Explicit On

Module clsQUAVOVEXEncrypt

    ''' <summary>
    ''' Shifts the single character's code up by the key and wraps the result back into 0 to 255, so
    ''' Chr gets a byte-range code.
    ''' </summary>
    Private Function ApplyEquation(ByRef strOriginal As String, ByRef intKey As Short) As String
        On Error GoTo Err_ApplyEquation

        Dim strOne As String
        Dim strOriginalAsNumber As Short
        Dim strNewAsChar As Short

        strOriginalAsNumber = Asc(strOriginal)

        strNewAsChar = strOriginalAsNumber + intKey

        ' Example: "A" (65) with key 200 gives 265, and one pass of the loop gives 9.
        If strNewAsChar > 255 Then
            While strNewAsChar > 255
                strNewAsChar = strNewAsChar - 256
            End While
        End If
        strOne = Chr(strNewAsChar)

        ApplyEquation = strOne
        Exit Function

' On error the function exits without setting its result, so the caller appends an empty value in
' place of the character.
Err_ApplyEquation:
        Exit Function
    End Function

    ''' <summary>
    ''' Undoes ApplyEquation by subtracting the same key and adding 256 once if the result drops
    ''' below 1.
    ''' </summary>
    Private Function ApplyReverseEquation(ByRef strOriginal As String, ByRef intKey As Short) As String
        Dim strOne As String
        Dim strOriginalAsNumber As Short
        Dim strNewAsChar As Short

        strOriginalAsNumber = Asc(strOriginal)

        strNewAsChar = strOriginalAsNumber - intKey

        ' Example: code 9 with key 200 gives -191, and adding 256 gives 65, which restores "A".
        If strNewAsChar < 1 Then
            strNewAsChar = strNewAsChar + 256
        End If
        strOne = Chr(strNewAsChar)

        ApplyReverseEquation = strOne
    End Function


    ''' <summary>
    ''' Returns the input shifted by a random key, with two key characters inserted into it, so the
    ''' output is two characters longer than the input.
    ''' </summary>
    Friend Function Encrypt(ByVal strIn As String) As String
        On Error GoTo Err_Encrypt

        If Len(strIn) < 7 Then
            MsgBox("Encryptor: String must contain 7 characters." & vbCrLf & _
            "Encryption has NOT worked. The same string has been returned")
            Return strIn
        End If

        Dim lngTargetPos As Object
        Dim lngSourcePos As Integer
        Dim intGuidanceKey As Short
        Dim strEncrypt As String
        Dim intX1 As Object
        Dim intX2 As Object

        strEncrypt = ""

        'Remember that item(3) and item(7) are not encrypted, they give keys instead:
        Randomize()
        ' Each of intX1 and intX2 is a whole number from 0 to 255.
        intX1 = Int(256 * Rnd())
        intX2 = Int(256 * Rnd())
        ' The key is the absolute difference of the two values, so their order does not matter to
        ' Decrypt. Example: 200 and 50 give 150; equal values give 0, which leaves the characters
        ' unchanged.
        intGuidanceKey = intX1 - intX2
        If intGuidanceKey < 1 Then intGuidanceKey = intGuidanceKey * -1

        For lngSourcePos = 1 To Len(strIn)
            ' intX1 lands at output position 3. intX2 is added before source character 7, after
            ' one character has already been inserted, so it lands at output position 8, which is
            ' where Decrypt reads it.
            If lngSourcePos = 3 Then
                'Store intX1 in buffer at strEncrypt:(3) as [character]:
                strEncrypt = strEncrypt & Chr(intX1)

                'Now add character which needs to have equation applied to the end of strEncrypt
                strEncrypt = strEncrypt & ApplyEquation(Mid(strIn, lngSourcePos, 1), intGuidanceKey)
            ElseIf lngSourcePos = 7 Then
                'Store intX2 in buffer at strEncrypt:(7) as [character]:
                strEncrypt = strEncrypt & Chr(intX2)

                'Now add character which needs to have equation applied to the end of strEncrypt
                strEncrypt = strEncrypt & ApplyEquation(Mid(strIn, lngSourcePos, 1), intGuidanceKey)
            Else
                'All the normal encryption stuff happens here:
                strEncrypt = strEncrypt & ApplyEquation(Mid(strIn, lngSourcePos, 1), intGuidanceKey)
            End If
        Next

        Encrypt = strEncrypt
        Exit Function

' On any error the input string is returned unchanged.
Err_Encrypt:
        MsgBox("Error during Encryption" & vbCrLf & _
        "intX1: " & intX1 & vbCrLf & _
        "intX2: " & intX2 & vbCrLf & _
        "intGuidanceKey: " & intGuidanceKey & vbCrLf & _
        "strEncrypt: " & strEncrypt & vbCrLf & _
        "lngTargetPos: " & lngTargetPos & vbCrLf & _
        "lngSourcePos: " & lngSourcePos)
        Encrypt = strIn
        Exit Function
    End Function

    ''' <summary>
    ''' Inputs shorter than 7 characters come back unchanged.
    ''' </summary>
    Friend Function Decrypt(ByVal strIn As String) As String
        Dim strDecrypt As String
        Dim lngSourcePos As Integer
        Dim intGuidanceKey As Short
        If Len(strIn) < 7 Then Return strIn

        strDecrypt = ""

        'Get the key out:
        Dim intChar1 As Object = Mid(strIn, 3, 1)
        Dim intChar2 As Object = Mid(strIn, 8, 1)

        ' Decrypt recomputes the absolute difference from output positions 3 and 8, matching the
        ' key Encrypt used.
        intGuidanceKey = Asc(intChar1) - Asc(intChar2)
        If intGuidanceKey < 1 Then intGuidanceKey = intGuidanceKey * -1

        For lngSourcePos = 1 To Len(strIn)
            ' Positions 3 and 8 hold only the key characters, so they are dropped and every other
            ' character is shifted back.
            If (lngSourcePos <> 3) And (lngSourcePos <> 8) Then
                'Add characters to strDecrypt
                strDecrypt = strDecrypt & ApplyReverseEquation(Mid(strIn, lngSourcePos, 1), intGuidanceKey)
            End If
        Next

        Decrypt = strDecrypt
    End Function


End Module
