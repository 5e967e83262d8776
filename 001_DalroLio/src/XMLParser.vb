Option Strict Off
Option Explicit On 
Public Class XMLParser

#Region " declarations "
    Const xs = "<"
    Const xe = ">"
    Const xend = "</"
#End Region

#Region " Misc "
    Function XMLDeclaration() As String
        XMLDeclaration = "<?xml version=""1.0""?>"
    End Function
    Function Parse(ByVal XMLSource As String, ByVal XMLName As String, Optional ByVal Instance As Integer = 1, Optional ByVal sDefault As Object = "") As String
        'This function parses a XML-formatted string (XMLSource)
        '   Inputs
        '   XMLSource   -   string containing the data
        '   XMLName     -   XML tag to parse
        '   [Instance]  -   Instance of the XMLName ("<Item>1</Item><Item>2</Item>")
        '       If the XMLName is "Item" and we want 2, pass Instance = 2.  <Item>2</Item> is returned.
        '       Default is 1, and omitting Instance will return the first XMLName.
        '   [sDefault]  -   Default to show if the XMLName does not exist in the Stream.  Meaning, if <Item>
        '       or </Item> is not found, this value will be returned.
        '
        '   Examples:
        '       cXML = "<X><Y>hello</Y></X>"
        '       X = Parse(cXML,"Y")    'X = "hello"
        '       Note: the instance is not zero-offset. (first instance = 1)
        '   Assumptions:
        '       XMLNames may not contain attributes.
        '       The XML is valid - that is, no errors have been made during development.
        Dim Pat1 As String
        Dim i As Integer, j As Integer, k As Integer
        Dim iEnd As Integer
        Dim N As Integer
        Dim TagBeg As String, TagEnd As String
        '--- Local Setup
        iEnd = Len(XMLSource)

        TagBeg = xs & XMLName & xe
        TagEnd = xend & XMLName & xe
        '--- Find 1st Instance
        k = 1
        For i = 1 To Instance
            j = InStr(k, XMLSource, TagBeg)
            ' InStr returns 0 when the tag is absent, which fails this test because k is never
            ' below 1.
            If j >= k Then
                ' Each search starts after the previous opening tag, so occurrences are counted in
                ' document order.
                k = j + Len(TagBeg)
            Else
                Parse = sDefault
                Exit Function
            End If
        Next i
        j = k
        N = 1
        ' N is the nesting depth of XMLName, and the loop runs until it drops to zero.
        Do While N
            Pat1 = Mid(XMLSource, j, Len(TagEnd))
            If Pat1 = TagEnd Then
                N = N - 1
            ElseIf Left(Pat1, Len(TagBeg)) = TagBeg Then
                N = N + 1
            End If
            j = j + 1
            ' If no matching close tag is found before the end of the text, sDefault is returned.
            If j >= iEnd Then
                Parse = sDefault
                Exit Function
            Else
            End If
        Loop
        ' Worked example: for "<Y>hello</Y>", k = 4 and the scan stops with j = 10, one past the
        ' start of "</Y>", so the length is 10 - 4 - 1 = 5, giving "hello".
        Parse = Mid(XMLSource, k, j - k - 1)
    End Function
    Public Function Format(ByVal XMLName As String, ByVal XMLValue As Object) As String
        Select Case VarType(XMLValue)
            Case VariantType.Integer, _
                VariantType.Single, _
                VariantType.Double, _
                VariantType.Currency, _
                VariantType.Boolean, _
                VariantType.Decimal, _
                VariantType.Byte, _
                VariantType.Long
                ' Str pads non-negative numbers with a leading space, which Trim removes.
                Format = "<" & XMLName & ">" & Trim(Str(XMLValue)) & xend & XMLName & ">"
            Case VariantType.String, VariantType.Date, VariantType.Variant
                If VarType(XMLValue) = VariantType.String Then XMLValue = fReplaceAmp(XMLValue)
                Format = ("<" & XMLName & ">") + XMLValue + xend + XMLName + ">"
            Case Else
                ' Nothing and other unlisted types produce an empty element.
                Format = "<" & XMLName & "></" & XMLName & ">"
        End Select
    End Function
    Public Function fReplaceAmp(ByVal XMLValue As Object) As Object
        Dim i As Integer
        Dim sTemp As String

        sTemp = XMLValue
        ' With an empty input the loop never runs, so Nothing is returned rather than "".
        XMLValue = Nothing
        For i = 1 To Len(sTemp)
            If Mid(sTemp, i, 1) = "&" Then
                XMLValue = XMLValue & "&amp;"
            Else
                XMLValue = XMLValue & Mid(sTemp, i, 1)
            End If
        Next i
        fReplaceAmp = XMLValue
    End Function
#End Region
End Class
