' A user control whose two separator panels share one Paint handler that draws a bevel line,
' captioned with each panel's Tag.
Imports JALVETOR.Indolence
Public Class WizPageGallery
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub panel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panelSep1.Paint, panelSep2.Paint
        With CType(sender, Panel)
            ' The panel's Tag supplies the caption text; a non-string Tag makes CType throw here.
            GuiHelper.DrawBevelLineCaption(e.Graphics, CType(.Tag, String), CType(sender, System.Windows.Forms.Control))
        End With
    End Sub
End Class
