' Starts the program and holds its shared state as public module variables that the forms read and
' write. Main builds an Items table of string columns in dsLPTemp and reads the command-line
' switches. It then checks the registration key and, only when registration succeeds, shows the
' label print form modally. GetEncodedStr and GetEncodedStr128 map a symbology number to an
' encoder method, and fError shows the current Err details tagged with the caller's name.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Module frmMain
    Public cComm As New DalroLio.DalroLio

    Public bInProcess As Boolean
    Public sVers As String
    Public gbDebug As Boolean = False
    Public gsBarFieldNo As String
    Public bLoaded As Boolean = False
    Public bReportProcessed As Boolean
    Public sMYOBDSN As String
    Public gsMYOBUserID As String
    Public gsMYOBPwd As String
    Public gsDriverName As String
    Public mDFN As String
    Public mMPath As String        'MYOB Program
    Public bRegistered As Boolean
    Public gbSortbyCustomlist As Boolean
    Public gbSortbyItemName As Boolean
    Public gsCustomListSortField As String
    ''' <summary>
    ''' Each row is one item to label; every column, RRP and BarCode included, is a String, so
    ''' values are held as formatted text.
    ''' </summary>
    Public dsLPTemp As New DataSet()


    Public gltopMargin As Long
    Public glbottomMargin As Long
    Public glrightMargin As Long
    Public glleftMargin As Long



    ' CUSTOM LIST CUSTOM FIELD HOLDERS
    Public glCList1(0) As Long
    Public glCList2(0) As Long
    Public glCList3(0) As Long

    'Object to access the UPC/EAN-8 Encoder class
    Public EncoderObj As New clsUPCEAN

    'Object to access the Code128 Encoder class
    Public EncoderObj128 As New clsCode128

    Public gdgView As New DataView 'Chosen barcode data

    Public frmPLP As New frmPremierLabelPrint
    Public Sub Main()
        Dim i As Long
        Dim iCommand() As String
        Dim sCommand() As String
        Dim pCommand() As String

        dsLPTemp.Tables.Add("Items")
        dsLPTemp.Tables(0).Columns.Add("ItemName", Type.GetType("System.String"))
        dsLPTemp.Tables(0).Columns.Add("CustomField1", Type.GetType("System.String"))
        dsLPTemp.Tables(0).Columns.Add("CustomField2", Type.GetType("System.String"))
        dsLPTemp.Tables(0).Columns.Add("CustomField3", Type.GetType("System.String"))
        dsLPTemp.Tables(0).Columns.Add("ItemNumber", Type.GetType("System.String"))
        dsLPTemp.Tables(0).Columns.Add("RRP", Type.GetType("System.String"))
        dsLPTemp.Tables(0).Columns.Add("SortField", Type.GetType("System.String"))
        dsLPTemp.Tables(0).Columns.Add("BarCode", Type.GetType("System.String"))

        sVers = "3.0.3"

        'Ensure that all Commands are in Uppercase characters
        ReDim iCommand(0)
        ReDim sCommand(0)
        ReDim pCommand(0)

        ' Upper-casing first lets the Select below match "bfn" and "BFN" alike; ExpandCommand
        ' fills the three arrays passed to it.
        cComm.ExpandCommand(UCase(Command()), iCommand, sCommand, pCommand)

        ' The loop takes its bounds from pCommand but also indexes sCommand, so both arrays must
        ' come back the same size.
        For i = LBound(pCommand) To UBound(pCommand)
            Select Case sCommand(i)
                Case "BARCODEFIELDNO", "BFN"
                    gsBarFieldNo = pCommand(i)
                Case "DEBUG"
                    gbDebug = True
            End Select
        Next i
        If gbDebug Then MsgBox("at start of frmMain")
        fCheckSoftwareKey()
        ' End stops the process outright, so an unregistered run never reaches frmPLP.
        If Not bRegistered Then End
        frmPLP.ShowDialog()
    End Sub
    Private Function fCheckSoftwareKey() As Boolean

        On Error GoTo ErrHandler

        Dim frmReg As New frmRegKeyEnter

        ' The entry form is shown first when RegKey.INI is missing, so the comparison below always
        ' has a stored key to read.
        If Not (System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "\RegKey.INI")) Then
            frmReg.ShowDialog()
        End If


        ' The expected key is generated from the serial of drive C: and compared with the stored
        ' key, which is read again on the next line.
        If cComm.fTSRAccessKeyGenerator(cComm.GetHDSerial("C:\")) <> cComm.fGetInputtedRegKeyOnFile Then
            ' A stored value of 999999 leaves bRegistered False with no message or re-prompt, so
            ' Main ends quietly.
            If cComm.fGetInputtedRegKeyOnFile = "999999" Then
                bRegistered = False
                Exit Function
            End If
            MsgBox("Sorry, this is not correct, L4P Lite will not be available to you unless you obtain the correct Registration key", MsgBoxStyle.Critical)
            ' After a wrong key the entry form is shown again, but the check is not repeated and
            ' bRegistered keeps its default False, so Main ends.
            frmReg.ShowDialog()
            Exit Function
        Else
            bRegistered = True
            Exit Function
        End If

ErrHandler:

        ' Any error in the check lands here; bRegistered stays False, so Main ends after this
        ' message.
        MsgBox("Error checking software_key ID - " & Err.Number & "-" & Err.Description)
    End Function

    ''' <summary>
    ''' iSym is a String compared with numbers, which Option Strict Off converts each time: "0" to
    ''' "4" pick Auto, A, B, C and UCC/EAN-128, other numbers return an empty result, and
    ''' non-numeric text throws.
    ''' </summary>
    Public Function GetEncodedStr128(ByVal sIn As String, ByVal iSym As String) As String
        Dim sOut As String
        sOut = vbNullString

        'Changed text to numbers
        If iSym = 0 Then
            sOut = EncoderObj128.Code128Auto(sIn)
        ElseIf iSym = 1 Then
            sOut = EncoderObj128.Code128A(sIn)
        ElseIf iSym = 2 Then
            sOut = EncoderObj128.Code128B(sIn)
        ElseIf iSym = 3 Then
            sOut = EncoderObj128.Code128C(sIn)
        ElseIf iSym = 4 Then
            sOut = EncoderObj128.UCCEAN128(sIn)
        End If

        GetEncodedStr128 = sOut

    End Function
    ''' <summary>
    ''' Same dispatch as GetEncodedStr128: "0" selects EAN-13, "1" EAN-8, "2" UPC-A, "3" UPC-E, and
    ''' any other number returns an empty result.
    ''' </summary>
    Public Function GetEncodedStr(ByVal sIn As String, ByVal iSym As String) As String

        Dim sOut As String
        sOut = vbNullString


        If iSym = 0 Then
            sOut = EncoderObj.EAN13(sIn)
        ElseIf iSym = 1 Then
            sOut = EncoderObj.EAN8(sIn)
        ElseIf iSym = 2 Then
            sOut = EncoderObj.UPCA(sIn)
        ElseIf iSym = 3 Then
            sOut = EncoderObj.UPCE(sIn)
        End If

        GetEncodedStr = sOut


    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function fError(ByVal sErr As String, ByVal iLvl As Integer) As Boolean

        Try
            ' Format pads the level to four digits, so 0 shows as "0000"; the empty Catch stops a
            ' failure here from raising a second error.
            MsgBox(sErr & "-" & Err.Number & "-" & Err.Description & "~~" & Format(iLvl, "0000"))
        Catch
        End Try
    End Function


End Module
