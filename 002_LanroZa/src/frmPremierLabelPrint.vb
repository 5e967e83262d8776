' Turns the items ticked in a checklist into label rows and prints them either through the DYMO
' label framework or as a grid of text cells on A4 sheets. On first activation the form makes sure
' an ODBC data source exists and checks the data file version. It then loads every item into the
' checklist and the custom list ID arrays, and restores saved settings. Later edits write settings
' back through cComm.fManageDefaults and copy them into shared globals. cmdPrintLabels_Click fills
' dsLPTemp, pulling prices, tax rates and custom list text over ODBC, and hands it to fPrint2Dymo
' or to fPrint2A4, whose PrintPage handler lays 65 cells per page; the Activated load must come
' first, since it adds the item columns to dsLPTemp that the print run copies into.
Imports System.Data.Odbc
Imports DYMO.Label.Framework

Public Class frmPremierLabelPrint

    ''' <summary>
    ''' Re-entry guard for chClearAll_CheckedChanged, set while that handler unticks every item so a
    ''' nested CheckedChanged returns at once.
    ''' </summary>
    Public bInFunc As Boolean
    ''' <summary>
    ''' Label template opened from mDFN at the start of each DYMO run; its double-backquoted objects
    ''' are refilled for every row before printing.
    ''' </summary>
    Private Label As DYMO.Label.Framework.ILabel
    ''' <summary>
    ''' The A4 sheet sent to the default printer, and the next gdgView row it lays.
    ''' </summary>
    Friend WithEvents pdA4 As New System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Reset to 0 by fPrint2A4 before each print and advanced once per cell, filler rows included,
    ''' by pdA4_PrintPage, so it carries the position from one page to the next.
    ''' </summary>
    Private iA4Row As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Builds one dsLPTemp row per label to print, then dispatches on the printer type chosen in
    ''' cbPrinterType. Any exception, including the numeric conversions of the text boxes and the
    ''' lookups, ends the run in fError.
    ''' </summary>
    Private Sub cmdPrintLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintLabels.Click
        Dim iColumnsPerA4 As Integer = 5
        Dim iItemCounter As Integer
        Dim iStartCell As Integer
        Dim iStartPrintingOnlabel As Integer
        Dim iLoopControl As Integer
        Dim dRRP As Double
        Dim sSortField As String
        Dim newRow As DataRow
        Dim iNoPrints As Integer
        Dim lCustomListID As Long
        Dim avDataRows() As DataRow
        Dim iColumnCounter As Integer
        Dim value As DataRow
        Try
            ' Number of A4 cells to leave blank before the first label, counting row by row across
            ' 5 columns; start row 2, column 3 gives (2-1)*5 + (3-1) = 7 filler rows, and row 1,
            ' column 1 gives none.
            iStartCell = (Val(txtStartRow.Text) - 1) * iColumnsPerA4 + (Val(txtStartColumn.Text) - 1)
            ' Cleared first so rows from an earlier run never reach the printer.
            Call dsLPTemp.Clear() 'table stores labels and gtin's 
            Select Case cbPrinterType.Items(cbPrinterType.SelectedIndex).ToString()
                Case "A4"
                    For iStartPrintingOnlabel = 1 To iStartCell
                        newRow = dsLPTemp.Tables(0).NewRow
                        newRow("ItemNumber") = " "
                        newRow("ItemName") = " "
                        ' The marker value pdA4_PrintPage tests to leave the cell blank.
                        newRow("CustomField1") = "999999999999"
                        newRow("CustomField2") = " "
                        newRow("CustomField3") = " "
                        newRow("RRP") = " "
                        dsLPTemp.Tables(0).Rows.Add(newRow)
                    Next iStartPrintingOnlabel
            End Select
            ' Checklist order matches DsItemsAll1's row order, since the Activated handler adds
            ' items in that order; the custom list arrays are read with the same index.
            For iItemCounter = 0 To clbItems.Items.Count - 1
                If clbItems.GetItemChecked(iItemCounter) = True Then
                    If chShowRRP.Checked = True Then
                        ' Formatting as Currency and converting back rounds the price to the
                        ' currency's decimals under the current culture, so 12.3456 becomes 12.35
                        ' for a two-decimal currency.
                        dRRP = CDbl(Format(fLookupRRP(clbItems.Items(iItemCounter), frmMain.frmPLP.chIncTax.Checked), "Currency"))
                    Else
                        ' Sentinel meaning no price is shown; it is tested again further down to
                        ' write a blank RRP.
                        dRRP = -999999.0#
                    End If
                    ' Item k's custom list IDs sit at index k+1 in the glCList arrays, as the
                    ' Activated handler appends them; field numbers other than 2 and 3 fall back
                    ' to list 1.
                    If gbSortbyCustomlist = True Then
                        Select Case Val(txtCustomListSortField.Text)
                            Case 1
                                lCustomListID = glCList1(iItemCounter + 1)
                            Case 2
                                lCustomListID = glCList2(iItemCounter + 1)
                            Case 3
                                lCustomListID = glCList3(iItemCounter + 1)
                            Case Else
                                lCustomListID = glCList1(iItemCounter + 1)
                        End Select
                        ' The list text becomes each copy's SortField, the first sort key
                        ' fPrint2A4 applies.
                        sSortField = fLookupCustomValue(lCustomListID, Val(txtCustomListSortField.Text))
                    Else
                        sSortField = " "
                    End If
                    ' For DYMO the row is added once, because fPrint2Dymo itself prints each row
                    ' txtNoLabels times; for A4 each copy is its own row and so takes its own
                    ' cell.
                    iNoPrints = Val(txtNoLabels.Text)
                    Select Case cbPrinterType.Items(cbPrinterType.SelectedIndex).ToString()
                        Case "DYMO 450"
                            iNoPrints = 1
                        Case "A4"
                    End Select
                    For iLoopControl = 1 To iNoPrints
                        ' Finds the item's full row, doubling any single quote so the name stays a
                        ' valid DataTable filter literal; O'Neil becomes 'O''Neil'.
                        avDataRows = DsItemsAll1.Tables(0).Select("ItemNumber = '" & Replace(clbItems.Items(iItemCounter), "'", "''") & "'")
                        newRow = dsLPTemp.Tables(0).NewRow
                        For Each value In avDataRows
                            newRow("ItemNumber") = value("ItemNumber")
                            newRow("ItemName") = value("ItemName")
                            ' Copies every item column by name, which works only because the
                            ' Activated handler added each of DsItemsAll1's columns to dsLPTemp.
                            For iColumnCounter = 0 To DsItemsAll1.Tables(0).Columns.Count - 1
                                newRow(DsItemsAll1.Tables(0).Columns(iColumnCounter).ColumnName) = value(DsItemsAll1.Tables(0).Columns(iColumnCounter).ColumnName)
                            Next iColumnCounter
                        Next value
                        ' value still holds the last row the For Each matched. gsBarFieldNo picks
                        ' the barcode source: 0 for the item number, 1 to 3 for that custom field,
                        ' anything else for custom field 1; CustomField1 is overwritten too, since
                        ' the A4 page encodes that column.
                        Select Case gsBarFieldNo
                            Case "0"
                                newRow("CustomField1") = value("ItemNumber")
                                newRow("BarCode") = value("ItemNumber")
                            Case "1"
                                newRow("CustomField1") = value("CustomField1")
                                newRow("BarCode") = value("CustomField1")
                            Case "2"
                                newRow("CustomField1") = value("CustomField2")
                                newRow("BarCode") = value("CustomField2")
                            Case "3"
                                newRow("CustomField1") = value("CustomField3")
                                newRow("BarCode") = value("CustomField3")
                            Case Else
                                newRow("CustomField1") = value("CustomField1")
                                newRow("BarCode") = value("CustomField1")
                        End Select
                        newRow("CustomField3") = value("CustomField3")
                        txtStatus.Text = "Preparing Item=" & newRow("ItemNumber")
                        If dRRP = -999999.0# Then
                            newRow("RRP") = " "
                        Else
                            newRow("RRP") = Format(dRRP, "Currency")
                        End If
                        newRow("SortField") = sSortField
                        dsLPTemp.Tables(0).Rows.Add(newRow)
                    Next iLoopControl
                    txtStatus.Text = "Finished Preparing Items"
                End If

            Next iItemCounter
            ' Shared flags marking the data as loaded and not in process; with bLoaded True the
            ' Activated handler skips its one-time setup.
            bLoaded = True
            bReportProcessed = False
            bInProcess = False

            ' Only these two types print; any other selection leaves dsLPTemp filled and prints
            ' nothing.
            Select Case cbPrinterType.Items(cbPrinterType.SelectedIndex).ToString()
                Case "DYMO 450"
                    fPrint2Dymo()
                Case "A4"
                    fPrint2A4()
            End Select
        Catch exErr As Exception
            fError("cmdPrintLabels", 0)
        End Try
    End Sub
    ''' <summary>
    ''' Prints each dsLPTemp row by filling the label template from mDFN and printing it txtNoLabels
    ''' times. Only the first printer the framework lists is used, and a print is sent only when
    ''' that printer is an ILabelWriterPrinter.
    ''' </summary>
    Private Function fPrint2Dymo() As Boolean
        Dim iItemCounter As Integer
        Dim iPrintCount As Integer
        Try
            Label = DYMO.Label.Framework.Framework.Open(mDFN)
            If Not Label Is Nothing Then
                For iItemCounter = 0 To dsLPTemp.Tables(0).Rows.Count - 1

                    For Each objectName As String In Label.ObjectNames
                        Dim fieldName As String = Nothing
                        If objectName.StartsWith("``") Then
                            'The object name starts with double backquotes and is considered to contain a mapping to a field

                            'Extract the mapped field name by removing the backquotes from the object name
                            fieldName = objectName.Remove(objectName.IndexOf("``"), 2)
                            ' For an object named ``ItemName`` the first Remove leaves ItemName``
                            ' and this one leaves ItemName; a name with a single pair of
                            ' backquotes makes IndexOf return -1 and Remove throw, ending the run
                            ' in fError.
                            fieldName = fieldName.Remove(fieldName.IndexOf("``"), 2)

                            'Check if the label table contains a column with such a name
                            If dsLPTemp.Tables(0).Columns.Contains(fieldName) Then
                                ' A null field clears the object so the previous row's text never
                                ' stays on the label; objects whose field is not a dsLPTemp column
                                ' keep whatever text they had.
                                If Not IsDBNull(dsLPTemp.Tables(0).Rows(iItemCounter)(fieldName)) Then
                                    Label.SetObjectText(objectName, dsLPTemp.Tables(0).Rows(iItemCounter)(fieldName))
                                Else
                                    Label.SetObjectText(objectName, "")
                                End If

                            End If
                        End If
                    Next
                    Dim printerName As String = Nothing
                    ' Takes the first printer the framework enumerates and stops.
                    For Each printer As IPrinter In Framework.GetPrinters()
                        printerName = printer.Name
                        Exit For
                    Next
                    For iPrintCount = 1 To Val(txtNoLabels.Text)
                        txtStatus.Text = "Printing =>" & dsLPTemp.Tables(0).Rows(iItemCounter)("ItemNumber")
                        'Create a label and print it
                        Dim labelPrinter As IPrinter = Framework.GetPrinters()(printerName)
                        ' The printer is looked up by name again for each copy; a printer that is
                        ' not a LabelWriter makes this loop pass without printing.
                        If TypeOf labelPrinter Is ILabelWriterPrinter Then
                            Label.Print(labelPrinter)
                        End If
                    Next iPrintCount
                Next iItemCounter
                txtStatus.Text = "Finished Printing Labels"
            Else
                MsgBox("DYMO Label File not found")
            End If
        Catch exErr As Exception
            fError("fPrint2Dymo", 0)
        End Try
    End Function
    ''' <summary>
    ''' Prints the label rows on 65-label A4 sheets, 5 across and 13 down inside the margins
    ''' (hundredths of an inch), sorted by custom list text and by item name when asked.
    ''' </summary>
    Private Function fPrint2A4() As Boolean
        Dim sSort As New List(Of String)
        Try
            ' Sort keys in priority order: with both options on, the DataView sorts by "SortField,
            ' ItemName"; with neither, the sort string is empty and rows keep the order they were
            ' added, fillers first.
            If gbSortbyCustomlist = True Then sSort.Add("SortField")
            If gbSortbyItemName = True Then sSort.Add("ItemName")
            gdgView = New DataView(dsLPTemp.Tables(0), "", String.Join(", ", sSort), DataViewRowState.CurrentRows)
            ' Must be reset before Print, because pdA4_PrintPage resumes from iA4Row on each page.
            iA4Row = 0
            ' The margins come from the globals copied from the margin text boxes, in hundredths
            ' of an inch, and reach the page handler as e.MarginBounds.
            pdA4.DefaultPageSettings.Margins = New System.Drawing.Printing.Margins(glleftMargin, glrightMargin, gltopMargin, glbottomMargin)
            ' Print raises PrintPage repeatedly until the handler reports no more pages.
            pdA4.Print()
            txtStatus.Text = "Finished Printing Labels"
        Catch exErr As Exception
            fError("fPrint2A4", 0)
        End Try
    End Function

    ''' <summary>
    ''' Lays up to 65 rows of gdgView from iA4Row on as a 5-by-13 grid, each cell holding item name,
    ''' RRP and encoded barcode on three lines.
    ''' </summary>
    Private Sub pdA4_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdA4.PrintPage
        Dim iCell As Integer
        Dim sBarCode As String
        ' In points, 0.72 to a hundredth of an inch: Mono prints text in points whatever the unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' MarginBounds is in hundredths of an inch; a 750-wide margin area gives 540 points, so
        ' each column is 108 points wide.
        Dim sgLeft As Single = e.MarginBounds.Left * 0.72F
        Dim sgTop As Single = e.MarginBounds.Top * 0.72F
        Dim sgWidth As Single = e.MarginBounds.Width * 0.72F / 5
        ' Height split into 13 rows; with 5 columns that makes the 65 cells of the loop below.
        Dim sgHeight As Single = e.MarginBounds.Height * 0.72F / 13
        For iCell = 0 To 64
            ' Stops early on the last page, leaving the remaining cells empty.
            If iA4Row >= gdgView.Count Then Exit For
            ' A filler row keeps its cell blank.
            If gdgView(iA4Row)("CustomField1") <> "999999999999" Then
                ' chCodetoEAN13 chooses between the two encoders for the CustomField1 text; the
                ' result is drawn as the cell's third line.
                If chCodetoEAN13.Checked = True Then
                    sBarCode = GetEncodedStr(gdgView(iA4Row)("CustomField1"), 0)
                Else
                    sBarCode = GetEncodedStr128(gdgView(iA4Row)("CustomField1"), 0)
                End If
                ' Cell n sits in column n Mod 5 and row n \ 5; cell 7, for example, is the third
                ' column of the second row.
                e.Graphics.DrawString(gdgView(iA4Row)("ItemName") & vbCrLf & gdgView(iA4Row)("RRP") & vbCrLf & sBarCode, Me.Font, Brushes.Black, New RectangleF(sgLeft + (iCell Mod 5) * sgWidth, sgTop + (iCell \ 5) * sgHeight, sgWidth, sgHeight))
            End If
            ' Advanced for filler cells too, so each filler takes up a grid position.
            iA4Row = iA4Row + 1
        Next iCell
        ' Another page is requested while rows remain; 70 rows print 65 on the first page and 5 on
        ' the second.
        e.HasMorePages = iA4Row < gdgView.Count
    End Sub
    ''' <summary>
    ''' Returns the CustomListText stored under lCustomListID, read over frmMain.frmPLP.odbcMYOB3,
    ''' which is opened on first use and left open for later lookups. A missing ID or a failed query
    ''' yields "0", as the numeric 0 is converted to the String return type.
    ''' </summary>
    Public Function fLookupCustomValue(ByVal lCustomListID As Long, ByVal iFieldNo As Integer) As String
        Dim strSQL As String
        Dim Cmd As OdbcCommand
        strSQL = "Select CustomListText From CustomLists Where CustomListID = " & lCustomListID
        Cmd = New OdbcCommand(strSQL, frmMain.frmPLP.odbcMYOB3)
        If frmMain.frmPLP.odbcMYOB3.State <> ConnectionState.Open Then frmMain.frmPLP.odbcMYOB3.Open()
        Try
            Dim dr As OdbcDataReader = Cmd.ExecuteReader()
            If dr.Read() Then 'record exists
                fLookupCustomValue = dr("CustomListText") 'success
            Else
                fLookupCustomValue = 0
            End If
            ' The reader is closed on the success path; the command is disposed in Finally either
            ' way.
            dr.Close()
        Catch ex As Exception
            MsgBox("Error in fLookupCustomValue=" & Err.Number & "-" & Err.Description)
            fLookupCustomValue = 0
        Finally
            Cmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns the item's base selling price moved to the tax basis chosen by
    ''' frmMain.frmPLP.chIncTax, which is read directly here; the tax rate comes from fGetTaxRate on
    ''' the item's SellTaxCodeID.
    ''' </summary>
    Public Function fLookupRRP(ByVal sItemNumber As String, ByVal bIncTax As Boolean) As Double
        Dim strSQL As String
        Dim Cmd As OdbcCommand
        Dim dRRP As Double
        Dim lSellTaxCodeID As Long
        Dim bIncTaxYN As String
        Dim dTaxrate As Double

        ' Quotes are doubled the same way as in the DataTable filter in cmdPrintLabels_Click.
        strSQL = "Select ItemNumber, BaseSellingPrice, PriceIsInclusive, SellTaxCodeID  From Items Where ItemNumber = '" & Replace(sItemNumber, "'", "''") & "'"
        Cmd = New OdbcCommand(strSQL, frmMain.frmPLP.odbcMYOB)
        If frmMain.frmPLP.odbcMYOB.State <> ConnectionState.Open Then frmMain.frmPLP.odbcMYOB.Open()
        Try
            Dim dr As OdbcDataReader = Cmd.ExecuteReader()
            If dr.Read() Then 'record exists
                lSellTaxCodeID = dr("SellTaxCodeID")
                dRRP = dr("BaseSellingPrice")
                bIncTaxYN = dr("PriceIsInclusive")
            End If
            ' With no matching item all three values keep their defaults, so tax code 0 is looked
            ' up and the price returned is 0.
            dTaxrate = fGetTaxRate(lSellTaxCodeID)
            ' Inclusive prices are divided down when the box is clear: 110 at a rate of 10 gives
            ' 110 / 1.1 = 100. Exclusive prices gain the tax when it is ticked: 100 gives 100 + 10
            ' = 110. Otherwise the price passes through unchanged.
            If bIncTaxYN = "Y" Then
                If frmMain.frmPLP.chIncTax.Checked = True Then
                    dRRP = dRRP
                Else
                    dRRP = dRRP / (1 + (dTaxrate / 100))
                End If
            Else
                If frmMain.frmPLP.chIncTax.Checked = True Then
                    dRRP = dRRP + (dRRP * dTaxrate / 100)
                Else
                    dRRP = dRRP
                End If
            End If
            dr.Close()
            Return (dRRP) 'success
        Catch ex As Exception
            MsgBox("RICGMYOBPremier.fLookUpRRP error=" & Err.Number & "-" & Err.Description)
            Return (0)
        Finally
            Cmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Looks up the percentage rate, such as 10 for ten percent, for a tax code over
    ''' frmMain.frmPLP.odbcMYOB2, opened on demand; an unknown code or any error gives 0, leaving
    ''' the price untaxed.
    ''' </summary>
    Public Function fGetTaxRate(ByVal lTaxCodeID As Long) As Double
        Dim sSQL As String
        Dim Cmd As OdbcCommand
        sSQL = "SELECT TaxCode, TaxPercentageRate FROM taxCodes WHERE TaxCodeID =" & lTaxCodeID
        If frmMain.frmPLP.odbcMYOB2.State <> ConnectionState.Open Then frmMain.frmPLP.odbcMYOB2.Open()
        Cmd = New OdbcCommand(sSQL, frmMain.frmPLP.odbcMYOB2)
        Try
            Dim dr As OdbcDataReader = Cmd.ExecuteReader()
            If dr.Read() Then 'I have a Tax Code

                fGetTaxRate = dr("TaxPercentageRate") 'success
            Else
                fGetTaxRate = 0.0
            End If
            dr.Close()
        Catch ex As Exception
            MsgBox("Error in fGetTaxCode=" & Err.Number & "-" & Err.Description)
            fGetTaxRate = 0.0
        Finally
            Cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs on every activation, but the bInProcess and bLoaded checks let the setup run once;
    ''' cmdPrintLabels_Click also sets bLoaded True, so setup never repeats after a print run.
    ''' </summary>
    Public Sub frmPremierLabelPrint_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim i As Integer
        Dim dMinVers As Double
        Dim sDSNs() As String
        Dim Col As Integer
        Dim sParm As String
        Dim sDefaultValue As String = Nothing
        Try
            If bInProcess = False Then
                If bLoaded = False Then
                    Me.txtVers.Text = sVers
                    bInProcess = True
                    ' Fixed DSN name, checked against the data source names cComm returns split on
                    ' "|".
                    sMYOBDSN = "MYOBDB"
                    'Setup/Check DSN
                    sDSNs = cComm.BreakApart(cComm.GETDSNs, "|")
                    If cComm.fCheckDSN(sMYOBDSN, sDSNs) = False Then
                        i = MsgBox("As this is the first time you have tried to use VALBERO Labels4Lite, it requires a Datasource to be setup to connect to your MYOB Datafile. This process assumes you have already installed the MYOB ODBC drivers via the normal ODBC menu pick in your MYOB program group (For further information on this process see the relevant MYOB documentation).  This program will now insert an appropriate DSN but you will need to enter the MYOB Database path, Master User and Password for you MYOB datafile. Do you wish to continue Y/N?", MsgBoxStyle.YesNo)
                        ' End stops the whole application when the user declines.
                        If i <> MsgBoxResult.Yes Then End
                        MsgBox("Please select your MYOB Premier User ID, Password and MYO file")
                        Dim frmMYOBSignOn As New frmMYOBSignOn
                        frmMYOBSignOn.ShowDialog()
                        ' Attribute string for cComm.fAddDSN: each key=value pair ends with
                        ' Chr(0), and the user name and password come from the sign-on dialog just
                        ' shown.
                        sParm = "DSN=" & Trim(sMYOBDSN) & Chr(0) & "DATABASE=" & Trim(sMYOBDSN) & Chr(0) & "DATAFILE=" & Trim(mDFN) & Chr(0) & "DESCRIBEPARAM=" & Chr(0) & "DESCRIPTION=Labels4Premier" & Chr(0) & "PASSWORD=" & gsMYOBPwd & Chr(0) & "REGNUMBER=YOUR_REGNUMBER" & Chr(0) & "UNLOCKKEY=" & Chr(0) & "USERNAME=" & gsMYOBUserID & Chr(0) & "APPPATH=" & Chr(0) & "KEY=" & Chr(0) & "NETPROT=No Network" & Chr(0) & "WRITEACCESSCHK=0 " & Chr(0)
                        If cComm.fAddDSN(gsDriverName, sParm, sMYOBDSN, "MYOB", 1) = True Then
                            MsgBox("Premier/Accounting DSN has been configured successfully.")
                        Else
                            MsgBox("Unable to configure the DSN for MYOB.  Please contact Example Software for support")
                            End
                        End If
                    Else
                        Me.txtStatus.Text = "A DSN for MYOBDB already exists on your system for Premier/Accounting."
                    End If
                    Cursor.Current = Cursors.WaitCursor
                    bInProcess = True
                    'Check MYOB version
                    dMinVers = 13.5
                    If fCheckMYOBVersionOK(dMinVers) = False Then
                        MsgBox("This version of Lables4Dymo does not support your MYOB version=>" & dMinVers & ".  You must contact Example Software (www.labelsoft.example) for an upgrade")
                        End
                    End If

                    ' Cleared before Fill so activation never duplicates rows.
                    Me.DsItemsAll1.Clear()
                    Me.odbcDAItemsAll.Fill(DsItemsAll1)
                    For i = 0 To DsItemsAll1.Tables(0).Rows.Count - 1
                        Me.clbItems.Items.Add(DsItemsAll1.Tables(0).Rows(i).Item("ItemNumber"))
                        ' Each array grows by one and takes the new item's custom list ID at its
                        ' new upper bound, so item i lands at index i+1 when the array starts with
                        ' upper bound 0, the index cmdPrintLabels_Click reads.
                        ReDim Preserve glCList1(UBound(glCList1) + 1)
                        glCList1(UBound(glCList1)) = DsItemsAll1.Tables(0).Rows(i).Item("CustomList1ID")
                        ReDim Preserve glCList2(UBound(glCList2) + 1)
                        glCList2(UBound(glCList2)) = DsItemsAll1.Tables(0).Rows(i).Item("CustomList2ID")
                        ReDim Preserve glCList3(UBound(glCList3) + 1)
                        glCList3(UBound(glCList3)) = DsItemsAll1.Tables(0).Rows(i).Item("CustomList3ID")
                        Me.txtStatus.Text = "Processing=>" & DsItemsAll1.Tables(0).Rows(i).Item("ItemNumber")
                    Next i
                    ' Gives dsLPTemp every item column it lacks, with the same type, so
                    ' cmdPrintLabels_Click can copy whole rows by column name.
                    For Col = 0 To DsItemsAll1.Tables(0).Columns.Count - 1
                        If dsLPTemp.Tables(0).Columns.Contains(DsItemsAll1.Tables(0).Columns(Col).ColumnName) = False Then
                            dsLPTemp.Tables(0).Columns.Add(DsItemsAll1.Tables(0).Columns(Col).ColumnName, DsItemsAll1.Tables(0).Columns(Col).DataType)
                        End If
                    Next Col
                    Me.txtStatus.Text = "Items now Loaded "
                    'get defaults
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "GET", "BarCodeCustomField", sDefaultValue)
                    If sDefaultValue <> Nothing Then
                        Me.txtBarCodeCustomField.Text = sDefaultValue
                    Else
                        ' With no saved value the current global is kept, and "1" is used when
                        ' that is empty too.
                        If gsBarFieldNo <> Nothing Then
                            Me.txtBarCodeCustomField.Text = gsBarFieldNo
                        Else
                            Me.txtBarCodeCustomField.Text = "1"
                        End If
                    End If
                    ' Val turns the text into a number first, so a non-numeric entry counts as 0,
                    ' the item number choice.
                    gsBarFieldNo = Val(Me.txtBarCodeCustomField.Text)
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "GET", "SortbyCustomlist", sDefaultValue)
                    ' In a single-line If the colon keeps both statements in the Then part; for
                    ' any value but "Y" only the box is unticked and gbSortbyCustomlist keeps its
                    ' current value.
                    If sDefaultValue = "Y" Then Me.chSortbyCustomlist.Checked = True : gbSortbyCustomlist = True Else Me.chSortbyCustomlist.Checked = False
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "GET", "CustomListSortField", sDefaultValue)
                    If sDefaultValue <> Nothing Then
                        Me.txtCustomListSortField.Text = sDefaultValue
                    Else
                        Me.txtCustomListSortField.Text = "1"
                    End If
                    gsCustomListSortField = Me.txtCustomListSortField.Text
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "GET", "SortbyItemName", sDefaultValue)
                    If sDefaultValue = "Y" Then Me.chSortbyItemName.Checked = True : gbSortbyItemName = True Else Me.chSortbyItemName.Checked = False
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "GET", "Topmargin", sDefaultValue)
                    If sDefaultValue <> Nothing Then
                        Me.txtTopmargin.Text = sDefaultValue
                    Else
                        Me.txtTopmargin.Text = "0"
                    End If
                    ' The margin text is converted implicitly to a number for the global;
                    ' non-numeric text throws and ends setup in fError.
                    gltopMargin = Me.txtTopmargin.Text
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "GET", "Bottommargin", sDefaultValue)
                    If sDefaultValue <> Nothing Then
                        Me.txtBottommargin.Text = sDefaultValue
                    Else
                        Me.txtBottommargin.Text = "0"
                    End If
                    glbottomMargin = Me.txtBottommargin.Text
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "GET", "Leftmargin", sDefaultValue)
                    If sDefaultValue <> Nothing Then
                        Me.txtLeftmargin.Text = sDefaultValue
                    Else
                        Me.txtLeftmargin.Text = "0"
                    End If
                    glleftMargin = Me.txtLeftmargin.Text
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "GET", "Rightmargin", sDefaultValue)
                    If sDefaultValue <> Nothing Then
                        Me.txtRightmargin.Text = sDefaultValue
                    Else
                        Me.txtRightmargin.Text = "0"
                    End If

                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "GET", "LabelFormatFileName", sDefaultValue)
                    If sDefaultValue <> Nothing Then
                        Me.txtLabelFormatFileName.Text = sDefaultValue
                        ' The saved label file path also becomes mDFN, the file fPrint2Dymo opens.
                        mDFN = sDefaultValue
                    Else
                        Me.txtLabelFormatFileName.Text = Nothing
                    End If
                    glrightMargin = Me.txtRightmargin.Text
                    ' Selecting the first type raises cbPrinterType_SelectedIndexChanged, which
                    ' decides which controls show; with one type or none, nothing is selected
                    ' here.
                    If cbPrinterType.Items.Count > 1 Then cbPrinterType.SelectedIndex = 0
                    bInProcess = False
                    ' Set last: the TextChanged and CheckedChanged handlers fired while filling
                    ' the controls above skip their PUT until now, apart from
                    ' txtLabelFormatFileName's, which has no such check.
                    bLoaded = True
                    Cursor.Current = Cursors.Default
                End If
            End If
            Exit Sub
        Catch exErr As Exception

            fError("frmPremierLabelPrint_Activated", 0)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Closes this form's three ODBC connections before the form itself.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        'Close ODBC Connection
        odbcMYOB.Close()
        odbcMYOB2.Close()
        odbcMYOB3.Close()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Accepts 0 to 3 only; Val reads "abc" as 0, which passes, while "2.5" or "4" cancels and
    ''' keeps focus in the box.
    ''' </summary>
    Private Sub txtBarCodeCustomField_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBarCodeCustomField.Validating
        Select Case Val(txtBarCodeCustomField.Text)
            Case 0, 1, 2, 3
            Case Else
                MsgBox("CustomField for BarCode must be 0,1, 2 or 3")
                e.Cancel = True
        End Select
    End Sub

    ''' <summary>
    ''' Saves and applies the field number on every change once loaded; Validating runs only when
    ''' focus leaves, so each keystroke is saved before that check.
    ''' </summary>
    Private Sub txtBarCodeCustomField_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBarCodeCustomField.TextChanged
        Try
            If bLoaded = True Then
                cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "BarCodeCustomField", Me.txtBarCodeCustomField.Text)
                gsBarFieldNo = Val(Me.txtBarCodeCustomField.Text)
            End If
        Catch
            'just do nothing if error in defaults stuff
        End Try
    End Sub

    ''' <summary>
    ''' Works as a one-shot button: ticking it unticks every item, and the Finally step unticks the
    ''' box again. That reset raises CheckedChanged once more, which does nothing because Checked is
    ''' now False.
    ''' </summary>
    Private Sub chClearAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chClearAll.CheckedChanged
        Dim iTempCount As Integer
        Try
            If bInFunc = True Then Exit Sub
            If chClearAll.Checked = True Then
                bInFunc = True
                For iTempCount = 0 To clbItems.Items.Count - 1
                    clbItems.SetItemChecked(iTempCount, False)
                Next iTempCount
                bInFunc = False
            End If
        Catch
        Finally
            chClearAll.Checked = False
        End Try
    End Sub

    ''' <summary>
    ''' Saves Y or N and copies the choice into gbSortbyCustomlist, read by cmdPrintLabels_Click and
    ''' fPrint2A4.
    ''' </summary>
    Private Sub chSortbyCustomlist_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chSortbyCustomlist.CheckedChanged
        Try
            If bLoaded = True Then
                If chSortbyCustomlist.Checked = True Then
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "SortbyCustomlist", "Y")
                    gbSortbyCustomlist = True
                Else
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "SortbyCustomlist", "N")
                    gbSortbyCustomlist = False
                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Saves the sort field number; cmdPrintLabels_Click reads the text box itself to choose the
    ''' list.
    ''' </summary>
    Private Sub txtCustomListSortField_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomListSortField.TextChanged
        Try
            If bLoaded = True Then
                cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "CustomListSortField", Me.txtCustomListSortField.Text)
                gsCustomListSortField = Me.txtCustomListSortField.Text
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same as the custom list box, for gbSortbyItemName, the second sort key in fPrint2A4.
    ''' </summary>
    Private Sub chSortbyItemName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chSortbyItemName.CheckedChanged
        Try
            If bLoaded = True Then
                If chSortbyItemName.Checked = True Then
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "SortbyItemName", "Y")
                    gbSortbyItemName = True
                Else
                    cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "SortbyItemName", "N")
                    gbSortbyItemName = False
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The PUT runs before the implicit conversion, so non-numeric text is still saved while the
    ''' global keeps its previous value.
    ''' </summary>
    Private Sub txtTopmargin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTopmargin.TextChanged
        Try
            If bLoaded = True Then
                cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "Topmargin", Me.txtTopmargin.Text)
                gltopMargin = Me.txtTopmargin.Text
            End If
        Catch
            'just do nothing if error in defaults stuff
        End Try
    End Sub

    ''' <summary>
    ''' Same order as the top margin: saved first, then converted into glbottomMargin.
    ''' </summary>
    Private Sub txtBottommargin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBottommargin.TextChanged
        Try
            If bLoaded = True Then
                cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "Bottommargin", Me.txtBottommargin.Text)
                glbottomMargin = Me.txtBottommargin.Text
            End If
        Catch
            'just do nothing if error in defaults stuff
        End Try
    End Sub

    ''' <summary>
    ''' Same order as the top margin: saved first, then converted into glleftMargin.
    ''' </summary>
    Private Sub txtLeftmargin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLeftmargin.TextChanged
        Try
            If bLoaded = True Then
                cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "Leftmargin", Me.txtLeftmargin.Text)
                glleftMargin = Me.txtLeftmargin.Text
            End If
        Catch
            'just do nothing if error in defaults stuff
        End Try
    End Sub

    ''' <summary>
    ''' Same order as the top margin: saved first, then converted into glrightMargin.
    ''' </summary>
    Private Sub txtRightmargin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRightmargin.TextChanged
        Try
            If bLoaded = True Then
                cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "Rightmargin", Me.txtRightmargin.Text)
                glrightMargin = Me.txtRightmargin.Text
            End If
        Catch
            'just do nothing if error in defaults stuff
        End Try
    End Sub

    ''' <summary>
    ''' Sets mDFN and shows the path; the text change raises txtLabelFormatFileName_TextChanged,
    ''' which saves it as the default.
    ''' </summary>
    Private Sub cmdChooseLabelFormatFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChooseLabelFormatFile.Click
        Try
            Dim ofdLabelFile As New OpenFileDialog
            ofdLabelFile.FileName = ""
            ofdLabelFile.Filter = "DYMO Label Files (*.label)|*.label| DYMO Label Files (*.label)|"
            ofdLabelFile.FilterIndex = 1
            ' A cancelled dialog leaves mDFN and the saved default as they were.
            If ofdLabelFile.ShowDialog() = DialogResult.OK Then
                mDFN = ofdLabelFile.FileName
                Me.txtLabelFormatFileName.Text = mDFN
            End If
        Catch exErr As Exception
            'Error checking routine.
            fError("cmdChooseLabelFormatFile_Click", 0)
        End Try
    End Sub

    ''' <summary>
    ''' DYMO 450 shows the label file controls and hides the A4 start position, EAN13 and margin
    ''' controls; every other type does the opposite.
    ''' </summary>
    Private Sub cbPrinterType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPrinterType.SelectedIndexChanged
        Try
            Select Case cbPrinterType.Items(cbPrinterType.SelectedIndex).ToString()
                Case "DYMO 450"
                    Me.lblStartColumn.Visible = False
                    Me.lblStartRow.Visible = False
                    Me.chCodetoEAN13.Visible = False
                    Me.lblBottomMargin.Visible = False
                    Me.lblLeftMargin.Visible = False
                    Me.lblRightMargin.Visible = False
                    Me.lblTopMargin.Visible = False
                    Me.txtStartColumn.Visible = False
                    Me.txtStartRow.Visible = False
                    Me.txtBottommargin.Visible = False
                    Me.txtLeftmargin.Visible = False
                    Me.txtRightmargin.Visible = False
                    Me.txtTopmargin.Visible = False
                    Me.cmdChooseLabelFormatFile.Visible = True
                    Me.txtLabelFormatFileName.Visible = True
                Case Else
                    Me.cmdChooseLabelFormatFile.Visible = False
                    Me.txtLabelFormatFileName.Visible = False
                    Me.lblStartColumn.Visible = True
                    Me.lblStartRow.Visible = True
                    Me.chCodetoEAN13.Visible = True
                    Me.lblBottomMargin.Visible = True
                    Me.lblLeftMargin.Visible = True
                    Me.lblRightMargin.Visible = True
                    Me.lblTopMargin.Visible = True
                    Me.txtStartColumn.Visible = True
                    Me.txtStartRow.Visible = True
                    Me.txtBottommargin.Visible = True
                    Me.txtLeftmargin.Visible = True
                    Me.txtRightmargin.Visible = True
                    Me.txtTopmargin.Visible = True
            End Select
        Catch exErr As Exception
            'Error checking routine.
            fError("cbPrinterType_SelectedIndexChanged", 0)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the path on every change with no bLoaded check, so loading the saved path in the
    ''' Activated handler also writes it back.
    ''' </summary>
    Private Sub txtLabelFormatFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLabelFormatFileName.TextChanged
        Try
            Dim sTemp As String
            sTemp = Me.txtLabelFormatFileName.Text
            cComm.fManageDefaults(Reflection.Assembly.GetExecutingAssembly.Location, "PUT", "LabelFormatFileName", sTemp)
        Catch exErr As Exception
            'Error checking routine.
            fError("txtLabelFormatFileName_TextChanged", 0)
        End Try
    End Sub
#Region "DateBase Version Checking"
    ''' <summary>
    ''' Opens its own connection to the DSN outside the Try, so a failure to open reaches the
    ''' caller's Catch. Returns False when the required minimum exceeds the DatabaseVersion of the
    ''' first DataFileInformation row; a minimum of 13.5 fails against 12 and passes against 19.
    ''' </summary>
    Private Function fCheckMYOBVersionOK(ByRef dMYOBVers2CheckAgainst As Double) As Boolean
        Dim dMYOBVers As Double
        Dim sSQL As String
        Dim Cmd As OdbcCommand
        Dim bConnectionPreOpen As Boolean
        Dim cnMYOB As New OdbcConnection
        cnMYOB.ConnectionString = "DSN=" & Trim(sMYOBDSN)
        cnMYOB.Open()
        Try
            bConnectionPreOpen = False

            sSQL = "SELECT *  FROM DataFileInformation "
            Cmd = New OdbcCommand(sSQL, cnMYOB)
            Dim dr As OdbcDataReader = Cmd.ExecuteReader()

            If dr.Read() Then 'record exists
                If dr("DatabaseVersion") IsNot DBNull.Value Then
                    dMYOBVers = dr("DatabaseVersion") 'success
                Else
                    dMYOBVers = 9999
                End If
            Else
                ' A missing row or a null version counts as 9999, so the check passes.
                dMYOBVers = 9999
            End If

            'Check the Minimum Database Version
            If dMYOBVers2CheckAgainst > dMYOBVers Then
                Return False
            Else
                Return True
            End If
        Catch
            fError("fCheckMYOBVersionOK", 0)
            Return False
        Finally
            ' Closed and disposed on every exit, including the Returns inside the Try.
            cnMYOB.Close()
            cnMYOB.Dispose()
        End Try

    End Function
#End Region
End Class
