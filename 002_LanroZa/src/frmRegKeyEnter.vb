''' <summary>
''' Shows the disk serial for the user to quote and stores the registration key they are given,
''' where fGetInputtedRegKeyOnFile reads it.
''' </summary>
Public Class frmRegKeyEnter

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmRegKeyEnter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtSerial.Text = cComm.GetHDSerial("C:\")
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        cComm.fWriteRegKey(Trim(txtRegKey.Text))
        Me.Close()
    End Sub
End Class
