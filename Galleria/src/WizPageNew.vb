''' <summary>
''' The New Project wizard page: the project's title and description, linked to the project by
''' GuiHelper through their names.
''' </summary>
Public Class WizPageNew
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
