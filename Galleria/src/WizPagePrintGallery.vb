' Designer-built form page that cleans the typed name on validation and paints each of three
' separator panels as a bevel line captioned with that panel's Tag text.
Option Strict On
Option Explicit On 
Imports JALVETOR.Indolence
Public Class WizPagePrintGallery

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub textName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles textName.Validating
        Dim letter As Char
        Dim title As String = ""

        ' Keeps only letters, digits and spaces, so "My Trip!" becomes "My Trip"; validation is
        ' never cancelled.
        For Each letter In textName.Text
            If Char.IsLetterOrDigit(letter) Or letter = " " Then
                title = title & letter
            End If
        Next
        textName.Text = title
    End Sub

    Private Sub panel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panelSep1.Paint, panelSep2.Paint, panelSep3.Paint
        ' One handler serves all three separators, so sender picks the panel drawn.
        Dim separator As System.Windows.Forms.Panel = CType(sender, Panel)
        GuiHelper.DrawBevelLineCaption(e.Graphics, CStr(separator.Tag), separator)
    End Sub
End Class
