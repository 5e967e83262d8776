Imports System.Reflection
Imports LanroZa

<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' LanroZa's jobs, started behind the registration key check as Main starts them: the label
''' table Main builds, then the main form frmMain.frmPLP, whose first run sets up MYOBDB.
''' </summary>
<TestFixture>
Public Class LanroZaTests
    ''' <summary>
    ''' Every other path is built from the test binary folder; sLabelOut and sKeyFile are where the
    ''' label output and the key file are written and read back.
    ''' </summary>
    Shared ReadOnly sBin As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Four folders up from the binary folder is the repository root, where the sample data file
    ''' and label template are read from.
    ''' </summary>
    Shared ReadOnly sRepo As String = Path.GetFullPath(sBin & "../../../../")
    Shared ReadOnly sKeyFile As String = sBin & "\RegKey.INI"
    Shared ReadOnly sLabelOut As String = sBin & "LabelWriter.txt"
    ''' <summary>
    ''' The defaults file is named after the full assembly path with ".config.ini" appended, so the
    ''' Defaults test can read the raw file that fManageDefaults writes.
    ''' </summary>
    Shared ReadOnly sConfigIni As String = GetType(frmMain).Assembly.Location & ".config.ini"
    ''' <summary>
    ''' These shared fields carry what the one-time setup saw during the first run to the first-run
    ''' test, because those dialogs appear only once per test run.
    ''' </summary>
    Shared sDataFile As String
    Shared firstRun As New List(Of String)
    Shared signOnDrivers() As String
    Shared signOnPasswordChar As Char

    ''' <summary>
    ''' Reaches private shared or instance methods by name; pass Nothing as target for a shared
    ''' method such as fCheckSoftwareKey.
    ''' </summary>
    Private Shared Function Invoke(ByVal owner As Type, ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return owner.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance).Invoke(target, args)
    End Function

    <OneTimeSetUp>
    Public Sub StartBehindTheKeyCheck()
        ' Removing the defaults file means nothing saved by an earlier run carries into this one.
        File.Delete(sConfigIni)
        ' The shared dataset's Items table and its all-String columns must exist before the form
        ' loads items into it; the first-run test checks that loading adds BaseSellingPrice, which
        ' is not in this list.
        LanroZa.frmMain.dsLPTemp.Tables.Add("Items")
        For Each c As String In {"ItemName", "CustomField1", "CustomField2", "CustomField3", "ItemNumber", "RRP", "SortField", "BarCode"}
            LanroZa.frmMain.dsLPTemp.Tables(0).Columns.Add(c, GetType(String))
        Next
        ' The sample is copied into HOME and overwritten each run, so tests that change the data
        ' never touch the repository copy.
        sDataFile = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "Test.myo")
        File.Copy(sRepo & "stubs/myob/Sample.myo", sDataFile, True)
        ' While d is in scope, each form that opens is passed to AnswerFirstRun; its Seen list,
        ' kept after the block ends, becomes the first-run record.
        Using d As New Dialogs(AddressOf AnswerFirstRun)
            ' Calling the Activated handler directly runs the first-run setup before the form is
            ' shown, so all of its dialogs open inside this Using block.
            frmMain.frmPLP.frmPremierLabelPrint_Activated(Nothing, Nothing)
            firstRun = d.Seen
        End Using
        ' The form stays open for the whole fixture; every later test works on this one instance
        ' and resets what it changes.
        frmMain.frmPLP.Show()
    End Sub

    ''' <summary>
    ''' Fills and accepts the sign-on form, answers Yes on any form with more than one button, and
    ''' closes every other form.
    ''' </summary>
    Private Function AnswerFirstRun(ByVal f As Form) As Boolean
        If TypeOf f Is frmMYOBSignOn Then
            Dim s As frmMYOBSignOn = f
            ' Xvfb has no window manager to activate the dialog, so the test raises Activated.
            Invoke(GetType(Form), s, "OnActivated", EventArgs.Empty)
            ' The driver list and password character are read now because the form is gone once OK
            ' is clicked.
            signOnDrivers = s.cbDriverNames.Items.Cast(Of String).ToArray()
            s.txtUserID.Text = "Administrator"
            s.txtPassword.Text = "secret"
            signOnPasswordChar = s.txtPassword.PasswordChar
            ' Both the shared field and the text box point at the copied file, so the sign-on uses
            ' the copy.
            frmMain.mDFN = sDataFile
            s.txtMYOBFileName.Text = sDataFile
            s.cmdOK.PerformClick()
        ElseIf f.Controls.OfType(Of Button).Count > 1 Then
            Dialogs.Click(f, "Yes")
        Else
            f.Close()
        End If
        Return True
    End Function

    <Test>
    Public Sub FirstRun_SetsUpMYOBDBAndLoadsTheItems()
        Assert.That(signOnDrivers, [Is].EqualTo({"MYOB ODBC Stand-in (SQLite3)"}))
        Assert.That(signOnPasswordChar, [Is].EqualTo("*"c))
        ' The message lists every captured dialog text, so a wrong count shows what appeared.
        Assert.That(firstRun.Count, [Is].EqualTo(4), String.Join(" | ", firstRun))
        Assert.That(firstRun(3), [Is].EqualTo("Premier/Accounting DSN has been configured successfully."))
        ' GETDSNs returns one "|"-separated string; BreakApart turns it into the array that
        ' fCheckDSN searches by name.
        Dim sDSNs() As String = frmMain.cComm.BreakApart(frmMain.cComm.GETDSNs, "|")
        Assert.That(frmMain.cComm.fCheckDSN("MYOBDB", sDSNs), [Is].True)
        Dim oadrd As String = File.ReadAllText(Environment.GetEnvironmentVariable("WINDIR") & "/schema/oadrd.ini")
        ' The schema file must hold exactly one section with empty values, with lines ending in
        ' LF.
        Assert.That(oadrd, [Is].EqualTo("[MYOBDB]" & vbLf & "TYPE=MYOB" & vbLf & "CONNECT_STRING=" & vbLf & "SCHEMA_PATH=" & vbLf & "REMARKS=" & vbLf))
        ' The item list keeps load order, and the apostrophe in HW'500 must survive the load.
        Assert.That(frmMain.frmPLP.clbItems.Items.Cast(Of Object).Select(Function(o) o.ToString()), [Is].EqualTo({"HW100", "GD200", "GD300", "HW400", "HW'500"}))
        Assert.That(frmMain.glCList2, [Is].EqualTo({0, 11, 12, 12, 11, 11}))
        Assert.That(frmMain.dsLPTemp.Tables(0).Columns.Contains("BaseSellingPrice"), [Is].True)
    End Sub

    <Test>
    Public Sub RegKeyEnter_OK_StoresTheKeyWhereTheCheckReadsIt()
        Using frm As New frmRegKeyEnter
            frm.Show()
            ' The serial box is filled from the C:\ drive serial before anything is typed.
            Assert.That(frm.txtSerial.Text, [Is].EqualTo(frmMain.cComm.GetHDSerial("C:\")))
            ' Surrounding spaces are trimmed, so " 4711 " is stored and read back as "4711".
            frm.txtRegKey.Text = " 4711 "
            frm.cmdOK.PerformClick()
        End Using
        Assert.That(frmMain.cComm.fGetInputtedRegKeyOnFile(), [Is].EqualTo("4711"))
        ' Removing the key keeps the key check test starting from no key file.
        File.Delete(sKeyFile)
    End Sub

    <Test>
    Public Sub KeyCheck_RefusesAMissingOrAWrongKey()
        Assert.That(frmMain.cComm.GetHDSerial("C:\"), Does.Match("^[0-9]+$"))
        File.Delete(sKeyFile)
        Using d As New Dialogs()
            ' With no key file, the check shows the entry form, the refusal message, then the
            ' entry form again; Dialogs closes each without OK, so nothing is stored.
            Invoke(GetType(frmMain), Nothing, "fCheckSoftwareKey")
            Assert.That(d.Seen, [Is].EqualTo({"frmRegKeyEnter", "Sorry, this is not correct, L4P Lite will not be available to you unless you obtain the correct Registration key", "frmRegKeyEnter"}))
        End Using
        Assert.That(frmMain.bRegistered, [Is].False)
        frmMain.cComm.fWriteRegKey("wrong")
        Using d As New Dialogs()
            Invoke(GetType(frmMain), Nothing, "fCheckSoftwareKey")
            ' A key that is present but wrong yields two dialogs rather than three, and still
            ' leaves bRegistered False.
            Assert.That(d.Seen.Count, [Is].EqualTo(2))
        End Using
        Assert.That(frmMain.bRegistered, [Is].False)
        File.Delete(sKeyFile)
    End Sub

    <Test>
    Public Sub VersionCheck_FailsBelowTheMinimum()
        ' The sample data file passes a minimum of 13.5; lowering its version to 13.4 makes the
        ' same call fail.
        Assert.That(Invoke(GetType(frmPremierLabelPrint), frmMain.frmPLP, "fCheckMYOBVersionOK", 13.5), [Is].True)
        Using cn As New Odbc.OdbcConnection("DSN=MYOBDB")
            cn.Open()
            Call New Odbc.OdbcCommand("UPDATE DataFileInformation SET DatabaseVersion = 13.4", cn).ExecuteNonQuery()
            Assert.That(Invoke(GetType(frmPremierLabelPrint), frmMain.frmPLP, "fCheckMYOBVersionOK", 13.5), [Is].False)
            ' The version is put back above the minimum so later reads of the data file are not
            ' refused.
            Call New Odbc.OdbcCommand("UPDATE DataFileInformation SET DatabaseVersion = 19.5", cn).ExecuteNonQuery()
        End Using
    End Sub

    <Test>
    Public Sub LookupRRP_AddsOrTakesOffTaxFromBothKindsOfPrice()
        Dim frm = frmMain.frmPLP
        ' The tick box decides the result for either item: HW100 gives 22 with tax and 20 without,
        ' GD200 44 and 40, each a 10% rate (20 × 1.1 = 22).
        frm.chIncTax.Checked = True
        Assert.That(frm.fLookupRRP("HW100", True), [Is].EqualTo(22.0).Within(0.001))
        Assert.That(frm.fLookupRRP("GD200", True), [Is].EqualTo(44.0).Within(0.001))
        frm.chIncTax.Checked = False
        Assert.That(frm.fLookupRRP("HW100", False), [Is].EqualTo(20.0).Within(0.001))
        Assert.That(frm.fLookupRRP("GD200", False), [Is].EqualTo(40.0).Within(0.001))
        Assert.That(frm.fGetTaxRate(2), [Is].EqualTo(0.0))
    End Sub

    <Test>
    Public Sub LookupCustomValue_GivesTheListTextOrZero()
        ' List 2 maps value 12 to "Garden"; an unknown value gives the string "0", not an empty
        ' string.
        Assert.That(frmMain.frmPLP.fLookupCustomValue(12, 2), [Is].EqualTo("Garden"))
        Assert.That(frmMain.frmPLP.fLookupCustomValue(99, 2), [Is].EqualTo("0"))
    End Sub

    <Test>
    Public Sub Defaults_AreKeptInTheConfigIni()
        Dim frm = frmMain.frmPLP
        ' Typing in the margin box saves it at once: reading "Topmargin" back gives "25", and
        ' gltopMargin is updated to 25.
        frm.txtTopmargin.Text = "25"
        ' Ticking then unticking writes the setting as N, on a CRLF-terminated line.
        frm.chSortbyItemName.Checked = True
        frm.chSortbyItemName.Checked = False
        Dim sValue As String = Nothing
        frmMain.cComm.fManageDefaults(GetType(frmMain).Assembly.Location, "GET", "Topmargin", sValue)
        Assert.That(sValue, [Is].EqualTo("25"))
        Assert.That(frmMain.gltopMargin, [Is].EqualTo(25))
        Assert.That(File.ReadAllText(sConfigIni), Does.Contain("SortbyItemName=N" & vbCrLf))
        ' Putting the margin back to 0 stops it leaking into the print tests.
        frm.txtTopmargin.Text = "0"
    End Sub

    <Test>
    Public Sub PrinterTypeAndClearAll_SwitchTheFieldsAndUntickEveryItem()
        Dim frm = frmMain.frmPLP
        ' Index 1 shows the sheet fields (start row, margin) and hides the template chooser; index
        ' 0 does the reverse.
        frm.cbPrinterType.SelectedIndex = 1
        Assert.That(frm.txtStartRow.Visible And frm.txtTopmargin.Visible And Not frm.cmdChooseLabelFormatFile.Visible, [Is].True)
        frm.cbPrinterType.SelectedIndex = 0
        Assert.That(frm.txtStartRow.Visible Or Not frm.cmdChooseLabelFormatFile.Visible, [Is].False)
        frm.clbItems.SetItemChecked(1, True)
        ' Ticking Clear All unticks every item and then unticks itself.
        frm.chClearAll.Checked = True
        Assert.That(frm.clbItems.CheckedItems.Count, [Is].EqualTo(0))
        Assert.That(frm.chClearAll.Checked, [Is].False)
    End Sub

    <Test>
    Public Sub PrintToDymo_PrintsEachTickedItemWithItsPriceAndCustomListText()
        Dim frm = frmMain.frmPLP
        ' Deleting the output first means every line read back comes from this print.
        File.Delete(sLabelOut)
        frm.cbPrinterType.SelectedIndex = 0
        frm.txtLabelFormatFileName.Text = sRepo & "stubs/DYMO/Sample.label"
        frmMain.mDFN = frm.txtLabelFormatFileName.Text
        ' Opening the template chooser again and cancelling it keeps the template.
        Using New Dialogs()
            frm.cmdChooseLabelFormatFile.PerformClick()
        End Using
        ' Two labels for each of three ticked items give six lines, the copies of each item next
        ' to each other: HW100, GD200, then HW'500.
        frm.txtNoLabels.Text = "2"
        frm.chShowRRP.Checked = True
        frm.chIncTax.Checked = True
        frm.chSortbyCustomlist.Checked = True
        frm.txtCustomListSortField.Text = "2"
        frm.clbItems.SetItemChecked(0, True)
        frm.clbItems.SetItemChecked(1, True)
        frm.clbItems.SetItemChecked(4, True)
        Using New Dialogs()
            frm.cmdPrintLabels.PerformClick()
        End Using
        ' Options are reset before the asserts, so a failed assert does not leave sorting and
        ' ticks on for later tests.
        frm.chSortbyCustomlist.Checked = False
        frm.chClearAll.Checked = True
        Dim lines() As String = File.ReadAllLines(sLabelOut)
        Assert.That(lines.Length, [Is].EqualTo(6))
        ' The RRP is the with-tax price from fLookupRRP, 22 for HW100, formatted as currency.
        Assert.That(lines(0), [Is].EqualTo("DYMO LabelWriter 450 (stand-in): ``ItemNumber``=HW100" & vbTab & "``ItemName``=Hammer" & vbTab & "``RRP``=" & Format(22, "Currency") & vbTab & "``BarCode``=930000000001" & vbTab & "``SortField``=Hardware"))
        Assert.That(lines(1), [Is].EqualTo(lines(0)))
        Assert.That(lines(3), [Is].EqualTo("DYMO LabelWriter 450 (stand-in): ``ItemNumber``=GD200" & vbTab & "``ItemName``=Garden Hose" & vbTab & "``RRP``=" & Format(44, "Currency") & vbTab & "``BarCode``=930000000002" & vbTab & "``SortField``=Garden"))
        Assert.That(lines(5), [Is].EqualTo("DYMO LabelWriter 450 (stand-in): ``ItemNumber``=HW'500" & vbTab & "``ItemName``=Builder's Tape" & vbTab & "``RRP``=" & Format(12, "Currency") & vbTab & "``BarCode``=930000000005" & vbTab & "``SortField``=Hardware"))
    End Sub

    <Test>
    Public Sub PrintOnA4_FillsFromTheStartCellInSortOrder()
        Dim frm = frmMain.frmPLP
        ' Pages are drawn into bitmaps instead of being sent to a printer.
        Dim pages As New PageImages
        frm.pdA4.PrintController = pages
        frm.cbPrinterType.SelectedIndex = 1
        frm.txtStartRow.Text = "1"
        frm.txtStartColumn.Text = "3"
        frm.txtNoLabels.Text = "2"
        frm.chShowRRP.Checked = True
        frm.chSortbyItemName.Checked = True
        ' Items 0, 1 and 3 (Hammer, Garden Hose, Bolt Pack) at two labels each make six labels.
        For Each i As Integer In {0, 1, 3}
            frm.clbItems.SetItemChecked(i, True)
        Next
        frm.cmdPrintLabels.PerformClick()
        frm.chSortbyItemName.Checked = False
        frm.chClearAll.Checked = True
        frm.cbPrinterType.SelectedIndex = 0
        ' The view starts with two blank rows that fill the cells before row 1, column 3, followed
        ' by each item twice in name order.
        Assert.That(frmMain.gdgView.Cast(Of DataRowView).Select(Function(r) r("ItemName").ToString()), [Is].EqualTo({" ", " ", "Bolt Pack", "Bolt Pack", "Garden Hose", "Garden Hose", "Hammer", "Hammer"}))
        Assert.That(pages.Pages.Count, [Is].EqualTo(1))
        Dim page = pages.Pages(0)
        ' The page is split into the sheet's 5 columns by 13 rows of labels.
        Dim w As Single = page.Width / 5, h As Single = page.Height / 13
        ' Cell c lies in column c Mod 5 and row c \ 5, so the first ten cells cover rows 1 and 2:
        ' two blank cells, six labels, then two empty cells.
        Dim inked = Enumerable.Range(0, 10).Select(Function(c) PageImages.Inked(page, New Drawing.RectangleF((c Mod 5) * w, (c \ 5) * h, w, h))).ToArray()
        Assert.That(inked, [Is].EqualTo({False, False, True, True, True, True, True, True, False, False}))
    End Sub

    <Test>
    Public Sub BarcodeText_EncodesEachSymbologyWithItsCheckCharacter()
        ' The second argument chooses the symbology; the expected strings are full encoded
        ' outputs, so any change in character mapping or check character shows here.
        Assert.That(frmMain.GetEncodedStr("590123412345", 0), [Is].EqualTo(Chr(197) & "(9QR23U*BCDEFH)"))
        Assert.That(frmMain.GetEncodedStr("9638507", 1), [Is].EqualTo("(9638*FAHE)"))
        Assert.That(frmMain.GetEncodedStr("03600029145", 2), [Is].EqualTo(Chr(192) & "(a36000*CJBEFs)" & Chr(194)))
        ' The short form 0123450 expands to the full code 01200000345.
        Assert.That(frmMain.EncoderObj.UPCE2UPCA("0123450"), [Is].EqualTo("01200000345"))
        Assert.That(frmMain.GetEncodedStr("123450", 3), [Is].EqualTo(Chr(192) & "(R23UV0+" & Chr(197)))
        ' GetEncodedStr128 is checked the same way across modes 0 to 4.
        Assert.That(frmMain.GetEncodedStr128("AB12", 0), [Is].EqualTo(Chr(202) & "AB" & Chr(197) & ",C" & Chr(204)))
        Assert.That(frmMain.GetEncodedStr128("AB", 1), [Is].EqualTo(Chr(201) & "AB" & Chr(199) & Chr(204)))
        Assert.That(frmMain.GetEncodedStr128("ABC", 2), [Is].EqualTo(Chr(202) & "ABC!" & Chr(204)))
        Assert.That(frmMain.GetEncodedStr128("123456", 3), [Is].EqualTo(Chr(203) & ",BXL" & Chr(204)))
        Assert.That(frmMain.GetEncodedStr128("0112", 4), [Is].EqualTo(Chr(203) & Chr(200) & "!,G" & Chr(204)))
    End Sub
End Class
