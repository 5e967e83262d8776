''' <summary>
''' Builds character strings for EAN-13, EAN-8, UPC-A and UPC-E codes by adding a fixed offset to
''' each digit's value and wrapping the halves in "(", "*", "+" and ")" markers. Each public encoder
''' first pads the input with trailing zeros or cuts it to the payload length. It then gets the
''' modulo-10 check digit from GetCheckDigit. UPCE first expands its number through UPCE2UPCA, so
''' its check digit is computed over the UPC-A form. All methods share the class-level fields, which
''' every call overwrites.
''' </summary>
Public Class clsUPCEAN
    Dim I As Integer
    Dim StrLen As Integer
    Dim CheckSum As Integer
    Dim Data As String
    Dim CharSet As String
    Dim CurrChar As Integer
    Dim Message As String
    Dim Weight As Integer
    Dim CheckDigit As Integer

    Private Function GetCheckDigit(ByVal Src As String) As Integer
        StrLen = Len(Src)
        CheckSum = 0
        For I = 1 To StrLen
            If I Mod 2 = 1 Then
                CheckSum = CheckSum + (Asc(Mid(Src, StrLen - I + 1, 1)) - 48) * 3
            Else
                CheckSum = CheckSum + Asc(Mid(Src, StrLen - I + 1, 1)) - 48
            End If
        Next I
        CheckSum = CheckSum Mod 10
        ' A remainder of 0 stays 0 instead of becoming 10, which keeps the result between 0 and 9.
        If CheckSum <> 0 Then CheckSum = 10 - CheckSum
        GetCheckDigit = CheckSum
    End Function

    Public Function EAN13(ByVal Src As String) As String
        Data = Src
        StrLen = Len(Src)
        ' Short input is padded with trailing zeros and long input is cut to 12 digits, so "123"
        ' becomes "123000000000".
        If StrLen < 12 Then
            Do While Len(Data) < 12
                Data = Data & "0"
            Loop
        ElseIf StrLen > 12 Then
            Data = Left(Data, 12)
        End If
        ' The first digit chooses whether set A or set B encodes each of the next six digits; for
        ' example, 5 gives "ABBAAB".
        Select Case Asc(Mid(Data, 1, 1)) - 48
            Case 0
                CharSet = "AAAAAA"
            Case 1
                CharSet = "AABABB"
            Case 2
                CharSet = "AABBAB"
            Case 3
                CharSet = "AABBBA"
            Case 4
                CharSet = "ABAABB"
            Case 5
                CharSet = "ABBAAB"
            Case 6
                CharSet = "ABBBAA"
            Case 7
                CharSet = "ABABAB"
            Case 8
                CharSet = "ABABBA"
            Case 9
                CharSet = "ABBABA"
        End Select
        Message = Chr(Asc(Mid(Data, 1, 1)) - 48 + 192) & "("
        For I = 2 To 7
            Select Case Mid(CharSet, I - 1, 1)
                Case "A"
                    Message = Message & Mid(Data, I, 1)
                Case "B"
                    ' Set B digits become Chr(d + 81), so "7" becomes "X"; set A digits are copied
                    ' unchanged.
                    Message = Message & Chr(Asc(Mid(Data, I, 1)) - 48 + 81)
            End Select
        Next I
        Message = Message & "*"
        ' Right-half digits map to Chr(d + 65), so "0" becomes "A", and the check digit that
        ' follows uses the same mapping.
        For I = 8 To 12
            Message = Message & Chr(Asc(Mid(Data, I, 1)) - 48 + 65)
        Next I
        Message = Message & Chr(GetCheckDigit(Data) + 65)
        Message = Message & ")"
        EAN13 = Message
    End Function

    Public Function EAN8(ByVal Src As String) As String
        StrLen = Len(Src)
        Data = Src
        If StrLen < 7 Then
            Do While Len(Data) < 7
                Data = Data & "0"
            Loop
        ElseIf StrLen > 7 Then
            Data = Left(Data, 7)
        End If
        Message = "("
        For I = 1 To 4
            Message = Message & Mid(Data, I, 1)
        Next I
        Message = Message & "*"
        For I = 5 To 7
            Message = Message & Chr(Asc(Mid(Data, I, 1)) - 48 + 65)
        Next I
        Message = Message & Chr(GetCheckDigit(Data) + 65)
        Message = Message & ")"
        EAN8 = Message
    End Function
    Public Function UPCA(ByVal Src As String) As String

        StrLen = Len(Src)
        Data = Src
        If StrLen < 11 Then
            Do While Len(Data) < 11
                Data = Data & "0"
            Loop
        ElseIf StrLen > 11 Then
            Data = Left(Data, 11)
        End If
        ' The leading digit is written twice: as Chr(d + 192) before the marker and as Chr(d + 97)
        ' after it.
        Message = Chr(Asc(Mid(Data, 1, 1)) - 48 + 192) & "("
        Message = Message & Chr(Asc(Mid(Data, 1, 1)) - 48 + 97)
        For I = 2 To 6
            Message = Message & Mid(Data, I, 1)
        Next I
        Message = Message & "*"
        For I = 7 To 11
            Message = Message & Chr(Asc(Mid(Data, I, 1)) - 48 + 65)
        Next I
        ' The check digit is kept in a field because it is written twice: as Chr(c + 113) before
        ' ")" and as Chr(c + 192) after it.
        CheckDigit = GetCheckDigit(Data)
        Message = Message & Chr(CheckDigit + 113)
        Message = Message & ")" & Chr(CheckDigit + 192)
        UPCA = Message

    End Function
    Public Function UPCE(ByVal Src As String) As String

        StrLen = Len(Src)
        Data = Src
        If StrLen < 6 Then
            Do While Len(Data) < 6
                Data = Data & "0"
            Loop
        ElseIf StrLen > 6 Then
            Data = Left(Src, 6)
        End If
        ' The leading 0 gives the seven-character layout that UPCE2UPCA reads, so the seventh
        ' character is the last input digit.
        Data = "0" & Data
        CheckDigit = GetCheckDigit(UPCE2UPCA(Data))

        ' The check digit, not a digit of the number, chooses the A/B pattern for the six encoded
        ' digits.
        Select Case CheckDigit
            Case 0
                CharSet = "BBBAAA"
            Case 1
                CharSet = "BBABAA"
            Case 2
                CharSet = "BBAABA"
            Case 3
                CharSet = "BBAAAB"
            Case 4
                CharSet = "BABBAA"
            Case 5
                CharSet = "BAABBA"
            Case 6
                CharSet = "BAAABB"
            Case 7
                CharSet = "BABABA"
            Case 8
                CharSet = "BABAAB"
            Case 9
                CharSet = "BAABAB"
        End Select
        Message = Chr(192) & "("
        For I = 2 To 7
            Select Case Mid(CharSet, I - 1, 1)
                Case "A"
                    Message = Message & Mid(Data, I, 1)
                Case "B"
                    Message = Message & Chr(Asc(Mid(Data, I, 1)) - 48 + 81)
            End Select
        Next I
        ' The check digit is written only after "+", as Chr(c + 192), and is never encoded among
        ' the six digits.
        Message = Message & "+" & Chr(CheckDigit + 192)
        UPCE = Message

    End Function
    ''' <summary>
    ''' Expands a seven-character number with its leading 0 into 11 digits, with the layout chosen
    ''' by the seventh character. For example, "0123453" gives "01230000045" and "0123450" gives
    ''' "01200000345". A non-digit seventh character matches no case, so the function returns
    ''' Nothing.
    ''' </summary>
    Public Function UPCE2UPCA(ByVal Src As String) As String
        Select Case Mid(Src, 7, 1)
            Case "0"
                UPCE2UPCA = Mid(Src, 1, 3) & Mid(Src, 7, 1) & "0000" & Mid(Src, 4, 3)
            Case "1"
                UPCE2UPCA = Mid(Src, 1, 3) & Mid(Src, 7, 1) & "0000" & Mid(Src, 4, 3)
            Case "2"
                UPCE2UPCA = Mid(Src, 1, 3) & Mid(Src, 7, 1) & "0000" & Mid(Src, 4, 3)
            Case "3"
                UPCE2UPCA = Mid(Src, 1, 4) & "00000" & Mid(Src, 5, 2)
            Case "4"
                UPCE2UPCA = Mid(Src, 1, 5) & "00000" & Mid(Src, 6, 1)
            Case "5"
                UPCE2UPCA = Mid(Src, 1, 6) & "0000" & Mid(Src, 7, 1)
            Case "6"
                UPCE2UPCA = Mid(Src, 1, 6) & "0000" & Mid(Src, 7, 1)
            Case "7"
                UPCE2UPCA = Mid(Src, 1, 6) & "0000" & Mid(Src, 7, 1)
            Case "8"
                UPCE2UPCA = Mid(Src, 1, 6) & "0000" & Mid(Src, 7, 1)
            Case "9"
                UPCE2UPCA = Mid(Src, 1, 6) & "0000" & Mid(Src, 7, 1)
        End Select
    End Function

End Class
