' Collects the sign-on details for an accounting company file (user ID, password, ODBC driver,
' data file path and program path) and copies them into public variables in frmMain for the rest
' of the program to read. On first activation the driver list is filled from the ODBC installer
' registry key, using the 32-bit view when the x86 Program Files folder exists. OK closes the form
' only once a data file name is present, while Cancel ends the whole process.
Imports Microsoft.Win32
Public Class frmMYOBSignOn
    ''' <summary>
    ''' Guards the Activated handler so the field reset and driver loading run on the first
    ''' activation only, not each time the form regains focus.
    ''' </summary>
    Dim bINp As Boolean
    Public gsFolder64bit As String = "C:\Program Files (x86)"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The credentials and driver are copied before the file-name check, so they are stored
        ' even when validation fails and the form stays open.
        gsMYOBUserID = txtUserID.Text
        gsMYOBPwd = txtPassword.Text
        gsDriverName = cbDriverNames.Text
        If txtMYOBFileName.Text = vbNullString Then
            MsgBox("You must choose a valid MYOB FileName")
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        ofD1.FileName = ""
        ofD1.Filter = "MYOB Premier Data Files (*.prm, *.myo)|*.prm;*.myo| MYOB Accounting Data Files (*.dat)|*.DAT"
        ofD1.FilterIndex = 1
        ' FileName was reset above and the dialog result is not checked, so a cancelled dialog
        ' clears mDFN and the text box rather than keeping an earlier choice.
        ofD1.ShowDialog()
        mDFN = ofD1.FileName
        txtMYOBFileName.Text = mDFN
    End Sub

    Private Sub cmdSearchMYOB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchMYOB.Click
        ofD1.FileName = ""
        ofD1.Filter = "MYOB Premier/Accounting Program (myob.exe)|myobp.exe"
        ofD1.FilterIndex = 1
        ofD1.ShowDialog()
        mMPath = ofD1.FileName
        txtMYOBProgramPath.Text = mMPath
    End Sub

    Private Sub frmMYOBSignOn_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If bINp = False Then
            bINp = True
            mDFN = vbNullString
            ofD1.FileName = mDFN
            ' To only get MYOB Odbc drivers
            fLoadDrivers2Combo(cbDriverNames)
            txtUserID.Focus()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The End statement after Close stops the whole application, so cancelling sign-on never
        ' returns to the caller.
        Me.Close()
        End
    End Sub

    Private Function fLoadDrivers2Combo(ByVal cbDriverNames As ComboBox) As Boolean
        Try

            Dim iCtr As Integer = 0

            Dim regKey As RegistryKey

            Dim sDriver() As String

            regKey = Registry.LocalMachine

            If Is64bit() Then
                ' On 64-bit Windows, 32-bit driver registrations live under Wow6432Node; this
                ' branch is taken whenever Is64bit finds the folder.
                regKey = regKey.OpenSubKey("SOFTWARE\Wow6432Node\ODBC\ODBCINST.INI")
            Else
                regKey = regKey.OpenSubKey("SOFTWARE\ODBC\ODBCINST.INI")
            End If

            cbDriverNames.Items.Clear()
            ' Each subkey name is one installed driver; if OpenSubKey found no key, regKey is
            ' Nothing, this line throws, and the Catch reports it through fError.
            sDriver = regKey.GetSubKeyNames
            regKey.Close()


            For iCtr = 0 To UBound(sDriver)
                If sDriver(iCtr).Contains("MYO") Then cbDriverNames.Items.Add(sDriver(iCtr))
            Next

            If cbDriverNames.Items.Count > 0 Then
                ' Preselecting the first match lets OK submit a driver without the user touching
                ' the list; with no match the combo text stays empty.
                cbDriverNames.SelectedIndex = 0
            End If

        Catch ex As Exception
            fError("fLoadDrivers2Combo", 0)
        End Try
    End Function

    Private Function Is64bit() As Boolean
        ' Bitness is inferred only from whether the folder in gsFolder64bit exists; that field is
        ' public and can be changed before the form activates.
        If FileIO.FileSystem.DirectoryExists(gsFolder64bit) Then
            Return True
        End If
        Return False
    End Function
End Class
