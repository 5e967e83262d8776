Option Strict Off
Option Explicit On
''' <summary>
''' Builds Code 128 strings for a barcode font in which symbol value 0 is Chr(192), values 1 to 94
''' are value + 32, and values 95 to 106 are value + 98. All working state lives in class fields, so
''' one instance must not encode two strings at once.
''' </summary>
Public Class clsCode128
	' Declaration of class variables
	Dim i As Integer
	Dim StrLen As Integer
	Dim Sum As Integer
	Dim CurrSet As Integer
	Dim CurrChar As Integer
	Dim NextChar As Integer
	Dim Message As String
	Dim Weight As Integer
	Public Function Code128Auto(ByVal Src As String) As String
		
		' Setup the variables
		StrLen = Len(Src) ' Get the length of the source string
		' The start symbol counts once, unweighted. Data symbols are then weighted by position 1,
		' 2, 3 and so on.
		Sum = 104 ' Initialize the sum with the START CODE B checksum character value
		CurrSet = 2 ' Initialize the character set
		Message = "" & Chr(202) ' Insert the START CODE B character into the message
		
		' Asc raises an error on an empty string, so Src must hold at least one character.
		CurrChar = Asc(Mid(Src, 1, 1)) ' Look at the first character
		' A leading control character (0 to 31) exists only in set A, so set A is used from the
		' start rather than B with a switch.
		If CurrChar <= 31 And CurrChar >= 0 Then
			CurrSet = 1 ' Set character set A
			Message = "" & Chr(201) ' Insert the START CODE A character into the message
			Sum = 103 ' Adjust the checksum with the START CODE A checksum character value
		End If
		
		Weight = 1 ' Initialize the weight so that the value of CurrSet will be used
		GeneralEncode(Src)
		Code128Auto = Message ' Return the message
		
	End Function
	
	Public Function UCCEAN128(ByVal Src As String) As String
		
		' Setup the variables
		StrLen = Len(Src) ' Get the length of the source string
		Sum = 105 ' Initialize the sum with the START CODE C checksum character value 
		CurrSet = 3 ' Initialize the character set
		' Start C (value 105) followed by FNC1 (value 102, Chr(200)).
		Message = Chr(203) & Chr(200)
		
		Sum = Sum + 102 ' Adjust the checksum to reflect the inclusion of FNC1
		' FNC1 takes position 1, so the first data symbol has weight 2.
		Weight = 2 ' Initialize the weight so that Weight x value = 102, the weighted value of FNC1 for the checksum
		GeneralEncode(Src)
		UCCEAN128 = Message ' Return the message
		
	End Function
	
	''' <summary>
	''' Expects StrLen, Sum, Message, CurrSet and Weight to be set by the caller. It appends the
	''' data, the checksum and the stop symbol.
	''' </summary>
	Public Sub GeneralEncode(ByVal Src As String)
		
		Dim Switched As Boolean
		
		' Initialize the starting index of the source string
		i = 1
		Do While i <= StrLen
			CurrChar = Asc(Mid(Src, i, 1))
			Switched = False ' Initialize switched indicator
			
			' Look at the next two characters to check for a double-digit number
			If i + 1 <= StrLen Then
				NextChar = Asc(Mid(Src, i + 1, 1))
				If CurrChar >= 48 And CurrChar <= 57 And NextChar >= 48 And NextChar <= 57 Then
					' Encode two digits in Code Set C if both the current and next characters are numbers
					Dim TwoDigits As Integer
					' Two digits become one set C value, for example "42" gives 42, written as
					' Chr(74).
					TwoDigits = (CurrChar - 48) * 10 + (NextChar - 48)
					If CurrSet <> 3 Then
						Message = Message & Chr(197) ' Change to character set C
						' A switch symbol takes a position of its own, so it uses the current
						' weight before the data symbol does.
						Sum = Sum + (Weight * 99) ' Adjust the checksum do to switch to the Code Set C
						Weight = Weight + 1 ' Increase the weight to adjust for the next character added to the message
						CurrSet = 3 ' Set the current character set to C
					End If
					If TwoDigits = 0 Then
						Message = Message & Chr(192) ' Add the value to the message
					ElseIf TwoDigits > 0 And TwoDigits < 95 Then 
						Message = Message & Chr(TwoDigits + 32)
					Else
						Message = Message & Chr(TwoDigits + 98)
					End If
					Sum = Sum + (Weight * TwoDigits) ' Adjust the checksum
					i = i + 2 ' Increase the index of the source string to account for the two digits just evaluated
					Switched = True ' Set switched indicator
				End If
			End If
			
			' See if we changed the the index of the source string by finding and encoding a double-digit number
			If Not Switched Then
				If CurrChar >= 0 And CurrChar <= 31 Then
					If CurrSet <> 1 Then
						Message = Message & Chr(199) ' Change to character set A
						Sum = Sum + (Weight * 101) ' Adjust the checksum do to switch to the Code Set A
						Weight = Weight + 1 ' Increase the weight to adjust for the next character added to the message
						CurrSet = 1 ' Set the current character set to A
					End If
					' ASCII 31 has value 95 in set A. It needs Chr(193) because 95 is past the
					' value + 32 range.
					If CurrChar = 31 Then
						Message = Message & Chr(193) ' Add the value to the message
						Sum = Sum + (Weight * 95) ' Adjust the checksum
					Else
						' A control code c has value c + 64, for example tab (9) gives value 73,
						' written as Chr(105).
						Message = Message & Chr(CurrChar + 96) ' Add the value to the message
						Sum = Sum + (Weight * (CurrChar + 64)) ' Adjust the checksum
					End If
				Else
					If CurrSet <> 2 Then
						Message = Message & Chr(198) ' Change to character set B
						Sum = Sum + (Weight * 100) ' Adjust the checksum do to switch to the Code Set B
						Weight = Weight + 1 ' Increase the weight to adjust for the next character added to the message
						CurrSet = 2 ' Set the current character set to B
					End If
					' Space is value 0 and adds nothing to the sum.
					If CurrChar = 32 Then
						Message = Message & Chr(192) ' Add the value to the message
					ElseIf CurrChar = 127 Then
						Message = Message & Chr(193) ' Add the value to the message
						Sum = Sum + (Weight * 95) ' Adjust the checksum
					ElseIf CurrChar < 127 And CurrChar > 32 Then 
						Message = Message & Chr(CurrChar) ' Add the value to the message
						Sum = Sum + (Weight * (CurrChar - 32)) ' Adjust the checksum
					End If
				End If
				i = i + 1 ' Increase the index of the source string to account for the character just evaluated
			End If
			' This step raises the weight once for each data symbol. A switch symbol raised it
			' already inside its own branch.
			Weight = Weight + 1 ' Increase the weight to adjust for the next character added to the message
		Loop 
		
		' Calculate the final check sum modulator and add it to the message
		Sum = Sum Mod 103
		' Value 0 is written as Chr(192) and values 95 to 102 as value + 98, for example 100 gives
		' Chr(198).
		If Sum = 0 Then
			Message = Message & Chr(192)
		ElseIf Sum <= 94 Then 
			Message = Message & Chr(Sum + 32)
		Else
			Message = Message & Chr(Sum + 98)
		End If
		
		' Add the STOP code to the message
		Message = Message & Chr(204)
		
	End Sub
	
	Public Function Code128A(ByVal Src As String) As String
		
		' Setup the variables
		StrLen = Len(Src) ' Get the length of the source string
		Sum = 103 ' Initialize the sum with the START CODE A checksum character value 
		Message = "" & Chr(201) ' Insert the START CODE A character into the message
		Weight = 1 ' Initialize the weight so that the value of CurrSet will be used
		
		For i = 1 To StrLen
			CurrChar = Asc(Mid(Src, i, 1)) ' Get the value of the next character in the sourcec string
			If CurrChar = 32 Then
				Message = Message & Chr(192) ' Add the value to the message
			ElseIf CurrChar = 31 Then 
				Message = Message & Chr(193) ' Add the value to the message
				Sum = Sum + (Weight * 95) ' Adjust the checksum
			ElseIf CurrChar <= 95 And CurrChar > 32 Then 
				Message = Message & Chr(CurrChar) ' Add the value to the message
				Sum = Sum + (Weight * (CurrChar - 32)) ' Adjust the checksum
			ElseIf CurrChar >= 0 And CurrChar <= 31 Then 
				Message = Message & Chr(CurrChar + 96) ' Add the value to the message
				Sum = Sum + (Weight * (CurrChar + 64)) ' Adjust the checksum
			Else
				' Characters above 95 are not in set A. Code128Auto resets every field and
				' rebuilds the whole string, so the partial message is dropped.
				Message = Code128Auto(Src)
				Code128A = Message
				Exit Function
			End If
			Weight = Weight + 1 ' Increase the weight to adjust for the next character added to the message
		Next i
		
		' Calculate the final check sum modulator and add it to the message
		Sum = Sum Mod 103
		If Sum = 0 Then
			Message = Message & Chr(192)
		ElseIf Sum <= 94 Then 
			Message = Message & Chr(Sum + 32)
		Else
			Message = Message & Chr(Sum + 98)
		End If
		
		' Add the STOP code to the message
		Message = Message & Chr(204)
		Code128A = Message ' Return the message
		
	End Function
	
	Public Function Code128B(ByVal Src As String) As String
		
		' Setup the variables
		StrLen = Len(Src) ' Get the length of the source string 
		Sum = 104 ' Initialize the sum with the START CODE B checksum character value 
		Message = "" & Chr(202) ' Insert the START CODE B character into the message
		Weight = 1 ' Initialize the weight so that the value of CurrSet will be used
		
		For i = 1 To StrLen
			CurrChar = Asc(Mid(Src, i, 1)) ' Get the next character from the source string
			If CurrChar = 32 Then
				Message = Message & Chr(192) ' Add the value to the message
			ElseIf CurrChar = 127 Then 
				Message = Message & Chr(193) ' Add the value to the message
				Sum = Sum + (Weight * 95) ' Adjust the checksum
			ElseIf CurrChar < 127 And CurrChar > 32 Then 
				Message = Message & Chr(CurrChar) ' Add the value to the message
				Sum = Sum + (Weight * (CurrChar - 32)) ' Adjust the checksum
			Else
				' ASCII 0 to 31 and anything above 127 are not in set B, so the whole string is
				' handed to Code128Auto.
				Message = Code128Auto(Src)
				Code128B = Message
				Exit Function
			End If
			Weight = Weight + 1 ' Increase the weight to adjust for the next character added to the message
		Next i
		
		' Calculate the final check sum modulator and add it to the message
		Sum = Sum Mod 103
		If Sum = 0 Then
			Message = Message & Chr(192)
		ElseIf Sum <= 94 Then 
			Message = Message & Chr(Sum + 32)
		Else
			Message = Message & Chr(Sum + 98)
		End If
		
		' Add the STOP code to the message
		Message = Message & Chr(204)
		Code128B = Message ' Return the message
		
	End Function
	
	Public Function Code128C(ByVal Src As String) As String
		
		' Setup the variables
		StrLen = Len(Src) ' Get the length of the source string
		Sum = 105 ' Initialize the sum with the START CODE C checksum character value 
		Message = "" & Chr(203) ' Insert the START CODE C character into the message
		Weight = 1 ' Initialize the weight so that the value of CurrSet will be used
		
		i = 1 ' Initialize the index to the beginning of the source string
		Do While i <= StrLen
			CurrChar = Asc(Mid(Src, i, 1))
			
			If i + 1 <= StrLen Then
				NextChar = Asc(Mid(Src, i + 1, 1))
				If CurrChar >= 48 And CurrChar <= 57 And NextChar >= 48 And NextChar <= 57 Then
					
					Dim TwoDigit As Integer
					TwoDigit = (CurrChar - 48) * 10 + (NextChar - 48)
					If TwoDigit = 0 Then
						Message = Message & Chr(192) ' Add the value to the message
					ElseIf TwoDigit > 0 And TwoDigit < 95 Then 
						Message = Message & Chr(TwoDigit + 32)
					Else
						Message = Message & Chr(TwoDigit + 98)
					End If
					Sum = Sum + (Weight * TwoDigit)
					i = i + 2
					
				Else
					' A pair that is not two digits cannot stay in set C, so the whole string is
					' re-encoded automatically.
					Message = Code128Auto(Src)
					Code128C = Message
					Exit Function
				End If
			Else
				' A single trailing character is sent in set B: the CODE B switch (value 100)
				' takes one position, and the character takes the next.
				Message = Message & Chr(198) ' Add the CODE B character to the message
				Sum = Sum + (Weight * 100)
				Weight = Weight + 1
				
				If CurrChar = 32 Then
					Message = Message & Chr(192) ' Add the value to the message
				ElseIf CurrChar = 127 Then 
					Message = Message & Chr(193) ' Add the value to the message
					Sum = Sum + (Weight * 95) ' Adjust the checksum
				ElseIf CurrChar < 127 And CurrChar > 32 Then 
					Message = Message & Chr(CurrChar) ' Add the value to the message
					Sum = Sum + (Weight * (CurrChar - 32)) ' Adjust the checksum
				Else
					Message = Code128Auto(Src)
					Code128C = Message
					Exit Function
				End If
				i = i + 1
			End If
			Weight = Weight + 1 ' Increase the weight to adjust for the next character added to the message
		Loop 
		
		' Calculate the final check sum modulator and add it to the message
		Sum = Sum Mod 103
		If Sum = 0 Then
			Message = Message & Chr(192)
		ElseIf Sum <= 94 Then 
			Message = Message & Chr(Sum + 32)
		Else
			Message = Message & Chr(Sum + 98)
		End If
		
		' Add the STOP code to the message
		Message = Message & Chr(204)
		Code128C = Message ' Return the message
		
	End Function
End Class
