Imports System.Globalization

''' <summary>DalroLio's file, text and form jobs, through the library's own calls.</summary>
<TestFixture>
Public Class DalroLioTests
    ReadOnly cComm As New DalroLio.DalroLio
    ReadOnly xml As New DalroLio.XMLParser

    <Test>
    Public Sub ExpandCommand_SplitsParametersAndOptions()
        ' Each array is passed in with one slot; the results show slot 0 left as Nothing and the
        ' values filled in from index 1.
        Dim sParam(0) As String, sOpt(0) As String, sOptParam(0) As String
        ' Worked case: the plain words RUN and X become parameters. Each /name becomes an
        ' uppercased option, and its value after = goes into the same slot of sOptParam. /debug
        ' has no value, so its slot is empty.
        cComm.ExpandCommand("run /bfn=2/debug x /a-b=c", sParam, sOpt, sOptParam)
        Assert.That(sParam, [Is].EqualTo({Nothing, "RUN", "X"}))
        Assert.That(sOpt, [Is].EqualTo({Nothing, "BFN", "DEBUG", "A-B"}))
        Assert.That(sOptParam, [Is].EqualTo({Nothing, "2", "", "C"}))
        Dim sWords(0) As String
        ' With no delimiter option, words split on spaces and a run of spaces gives no empty word.
        ' A quoted run stays one word with its quotes, even when the closing quote is missing.
        cComm.ParseString("a  ""b c"" d ""e f", sWords, "")
        Assert.That(sWords, [Is].EqualTo({Nothing, "a", """b c""", "d", """e f"}))
        cComm.ParseString("a,b", sWords, "~D=,")
        Assert.That(sWords, [Is].EqualTo({Nothing, "a", "b"}))
        Assert.That(cComm.NextOptionNumber("~D=~T~~", "~T", Nothing, "~", " ", 2), [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub BreakApartAndReplace_KeepEmptyPiecesButNoTrailingOne()
        ' Empty pieces between delimiters are kept but a trailing empty piece is not. The
        ' delimiter may be longer than one character, and an empty input gives only slot 0.
        Assert.That(cComm.BreakApart("a,,b", ","), [Is].EqualTo({Nothing, "a", "", "b"}))
        Assert.That(cComm.BreakApart("a,", ","), [Is].EqualTo({Nothing, "a"}))
        Assert.That(cComm.BreakApart("k=>v", "=>"), [Is].EqualTo({Nothing, "k", "v"}))
        Assert.That(cComm.BreakApart("", ","), [Is].EqualTo({Nothing}))
        Assert.That(cComm.fReplaceString("a,b,c", ",", "; "), [Is].EqualTo("a; b; c"))
    End Sub

    <Test>
    Public Sub TextHelpers_CleanAndFormatText()
        ' Worked case: in N mode the letter and the trailing minus are dropped, giving -12.5; an
        ' unknown mask letter gives Nothing.
        Assert.That(cComm.fTextMask("N", "-12a.5-"), [Is].EqualTo("-12.5"))
        Assert.That(cComm.fTextMask("X", "12"), [Is].Null)
        Assert.That(cComm.fCheckNull(DBNull.Value), [Is].EqualTo("N/A"))
        Assert.That(cComm.fCheckNull(5), [Is].EqualTo("5"))
        Assert.That(cComm.fTitle("mrs") And Not cComm.fTitle("prof"), [Is].True)
        Assert.That(cComm.fStripQ("say ""hi"""), [Is].EqualTo("say hi"))
        ' The Chr(0) and everything after it are gone and the surrounding spaces trimmed.
        Assert.That(cComm.supertrim(" C:\x " & Chr(0) & "junk"), [Is].EqualTo("C:\x"))
        Assert.That(cComm.fFixNumeric("$1,234.50"), [Is].EqualTo("1234.50"))
        Assert.That(cComm.fFixNumeric(Nothing), [Is].EqualTo("0"))
        Assert.That(cComm.fString(3, "ab"), [Is].EqualTo("ababab"))
        Assert.That(cComm.fFormatStringSQLCompliant("O'Neil & Co"), [Is].EqualTo("O''Neil & Co"))
        ' The key is found whatever its case and the value ends at the next semicolon; without the
        ' key the result is N/A.
        Assert.That(cComm.fGetCatalogue("Data Source=s;INITIAL CATALOG=Shop;User=u"), [Is].EqualTo("Shop"))
        Assert.That(cComm.fGetCatalogue("Data Source=s"), [Is].EqualTo("N/A"))
        Dim t As New DataTable
        t.Columns.Add("ItemName")
        Assert.That(cComm.fDSContainsField(t, "ItemName") And Not cComm.fDSContainsField(t, "itemname"), [Is].True)
    End Sub

    <Test>
    Public Sub Pad_RightLeftAndCurrency()
        ' PR pads on the right or cuts from the right, keeping the start. PL pads on the left or
        ' keeps the last characters. Width 0 leaves the text alone, and an unknown mode gives
        ' Nothing.
        Assert.That(cComm.fPad("ab", 4, "PR"), [Is].EqualTo("ab  "))
        Assert.That(cComm.fPad("abcdef", 4, "PR"), [Is].EqualTo("abcd"))
        Assert.That(cComm.fPad("abcdef", 4, "PL"), [Is].EqualTo("cdef"))
        Assert.That(cComm.fPad("ab", 4, "PL"), [Is].EqualTo("  ab"))
        Assert.That(cComm.fPad("ab", 0, "PL"), [Is].EqualTo("ab"))
        Assert.That(cComm.fPad("ab", 4, "?"), [Is].Null)
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-AU")
        ' Worked case: 12.5 becomes 12.50, right-aligned after the sign: 1 + 3 spaces + 5 = 9
        ' characters.
        Assert.That(cComm.fPad("12.5", 9, "$"), [Is].EqualTo("$   12.50"))
    End Sub

    <Test>
    Public Sub SqlDates_CoverWholeDays()
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-AU")
        Assert.That(cComm.fCreateDate(#3/5/2026 1:45:00 PM#), [Is].EqualTo(#3/5/2026#))
        ' Both ends are widened to whole days: the hour on the first day becomes 00:00:00 and the
        ' last day ends at 23:59:59.
        Assert.That(cComm.formatSQLDatecheck(#3/1/2026 9:00:00 AM#, #3/31/2026#), [Is].EqualTo("between CONVERT(DATETIME,'2026-03-01 00:00:00', 102) and CONVERT(DATETIME,'2026-03-31 23:59:59', 102)"))
        Assert.That(cComm.formatSQLDatecheck(Nothing, #3/31/2026#, True), Does.StartWith("between CONVERT(DATETIME,'1900-01-01 00:00:00', 102)"))
        Assert.That(cComm.formatintoSQLDate(#12/25/2026 11:00:00 PM#), [Is].EqualTo(" CONVERT(DATETIME,'2026-12-25', 102) "))
    End Sub

    <Test>
    Public Sub StoreConstantsAndHelp_AreReadFromTheValberoFolder()
        Assert.That(cComm.fGetStoreConstants().TillIam, [Is].Null)
        Assert.That(cComm.fDisplayHelp("LanroZa"), [Is].Null)
        Try
            ' Worked case: the value is trimmed to 002, and a repeated key keeps its last value,
            ' S2. A key with other text before it on its line is still found, and a key not in the
            ' file stays Nothing. The paths are rooted on the current drive, so both folders must
            ' already exist.
            File.WriteAllText("\VALBERO\sysconstants.ini", "TillIam=> 002 " & vbCrLf & "StoreIam=>S1" & vbCrLf & "note SMTPServer=>mail.local" & vbCrLf & "StoreIam=>S2" & vbCrLf)
            File.WriteAllText("\VALBERO\Help\LanroZa.hlp", "line 1" & vbCrLf & "line 2" & vbCrLf)
            Dim c As DalroLio.DalroLio.tSysparms = cComm.fGetStoreConstants()
            Assert.That({c.TillIam, c.StoreIam, c.SMTPServer, c.CompanyID}, [Is].EqualTo({"002", "S2", "mail.local", Nothing}))
            Assert.That(cComm.fDisplayHelp("LanroZa"), [Is].EqualTo("line 1" & vbCrLf & "line 2" & vbCrLf))
        Finally
            ' Removing the files lets the first two asserts hold again on the next run.
            File.Delete("\VALBERO\sysconstants.ini")
            File.Delete("\VALBERO\Help\LanroZa.hlp")
        End Try
    End Sub

    <Test>
    Public Sub Defaults_PutThenGetByExactKey()
        ' A unique name in the temp folder, so the defaults file, named with .config.ini added,
        ' starts absent and GET leaves Nothing.
        Dim sApp As String = Path.Combine(Path.GetTempPath(), "DalroLioTests" & Guid.NewGuid().ToString("N"))
        Dim sValue As String = Nothing
        cComm.fManageDefaults(sApp, "GET", "Topmargin", sValue)
        Assert.That(sValue, [Is].Null)
        cComm.fManageDefaults(sApp, "PUT", "Topmargin", "10")
        cComm.fManageDefaults(sApp, "PUT", "Empty", "")
        cComm.fManageDefaults(sApp, "PUT", "Topmargin", "20")
        ' A key with no value is written, but not read back, so the next PUT drops it.
        Assert.That(File.ReadAllText(sApp & ".config.ini"), [Is].EqualTo("Topmargin=20" & vbCrLf))
        cComm.fManageDefaults(sApp, "GET", "Topmargin", sValue)
        Assert.That(sValue, [Is].EqualTo("20"))
        cComm.fManageDefaults(sApp, "GET", "topmargin", sValue)
        Assert.That(sValue, [Is].Null)
        File.Delete(sApp & ".config.ini")
    End Sub

    <Test>
    Public Sub KeyFile_WriteReadAndDelete()
        Dim sKeyFile As String = AppDomain.CurrentDomain.BaseDirectory & "\RegKey.INI"
        ' The key file sits in the program folder. An empty file reads back as an empty string and
        ' a missing file as Nothing, so the three states can be told apart.
        cComm.fWriteRegKey("ABC123")
        Assert.That(cComm.fGetInputtedRegKeyOnFile(), [Is].EqualTo("ABC123"))
        File.WriteAllText(sKeyFile, "")
        Assert.That(cComm.fGetInputtedRegKeyOnFile(), [Is].EqualTo(""))
        cComm.fDeleteRegKeyFile()
        Assert.That(File.Exists(sKeyFile), [Is].False)
        Assert.That(cComm.fGetInputtedRegKeyOnFile(), [Is].Null)
    End Sub

    Public Class ListEntry
        Public Property Value As String
        Public Property Text As String
    End Class

    <Test>
    Public Sub FormHelpers_EnableDisableAndFindInList()
        Using frm As New Form
            Dim keep As New Button With {.Name = "cmdKeep"}, other As New TextBox With {.Name = "txtOther"}, lbl As New Label With {.Name = "lblCaption"}
            frm.Controls.AddRange({keep, other, lbl})
            ' D disables every control but those listed, and a listed name not on the form is
            ' ignored. E then enables every control but those listed, yet leaves the label
            ' disabled. An empty list enables all the others.
            cComm.fEnableDisableCtrls("D", "cmdKeep,cmdNone", frm)
            Assert.That({keep.Enabled, other.Enabled, lbl.Enabled}, [Is].EqualTo({True, False, False}))
            keep.Enabled = False
            cComm.fEnableDisableCtrls("E", "cmdKeep", frm)
            Assert.That({keep.Enabled, other.Enabled, lbl.Enabled}, [Is].EqualTo({False, True, False}))
            cComm.fEnableDisableCtrls("E", "", frm)
            Assert.That({keep.Enabled, other.Enabled, lbl.Enabled}, [Is].EqualTo({True, True, False}))
            Dim cb As New ComboBox
            frm.Controls.Add(cb)
            cb.Items.AddRange({New ListEntry With {.Value = "A ", .Text = "Apple"}, New ListEntry With {.Value = "B", .Text = "Banana"}})
            ' The stored value with a trailing space still matches A, and a value with no match
            ' leaves the selection where it was.
            cComm.fFindSetListbyValue("B", cb)
            Assert.That(cb.SelectedIndex, [Is].EqualTo(1))
            cComm.fFindSetListbyValue("A", cb)
            Assert.That(cb.SelectedIndex, [Is].EqualTo(0))
            cComm.fFindSetListbyValue("C", cb)
            Assert.That(cb.SelectedIndex, [Is].EqualTo(0))
        End Using
    End Sub

    <Test>
    Public Sub ErrorMessages_ShowTheLevelOrTheLastError()
        Using d As New Dialogs()
            Err.Clear()
            cComm.fError("Saving", "0")
            cComm.fError("Saving", "2")
            Try
                Err.Raise(5, , "Bad call")
            Catch
                cComm.fErr("Loading", 0)
            End Try
            ' Level 0 shows the context and a dash, level 2 gets its own message, and fErr joins
            ' the context, Err.Number and Err.Description.
            Assert.That(d.Seen, [Is].EqualTo({"Saving-", "error level not support yet=2", "Err in Loading-5-Bad call"}))
        End Using
    End Sub

    <Test>
    Public Sub XMLParser_ParsesAndFormatsElements()
        Assert.That(xml.XMLDeclaration(), [Is].EqualTo("<?xml version=""1.0""?>"))
        Assert.That(xml.Parse("<X><Y>hello</Y></X>", "Y"), [Is].EqualTo("hello"))
        Assert.That(xml.Parse("<X><Y>hello</Y></X>", "X"), [Is].EqualTo("<Y>hello</Y>"))
        Assert.That(xml.Parse("<I>1</I><I>2</I>.", "I", 2), [Is].EqualTo("2"))
        ' Parse returns the inner markup of the nth occurrence, matching closing tags by nesting.
        ' A missing tag, or an occurrence past the last, gives the default.
        Assert.That(xml.Parse("<I><I>1</I></I>.", "I"), [Is].EqualTo("<I>1</I>"))
        Assert.That(xml.Parse("<I>1</I>", "J", 1, "none"), [Is].EqualTo("none"))
        Assert.That(xml.Parse("<I>1</I>", "I", 2, "none"), [Is].EqualTo("none"))
        Assert.That(xml.Format("N", 5), [Is].EqualTo("<N>5</N>"))
        Assert.That(xml.Format("S", "a&b"), [Is].EqualTo("<S>a&amp;b</S>"))
        Assert.That(xml.Format("Z", Nothing), [Is].EqualTo("<Z></Z>"))
        Assert.That(xml.fReplaceAmp(""), [Is].Null)
    End Sub
End Class
