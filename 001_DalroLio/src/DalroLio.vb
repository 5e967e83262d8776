' Gathers general helpers for a sales application: reading key=>value and key=value settings
' files, building SQL text fragments and running queries over a caller-supplied SqlConnection,
' splitting and padding strings, parsing command lines, listing and adding ODBC data sources
' through Win32 calls, keeping a registration key file, and emailing HTML sales reports. Most list
' results are 1-based arrays from BreakApart with element 0 left empty, and their callers loop
' from 1 to UBound. Command parsing runs from ExpandCommand into ParseString, which reads its own
' options through NextOptionNumber and NextOption. Settings go through fManageDefaults, which
' loads the whole file with fGetConfig before fGetKeyValue reads it or fPutKey rewrites it. The
' email path runs fSendPDASalesEmails, which gets SMTP settings from fGetEmailConfig, builds each
' body with fGetEmailBody and sends it with SendMailOneAttachment; fGetEmailConfig closes the
' shared connection, so fGetEmailBody reopens it.
Option Explicit On
Imports System.Text
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Mail

''' <summary>
''' Holds no instance fields, only declared constants, so every method works just on its arguments,
''' the files it opens by FreeFile number or path, and the SqlConnection the caller passes in.
''' </summary>
Public Class DalroLio
    'start API declaration
    Private Declare Function SQLDataSources Lib "ODBC32.DLL" (ByVal henv As IntPtr, ByVal fDirection As Short, ByVal szDSN As String, ByVal cbDSNMax As Short, ByRef pcbDSN As Short, ByVal szDescription As String, ByVal cbDescriptionMax As Short, ByRef pcbDescription As Short) As Short
    Private Declare Function SQLAllocEnv Lib "ODBC32.DLL" (ByRef env As IntPtr) As Short
    Private Declare Function SQLFreeEnv Lib "ODBC32.DLL" (ByVal env As IntPtr) As Short
    Private Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" (ByVal hwndParent As Integer, ByVal fRequest As Integer, ByVal lpszDriver As String, ByVal lpszAttributes() As Byte) As Integer
    ''' <summary>
    ''' ANSI entry point; lpString is a byte block of NUL-terminated entries closed by one more NUL,
    ''' which a marshaled String could cut short at its first NUL.
    ''' </summary>
    Private Declare Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString() As Byte, ByVal lpFileName As String) As Long
    ''' <summary>
    ''' The volume serial comes back through the ByRef UInt32; the two name buffers must be
    ''' preallocated strings of the sizes passed.
    ''' </summary>
    Private Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As UInt32, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer
    ''' <summary>
    ''' Auto marshaling picks the matching entry point; the StringBuilder receives the value with
    ''' its Capacity passed as nSize, and the return is the count of characters copied, 0 when the
    ''' key is missing and the default is empty.
    ''' </summary>
    Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    'end API declaration
    Public Structure tSysparms
        ''' <summary>
        ''' Filled only by fGetStoreConstants, which sets a field when its key appears in the
        ''' settings file; a field whose key is absent keeps Nothing.
        ''' </summary>
        Dim CompanyID As String
        Dim StaffDiscountReason As String
        Dim TranPDate As String
        Dim POSSystem As String
        Dim POSDirectory As String
        Dim HOSystem As String
        Dim HODirectory As String
        Dim TestorProduction As String
        Dim DefaultTill As String
        Dim TillIam As String
        Dim StoreIam As String
        Dim SysConnection As String
        Dim sNameSpace As String
        Dim POSHeader As String
        Dim POSTrailer As String
        Dim POSPrinterIni As String
        Dim ScannerIni As String
        Dim POSPrinterDevice As String
        Dim EmailFrom As String
        Dim SMTPServer As String
        Dim WEBPOSLOOKUPSKU As String
        Dim WEBPOSSCANCHAR As String
        Dim WEBPOSSCANPOS As String
        Dim WEBPOSREPORTSPWD As String
    End Structure

    ''' <summary>
    ''' SQL_SUCCESS keeps the GETDSNs loop going and SQL_FETCH_NEXT asks for the next source; the
    ''' ODBC_ codes are request numbers for SQLConfigDataSource and for the Select in the
    ''' profile-section writer, and vbAPINull is passed as a null window handle.
    ''' </summary>
    Const SQL_SUCCESS As Integer = 0
    Const SQL_FETCH_NEXT As Integer = 1
    Const ODBC_ADD_DSN As Short = 1 ' Add data source
    Const ODBC_CONFIG_DSN As Short = 2 ' Configure (edit) data source
    Const ODBC_REMOVE_DSN As Short = 3 ' Remove data source
    Const ODBC_ADD_SYS_DSN As Short = 4 ' Add system data source
    Const vbAPINull As Integer = 0 ' NULL Pointer

    ''' <summary>
    ''' Walks sValue one character at a time and, for type "N", keeps digits, dots and a minus only
    ''' in first position, so "-1,234.5a" gives "-1234.5" and "5-3" gives "53". Any other type, or
    ''' empty input, returns Nothing.
    ''' </summary>
    Function fTextMask(ByVal sType As String, ByVal sValue As String) As String
        'local declaration
        Dim sRet As String = Nothing
        Dim i As Integer
        'start
        For i = 1 To Len(sValue)
            Select Case sType
                Case "N"
                    If InStr("0123456789.", Mid(sValue, i, 1)) Then sRet = sRet & Mid(sValue, i, 1)
                    If i = 1 And Mid(sValue, i, 1) = "-" Then sRet = sRet & Mid(sValue, i, 1)
            End Select
        Next
        fTextMask = sRet
    End Function

    ''' <summary>
    ''' DBNull becomes "N/A"; anything else goes through implicit conversion to String, and a value
    ''' that cannot convert is caught and also gives "N/A".
    ''' </summary>
    Function fCheckNull(ByVal sInp As Object) As String
        'local declaration

        'start
        Try
            If IsDBNull(sInp) Then fCheckNull = "N/A" : Exit Function
            fCheckNull = sInp
        Catch
            fCheckNull = "N/A"
        End Try

    End Function

    ''' <summary>
    ''' Reads a fixed settings path on the current drive line by line and lets fUnpickIniRow fill
    ''' each field of the returned structure. A missing file returns the structure with every field
    ''' Nothing. Each line is tested against every token, so a key repeated later in the file
    ''' overwrites the earlier value.
    ''' </summary>
    Function fGetStoreConstants() As tSysparms

        'local declaration
        Dim fH As Integer
        Dim sFileName As String
        Dim sLine As String

        'start

        sFileName = "\VALBERO\sysconstants.ini"
        fH = FreeFile()

        ' Dir returns an empty string for a missing file, which equals Nothing in a VB string
        ' comparison.
        If Dir(sFileName) = Nothing Then Exit Function

        FileOpen(fH, sFileName, OpenMode.Input, OpenAccess.Read, OpenShare.Default)
        If Not EOF(fH) Then
            Do While Not EOF(fH)
                sLine = LineInput(fH)
                ' Each field is passed ByRef and changes only when the line holds that token;
                ' tokens match anywhere in the line and are case-sensitive.
                fUnpickIniRow(sLine, "Connection=>", fGetStoreConstants.SysConnection)
                fUnpickIniRow(sLine, "CompanyID=>", fGetStoreConstants.CompanyID)

                fUnpickIniRow(sLine, "Pospath=>", fGetStoreConstants.POSDirectory)

                fUnpickIniRow(sLine, "TillIam=>", fGetStoreConstants.TillIam)
                fUnpickIniRow(sLine, "StoreIam=>", fGetStoreConstants.StoreIam)
                fUnpickIniRow(sLine, "NameSpace=>", fGetStoreConstants.sNameSpace)
                fUnpickIniRow(sLine, "POSHeader=>", fGetStoreConstants.POSHeader)
                fUnpickIniRow(sLine, "POSTrailer=>", fGetStoreConstants.POSTrailer)
                fUnpickIniRow(sLine, "POSPrinterIni=>", fGetStoreConstants.POSPrinterIni)
                fUnpickIniRow(sLine, "ScannerIni=>", fGetStoreConstants.ScannerIni)
                fUnpickIniRow(sLine, "POSPrinterDevice=>", fGetStoreConstants.POSPrinterDevice)
                fUnpickIniRow(sLine, "EmailFrom=>", fGetStoreConstants.EmailFrom)
                fUnpickIniRow(sLine, "SMTPServer=>", fGetStoreConstants.SMTPServer)
                fUnpickIniRow(sLine, "WEBPOSLOOKUPSKU=>", fGetStoreConstants.WEBPOSLOOKUPSKU)
                fUnpickIniRow(sLine, "WEBPOSSCANCHAR=>", fGetStoreConstants.WEBPOSSCANCHAR)
                fUnpickIniRow(sLine, "WEBPOSSCANPOS=>", fGetStoreConstants.WEBPOSSCANPOS)
                fUnpickIniRow(sLine, "WEBPOSREPORTSPWD=>", fGetStoreConstants.WEBPOSREPORTSPWD)

            Loop
        End If
        FileClose(fH)

    End Function

    ''' <summary>
    ''' Copies whatever follows the token to the end of the line, trimmed. For "  TillIam=&gt; 003 "
    ''' and token "TillIam=&gt;" the token starts at 3, the value at 12, and sOutput becomes "003".
    ''' With no token, sOutput is left as it was.
    ''' </summary>
    Sub fUnpickIniRow(ByVal sInput As String, ByVal sToken As String, ByRef sOutput As String)
        'local declaration

        'start

        If InStr(sInput, sToken) Then
            sOutput = Trim(Mid(sInput, InStr(sInput, sToken) + Len(sToken)))
        End If
    End Sub

    ''' <summary>
    ''' Formats the date as day-first text and converts it back to Date through implicit conversion,
    ''' which drops the time of day.
    ''' </summary>
    Function fCreateDate(ByVal dInDate As Date) As Date
        'local declaration

        'start


        fCreateDate = Format(dInDate, "dd/MM/yyyy")


    End Function

    ''' <summary>
    ''' Returns the next transaction key for a company, store and till by taking the highest TransID
    ''' stored for them and adding one; any exception gives Nothing. The query is built before sTill
    ''' is padded, so the lookup uses the till exactly as passed.
    ''' </summary>
    Function fGetNewHeaderKey(ByVal sCompany As String, ByVal sStoreCode As String, ByVal dPostingDate As Date, ByVal sTransID As String, ByVal sTill As String, ByVal cConn As SqlClient.SqlConnection, ByVal dsThead As DataSet) As String
        'local declaration
        Dim strSQL As String
        Dim RSSh As SqlClient.SqlDataReader = Nothing
        Dim sNewKey As String = Nothing
        Dim Adp As SqlClient.SqlDataAdapter
        Dim r As DataRow

        'start

        Try

            ' Quotes inside the values are doubled so they stay inside the string literals;
            ' ordering TransID descending with TOP 1 yields the highest key.
            strSQL = "SELECT TOP 1 Company_ID, StoreCode, PostingDate, TransID, Till FROM tTransHeader WHERE Company_ID = '" & Replace(sCompany, "'", "''") & "' AND StoreCode = '" & Replace(sStoreCode, "'", "''") & "' AND Till = '" & Replace(sTill, "'", "''") & "' ORDER BY TransID DESC"


            ' Pads the till to three digits, so "3" becomes "003" and "1234" is cut to "234".
            sTill = Right("000" & sTill, 3)

            For Each r In fExADONET(strSQL, cConn, "tTransHeader").Tables.Item("tTransHeader").Rows
                ' TOP 1 returns at most one row. ToString + 1 adds numerically because Option
                ' Strict is off; the key is the till's three digits and eight more, so the next
                ' one is padded back to eleven.
                sNewKey = Format(r("TransID").ToString + 1, "0000000000#")
            Next
            ' No earlier header for this till: the first key is the padded till and eight zeros,
            ' "3" giving "00300000000".
            If sNewKey = Nothing Then sNewKey = sTill & "00000000"
            fGetNewHeaderKey = sNewKey
        Catch
            fGetNewHeaderKey = Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Runs a SELECT on cConn and returns a new DataSet whose one table is named sTable. Fill opens
    ''' a closed connection and closes it again, and leaves an open one open; errors are not caught
    ''' and reach the caller.
    ''' </summary>
    Function fExADONET(ByVal strsh As String, ByVal cConn As SqlClient.SqlConnection, ByVal sTable As String) As DataSet

        'local variable
        Dim mydbcommand As New SqlClient.SqlCommand(strsh, cConn)
        Dim myadapter As SqlClient.SqlDataAdapter
        Dim ds As DataSet

        'start
        mydbcommand.CommandTimeout = 30
        myadapter = New SqlClient.SqlDataAdapter
        myadapter.SelectCommand = mydbcommand
        ds = New DataSet
        myadapter.Fill(ds, sTable)

        fExADONET = ds
    End Function

    ''' <summary>
    ''' Splits sIn on sOld with BreakApart and joins the pieces back with sNew, so "a,b,c" with ","
    ''' and ";" gives "a;b;c". A trailing delimiter is lost, "a,b," giving "a;b", and empty input
    ''' gives Nothing. Errors show a message box and return Nothing.
    ''' </summary>
    Function fReplaceString(ByVal sIn As String, ByVal sOld As String, ByVal sNew As String) As String
        'local declaration
        Dim vtemp As String
        Dim sRet() As String
        Dim i As Integer

        'start
        Try
            sRet = BreakApart(sIn, sOld)
            vtemp = Nothing
            For i = 1 To UBound(sRet)
                If i <> UBound(sRet) Then
                    vtemp = vtemp & sRet(i) & sNew
                Else
                    vtemp = vtemp & sRet(i)
                End If
            Next

            fReplaceString = vtemp

        Catch ex As Exception
            MsgBox("fReplaceString=" & Err.Number & "-" & Err.Description)
            fReplaceString = Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Scans sInbuf once and grows the result with ReDim Preserve as each piece is found, so UBound
    ''' of the result equals the piece count.
    ''' </summary>
    Public Function BreakApart(ByVal sInbuf As String, ByVal sDelimiter As String) As String()

        Dim vStart As Integer = 1
        Dim vEnd As Integer
        Dim cLastChar As String
        Dim vCount As Integer
        Dim i As Integer
        Dim astrReturn(0) As String

        'start

        i = 1
        For i = i To Len(sInbuf)
            ' Pieces are 1-based and element 0 is never filled. "a,b,c" gives a, b, c, and
            ' "a,,b" gives a, "", b. Empty input returns only element 0.
            If Mid(sInbuf, i, Len(sDelimiter)) = sDelimiter Or i = Len(sInbuf) Then
                vCount = vCount + 1
                ' At the end of the input the last character belongs to the final piece unless it
                ' is the delimiter itself; then the piece stops before it and no empty piece
                ' follows, so "a,b," gives only a and b, and "," alone gives one empty piece.
                If i = Len(sInbuf) And Mid(sInbuf, i, 1) = sDelimiter = False Then
                    vEnd = i
                Else
                    vEnd = i - 1
                End If

                ReDim Preserve astrReturn(vCount)
                astrReturn(vCount) = Mid(sInbuf, vStart, vEnd - vStart + 1)
                ' The next piece begins just past the delimiter, so a two-character delimiter
                ' skips two characters.
                vStart = i + Len(sDelimiter)
            End If
        Next

        BreakApart = astrReturn
    End Function

    ''' <summary>
    ''' Compares the upper-cased input with a fixed list; there is no trimming or dot handling, so
    ''' "mrs" passes but "Mr." and " MR" do not.
    ''' </summary>
    Public Function fTitle(ByVal s As String) As Boolean
        'validates some common titles
        s = UCase(s)
        Select Case s
            Case "MR"
                Return True
            Case "MRS"
                Return True
            Case "DR"
                Return True
            Case "MISS"
                Return True
            Case "MASTER"
                Return True
            Case "MS"
                Return True
            Case "SIR"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Splits the comma list of exempt control names and walks the form's top-level Controls.
    ''' Action "D" disables every control not in the list; any other action enables them, skipping
    ''' controls whose type is exactly Label. Controls nested inside containers are not visited.
    ''' </summary>
    Public Function fEnableDisableCtrls(ByVal sCtrlAction As String, ByVal sEnableControls As String, ByVal sForm As Object) As Boolean
        'local declaration
        Dim i As Integer
        Dim sControls() As String

        'start

        sControls = BreakApart(sEnableControls, ",")

        ' Counts from 1 to Count and indexes with i - 1 because Controls is zero-based; the form
        ' is late-bound, so a missing member fails only at run time.
        For i = 1 To sForm.Controls.Count
            If Not fCheckCtrlEnabled(sForm.Controls.Item(i - 1).Name, sControls) Then
                If sCtrlAction = "D" Then
                    sForm.Controls.Item(i - 1).Enabled = False
                Else
                    ' Matches the full type name, so a class derived from Label is not excluded.
                    If sForm.Controls.Item(i - 1).GetType.FullName <> "System.Windows.Forms.Label" Then
                        sForm.Controls.Item(i - 1).Enabled = True
                    End If
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Exact, case-sensitive linear search from index 1, skipping the empty element 0 that
    ''' BreakApart leaves; "txtA,txtB" makes txtA and txtB exempt.
    ''' </summary>
    Private Function fCheckCtrlEnabled(ByVal sCtrlName As String, ByVal s() As String) As Boolean

        'local declaration
        Dim i As Integer

        'start
        For i = 1 To UBound(s)
            If sCtrlName = s(i) Then
                fCheckCtrlEnabled = True : Exit Function
            End If
        Next i
        'not found
        fCheckCtrlEnabled = False

    End Function
    'right and left pad 
    Public Function fPad(ByVal sInp As String, ByVal iLen As Integer, ByVal sTyp As String) As String
        'local declaration
        Dim str1 As String

        'start
        If iLen = 0 Then
            ' A zero length returns the input untouched for every mode.
            fPad = sInp
            Exit Function
        End If

        ' "PR" pads on the right or cuts to iLen ("ab",5 gives "ab   ", "abcdef",3 gives "abc");
        ' "PL" right-aligns and keeps the rightmost iLen ("ab",5 gives "   ab", "abcdef",3 gives
        ' "def"). "$" formats Val(sInp) as currency, drops the first formatted character and
        ' right-aligns the rest after a "$": where 12.5 formats as "$12.50", iLen 10 gives "$
        ' 12.50". A formatted value longer than iLen - 1 hands StrDup a negative count, which
        ' throws. Unknown modes return Nothing.
        Select Case sTyp
            Case "PR"
                fPad = Mid(sInp & Space(iLen), 1, iLen)
            Case "PL"
                fPad = Right(Space(iLen) & sInp, iLen)
            Case "$"
                str1 = Mid(Format(Val(sInp), "c"), 2)
                fPad = "$" & Right(StrDup(iLen - 1 - Len(str1), " ") & str1, iLen - 1)
            Case Else
                fPad = Nothing
        End Select

    End Function

    ''' <summary>
    ''' Shows sMess with the current Err.Description, so it reports the last error raised; level "0"
    ''' is the only one handled, any other level just shows its number, and the result is False.
    ''' </summary>
    Public Function fError(ByVal sMess As String, ByVal sLevel As String) As Boolean
        'not declared as false as only for mssg

        Select Case sLevel
            Case "0"
                MsgBox(sMess & "-" & Err.Description)
            Case Else
                MsgBox("error level not support yet=" & sLevel)
        End Select
    End Function

    ''' <summary>
    ''' Copies every character except the double quote, so ab"c becomes abc; empty input returns
    ''' Nothing.
    ''' </summary>
    Public Function fStripQ(ByVal sIn As String) As String

        'local declaration
        Dim i As Integer
        Dim sRet As String

        Try

            sRet = Nothing
            For i = 1 To Len(sIn)
                If Mid(sIn, i, 1) = """" Then
                    Continue For
                Else
                    sRet = sRet & Mid(sIn, i, 1)
                End If
            Next

            fStripQ = sRet
        Catch ex As Exception
            fStripQ = Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Upper-cases and trims the command, splits it into words with ParseString, then cuts each
    ''' word before every "/" after its first character. Pieces starting with "/" become options and
    ''' the rest positional parameters, both stored from index 1 and grown with ReDim Preserve, so
    ''' an array that gets no entries is left as passed. "copy a.txt /q /out=x" gives Param COPY,
    ''' A.TXT and Opt Q with an empty value and OUT with value X; "FILE/X" gives Param FILE and Opt
    ''' X.
    ''' </summary>
    Public Sub ExpandCommand(ByVal incommand As String, ByRef Param() As String, ByRef Opt() As String, ByRef OptParam() As String)
        Dim Pi As Integer
        Dim Oi As Integer
        Dim Pp As Integer
        Dim Op As Integer
        Dim Osrt As Integer
        Dim itot As Integer
        Dim WorkStr As String
        Dim Bit As String

        Pi = 0
        Oi = 0


        incommand = RTrim(LTrim(UCase(incommand)))
        Dim sInc() As String
        ReDim Preserve sInc(0)
        ' An empty option string keeps ParseString's separator at a space; quoted spans stay whole
        ' words and keep their quotes.
        ParseString(incommand, sInc, "")
        itot = UBound(sInc)
        For Pp = 1 To itot
            WorkStr = sInc(Pp)
            Do While WorkStr <> ""
                ' Searching from position 2 skips the word's own leading "/", so "/A/B=1" splits
                ' into "/A" and "/B=1".
                Op = InStr(2, WorkStr, "/")
                If Op <> 0 Then 'we have another option so cut it and skip it so we can check the next command
                    Bit = Left(WorkStr, Op - 1)
                    WorkStr = Mid(WorkStr, Op)
                Else
                    Bit = WorkStr
                    WorkStr = ""
                End If
                If Left(Bit, 1) = "/" Then
                    'an option param - strip out leading '/' and separate key
                    Oi = Oi + 1
                    ReDim Preserve Opt(Oi) 'start from 1
                    ReDim Preserve OptParam(Oi)
                    Osrt = InStr(Bit, "=")
                    ' "=" is tried first, so "/X-Y=Z" gives name X-Y and value Z, while "/D-5"
                    ' gives D and 5; with neither, the whole text after "/" is the name and the
                    ' value is empty.
                    If Osrt = 0 Then Osrt = InStr(Bit, "-") 'let them use either of the two
                    If Osrt <> 0 Then
                        Opt(Oi) = Mid(Bit, 2, Osrt - 2)
                        OptParam(Oi) = Mid(Bit, Osrt + 1)
                    Else
                        Opt(Oi) = Mid(Bit, 2)
                        OptParam(Oi) = ""
                    End If
                Else
                    ' parameter - number of parameters is insignificant
                    Pi = Pi + 1
                    ReDim Preserve Param(Pi)
                    Param(Pi) = Bit
                End If
            Loop
        Next

    End Sub 'ExpandCommand

    ''' <summary>
    ''' Splits WordSt into Words(1..n) on a separator that defaults to a space. InOpt is first read
    ''' as an option list: "~D=c" sets the separator to c and "~T" sets it to "~", and other options
    ''' are ignored. Runs of spaces yield no empty words, but with any other separator "a~~b" gives
    ''' a, an empty word and b. Text between double quotes stays one word with its quotes.
    ''' </summary>
    Public Sub ParseString(ByVal WordSt As String, ByRef Words() As String, ByVal InOpt As String)

        Dim curchar As String = " " 'default to space
        Dim lastword As Integer
        Dim cword As String
        Dim Opt As String
        Dim cur As Integer
        Dim nidx As Integer
        Dim i As Integer
        Dim cpos As Integer
        Opt = InOpt
        Do
            ' Each pass consumes one option from Opt and maps it to its slot in the list: "D=" is
            ' 1 and "T" is 2, 0 is an unknown option and -1 means Opt is used up, which ends the
            ' loop. With InOpt "~D=," the name is cut to two characters "D=", the value is "," and
            ' the separator becomes a comma.
            Select Case NextOptionNumber("~D=~T~~", Opt, cword, "~", " ", 2)
                Case -1
                    Exit Do
                Case 0  ' no more options
                Case 1
                    curchar = Left(cword, 1)
                Case 2
                    curchar = "~"
            End Select
        Loop

        ' Any earlier contents are dropped; element 0 stays empty and words start at 1.
        ReDim Words(0)
        i = 0

        If WordSt = "" Then
            Exit Sub
        End If
        cur = 0
        lastword = 1 'start of string 
        nidx = 0
        ' nidx holds the position of the next double quote, or one past the end when none is left.
        SetQuote(nidx, WordSt)
        Do
            cur = InStr(cur + 1, WordSt, curchar)
            If cur = 0 Then 'end of string 
                cword = Mid(WordSt, lastword)
                If cword = "" And curchar = " " Then
                    Exit Do
                End If
                i = i + 1
                ReDim Preserve Words(i)
                Words(i) = cword
                Exit Sub
            End If
            ' A separator after the next quote means a quoted span starts first: cur jumps to the
            ' closing quote and nidx moves on to the quote after it, so separators inside quotes
            ' never split. For a "b c" d the words are a, "b c" and d.
            If nidx < cur Then 'do we need to look for the next quote
                SetQuote(nidx, WordSt)
                cur = nidx
                SetQuote(nidx, WordSt)
            Else
                ' A word is added when it has length, or always when the separator is not a space,
                ' which is how empty fields between two separators survive.
                If cur - lastword > 0 Or curchar <> " " Then
                    'add a word
                    i = i + 1
                    ReDim Preserve Words(i)
                    Words(i) = Mid(WordSt, lastword, cur - lastword)
                End If
                lastword = cur + 1
            End If
        Loop
    End Sub 'ParseString

    ''' <summary>
    ''' Appending a quote guarantees a hit, so with no quote left q becomes Len(WordSt) + 1, past
    ''' every separator; "abc" searched from 0 gives 4.
    ''' </summary>
    Private Sub SetQuote(ByRef q As Integer, ByRef WordSt As String)
        q = InStr(q + 1, WordSt & """", """")

    End Sub 'SetQuote

    ''' <summary>
    ''' Takes the next option from Opt, which must begin at or before an optdelim; it returns the
    ''' option name, puts its value in parm, and leaves in Opt the rest from the next delimiter on.
    ''' The name ends at the first parmdelim within maxlen + 1 characters or at an opening bracket,
    ''' and is otherwise cut to maxlen with the remainder becoming the value. An optdelim ends the
    ''' option only outside brackets, and an Opt with no further optdelim returns an empty name.
    ''' </summary>
    Private Function NextOption(ByRef Opt As String, ByRef parm As String, ByVal optdelim As String, ByVal parmdelim As String, ByVal maxlen As Integer) As String
        Dim brcount As Integer
        Dim nsrt As Integer
        Dim nlen As Integer
        Dim nbrk As Integer
        Dim sbrk As String
        Dim nopt As String
        Dim idx As Integer
        Dim cdown As String
        Dim sParm As String

        idx = InStr(Opt & optdelim, optdelim)
        parm = ""
        Opt = Mid(Opt, idx + 1)
        If Len(Opt) = 0 Then 'no more options
        Else
            sParm = parmdelim & optdelim & "([{)]}"
            cdown = ""
            For idx = 1 To Len(Opt)
                ' InStr - 2 classifies the character against parmdelim, optdelim and the six
                ' brackets: -1 for parmdelim, 0 for optdelim, 1 to 3 for an opening bracket, 4 to
                ' 6 for a closing one and -2 for any other character.
                nbrk = InStr(sParm, Mid(Opt, idx, 1)) - 2
                Select Case nbrk
                    Case 0 'delimiter end of option
                        If Len(cdown) = 0 Then
                            Exit For
                        Else
                            Continue For
                        End If
                    Case -1 ' any other character
                        If nsrt = 0 Then
                            If idx <= maxlen + 1 Then
                                If Len(cdown) = 0 Then
                                    nsrt = idx + 1
                                    nlen = idx - 1
                                End If
                            End If
                        End If
                    Case -2 'future expansion
                    Case 1, 2, 3
                        ' cdown stacks one marker per open bracket, newest first; a closing
                        ' bracket drops everything up to its matching marker, and an empty cdown
                        ' means the scan is outside all brackets.
                        cdown = Chr(nbrk) & cdown
                        If nsrt = 0 Then
                            nsrt = idx
                            nlen = idx - 1
                        End If
                    Case Else
                        cdown = Mid(cdown, InStr(cdown, Chr(nbrk - 3)) + 1)
                End Select
            Next idx

            ' No parameter delimiter or bracket was met, so the whole option is its name and the
            ' value is empty; the length check below then cuts names longer than maxlen and turns
            ' the rest into the value.
            If nsrt = 0 Then
                nsrt = idx
                nlen = idx - 1
            End If

            If nlen > maxlen Then
                nsrt = maxlen + 1
                nlen = maxlen
            End If
            '// Pick up the options and if the start is a bracket then strip the opposite end bracket 
            NextOption = Left(Opt, nlen)
            nbrk = idx - nsrt
            parm = Mid(Opt, nsrt, nbrk)
            Opt = Mid(Opt, idx)
            ' A value wrapped in a matching pair such as (x) or [x] loses the pair.
            If nbrk <> 0 Then
                idx = InStr("([{)]}", Left(parm, 1))
                If idx Then
                    If idx = InStr("([{)]}", Right(parm, 1)) - 3 Then
                        parm = Mid(parm, 2, nbrk - 2)
                    End If
                End If
            End If
        End If

    End Function 'NextOption

    ''' <summary>
    ''' Upper-cases the option name and looks it up as delimiter, name, delimiter in OptList, whose
    ''' entries each take maxlen + 1 characters with short names padded by the delimiter. (nidx +
    ''' maxlen) \ (maxlen + 1) turns the position into a 1-based entry number: in "~D=~T~~" with
    ''' maxlen 2, "T" is found at 4 and (4 + 2) \ 3 gives 2, while a missing name (position 0) gives
    ''' 0.
    ''' </summary>
    Public Function NextOptionNumber(ByVal OptList As String, ByRef Opt As String, ByRef parm As String, ByVal optdelim As String, ByVal parmdelim As String, ByVal maxlen As Integer) As Integer
        Dim nopt As String
        Dim nidx As Integer
        '// this sub uses NextOption to scan through a string of options and find a particular one
        '// output : optnum contains the 'index' no of the option found

        nopt = UCase(NextOption(Opt, parm, optdelim, parmdelim, maxlen))
        ' An empty name, as when Opt has no further delimiter, is reported as -1.
        If Len(nopt) <> 0 Then
            nidx = InStr(OptList, optdelim & nopt & optdelim)
            NextOptionNumber = (nidx + maxlen) \ (maxlen + 1)
        Else
            NextOptionNumber = -1
        End If

    End Function 'NextOptionNumber

    ''' <summary>
    ''' Cuts at the first NUL, as left in fixed-length API buffers, then trims: "abc  " followed by
    ''' a NUL and "xx" gives "abc".
    ''' </summary>
    Public Function supertrim(ByVal a As String) As String
        Dim pos As Integer
        pos = InStr(a, Chr(0))
        If pos Then
            supertrim = Trim(Left(a, pos - 1))

        Else
            supertrim = Trim(a)
        End If

    End Function
    ''' <summary>
    ''' Drops every "$" and ",", so "$1,234.50" gives "1234.50"; other symbols and spaces stay.
    ''' Nothing or an empty string is first set to 0, so it returns "0".
    ''' </summary>
    Function fFixNumeric(ByVal sIn As String) As String

        Dim i As Integer
        Dim sReturn As String = Nothing

        If sIn = Nothing Then sIn = 0
        For i = 1 To Len(sIn)
            If Mid(sIn, i, 1) <> "$" And Mid(sIn, i, 1) <> "," Then
                sReturn = sReturn & Mid(sIn, i, 1)
            End If
        Next
        fFixNumeric = sReturn
    End Function

    ''' <summary>
    ''' Concatenates s i times, "ab" and 3 giving "ababab"; an i of 0 or less leaves sTemp unset and
    ''' returns Nothing.
    ''' </summary>
    Function fString(ByVal i As Integer, ByVal s As String) As String

        Dim i2 As Integer
        Dim sTemp As String
        Try
            For i2 = 1 To i
                sTemp = sTemp + s
            Next

            fString = sTemp

        Catch
            fString = Nothing
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Late-bound on a list whose items expose value and text; selects the first item whose trimmed
    ''' value equals sInp exactly, then copies that item's value and text onto SelectedItem. sInp
    ''' itself is not trimmed, and no match leaves the selection as it was.
    ''' </summary>
    Sub fFindSetListbyValue(ByVal sInp As String, ByRef oList As Object)
        Dim i As Integer
        For i = 0 To oList.Items.Count - 1
            If sInp = (Trim(oList.Items(i).value)) Then

                oList.SelectedIndex = i
                oList.SelectedItem.value = oList.Items(i).value
                oList.SelectedItem.text = oList.Items(i).text
                Exit Sub
            End If
        Next
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns a SQL "between" clause whose lower bound is dFromDate at 00:00:00 and upper bound
    ''' dToDate at 23:59:59, both as yyyy-MM-dd text inside CONVERT with style 102, so both end days
    ''' are included whatever times the arguments carry. fGetEmailBody appends it after a column
    ''' name.
    ''' </summary>
    Function formatSQLDatecheck(ByVal dFromDate As Date, ByVal dToDate As Date, Optional ByVal bStartCheck As Boolean = False) As String

        'local declaration
        Dim sFromFullDate As Object
        Dim sToFullDate As Object
        'start
        If IsDate(dFromDate) = False Then dFromDate = DateAdd(DateInterval.Year, -1, Today)
        If IsDate(dToDate) = False Then dToDate = DateAdd(DateInterval.Year, -1, Today)
        If bStartCheck Then
            ' With bStartCheck, a Date left at its default compares equal to the midnight-only
            ' literal and is replaced by the fixed floor date so the range has a real start.
            If dFromDate = "12:00:00 AM" Then
                ' means no date entered !
                dFromDate = "1/1/1900"
            End If
        End If

        sFromFullDate = Format(dFromDate, "yyyy-MM-dd") & " " & "00:00:00"
        sToFullDate = Format(dToDate, "yyyy-MM-dd") & " " & "23:59:59"

        formatSQLDatecheck = "between CONVERT(DATETIME,'" & sFromFullDate & "', 102) and CONVERT(DATETIME,'" & sToFullDate _
            & "', 102)"

    End Function

    ''' <summary>
    ''' Gives a CONVERT fragment for midnight of dInDate's day, padded with a space on each side so
    ''' it can be spliced between other SQL words.
    ''' </summary>
    Function formatintoSQLDate(ByVal dInDate As Date) As String

        'local declaration
        Dim sFromFullDate As Object
        'start
        If IsDate(dInDate) = False Then dInDate = Today
        sFromFullDate = Format(dInDate, "yyyy-MM-dd")

        formatintoSQLDate = " CONVERT(DATETIME,'" & sFromFullDate & "', 102) "

    End Function

    ''' <summary>
    ''' Doubles each single quote for use inside a SQL string literal, "O'Brien" giving "O''Brien";
    ''' every other character is copied as is, and empty input returns Nothing. The return type is
    ''' undeclared, so the result is an Object holding a String.
    ''' </summary>
    Function fFormatStringSQLCompliant(ByVal sInStr As String)

        'local declaration
        Dim sRstring As String
        Dim j As Integer

        'start

        sRstring = Nothing
        For j = 1 To Len(sInStr)
            If Mid(sInStr, j, 1) = "'" Then
                sRstring = sRstring & "''"
            ElseIf Mid(sInStr, j, 1) = "&" Then
                sRstring = sRstring & "&"
            Else
                sRstring = sRstring & Mid(sInStr, j, 1)
            End If
        Next

        fFormatStringSQLCompliant = sRstring

    End Function
    'this routine brings back the help file for a particular program name.
    Function fDisplayHelp(ByVal sProgramName As String) As String


        'local declaration
        Dim sFileName As String
        Dim fH As Integer
        Dim sLine As String

        'start
        Try

            ' The help text is the whole file named after the program in a fixed help folder, each
            ' line followed by CRLF; a missing file returns Nothing, and an error returns whatever
            ' was read so far.
            sFileName = "\VALBERO\Help\" & sProgramName & ".hlp"
            fH = FreeFile()
            fDisplayHelp = Nothing
            If Dir(sFileName) = Nothing Then Exit Function

            FileOpen(fH, sFileName, OpenMode.Input, OpenAccess.Read, OpenShare.Default)
            If Not EOF(fH) Then
                Do While Not EOF(fH)
                    sLine = LineInput(fH)
                    fDisplayHelp = fDisplayHelp & sLine & vbCrLf
                Loop
            End If
            FileClose(fH)
            Exit Function
        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Splits the connection string on ";" and returns the text after the first "=" of the first
    ''' part containing "initial catalog=" in any case, so "Data Source=s;Initial Catalog=Shop"
    ''' gives "Shop". Spaces around the "=" stop the match, and no match gives "N/A".
    ''' </summary>
    Function fGetCatalogue(ByVal sSysConnection As String) As String

        'local declaration
        Dim i As Integer
        Dim sConn() As String

        'start
        Try
            fGetCatalogue = Nothing
            sConn = BreakApart(sSysConnection, ";")
            For i = 1 To UBound(sConn)
                If InStr(LCase(sConn(i)), "initial catalog=") Then
                    fGetCatalogue = Mid(sConn(i), InStr(sConn(i), "=") + 1)
                    Exit Function
                End If

            Next
            fGetCatalogue = "N/A"

        Catch
        End Try


    End Function

    ''' <summary>
    ''' Runs strsh as a non-query on the command's connection, opening it when closed and closing it
    ''' afterwards even if the caller had opened it. Success returns True converted to the string
    ''' "True"; failure returns the error text and leaves the connection as the failure left it.
    ''' </summary>
    Public Function fExecSQLCommand(ByVal strsh As String, ByVal mycommand As SqlClient.SqlCommand) As String

        'local variable
        Dim s As String

        'start
        Try
            mycommand.CommandText = strsh
            If mycommand.Connection.State = ConnectionState.Closed Then mycommand.Connection.Open()
            mycommand.ExecuteNonQuery()
            mycommand.Connection.Close()
            fExecSQLCommand = True
        Catch ex As Exception
            fExecSQLCommand = Err.Description
        End Try

    End Function

    ''' <summary>
    ''' sTyp "GET" reads sKey into sKeyValue, Nothing when absent; "PUT" stores sKeyValue under sKey
    ''' and rewrites the file named sAppName plus ".config.ini". Keys match exactly and
    ''' case-sensitively, and errors are swallowed.
    ''' </summary>
    Function fManageDefaults(ByVal sAppName As String, ByVal sTyp As String, ByVal sKey As String, ByRef sKeyValue As String) As Boolean

        'local declaration
        Dim sKeys() As String
        Dim sKeyValues() As String

        'start
        Try
            ' fGetConfig counts entries from 1 while growing from UBound, so the arrays must start
            ' as a single empty element to keep keys and values aligned.
            ReDim sKeys(0)
            ReDim sKeyValues(0)

            fGetConfig(sAppName, sKeys, sKeyValues)

            Select Case sTyp
                Case "GET"
                    sKeyValue = fGetKeyValue(sKey, sKeys, sKeyValues)
                Case "PUT"
                    If fPutKey(sAppName, sKey, sKeyValue, sKeys, sKeyValues) = False Then
                        Exit Function
                    End If
                Case Else
                    MsgBox("Invalid type for manage defaults")
            End Select

        Catch ex As Exception
        Finally
        End Try


    End Function

    ''' <summary>
    ''' Returns the value of the first key equal to sKey, so a key listed twice in the file reads as
    ''' its first value.
    ''' </summary>
    Function fGetKeyValue(ByVal sKey As String, ByVal sKeys() As String, ByVal sKeyValues() As String) As String

        'local declaration
        Dim i As Integer

        'start
        Try
            For i = 1 To UBound(sKeys)
                If sKey = sKeys(i) Then
                    fGetKeyValue = sKeyValues(i)
                    Exit Function
                End If
            Next
            fGetKeyValue = Nothing
        Catch
            fGetKeyValue = Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Reads the file relative to the current directory; each non-empty line is split on "=" and
    ''' kept only when it gives at least two pieces, the value being the second piece. "url=a=b"
    ''' stores "a", and "key=" yields just one piece and is skipped. A missing file leaves the
    ''' arrays untouched.
    ''' </summary>
    Function fGetConfig(ByVal sAppName As String, ByRef sKeys() As String, ByRef sKeyValues() As String) As Boolean

        'local declaration
        Dim i As Integer
        Dim fH As Integer
        Dim sLine As String
        Dim sTemp() As String
        ReDim Preserve sTemp(0)

        'start
        Try

            fH = FreeFile()
            If Dir(sAppName & ".config.ini") = Nothing Then Exit Function

            FileOpen(fH, sAppName & ".config.ini", OpenMode.Input, OpenAccess.Read, OpenShare.Default)
            If Not EOF(fH) Then
                Do While Not EOF(fH)
                    sLine = LineInput(fH)
                    If sLine <> Nothing Then
                        sTemp = BreakApart(sLine, "=")
                        If UBound(sTemp) > 1 Then
                            i = i + 1
                            ReDim Preserve sKeys(UBound(sKeys) + 1)
                            ReDim Preserve sKeyValues(UBound(sKeyValues) + 1)
                            sKeys(i) = Trim(sTemp(1))
                            sKeyValues(i) = Trim(sTemp(2))
                        End If
                    End If
                Loop
            End If
            FileClose(fH)

        Catch
            ' A read error shows an empty message box and keeps the pairs read so far.
            MsgBox("")
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Sets the value of every entry equal to sKey, or appends the pair when none matches, then
    ''' rewrites the whole file as key=value lines in array order, the format fGetConfig reads back.
    ''' Errors jump to Err_, which resumes at the next statement, so a failing step is skipped
    ''' rather than stopping the write.
    ''' </summary>
    Function fPutKey(ByVal sAppName As String, ByVal sKey As String, ByVal sKeyValue As String, ByVal sKeys() As String, ByVal sKeyValues() As String) As Boolean

        'local declaration
        Dim bFound As Boolean
        Dim i As Integer
        Dim fH As Integer

        On Error GoTo Err_

        'start
        For i = 1 To UBound(sKeys)
            If sKey = sKeys(i) Then
                sKeyValues(i) = sKeyValue
                bFound = True
            End If
        Next
        'got to new
        If bFound = False Then
            ' The arrays arrive ByVal, so the grown copies replace only this method's references;
            ' the caller's arrays keep their length.
            ReDim Preserve sKeys(UBound(sKeys) + 1)
            ReDim Preserve sKeyValues(UBound(sKeyValues) + 1)
            sKeys(UBound(sKeys)) = sKey
            sKeyValues(UBound(sKeyValues)) = sKeyValue
        End If

        fH = FreeFile()
        ' Output mode truncates the file, so every pair is written again.
        FileOpen(fH, sAppName & ".config.ini", OpenMode.Output, OpenAccess.Write, OpenShare.Default)

        For i = 1 To UBound(sKeys)
            ' Print adds no line ending of its own, hence the explicit vbCrLf.
            Print(fH, sKeys(i) & "=" & sKeyValues(i) & vbCrLf)
        Next

        FileClose(fH)

        Exit Function

Err_:
        Resume Next
    End Function

    ''' <summary>
    ''' Lists every ODBC data source the driver manager reports as one string holding name, tab,
    ''' description in parentheses and "|" per source, ready for BreakApart on "|" and then
    ''' fCheckDSN. Returns Nothing when none are found or the environment cannot be allocated.
    ''' </summary>
    Function GETDSNs() As String

        'local declaration
        Dim sServerName As String, sDescription As String
        Dim iServerNameLength As Short, iDescriptionLength As Short
        Dim iRet As Short, iNamePointer As Short, iDescPointer As Short
        Dim iHenv As IntPtr
        Dim sRowData1, sRowData2, sRowData3 As String

        Try

            sRowData1 = Nothing
            sRowData3 = Nothing

            ' SQLAllocEnv returns -1 on failure, and then no listing is attempted.
            If SQLAllocEnv(iHenv) <> -1 Then
                ' iRet starts at 0, so the first fetch always runs; the loop ends on the first
                ' non-success return, such as no more data.
                Do While iRet = SQL_SUCCESS

                    sServerName = Space(1024)
                    sDescription = Space(1024)
                    iRet = SQLDataSources(iHenv, SQL_FETCH_NEXT, sServerName, 1024, iServerNameLength, sDescription, 1024, iDescriptionLength)

                    sServerName = Left(sServerName, iServerNameLength)
                    sDescription = Left(sDescription, iDescriptionLength)

                    ' The final call returns no name, so its length is 0 and Left gives an empty
                    ' string equal to Space(0); that pass adds nothing.
                    If sServerName <> Space(iServerNameLength) Then
                        sRowData3 = sServerName & vbTab & "(" & sDescription & ")|"
                        sRowData1 = sRowData1 & sRowData3
                    End If
                Loop

                ' The environment handle is freed only after a successful allocation.
                SQLFreeEnv(iHenv)
            End If
            GETDSNs = sRowData1
        Catch ex As Exception
            MsgBox("GETDSNs err=" & Err.Number & "-" & Err.Description)
        Finally
        End Try
    End Function

    Function fAddDSN(ByVal sDriver As String, ByVal sAttrib As String, ByVal sVarDSN As String, ByVal sTyp As String, ByVal iFunc As Integer) As Boolean

        'local declaration
        Dim bRetFromSQLConfig As Integer

        'start
        Try

            ' A null parent window means no dialog is shown. A user DSN is always added,
            ' whatever iFunc is. sAttrib holds NUL-separated key=value pairs, passed as bytes
            ' because a marshaled String may end at its first NUL.
            bRetFromSQLConfig = SQLConfigDataSource(vbAPINull, ODBC_ADD_DSN, sDriver, Encoding.Default.GetBytes(sAttrib & Chr(0)))

            If bRetFromSQLConfig Then
                ' The MYOB section is written only for sTyp "MYOB" with iFunc ODBC_ADD_DSN.
                If sTyp = "MYOB" And iFunc = ODBC_ADD_DSN Then ConfigMYOBSource(ODBC_ADD_DSN, sVarDSN)
                fAddDSN = True
            Else
                fAddDSN = False
            End If
        Catch ex As Exception

            MsgBox("CreateSystemDSN err=" & Err.Number & "-" & Err.Description)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Each sCP entry is a piece of GETDSNs output; the name is the text before its tab, trimmed
    ''' and compared exactly. An entry with no tab hands Mid a negative length, which throws and
    ''' returns False through the empty Catch.
    ''' </summary>
    Function fCheckDSN(ByVal sDSN As String, ByVal sCP() As String) As Boolean

        'local declaration
        Dim i As Integer

        'start
        Try
            For i = 1 To UBound(sCP)
                If Trim(Mid(sCP(i), 1, InStr(sCP(i), vbTab) - 1)) = sDSN Then fCheckDSN = True : Exit Function
            Next
            fCheckDSN = False

        Catch
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Writes a profile section named svarDSN, holding four keys with empty values, into an ini
    ''' file inside the schema folder read from another profile file, doing so only for the add
    ''' codes and only when that folder setting exists.
    ''' </summary>
    Function ConfigMYOBSource(ByVal lAPICode As Long, ByVal svarDSN As String) As Integer

        ' * Outputs:
        ' *   A positive return value indicates success, 0 failure.
        ' *
        Dim sDirectory As String = Space(255)
        Dim lDirectoryLen As Long
        Dim iSuccess As Integer = 0
        Dim sMyob As String
        Dim sBuff As StringBuilder = New StringBuilder(256)

        Try
            ' A profile file name without a path makes the API look in the Windows directory; the
            ' returned count is 0 when the key is missing, since the default is empty.
            lDirectoryLen = GetPrivateProfileString("Common", "SchemaPath", "", sBuff, sBuff.Capacity, "openrda.ini")
            Select Case lAPICode
                Case ODBC_ADD_DSN, ODBC_ADD_SYS_DSN
                    If lDirectoryLen > 0 Then
                        sDirectory = sBuff.ToString
                        sDirectory = sDirectory & "\oadrd.ini"
                        sMyob = "TYPE=MYOB" & Chr(0) & "CONNECT_STRING=" & Chr(0) & "SCHEMA_PATH=" & Chr(0) & "REMARKS=" & Chr(0)
                        ' The extra NUL after the last entry gives the double NUL that ends the
                        ' section block; an existing section of that name is replaced as a whole.
                        WritePrivateProfileSection(svarDSN, Encoding.Default.GetBytes(sMyob & Chr(0)), sDirectory)
                    End If
                Case ODBC_CONFIG_DSN
                    iSuccess = 1
                Case ODBC_REMOVE_DSN
                    iSuccess = 1
            End Select
            ' Only ODBC_CONFIG_DSN and ODBC_REMOVE_DSN set iSuccess, so only they return 1.
            If Not iSuccess = 0 Then
                ConfigMYOBSource = 1
            Else
                ConfigMYOBSource = iSuccess
            End If
        Catch ex As Exception
            MsgBox("Error in ConfigMYOBSource=" & Err.Number & "-" & Err.Description)
        Finally

        End Try


    End Function

    Function fDeleteRegKeyFile() As Boolean
        Try
            ' The key file lives in the application's base directory and is deleted only when
            ' present; errors show a message box.
            If File.Exists(AppDomain.CurrentDomain.BaseDirectory & "\RegKey.INI") Then
                File.Delete(AppDomain.CurrentDomain.BaseDirectory & "\RegKey.INI")
            End If
        Catch ex As Exception

            MsgBox("Error deleting RegKey - " & Err.Number & "- " & Err.Description)


        Finally

        End Try


    End Function

    ''' <summary>
    ''' Returns the first line of the key file, an empty string when the file exists but has no
    ''' line, Nothing when it is missing, and Nothing after a message box on error.
    ''' </summary>
    Function fGetInputtedRegKeyOnFile() As String
        Try

            If File.Exists(AppDomain.CurrentDomain.BaseDirectory & "\RegKey.INI") Then
                Dim oRead As TextReader
                Dim value As String

                oRead = File.OpenText(AppDomain.CurrentDomain.BaseDirectory & "\RegKey.INI")
                value = oRead.ReadLine()
                If value IsNot Nothing Then
                    oRead.Close()
                    oRead.Dispose()
                    Return value
                Else
                    oRead.Close()
                    oRead.Dispose()
                    Return ""
                End If
            Else
                Return Nothing

            End If

        Catch ex As Exception
            MsgBox("Error getting inputted RegKey - " & Err.Number & "- " & Err.Description)
            Return Nothing
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Creates or overwrites the key file with sRegKey as its single line, which is the line the
    ''' reader returns. On error it shows a message and resumes at the next statement.
    ''' </summary>
    Function fWriteRegKey(ByVal sRegKey As String)
        On Error GoTo ErrorHandler
        Dim oWrite As TextWriter

        oWrite = File.CreateText(AppDomain.CurrentDomain.BaseDirectory & "\RegKey.INI")
        oWrite.WriteLine(sRegKey)
        oWrite.Close()
        Exit Function
ErrorHandler:
        MsgBox("Error writing Registry_key - " & Err.Number & "- " & Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' strDrive is a root path such as "C:\"; the serial is returned as the decimal text of the
    ''' unsigned 32-bit value. If the API call fails, the serial stays 0 and the result is "0".
    ''' </summary>
    Function GetHDSerial(ByVal strDrive As String) As String
        Dim strFSNameBuffer As String
        Dim strVolNameBuffer As String
        Dim strVolumeSerialNumber As UInt32
        Dim strMaximumComponentLength As Integer
        Dim lpFileSystemFlags As Integer
        Dim nBufferSize As Integer
        Dim nSerialNumber As Integer
        Try
            strVolNameBuffer = Space(200)
            strFSNameBuffer = Space(200)
            nBufferSize = 200
            nSerialNumber = GetVolumeInformation(strDrive, strVolNameBuffer, nBufferSize, strVolumeSerialNumber, strMaximumComponentLength, lpFileSystemFlags, strFSNameBuffer, nBufferSize)
            GetHDSerial = strVolumeSerialNumber.ToString
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Builds one key digit for each character at an odd position, 1, 3, 5 and so on, because i is
    ''' also advanced inside the loop. Each digit adds the values of the characters at i and i + 2,
    ''' counting a non-digit or past-the-end character as 0, keeps the units digit and takes 10
    ''' minus it, a units digit of 0 giving "0". "123456" gives 1 + 3 = 4 to 6, 3 + 5 = 8 to 2, 5 +
    ''' 0 to 5, so "625".
    ''' </summary>
    Function fTSRAccessKeyGenerator(ByVal sSerialNumber As String) As String
        On Error GoTo ErrTsr
        Dim i As Integer
        Dim iA_Var As Integer
        Dim iB_Var As Integer
        Dim sKey As String = Nothing
        For i = 1 To Len(sSerialNumber)
            iA_Var = Val(Mid(sSerialNumber, i, 1)) + Val(Mid(sSerialNumber, i + 2, 1))
            ' Str puts a leading space before a non-negative number, so a length above 2 means a
            ' two-digit sum, 15 keeping units 5.
            If Len(Str(iA_Var)) > 2 Then iB_Var = Val(Right(Str(iA_Var), 1)) Else iB_Var = iA_Var
            iB_Var = 10 - iB_Var
            sKey = sKey & Right(Str(iB_Var), 1)
            i = i + 1
        Next i
        fTSRAccessKeyGenerator = sKey
        Exit Function
ErrTsr:
        MsgBox("Error generating access key from TSR - " & Err.Number & "-" & Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Exact, case-sensitive match of sField against the column names; a null table throws inside
    ''' the Try and returns False.
    ''' </summary>
    Function fDSContainsField(ByVal dstable As DataTable, ByVal sField As String) As Boolean

        'local declaration
        Dim i As Integer
        Dim bFound As Boolean

        'start
        Try

            i = 0
            bFound = False
            For i = 0 To dstable.Columns.Count - 1
                If dstable.Columns.Item(i).ColumnName = sField Then
                    bFound = True
                    Exit For
                End If
            Next

            fDSContainsField = bFound
        Catch ex As Exception
            fDSContainsField = False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Loads every row of the mobile sales users table, reads the SMTP settings and, for each user,
    ''' builds a report of that user's orders with fGetEmailBody, matching PDA_ID to the orders'
    ''' Custom column, and mails it to Sales_User_Email. Returns False when no SMTP server is
    ''' configured, True after the loop, and False after a message on an error; the Finally closes
    ''' the connection and disposes the ADO objects.
    ''' </summary>
    Public Function fSendPDASalesEmails(ByVal scConn As SqlClient.SqlConnection, ByVal dFrom As Date, ByVal dTo As Date, ByVal sDocketID As String) As Boolean


        'local declaration

        Dim sRundate As String
        Dim x As Object
        Dim i As Long
        Dim iTotalRecords As Long
        Dim RSSh As SqlClient.SqlDataReader = Nothing
        Dim adp As SqlClient.SqlDataAdapter
        Dim ds As DataSet = New DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim mycommand As New SqlClient.SqlCommand
        Dim strSQL As String

        adp = New SqlDataAdapter(mycommand)
        dt = New DataTable
        ds.Tables.Add(dt)
        dt.TableName = "tHits"

        mycommand.Connection = scConn
        ' Comparison binds first: (State = Open) = False opens the connection whenever it is not
        ' already open.
        If mycommand.Connection.State = ConnectionState.Open = False Then mycommand.Connection.Open()

        Try

            strSQL = "SELECT  * from tVALBERO_PDA_Mobile_Sales_Users "

            mycommand.CommandText = strSQL
            ds.Clear()
            adp.Fill(ds, "tHits")


            Dim sLastSalesperson As String
            Dim i2 As Long
            Dim iRecs As Long
            Dim vSubject As String
            Dim vbody As String
            Dim Svalue As String
            Dim emailFrom As String
            Dim SMTPServer As String
            Dim SMTPUser As String
            Dim SMTPPass As String

            i = Nothing
            iRecs = Nothing
            iRecs = ds.Tables.Item("tHits").Rows.Count

            ' fGetEmailConfig closes the connection in its Finally, so fGetEmailBody has to reopen
            ' it for each user, which it does by checking the state itself.
            fGetEmailConfig(scConn, SMTPServer, SMTPUser, SMTPPass, emailFrom)
            If SMTPServer = Nothing Then
                fSendPDASalesEmails = False
                Exit Function
            End If

            sLastSalesperson = Nothing
            For i = 0 To iRecs - 1

                dr = ds.Tables.Item("tHits").Rows(i)
                vSubject = Nothing
                vbody = Nothing

                vSubject = " MOBPOS Sales Report"
                ' Svalue only decides whether to send; the body embeds a second fGetEmailBody call
                ' with the same arguments, so the orders are queried twice per user.
                Svalue = fGetEmailBody(scConn, ds.Tables.Item("tHits").Rows(i).Item("PDA_ID"), dFrom, dTo, sDocketID)

                vbody = "<form><body>" & _
                    "<p>" & "Please review <span style=" & Chr(34) & "color:red;font-weight:bold;" & Chr(34) & ">**PDA Sales Report**</span> " & " <em>  ..." & "</em></p>" & _
                    "<p>" & "Sales Docket Details follow for Sales Person " & dr.Item("Sales_User_Name") & " <span style=" & Chr(34) & "color:red;font-weight:bold;" & Chr(34) & ">!!</span>.  " & " </p>" & _
                    "<p>" & "For date range of " & Format(dFrom, "dd/MM/yyyy") & " - " & Format(dTo, "dd/MM/yyyy") & " follows " & "<span style=" & Chr(34) & "color:green;font-weight:bold;" & Chr(34) & ">" & "----" & "</span>" & _
                    fGetEmailBody(scConn, ds.Tables.Item("tHits").Rows(i).Item("PDA_ID"), dFrom, dTo, sDocketID) & _
                    "</body></form>"

                ' Nothing means the user had no matching order lines or the query failed, so no
                ' mail goes out. The arguments map "1" to sPriority, two empty strings to encoding
                ' and format, and sLastSalesperson, still Nothing, to AttachmentFile, so no file
                ' is attached.
                If Svalue <> Nothing Then
                    SendMailOneAttachment(emailFrom, dr.Item("Sales_User_Email"), "1", vSubject, vbody, "", "", sLastSalesperson, "", "", SMTPServer, SMTPUser, SMTPPass)
                End If
            Next
            fSendPDASalesEmails = True

        Catch ex As Exception
            fErr("modMain.fSendPDASalesEmails", 0)
            fSendPDASalesEmails = Nothing

        Finally
            If mycommand.Connection.State = ConnectionState.Open Then mycommand.Connection.Close()
            ds.Dispose()
            adp.Dispose()
            dt.Dispose()
            mycommand.Dispose()

        End Try


    End Function

    ''' <summary>
    ''' Sends one HTML message when SMTPServer is set; without a server the message is built and
    ''' nothing is sent. sendTo, CC and BCC are each parsed as a single MailAddress. Any failure,
    ''' including the send, is reported through fErr with the text of every nested inner exception.
    ''' </summary>
    Public Sub SendMailOneAttachment(ByVal From As String, ByVal sendTo As String, ByVal sPriority As String, _
                              ByVal Subject As String, ByVal Body As String, ByVal sBodyEncoding As String, ByVal sBodyFormat As String, Optional ByVal AttachmentFile As String = "", _
                              Optional ByVal CC As String = "", Optional ByVal BCC As String = "", _
                              Optional ByVal SMTPServer As String = "", _
                         Optional ByVal SMTPUser As String = "", Optional ByVal SMTPPass As String = "")
        Try
            Dim Message As New MailMessage
            Dim Smtp As SmtpClient
            Dim atch As Attachment
            Dim strTemp As String
            Dim NetCred As NetworkCredential

            'Whip up our message
            With Message

                .To.Add(New MailAddress(sendTo))

                .From = New MailAddress(From)

                .Subject = Subject
                .Body = Body

                .IsBodyHtml = True

                If CC <> "" Then .CC.Add(New MailAddress(CC))
                If BCC <> "" Then .Bcc.Add(New MailAddress(BCC))
                ' File.Exists returns False for an empty or Nothing path, so the default ""
                ' attaches nothing.
                If File.Exists(AttachmentFile) = True Then
                    atch = New Attachment(AttachmentFile)
                    .Attachments.Add(atch)
                End If


            End With
            Smtp = New SmtpClient
            If SMTPServer <> "" Then
                Smtp.Host = SMTPServer
                ' Credentials are set only for a non-empty user, since "" equals Nothing here;
                ' otherwise SmtpClient keeps its defaults.
                If SMTPUser <> Nothing Then
                    NetCred = New NetworkCredential(SMTPUser, SMTPPass)
                    Smtp.UseDefaultCredentials = False
                    Smtp.Credentials = NetCred
                End If
                Smtp.Send(Message)
                'WRITE Logging
                strTemp = "Mail Sent/From=>" & From & " to=>" & sendTo & " subject=>" & Message.Subject & " Body=>" & Message.Body & ""

            End If
        Catch ex As Exception
            Dim strErr As String = "The following InnerException occured: "

            ' Appends each nested InnerException's text, walking down the chain until one has no
            ' inner exception.
            Do While (ex.InnerException Is Nothing = False)
                strErr += "<>" & ex.InnerException.ToString
                ex = ex.InnerException
            Loop
            fErr("SendMailOneAttachment-" & strErr, 0)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Reads the first row of the mobile config table into the four ByRef strings and returns True.
    ''' isnull in the SQL turns NULL columns into empty strings, so the assignments never receive
    ''' DBNull. No rows sets all four to Nothing and returns False; an error shows a message and
    ''' returns False. The Finally closes the connection even when the caller had it open.
    ''' </summary>
    Function fGetEmailConfig(ByVal scConn As SqlClient.SqlConnection, ByRef SMTPServer As String, ByRef SMTPUser As String, ByRef SMTPPass As String, ByRef FROMEmail As String) As Boolean
        Dim dt As DataTable
        Dim sSql As String = Nothing
        Dim ds As DataSet
        Dim Cmd As SqlCommand
        Dim Adp As SqlClient.SqlDataAdapter

        ds = New DataSet
        Cmd = New SqlCommand
        Adp = New SqlClient.SqlDataAdapter(Cmd)
        dt = New DataTable

        ds.Tables.Add(dt)
        dt.TableName = "tHits"
        'define fields required
        Adp.TableMappings.Add("Table", "tHits")

        Cmd.Connection = scConn

        Try
            If Cmd.Connection.State <> ConnectionState.Open Then Cmd.Connection.Open()
            sSql = "SELECT  TOP (1) ConfigID, isnull(SMTPServer,'') as SMTPServer, isnull(SMTPUser,'') as SMTPUser, isnull(SMTPPass,'') as SMTPPass, isnull(FROMEmail,'') as FROMEmail FROM " & _
            "tVALBERO_PDA_Mobile_Config "
            'now fire into getting the data !
            Cmd.CommandText = sSql

            ds.Clear()
            Adp.Fill(ds, "tHits")


            If ds.Tables.Item("tHits").Rows.Count = 0 Then
                SMTPServer = Nothing
                SMTPUser = Nothing
                SMTPPass = Nothing
                FROMEmail = Nothing
                fGetEmailConfig = False
                Exit Function
            End If
            SMTPServer = ds.Tables.Item("tHits").Rows(0).Item("SMTPServer")
            SMTPUser = ds.Tables.Item("tHits").Rows(0).Item("SMTPUser")
            SMTPPass = ds.Tables.Item("tHits").Rows(0).Item("SMTPPass")
            FROMEmail = ds.Tables.Item("tHits").Rows(0).Item("FROMEmail")

            fGetEmailConfig = True
            Exit Function
        Catch
            fErr("fGetEmailConfig", 0)
        Finally
            ds.Dispose()
            If Cmd.Connection.State = ConnectionState.Open Then Cmd.Connection.Close()
            Cmd.Dispose()
            Adp.Dispose()

        End Try


    End Function

    ''' <summary>
    ''' Queries the order lines for one Custom value within the whole days from dFrom to dTo,
    ''' optionally for one docket, and renders each line as an HTML table row with docket, date,
    ''' customer, stock, price ex and quantity. A separator row goes in whenever the docket changes,
    ''' and a closing line gives the total of sell_ex times quantity and of quantity. No rows, or
    ''' any error, gives Nothing.
    ''' </summary>
    Private Function fGetEmailBody(ByVal scConn As SqlClient.SqlConnection, ByVal sTill As String, ByVal dFrom As Date, ByVal dTo As Date, Optional ByVal sDocket_ID As String = Nothing) As String

        'local declaration

        Dim sRundate As String
        Dim x As Object
        Dim i As Long
        Dim iTotalRecords As Long
        Dim RSSh As SqlClient.SqlDataReader = Nothing
        Dim adp As SqlClient.SqlDataAdapter
        Dim ds As DataSet = New DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim mycommand As New SqlClient.SqlCommand
        Dim strSQL As String

        adp = New SqlDataAdapter(mycommand)
        dt = New DataTable
        ds.Tables.Add(dt)
        dt.TableName = "tHits"

        mycommand.Connection = scConn
        If mycommand.Connection.State = ConnectionState.Open = False Then mycommand.Connection.Open()

        Dim sDocketLimit As String = Nothing
        Dim sLastDocket As String = Nothing
        ' Limits the lines to one sales order when a docket ID is given, with its quotes doubled.
        If sDocket_ID <> Nothing Then sDocketLimit = " and dbo.tVALBERO_PDA_Mobile_Sales_Header.salesorder_id = '" & Replace(sDocket_ID, "'", "''") & "'"

        Try

            Dim sFullDate As String
            Dim i2 As Long
            Dim iRecs As Long
            Dim vSubject As String
            Dim vbody As String
            Dim inumcsv As Object
            Dim table_order_fields As String

            ' With bStartCheck False the dates are used as passed, the from day from 00:00:00 and
            ' the to day up to 23:59:59.
            sFullDate = formatSQLDatecheck(dFrom, dTo, False)

            mycommand.CommandText = "SELECT     TOP (100) PERCENT dbo.tVALBERO_PDA_Mobile_Sales_Header.salesorder_date, dbo.tVALBERO_PDA_Mobile_Sales_Header.total_ex, " & _
            "                     dbo.tVALBERO_PDA_Mobile_Sales_Header.total_inc, dbo.tVALBERO_PDA_Mobile_Sales_Header.custom, dbo.tVALBERO_PDA_Mobile_Sales_OrdersLine.Stock_ID, dbo.tItems.ItemName, " & _
            "                     dbo.tVALBERO_PDA_Mobile_Sales_OrdersLine.quantity, dbo.tVALBERO_PDA_Mobile_Sales_OrdersLine.sell_ex, dbo.tVALBERO_PDA_Mobile_Sales_Header.salesorder_id, dbo.tVALBERO_PDA_Mobile_Sales_Header.customer_id, dbo.tVALBERO_PDA_Mobile_Sales_Header.Customer_Name " & _
            "FROM         dbo.tVALBERO_PDA_Mobile_Sales_Header INNER JOIN " & _
            "                      dbo.tVALBERO_PDA_Mobile_Sales_OrdersLine ON " & _
            "                       dbo.tVALBERO_PDA_Mobile_Sales_Header.salesorder_id = dbo.tVALBERO_PDA_Mobile_Sales_OrdersLine.salesorder_id left outer JOIN " & _
            "                      dbo.tItems ON dbo.tVALBERO_PDA_Mobile_Sales_OrdersLine.stock_id = dbo.tItems.ItemNumber " & _
            "WHERE     (dbo.tVALBERO_PDA_Mobile_Sales_Header.salesorder_date " & sFullDate & ") " & _
            " and Custom = '" & Replace(sTill, "'", "''") & "' " & sDocketLimit & _
            "ORDER BY dbo.tVALBERO_PDA_Mobile_Sales_Header.original_id, dbo.tVALBERO_PDA_Mobile_Sales_Header.salesorder_date "


            ds.Clear()
            adp.Fill(ds, "tHits")


            'email body

            table_order_fields = Nothing

            vbody = "<table  style=" & Chr(34) & "border-style: double; border-width: thin; width: 100%; background-color: #C0C0C0;" & Chr(34) & "> "

            i = Nothing
            iRecs = Nothing
            iRecs = ds.Tables.Item("tHits").Rows.Count

            Dim dSVal As Double
            Dim dSqty As Double
            dSVal = Nothing
            dSqty = Nothing

            sLastDocket = Nothing
            For i = 0 To iRecs - 1
                ' The first row has no previous docket, so the separator only appears between
                ' dockets.
                If sLastDocket <> Nothing Then
                    If sLastDocket <> ds.Tables.Item("tHits").Rows(i).Item("salesorder_id") Then
                        vbody = vbody & "</tr><td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & ">  </td><tr style=" & Chr(34) & _
                            "border-style: inherit" & Chr(34) & ">" & _
                            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & ">"
                    End If
                End If

                ' The last row is built like the others except that no CRLF follows it.
                If i = iRecs - 1 Then
                    vbody = vbody & "<tr style=" & Chr(34) & "border-style: inherit" & Chr(34) & ">" & "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & ">Docket# " & ds.Tables.Item("tHits").Rows(i).Item("salesorder_id") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> Date=>" & ds.Tables.Item("tHits").Rows(i).Item("salesorder_date") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> CustNo=>" & ds.Tables.Item("tHits").Rows(i).Item("customer_id") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> Name=>" & ds.Tables.Item("tHits").Rows(i).Item("Customer_Name") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> Stock=>" & ds.Tables.Item("tHits").Rows(i).Item("stock_id") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> PriceEx=>" & Format(ds.Tables.Item("tHits").Rows(i).Item("sell_ex"), "Currency") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> Qty =>" & ds.Tables.Item("tHits").Rows(i).Item("quantity") & "</td></tr>"


                Else
                    vbody = vbody & _
            "<tr style=" & Chr(34) & "border-style: inherit" & Chr(34) & ">" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & ">Docket# " & ds.Tables.Item("tHits").Rows(i).Item("salesorder_id") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> Date=>" & ds.Tables.Item("tHits").Rows(i).Item("salesorder_date") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> CustNo=>" & ds.Tables.Item("tHits").Rows(i).Item("customer_id") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> Name=>" & ds.Tables.Item("tHits").Rows(i).Item("Customer_Name") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> Stock=>" & ds.Tables.Item("tHits").Rows(i).Item("stock_id") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> PriceEx=>" & Format(ds.Tables.Item("tHits").Rows(i).Item("sell_ex"), "Currency") & "</td>" & _
            "<td style=" & Chr(34) & "border: medium groove #000000;" & Chr(34) & "> Qty =>" & ds.Tables.Item("tHits").Rows(i).Item("quantity") & "</td></tr>" & _
            vbCrLf
                End If

                ' Totals run over every line: 2 at 5.00 and 1 at 3.50 give a value of 13.50 and a
                ' quantity of 3.00. A DBNull price or quantity throws, and the whole body becomes
                ' Nothing.
                dSVal = dSVal + (ds.Tables.Item("tHits").Rows(i).Item("sell_ex") * ds.Tables.Item("tHits").Rows(i).Item("quantity"))
                dSqty = dSqty + ds.Tables.Item("tHits").Rows(i).Item("quantity")

                sLastDocket = ds.Tables.Item("tHits").Rows(i).Item("salesorder_id")

            Next

            ' Checked after the loop, which does not run for zero rows, so an empty result returns
            ' Nothing and the caller sends no mail.
            If iRecs = 0 Then
                fGetEmailBody = Nothing
                Exit Function
            End If
            vbody = vbody & "</table><br />" & "<span style=" & Chr(34) & "color:red;font-weight:bold;" & Chr(34) & ">** Total Sales Value =>" & Format(dSVal, "Currency") & " -- Total Qty =>" & Format(dSqty, "#0.00") & "**</span>"
            fGetEmailBody = vbody & ""

        Catch ex As Exception

            fErr("modMain.fSendPDASalesEmails", 0)
            fGetEmailBody = Nothing
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Shows sIn with the number and description held in Err, so it reports the error most recently
    ''' raised, as when called from a Catch; the result is False.
    ''' </summary>
    Function fErr(ByVal sIn As String, ByVal iErrLvl As Integer) As Boolean

        MsgBox("Err in " & sIn & "-" & Err.Number & "-" & Err.Description)

    End Function

End Class
