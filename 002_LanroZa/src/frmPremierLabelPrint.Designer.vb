Partial Class frmPremierLabelPrint
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdChooseLabelFormatFile As System.Windows.Forms.Button
    Friend WithEvents txtLabelFormatFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdPrintLabels As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNoLabels As System.Windows.Forms.TextBox
    Friend WithEvents odbcMYOB As System.Data.Odbc.OdbcConnection
    Friend WithEvents OdbcSelectCommand1 As System.Data.Odbc.OdbcCommand
    Friend WithEvents odbcDAItemsAll As System.Data.Odbc.OdbcDataAdapter
    Friend WithEvents DsItemsAll1 As dsItemsAll
    Friend WithEvents clbItems As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Friend WithEvents txtStartRow As System.Windows.Forms.TextBox
    Friend WithEvents lblStartRow As System.Windows.Forms.Label
    Friend WithEvents lblStartColumn As System.Windows.Forms.Label
    Friend WithEvents txtStartColumn As System.Windows.Forms.TextBox
    Friend WithEvents chShowRRP As System.Windows.Forms.CheckBox
    Friend WithEvents chShowItemName As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBarCodeCustomField As System.Windows.Forms.TextBox
    Friend WithEvents chIncTax As System.Windows.Forms.CheckBox
    Friend WithEvents chClearAll As System.Windows.Forms.CheckBox
    Friend WithEvents ofdD1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chCodetoEAN13 As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chSortbyCustomlist As System.Windows.Forms.CheckBox
    Friend WithEvents txtCustomListSortField As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtVers As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents chSortbyItemName As System.Windows.Forms.CheckBox
    Friend WithEvents odbcMYOB2 As System.Data.Odbc.OdbcConnection
    Friend WithEvents odbcMYOB3 As System.Data.Odbc.OdbcConnection
    Friend WithEvents txtBottommargin As System.Windows.Forms.TextBox
    Friend WithEvents txtTopmargin As System.Windows.Forms.TextBox
    Friend WithEvents txtRightmargin As System.Windows.Forms.TextBox
    Friend WithEvents txtLeftmargin As System.Windows.Forms.TextBox
    Friend WithEvents lblTopMargin As System.Windows.Forms.Label
    Friend WithEvents lblRightMargin As System.Windows.Forms.Label
    Friend WithEvents lblLeftMargin As System.Windows.Forms.Label
    Friend WithEvents cbPrinterType As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblBottomMargin As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim appsettingsreader2 As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPremierLabelPrint))
        Me.cmdPrintLabels = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.DsItemsAll1 = New dsItemsAll
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNoLabels = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.odbcMYOB = New System.Data.Odbc.OdbcConnection
        Me.odbcDAItemsAll = New System.Data.Odbc.OdbcDataAdapter
        Me.OdbcSelectCommand1 = New System.Data.Odbc.OdbcCommand
        Me.clbItems = New System.Windows.Forms.CheckedListBox
        Me.txtStatus = New System.Windows.Forms.TextBox
        Me.txtStartRow = New System.Windows.Forms.TextBox
        Me.lblStartRow = New System.Windows.Forms.Label
        Me.lblStartColumn = New System.Windows.Forms.Label
        Me.txtStartColumn = New System.Windows.Forms.TextBox
        Me.chShowRRP = New System.Windows.Forms.CheckBox
        Me.chShowItemName = New System.Windows.Forms.CheckBox
        Me.txtBarCodeCustomField = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.chIncTax = New System.Windows.Forms.CheckBox
        Me.chClearAll = New System.Windows.Forms.CheckBox
        Me.ofdD1 = New System.Windows.Forms.OpenFileDialog
        Me.chCodetoEAN13 = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.chSortbyCustomlist = New System.Windows.Forms.CheckBox
        Me.txtCustomListSortField = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtVers = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.chSortbyItemName = New System.Windows.Forms.CheckBox
        Me.odbcMYOB2 = New System.Data.Odbc.OdbcConnection
        Me.odbcMYOB3 = New System.Data.Odbc.OdbcConnection
        Me.txtBottommargin = New System.Windows.Forms.TextBox
        Me.txtTopmargin = New System.Windows.Forms.TextBox
        Me.txtRightmargin = New System.Windows.Forms.TextBox
        Me.txtLeftmargin = New System.Windows.Forms.TextBox
        Me.lblTopMargin = New System.Windows.Forms.Label
        Me.lblRightMargin = New System.Windows.Forms.Label
        Me.lblLeftMargin = New System.Windows.Forms.Label
        Me.lblBottomMargin = New System.Windows.Forms.Label
        Me.cbPrinterType = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.cmdChooseLabelFormatFile = New System.Windows.Forms.Button
        Me.txtLabelFormatFileName = New System.Windows.Forms.TextBox
        CType(Me.DsItemsAll1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdPrintLabels
        '
        Me.cmdPrintLabels.BackColor = System.Drawing.Color.Lime
        Me.cmdPrintLabels.Location = New System.Drawing.Point(344, 560)
        Me.cmdPrintLabels.Name = "cmdPrintLabels"
        Me.cmdPrintLabels.Size = New System.Drawing.Size(144, 32)
        Me.cmdPrintLabels.TabIndex = 1
        Me.cmdPrintLabels.Text = "Print Labels"
        Me.cmdPrintLabels.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.Red
        Me.cmdClose.Location = New System.Drawing.Point(344, 600)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(144, 32)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'DsItemsAll1
        '
        Me.DsItemsAll1.DataSetName = "dsItemsAll"
        Me.DsItemsAll1.Locale = New System.Globalization.CultureInfo("en-AU")
        Me.DsItemsAll1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'Label1
        '
        Me.Label1.Enabled = False
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(328, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(153, 22)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "<< Click on items to Print"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtNoLabels
        '
        Me.txtNoLabels.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNoLabels.Location = New System.Drawing.Point(328, 112)
        Me.txtNoLabels.MaxLength = 20
        Me.txtNoLabels.Name = "txtNoLabels"
        Me.txtNoLabels.Size = New System.Drawing.Size(32, 22)
        Me.txtNoLabels.TabIndex = 2
        Me.txtNoLabels.Text = "1"
        Me.txtNoLabels.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(368, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 24)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "No of Labels"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'odbcMYOB
        '
        Me.odbcMYOB.ConnectionString = CType(appsettingsreader2.GetValue("odbcMYOB.ConnectionString", GetType(System.String)), String)
        '
        'odbcDAItemsAll
        '
        Me.odbcDAItemsAll.SelectCommand = Me.OdbcSelectCommand1
        Me.odbcDAItemsAll.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Items", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("ItemID", "ItemID"), New System.Data.Common.DataColumnMapping("IsInactive", "IsInactive"), New System.Data.Common.DataColumnMapping("ItemName", "ItemName"), New System.Data.Common.DataColumnMapping("ItemNumber", "ItemNumber"), New System.Data.Common.DataColumnMapping("QuantityOnHand", "QuantityOnHand"), New System.Data.Common.DataColumnMapping("ValueOnHand", "ValueOnHand"), New System.Data.Common.DataColumnMapping("SellOnOrder", "SellOnOrder"), New System.Data.Common.DataColumnMapping("PurchaseOnOrder", "PurchaseOnOrder"), New System.Data.Common.DataColumnMapping("ItemIsSold", "ItemIsSold"), New System.Data.Common.DataColumnMapping("ItemIsBought", "ItemIsBought"), New System.Data.Common.DataColumnMapping("ItemIsInventoried", "ItemIsInventoried"), New System.Data.Common.DataColumnMapping("InventoryAccountID", "InventoryAccountID"), New System.Data.Common.DataColumnMapping("IncomeAccountID", "IncomeAccountID"), New System.Data.Common.DataColumnMapping("ExpenseAccountID", "ExpenseAccountID"), New System.Data.Common.DataColumnMapping("Picture", "Picture"), New System.Data.Common.DataColumnMapping("ItemDescription", "ItemDescription"), New System.Data.Common.DataColumnMapping("UseDescription", "UseDescription"), New System.Data.Common.DataColumnMapping("CustomList1ID", "CustomList1ID"), New System.Data.Common.DataColumnMapping("CustomList2ID", "CustomList2ID"), New System.Data.Common.DataColumnMapping("CustomList3ID", "CustomList3ID"), New System.Data.Common.DataColumnMapping("CustomField1", "CustomField1"), New System.Data.Common.DataColumnMapping("CustomField2", "CustomField2"), New System.Data.Common.DataColumnMapping("CustomField3", "CustomField3"), New System.Data.Common.DataColumnMapping("BaseSellingPrice", "BaseSellingPrice"), New System.Data.Common.DataColumnMapping("PriceIsInclusive", "PriceIsInclusive"), New System.Data.Common.DataColumnMapping("SellTaxCodeID", "SellTaxCodeID"), New System.Data.Common.DataColumnMapping("SalesTaxCalcBasisID", "SalesTaxCalcBasisID"), New System.Data.Common.DataColumnMapping("SellUnitMeasure", "SellUnitMeasure"), New System.Data.Common.DataColumnMapping("SellUnitQuantity", "SellUnitQuantity"), New System.Data.Common.DataColumnMapping("TaxInclusiveLastPurchasePrice", "TaxInclusiveLastPurchasePrice"), New System.Data.Common.DataColumnMapping("TaxExclusiveLastPurchasePrice", "TaxExclusiveLastPurchasePrice"), New System.Data.Common.DataColumnMapping("BuyTaxCodeID", "BuyTaxCodeID"), New System.Data.Common.DataColumnMapping("BuyUnitMeasure", "BuyUnitMeasure"), New System.Data.Common.DataColumnMapping("BuyUnitQuantity", "BuyUnitQuantity"), New System.Data.Common.DataColumnMapping("PrimarySupplierID", "PrimarySupplierID"), New System.Data.Common.DataColumnMapping("SupplierItemNumber", "SupplierItemNumber"), New System.Data.Common.DataColumnMapping("MinLevelBeforeReorder", "MinLevelBeforeReorder"), New System.Data.Common.DataColumnMapping("DefaultReorderQuantity", "DefaultReorderQuantity"), New System.Data.Common.DataColumnMapping("ChangeControl", "ChangeControl")})})
        '
        'OdbcSelectCommand1
        '
        Me.OdbcSelectCommand1.CommandText = resources.GetString("OdbcSelectCommand1.CommandText")
        Me.OdbcSelectCommand1.Connection = Me.odbcMYOB
        '
        'clbItems
        '
        Me.clbItems.Location = New System.Drawing.Point(8, 8)
        Me.clbItems.Name = "clbItems"
        Me.clbItems.Size = New System.Drawing.Size(304, 469)
        Me.clbItems.TabIndex = 11
        '
        'txtStatus
        '
        Me.txtStatus.Enabled = False
        Me.txtStatus.Location = New System.Drawing.Point(8, 608)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.Size = New System.Drawing.Size(304, 20)
        Me.txtStatus.TabIndex = 7
        '
        'txtStartRow
        '
        Me.txtStartRow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartRow.Location = New System.Drawing.Point(328, 144)
        Me.txtStartRow.MaxLength = 12
        Me.txtStartRow.Name = "txtStartRow"
        Me.txtStartRow.Size = New System.Drawing.Size(32, 22)
        Me.txtStartRow.TabIndex = 3
        Me.txtStartRow.Text = "1"
        Me.txtStartRow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblStartRow
        '
        Me.lblStartRow.Enabled = False
        Me.lblStartRow.Location = New System.Drawing.Point(368, 144)
        Me.lblStartRow.Name = "lblStartRow"
        Me.lblStartRow.Size = New System.Drawing.Size(113, 24)
        Me.lblStartRow.TabIndex = 9
        Me.lblStartRow.Text = "Start Row"
        Me.lblStartRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStartColumn
        '
        Me.lblStartColumn.Enabled = False
        Me.lblStartColumn.Location = New System.Drawing.Point(368, 176)
        Me.lblStartColumn.Name = "lblStartColumn"
        Me.lblStartColumn.Size = New System.Drawing.Size(113, 24)
        Me.lblStartColumn.TabIndex = 11
        Me.lblStartColumn.Text = "Start Column"
        Me.lblStartColumn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtStartColumn
        '
        Me.txtStartColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartColumn.Location = New System.Drawing.Point(328, 176)
        Me.txtStartColumn.MaxLength = 5
        Me.txtStartColumn.Name = "txtStartColumn"
        Me.txtStartColumn.Size = New System.Drawing.Size(32, 22)
        Me.txtStartColumn.TabIndex = 4
        Me.txtStartColumn.Text = "1"
        Me.txtStartColumn.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chShowRRP
        '
        Me.chShowRRP.Location = New System.Drawing.Point(328, 208)
        Me.chShowRRP.Name = "chShowRRP"
        Me.chShowRRP.Size = New System.Drawing.Size(80, 24)
        Me.chShowRRP.TabIndex = 9
        Me.chShowRRP.Text = "Show RRP"
        '
        'chShowItemName
        '
        Me.chShowItemName.Location = New System.Drawing.Point(328, 240)
        Me.chShowItemName.Name = "chShowItemName"
        Me.chShowItemName.Size = New System.Drawing.Size(120, 24)
        Me.chShowItemName.TabIndex = 6
        Me.chShowItemName.Text = "Show ItemName"
        Me.chShowItemName.Visible = False
        '
        'txtBarCodeCustomField
        '
        Me.txtBarCodeCustomField.Location = New System.Drawing.Point(328, 240)
        Me.txtBarCodeCustomField.MaxLength = 1
        Me.txtBarCodeCustomField.Name = "txtBarCodeCustomField"
        Me.txtBarCodeCustomField.Size = New System.Drawing.Size(32, 20)
        Me.txtBarCodeCustomField.TabIndex = 14
        Me.txtBarCodeCustomField.Text = "1"
        Me.txtBarCodeCustomField.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.Enabled = False
        Me.Label5.Location = New System.Drawing.Point(368, 240)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(113, 56)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Custom Field that contains Barcode.  Set to 0 to use Item Number"
        '
        'chIncTax
        '
        Me.chIncTax.Location = New System.Drawing.Point(408, 208)
        Me.chIncTax.Name = "chIncTax"
        Me.chIncTax.Size = New System.Drawing.Size(73, 24)
        Me.chIncTax.TabIndex = 10
        Me.chIncTax.Text = "Inc Tax?"
        '
        'chClearAll
        '
        Me.chClearAll.Location = New System.Drawing.Point(328, 312)
        Me.chClearAll.Name = "chClearAll"
        Me.chClearAll.Size = New System.Drawing.Size(153, 16)
        Me.chClearAll.TabIndex = 7
        Me.chClearAll.Text = "Clear All"
        '
        'chCodetoEAN13
        '
        Me.chCodetoEAN13.Location = New System.Drawing.Point(328, 336)
        Me.chCodetoEAN13.Name = "chCodetoEAN13"
        Me.chCodetoEAN13.Size = New System.Drawing.Size(153, 16)
        Me.chCodetoEAN13.TabIndex = 8
        Me.chCodetoEAN13.Text = "Recode as EAN13"
        Me.chCodetoEAN13.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 640)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(480, 16)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "www.labelsoft.example"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chSortbyCustomlist
        '
        Me.chSortbyCustomlist.Location = New System.Drawing.Point(328, 360)
        Me.chSortbyCustomlist.Name = "chSortbyCustomlist"
        Me.chSortbyCustomlist.Size = New System.Drawing.Size(153, 24)
        Me.chSortbyCustomlist.TabIndex = 17
        Me.chSortbyCustomlist.Text = "Sort by Customlist"
        '
        'txtCustomListSortField
        '
        Me.txtCustomListSortField.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustomListSortField.Location = New System.Drawing.Point(448, 392)
        Me.txtCustomListSortField.MaxLength = 1
        Me.txtCustomListSortField.Name = "txtCustomListSortField"
        Me.txtCustomListSortField.Size = New System.Drawing.Size(33, 22)
        Me.txtCustomListSortField.TabIndex = 18
        Me.txtCustomListSortField.Text = "1"
        Me.txtCustomListSortField.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.Enabled = False
        Me.Label7.Location = New System.Drawing.Point(328, 392)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 24)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "CustomList Sort Field"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtVers
        '
        Me.txtVers.Enabled = False
        Me.txtVers.Location = New System.Drawing.Point(336, 16)
        Me.txtVers.Name = "txtVers"
        Me.txtVers.Size = New System.Drawing.Size(40, 20)
        Me.txtVers.TabIndex = 20
        Me.txtVers.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(416, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 44)
        Me.PictureBox1.TabIndex = 21
        Me.PictureBox1.TabStop = False
        '
        'chSortbyItemName
        '
        Me.chSortbyItemName.Location = New System.Drawing.Point(328, 424)
        Me.chSortbyItemName.Name = "chSortbyItemName"
        Me.chSortbyItemName.Size = New System.Drawing.Size(153, 24)
        Me.chSortbyItemName.TabIndex = 22
        Me.chSortbyItemName.Text = "Sort by ItemName"
        '
        'odbcMYOB2
        '
        Me.odbcMYOB2.ConnectionString = "DSN=MYOBDB"
        '
        'odbcMYOB3
        '
        Me.odbcMYOB3.ConnectionString = "DSN=MYOBDB"
        '
        'txtBottommargin
        '
        Me.txtBottommargin.Location = New System.Drawing.Point(416, 480)
        Me.txtBottommargin.Name = "txtBottommargin"
        Me.txtBottommargin.Size = New System.Drawing.Size(32, 20)
        Me.txtBottommargin.TabIndex = 23
        Me.txtBottommargin.Text = "0"
        Me.txtBottommargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTopmargin
        '
        Me.txtTopmargin.Location = New System.Drawing.Point(416, 456)
        Me.txtTopmargin.Name = "txtTopmargin"
        Me.txtTopmargin.Size = New System.Drawing.Size(32, 20)
        Me.txtTopmargin.TabIndex = 24
        Me.txtTopmargin.Text = "0"
        Me.txtTopmargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtRightmargin
        '
        Me.txtRightmargin.Location = New System.Drawing.Point(416, 528)
        Me.txtRightmargin.Name = "txtRightmargin"
        Me.txtRightmargin.Size = New System.Drawing.Size(32, 20)
        Me.txtRightmargin.TabIndex = 25
        Me.txtRightmargin.Text = "0"
        Me.txtRightmargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtLeftmargin
        '
        Me.txtLeftmargin.Location = New System.Drawing.Point(416, 504)
        Me.txtLeftmargin.Name = "txtLeftmargin"
        Me.txtLeftmargin.Size = New System.Drawing.Size(32, 20)
        Me.txtLeftmargin.TabIndex = 26
        Me.txtLeftmargin.Text = "0"
        Me.txtLeftmargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTopMargin
        '
        Me.lblTopMargin.Enabled = False
        Me.lblTopMargin.Location = New System.Drawing.Point(328, 456)
        Me.lblTopMargin.Name = "lblTopMargin"
        Me.lblTopMargin.Size = New System.Drawing.Size(80, 16)
        Me.lblTopMargin.TabIndex = 27
        Me.lblTopMargin.Text = "Top Margin"
        '
        'lblRightMargin
        '
        Me.lblRightMargin.Enabled = False
        Me.lblRightMargin.Location = New System.Drawing.Point(328, 528)
        Me.lblRightMargin.Name = "lblRightMargin"
        Me.lblRightMargin.Size = New System.Drawing.Size(80, 16)
        Me.lblRightMargin.TabIndex = 28
        Me.lblRightMargin.Text = "Right Margin"
        '
        'lblLeftMargin
        '
        Me.lblLeftMargin.Enabled = False
        Me.lblLeftMargin.Location = New System.Drawing.Point(328, 504)
        Me.lblLeftMargin.Name = "lblLeftMargin"
        Me.lblLeftMargin.Size = New System.Drawing.Size(80, 16)
        Me.lblLeftMargin.TabIndex = 29
        Me.lblLeftMargin.Text = "Left Margin"
        '
        'lblBottomMargin
        '
        Me.lblBottomMargin.Enabled = False
        Me.lblBottomMargin.Location = New System.Drawing.Point(328, 480)
        Me.lblBottomMargin.Name = "lblBottomMargin"
        Me.lblBottomMargin.Size = New System.Drawing.Size(80, 16)
        Me.lblBottomMargin.TabIndex = 30
        Me.lblBottomMargin.Text = "Bottom Margin"
        '
        'cbPrinterType
        '
        Me.cbPrinterType.Enabled = False
        Me.cbPrinterType.FormattingEnabled = True
        Me.cbPrinterType.Items.AddRange(New Object() {"DYMO 450", "A4"})
        Me.cbPrinterType.Location = New System.Drawing.Point(191, 498)
        Me.cbPrinterType.Name = "cbPrinterType"
        Me.cbPrinterType.Size = New System.Drawing.Size(121, 21)
        Me.cbPrinterType.TabIndex = 31
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Enabled = False
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(98, 500)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 18)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Printer Type"
        '
        'cmdChooseLabelFormatFile
        '
        Me.cmdChooseLabelFormatFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdChooseLabelFormatFile.Location = New System.Drawing.Point(8, 538)
        Me.cmdChooseLabelFormatFile.Name = "cmdChooseLabelFormatFile"
        Me.cmdChooseLabelFormatFile.Size = New System.Drawing.Size(304, 23)
        Me.cmdChooseLabelFormatFile.TabIndex = 33
        Me.cmdChooseLabelFormatFile.Text = "Choose Label Format File"
        Me.cmdChooseLabelFormatFile.UseVisualStyleBackColor = False
        '
        'txtLabelFormatFileName
        '
        Me.txtLabelFormatFileName.Enabled = False
        Me.txtLabelFormatFileName.Location = New System.Drawing.Point(8, 567)
        Me.txtLabelFormatFileName.Multiline = True
        Me.txtLabelFormatFileName.Name = "txtLabelFormatFileName"
        Me.txtLabelFormatFileName.ReadOnly = True
        Me.txtLabelFormatFileName.Size = New System.Drawing.Size(304, 35)
        Me.txtLabelFormatFileName.TabIndex = 34
        '
        'frmPremierLabelPrint
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.Resources.background
        Me.ClientSize = New System.Drawing.Size(500, 662)
        Me.Controls.Add(Me.txtLabelFormatFileName)
        Me.Controls.Add(Me.cmdChooseLabelFormatFile)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.cbPrinterType)
        Me.Controls.Add(Me.lblBottomMargin)
        Me.Controls.Add(Me.lblLeftMargin)
        Me.Controls.Add(Me.lblRightMargin)
        Me.Controls.Add(Me.lblTopMargin)
        Me.Controls.Add(Me.txtLeftmargin)
        Me.Controls.Add(Me.txtRightmargin)
        Me.Controls.Add(Me.txtTopmargin)
        Me.Controls.Add(Me.txtBottommargin)
        Me.Controls.Add(Me.txtVers)
        Me.Controls.Add(Me.txtCustomListSortField)
        Me.Controls.Add(Me.txtBarCodeCustomField)
        Me.Controls.Add(Me.txtStartColumn)
        Me.Controls.Add(Me.txtStartRow)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.txtNoLabels)
        Me.Controls.Add(Me.chSortbyItemName)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.chSortbyCustomlist)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.chCodetoEAN13)
        Me.Controls.Add(Me.chClearAll)
        Me.Controls.Add(Me.chIncTax)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chShowItemName)
        Me.Controls.Add(Me.chShowRRP)
        Me.Controls.Add(Me.lblStartColumn)
        Me.Controls.Add(Me.lblStartRow)
        Me.Controls.Add(Me.clbItems)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdPrintLabels)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPremierLabelPrint"
        Me.Text = "Labels4Premier Lite by Example Software"
        CType(Me.DsItemsAll1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
