Partial Class WizPageNew
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.textName = New System.Windows.Forms.TextBox
        Me.textDescription = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.helpPage = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'textName
        '
        Me.textName.Location = New System.Drawing.Point(152, 8)
        Me.textName.Name = "textName"
        Me.helpPage.SetHelpString(Me.textName, "The title of the project and of its picture gallery.")
        Me.helpPage.SetShowHelp(Me.textName, True)
        Me.textName.Size = New System.Drawing.Size(264, 21)
        Me.textName.TabIndex = 0
        Me.textName.Text = ""
        '
        'textDescription
        '
        Me.textDescription.Location = New System.Drawing.Point(152, 40)
        Me.textDescription.Multiline = True
        Me.textDescription.Name = "textDescription"
        Me.helpPage.SetHelpString(Me.textDescription, "A few words on the gallery, shown on its index page.")
        Me.helpPage.SetShowHelp(Me.textDescription, True)
        Me.textDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textDescription.Size = New System.Drawing.Size(264, 96)
        Me.textDescription.TabIndex = 1
        Me.textDescription.Text = ""
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(24, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 21)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Project Title:"
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(24, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 40)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Project Description:"
        '
        'helpPage
        '
        Me.helpPage.HelpNamespace = "Galleria.chm"
        '
        'WizPageNew
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.textDescription)
        Me.Controls.Add(Me.textName)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.helpPage.SetHelpKeyword(Me, "wizard.htm#New")
        Me.helpPage.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "WizPageNew"
        Me.helpPage.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(424, 352)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents textName As System.Windows.Forms.TextBox
    Friend WithEvents textDescription As System.Windows.Forms.TextBox
    Friend WithEvents helpPage As System.Windows.Forms.HelpProvider
End Class
