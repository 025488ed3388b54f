Imports IxvaNo

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizPageSendTo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents checkSendToDisk As System.Windows.Forms.CheckBox
    Friend WithEvents fileOutputPath As FileHistoryBox
    Friend WithEvents checkToLowercase As System.Windows.Forms.CheckBox
    Friend WithEvents textFtpHost As System.Windows.Forms.TextBox
    Friend WithEvents textFtpUser As System.Windows.Forms.TextBox
    Friend WithEvents textFtpPassword As System.Windows.Forms.TextBox
    Friend WithEvents textFtpRemotePath As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents checkSendToFtp As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents textPathname As System.Windows.Forms.TextBox
    Friend WithEvents panelSep1 As System.Windows.Forms.Panel
    Friend WithEvents panelSep2 As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents checkViewIndex As System.Windows.Forms.CheckBox
    Friend WithEvents helpPage As System.Windows.Forms.HelpProvider

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.checkSendToDisk = New System.Windows.Forms.CheckBox
        Me.checkSendToFtp = New System.Windows.Forms.CheckBox
        Me.fileOutputPath = New IxvaNo.FileHistoryBox
        Me.checkToLowercase = New System.Windows.Forms.CheckBox
        Me.textFtpHost = New System.Windows.Forms.TextBox
        Me.textFtpUser = New System.Windows.Forms.TextBox
        Me.textFtpPassword = New System.Windows.Forms.TextBox
        Me.textFtpRemotePath = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.textPathname = New System.Windows.Forms.TextBox
        Me.panelSep1 = New System.Windows.Forms.Panel
        Me.panelSep2 = New System.Windows.Forms.Panel
        Me.checkViewIndex = New System.Windows.Forms.CheckBox
        Me.helpPage = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'checkSendToDisk
        '
        Me.checkSendToDisk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkSendToDisk.Location = New System.Drawing.Point(24, 8)
        Me.checkSendToDisk.Name = "checkSendToDisk"
        Me.checkSendToDisk.Size = New System.Drawing.Size(320, 24)
        Me.checkSendToDisk.TabIndex = 0
        Me.checkSendToDisk.Text = "Save To Disk:"
        '
        'checkSendToFtp
        '
        Me.checkSendToFtp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkSendToFtp.Location = New System.Drawing.Point(24, 120)
        Me.checkSendToFtp.Name = "checkSendToFtp"
        Me.checkSendToFtp.Size = New System.Drawing.Size(320, 24)
        Me.checkSendToFtp.TabIndex = 3
        Me.checkSendToFtp.Text = "Publish to FTP Site:"
        '
        'fileOutputPath
        '
        Me.fileOutputPath.AllowEmpty = True
        Me.fileOutputPath.Filename = ""
        Me.fileOutputPath.Location = New System.Drawing.Point(24, 32)
        Me.fileOutputPath.MaxHistory = 10
        Me.fileOutputPath.Name = "fileOutputPath"
        Me.fileOutputPath.PathOnly = True
        Me.fileOutputPath.RegistryPath = Nothing
        Me.fileOutputPath.Size = New System.Drawing.Size(392, 22)
        Me.fileOutputPath.TabIndex = 1
        '
        'checkToLowercase
        '
        Me.checkToLowercase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkToLowercase.Location = New System.Drawing.Point(40, 292)
        Me.checkToLowercase.Name = "checkToLowercase"
        Me.checkToLowercase.Size = New System.Drawing.Size(288, 24)
        Me.checkToLowercase.TabIndex = 8
        Me.checkToLowercase.Text = "Convert filenames to lowercase and remove spaces"
        '
        'textFtpHost
        '
        Me.textFtpHost.Location = New System.Drawing.Point(168, 144)
        Me.textFtpHost.Name = "textFtpHost"
        Me.textFtpHost.Size = New System.Drawing.Size(176, 21)
        Me.textFtpHost.TabIndex = 4
        Me.textFtpHost.Text = "TextBox1"
        '
        'textFtpUser
        '
        Me.textFtpUser.Location = New System.Drawing.Point(168, 200)
        Me.textFtpUser.Name = "textFtpUser"
        Me.textFtpUser.Size = New System.Drawing.Size(104, 21)
        Me.textFtpUser.TabIndex = 6
        Me.textFtpUser.Text = "TextBox2"
        '
        'textFtpPassword
        '
        Me.textFtpPassword.Location = New System.Drawing.Point(168, 226)
        Me.textFtpPassword.Name = "textFtpPassword"
        Me.textFtpPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.textFtpPassword.Size = New System.Drawing.Size(104, 21)
        Me.textFtpPassword.TabIndex = 7
        Me.textFtpPassword.Text = "TextBox3"
        '
        'textFtpRemotePath
        '
        Me.textFtpRemotePath.Location = New System.Drawing.Point(168, 170)
        Me.textFtpRemotePath.Name = "textFtpRemotePath"
        Me.textFtpRemotePath.Size = New System.Drawing.Size(176, 21)
        Me.textFtpRemotePath.TabIndex = 5
        Me.textFtpRemotePath.Text = "TextBox1"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(40, 147)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 23)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Server:"
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(40, 172)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 23)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Remote Directory:"
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(40, 203)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 23)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Login Name:"
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(40, 228)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 23)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Login Password:"
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(40, 323)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 15)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Custom Pathname:"
        '
        'textPathname
        '
        Me.textPathname.Location = New System.Drawing.Point(168, 320)
        Me.textPathname.Name = "textPathname"
        Me.textPathname.Size = New System.Drawing.Size(176, 21)
        Me.textPathname.TabIndex = 9
        Me.textPathname.Text = ""
        '
        'panelSep1
        '
        Me.panelSep1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelSep1.Location = New System.Drawing.Point(8, 88)
        Me.panelSep1.Name = "panelSep1"
        Me.panelSep1.Size = New System.Drawing.Size(408, 24)
        Me.panelSep1.TabIndex = 10
        Me.panelSep1.Tag = "FTP Publishing Options"
        '
        'panelSep2
        '
        Me.panelSep2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelSep2.Location = New System.Drawing.Point(8, 264)
        Me.panelSep2.Name = "panelSep2"
        Me.panelSep2.Size = New System.Drawing.Size(408, 24)
        Me.panelSep2.TabIndex = 15
        Me.panelSep2.Tag = "Advanced File Options"
        '
        'checkViewIndex
        '
        Me.checkViewIndex.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkViewIndex.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.checkViewIndex.Location = New System.Drawing.Point(40, 56)
        Me.checkViewIndex.Name = "checkViewIndex"
        Me.checkViewIndex.Size = New System.Drawing.Size(312, 24)
        Me.checkViewIndex.TabIndex = 2
        Me.checkViewIndex.Text = "View picture gallery when finished"
        '
        'helpPage
        '
        Me.helpPage.HelpNamespace = "Galleria.chm"
        '
        'WizPageSendTo
        '
        Me.Controls.Add(Me.checkViewIndex)
        Me.Controls.Add(Me.panelSep2)
        Me.Controls.Add(Me.panelSep1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.textPathname)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.textFtpRemotePath)
        Me.Controls.Add(Me.textFtpPassword)
        Me.Controls.Add(Me.textFtpUser)
        Me.Controls.Add(Me.textFtpHost)
        Me.Controls.Add(Me.checkToLowercase)
        Me.Controls.Add(Me.fileOutputPath)
        Me.Controls.Add(Me.checkSendToFtp)
        Me.Controls.Add(Me.checkSendToDisk)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.helpPage.SetHelpKeyword(Me, "wizard.htm#Wizard3")
        Me.helpPage.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "WizPageSendTo"
        Me.helpPage.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(424, 352)
        Me.ResumeLayout(False)

    End Sub

End Class
