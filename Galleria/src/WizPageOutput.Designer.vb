<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizPageOutput
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents textStyleSheet As System.Windows.Forms.TextBox
    Friend WithEvents textReturnURL As System.Windows.Forms.TextBox
    Friend WithEvents textReturnText As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents colorDlg As System.Windows.Forms.ColorDialog
    Friend WithEvents buttonBackColor As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents buttonForeColor As System.Windows.Forms.Button
    Friend WithEvents buttonFont As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents panelSep1 As System.Windows.Forms.Panel
    Friend WithEvents colorForeDlg As System.Windows.Forms.ColorDialog
    Friend WithEvents fontDlg As System.Windows.Forms.FontDialog
    Friend WithEvents labelSample As System.Windows.Forms.Label
    Friend WithEvents helpPage As System.Windows.Forms.HelpProvider
    Friend WithEvents checkNavButtons As System.Windows.Forms.CheckBox
    Friend WithEvents checkSlideshow As System.Windows.Forms.CheckBox
    Friend WithEvents panelSep2 As System.Windows.Forms.Panel
    Friend WithEvents opt0OutputFormat As System.Windows.Forms.RadioButton
    Friend WithEvents opt1OutputFormat As System.Windows.Forms.RadioButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.textStyleSheet = New System.Windows.Forms.TextBox
        Me.textReturnURL = New System.Windows.Forms.TextBox
        Me.textReturnText = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.colorDlg = New System.Windows.Forms.ColorDialog
        Me.buttonBackColor = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.buttonForeColor = New System.Windows.Forms.Button
        Me.buttonFont = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.panelSep1 = New System.Windows.Forms.Panel
        Me.colorForeDlg = New System.Windows.Forms.ColorDialog
        Me.fontDlg = New System.Windows.Forms.FontDialog
        Me.labelSample = New System.Windows.Forms.Label
        Me.helpPage = New System.Windows.Forms.HelpProvider
        Me.checkNavButtons = New System.Windows.Forms.CheckBox
        Me.checkSlideshow = New System.Windows.Forms.CheckBox
        Me.panelSep2 = New System.Windows.Forms.Panel
        Me.opt0OutputFormat = New System.Windows.Forms.RadioButton
        Me.opt1OutputFormat = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'textStyleSheet
        '
        Me.textStyleSheet.Location = New System.Drawing.Point(200, 312)
        Me.textStyleSheet.Name = "textStyleSheet"
        Me.textStyleSheet.Size = New System.Drawing.Size(208, 21)
        Me.textStyleSheet.TabIndex = 7
        Me.textStyleSheet.Text = "TextBox1"
        '
        'textReturnURL
        '
        Me.textReturnURL.Location = New System.Drawing.Point(200, 216)
        Me.textReturnURL.Name = "textReturnURL"
        Me.textReturnURL.Size = New System.Drawing.Size(208, 21)
        Me.textReturnURL.TabIndex = 4
        Me.textReturnURL.Text = "TextBox2"
        '
        'textReturnText
        '
        Me.textReturnText.Location = New System.Drawing.Point(200, 184)
        Me.textReturnText.Name = "textReturnText"
        Me.textReturnText.Size = New System.Drawing.Size(208, 21)
        Me.textReturnText.TabIndex = 3
        Me.textReturnText.Text = "TextBox3"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(16, 315)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 21)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Custom Style Sheet:"
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(16, 219)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 21)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = """Home"" Page URL:"
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(16, 187)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 23)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = """Home"" Page Link Text:"
        '
        'colorDlg
        '
        Me.colorDlg.Color = System.Drawing.Color.White
        Me.colorDlg.FullOpen = True
        Me.colorDlg.SolidColorOnly = True
        '
        'buttonBackColor
        '
        Me.buttonBackColor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.buttonBackColor.Location = New System.Drawing.Point(200, 108)
        Me.buttonBackColor.Name = "buttonBackColor"
        Me.buttonBackColor.Size = New System.Drawing.Size(64, 23)
        Me.buttonBackColor.TabIndex = 2
        Me.buttonBackColor.Text = "Change..."
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(24, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 23)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Background Page Color:"
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(24, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 23)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Foreground Text Color:"
        '
        'buttonForeColor
        '
        Me.buttonForeColor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.buttonForeColor.Location = New System.Drawing.Point(200, 80)
        Me.buttonForeColor.Name = "buttonForeColor"
        Me.buttonForeColor.Size = New System.Drawing.Size(64, 23)
        Me.buttonForeColor.TabIndex = 1
        Me.buttonForeColor.Text = "Change..."
        '
        'buttonFont
        '
        Me.buttonFont.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.buttonFont.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.buttonFont.Location = New System.Drawing.Point(200, 40)
        Me.buttonFont.Name = "buttonFont"
        Me.buttonFont.Size = New System.Drawing.Size(208, 32)
        Me.buttonFont.TabIndex = 0
        Me.buttonFont.Text = "Verdana"
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(24, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 23)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Page Font:"
        '
        'panelSep1
        '
        Me.panelSep1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelSep1.Location = New System.Drawing.Point(8, 152)
        Me.panelSep1.Name = "panelSep1"
        Me.panelSep1.Size = New System.Drawing.Size(408, 24)
        Me.panelSep1.TabIndex = 12
        Me.panelSep1.Tag = "Link Options"
        '
        'fontDlg
        '
        Me.fontDlg.AllowVerticalFonts = False
        Me.fontDlg.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fontDlg.FontMustExist = True
        Me.fontDlg.ScriptsOnly = True
        Me.fontDlg.ShowEffects = False
        '
        'labelSample
        '
        Me.labelSample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labelSample.Location = New System.Drawing.Point(272, 80)
        Me.labelSample.Name = "labelSample"
        Me.labelSample.Size = New System.Drawing.Size(136, 51)
        Me.labelSample.TabIndex = 11
        Me.labelSample.Text = "Sample text"
        Me.labelSample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'helpPage
        '
        Me.helpPage.HelpNamespace = "Galleria.chm"
        '
        'checkNavButtons
        '
        Me.checkNavButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkNavButtons.Location = New System.Drawing.Point(16, 280)
        Me.checkNavButtons.Name = "checkNavButtons"
        Me.checkNavButtons.Size = New System.Drawing.Size(176, 24)
        Me.checkNavButtons.TabIndex = 5
        Me.checkNavButtons.Text = "Graphical Navigation Buttons"
        '
        'checkSlideshow
        '
        Me.checkSlideshow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkSlideshow.Location = New System.Drawing.Point(200, 280)
        Me.checkSlideshow.Name = "checkSlideshow"
        Me.checkSlideshow.Size = New System.Drawing.Size(216, 24)
        Me.checkSlideshow.TabIndex = 6
        Me.checkSlideshow.Text = "Include Automated Slideshow Page"
        '
        'panelSep2
        '
        Me.panelSep2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelSep2.Location = New System.Drawing.Point(8, 248)
        Me.panelSep2.Name = "panelSep2"
        Me.panelSep2.Size = New System.Drawing.Size(408, 24)
        Me.panelSep2.TabIndex = 15
        Me.panelSep2.Tag = "Presentation Options"
        '
        'opt0OutputFormat
        '
        Me.opt0OutputFormat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.opt0OutputFormat.Location = New System.Drawing.Point(24, 8)
        Me.opt0OutputFormat.Name = "opt0OutputFormat"
        Me.opt0OutputFormat.Size = New System.Drawing.Size(168, 24)
        Me.opt0OutputFormat.TabIndex = 17
        Me.opt0OutputFormat.Tag = "0"
        Me.opt0OutputFormat.Text = "Generate Pictures and HTML"
        '
        'opt1OutputFormat
        '
        Me.opt1OutputFormat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.opt1OutputFormat.Location = New System.Drawing.Point(200, 8)
        Me.opt1OutputFormat.Name = "opt1OutputFormat"
        Me.opt1OutputFormat.Size = New System.Drawing.Size(208, 24)
        Me.opt1OutputFormat.TabIndex = 17
        Me.opt1OutputFormat.Tag = "1"
        Me.opt1OutputFormat.Text = "Generate Pictures Only"
        '
        'WizPageOutput
        '
        Me.Controls.Add(Me.opt0OutputFormat)
        Me.Controls.Add(Me.panelSep2)
        Me.Controls.Add(Me.checkSlideshow)
        Me.Controls.Add(Me.checkNavButtons)
        Me.Controls.Add(Me.labelSample)
        Me.Controls.Add(Me.panelSep1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.buttonFont)
        Me.Controls.Add(Me.buttonForeColor)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.buttonBackColor)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.textReturnText)
        Me.Controls.Add(Me.textReturnURL)
        Me.Controls.Add(Me.textStyleSheet)
        Me.Controls.Add(Me.opt1OutputFormat)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.helpPage.SetHelpKeyword(Me, "wizard.htm#Wizard2")
        Me.helpPage.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "WizPageOutput"
        Me.helpPage.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(424, 352)
        Me.ResumeLayout(False)

    End Sub

End Class
