Partial Class frmMYOBSignOn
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

    Friend WithEvents cbDriverNames As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents ofD1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtMYOBFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSearchMYOB As System.Windows.Forms.Button
    Friend WithEvents txtMYOBProgramPath As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMYOBSignOn))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ofD1 = New System.Windows.Forms.OpenFileDialog()
        Me.txtMYOBFileName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.cmdSearchMYOB = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtMYOBProgramPath = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cbDriverNames = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.txtPassword)
        Me.GroupBox1.Controls.Add(Me.txtUserID)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(48, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(376, 112)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "MYOB User Details"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(120, 64)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(168, 20)
        Me.txtPassword.TabIndex = 2
        '
        'txtUserID
        '
        Me.txtUserID.Location = New System.Drawing.Point(120, 32)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.Size = New System.Drawing.Size(168, 20)
        Me.txtUserID.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(40, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Pasword:"
        '
        'Label1
        '
        Me.Label1.Enabled = False
        Me.Label1.Location = New System.Drawing.Point(40, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "User Name:"
        '
        'txtMYOBFileName
        '
        Me.txtMYOBFileName.Enabled = False
        Me.txtMYOBFileName.Location = New System.Drawing.Point(48, 256)
        Me.txtMYOBFileName.Name = "txtMYOBFileName"
        Me.txtMYOBFileName.Size = New System.Drawing.Size(390, 20)
        Me.txtMYOBFileName.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(296, 208)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 32)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Click to Browse to your MYOB Database"
        '
        'cmdSearch
        '
        Me.cmdSearch.BackColor = System.Drawing.Color.Lime
        Me.cmdSearch.Location = New System.Drawing.Point(48, 200)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(240, 40)
        Me.cmdSearch.TabIndex = 3
        Me.cmdSearch.Text = "Search for MYOB Database"
        Me.cmdSearch.UseVisualStyleBackColor = False
        '
        'cmdSearchMYOB
        '
        Me.cmdSearchMYOB.BackColor = System.Drawing.Color.Lime
        Me.cmdSearchMYOB.Location = New System.Drawing.Point(48, 304)
        Me.cmdSearchMYOB.Name = "cmdSearchMYOB"
        Me.cmdSearchMYOB.Size = New System.Drawing.Size(240, 40)
        Me.cmdSearchMYOB.TabIndex = 4
        Me.cmdSearchMYOB.Text = "Search for MYOB Program"
        Me.cmdSearchMYOB.UseVisualStyleBackColor = False
        Me.cmdSearchMYOB.Visible = False
        '
        'Label4
        '
        Me.Label4.Enabled = False
        Me.Label4.Location = New System.Drawing.Point(296, 304)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 56)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Click to Browse to your MYOB Program, normally myobp.exe for Premier and myob.exe" &
    " for Accounting"
        Me.Label4.Visible = False
        '
        'txtMYOBProgramPath
        '
        Me.txtMYOBProgramPath.Enabled = False
        Me.txtMYOBProgramPath.Location = New System.Drawing.Point(48, 368)
        Me.txtMYOBProgramPath.Name = "txtMYOBProgramPath"
        Me.txtMYOBProgramPath.Size = New System.Drawing.Size(390, 20)
        Me.txtMYOBProgramPath.TabIndex = 4
        Me.txtMYOBProgramPath.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.Lime
        Me.cmdOK.Location = New System.Drawing.Point(350, 507)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(88, 48)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.Red
        Me.cmdCancel.Location = New System.Drawing.Point(48, 507)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 48)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel Program and Exit"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cbDriverNames
        '
        Me.cbDriverNames.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.cbDriverNames.FormattingEnabled = True
        Me.cbDriverNames.Location = New System.Drawing.Point(151, 403)
        Me.cbDriverNames.Name = "cbDriverNames"
        Me.cbDriverNames.Size = New System.Drawing.Size(287, 21)
        Me.cbDriverNames.TabIndex = 19
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(53, 406)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 13)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "MYOB Drivers"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(53, 441)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(385, 53)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = resources.GetString("Label6.Text")
        '
        'frmMYOBSignOn
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(480, 558)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cbDriverNames)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdSearchMYOB)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtMYOBProgramPath)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtMYOBFileName)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmMYOBSignOn"
        Me.Text = "frmMYOBSignOn"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
