' Provides a wizard page where the user picks a background color, a text color and a font, and
' previews each choice on a sample label. Each color button takes the chosen color as its own
' background and the other button's text color, so the two buttons together mimic the sample. Two
' separator panels are painted by one shared handler.
Imports JALVETOR.Indolence

Public Class WizPageOutput
    Inherits System.Windows.Forms.UserControl

#Region " Control Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub buttonBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonBackColor.Click
        If colorDlg.ShowDialog() = DialogResult.OK Then
            Me.buttonBackColor.BackColor = colorDlg.Color
            Me.buttonForeColor.ForeColor = colorDlg.Color
            Me.labelSample.BackColor = colorDlg.Color
        End If
    End Sub

    Private Sub buttonForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonForeColor.Click
        If colorForeDlg.ShowDialog() = DialogResult.OK Then
            Me.buttonForeColor.BackColor = colorForeDlg.Color
            Me.buttonBackColor.ForeColor = colorForeDlg.Color
            Me.labelSample.ForeColor = colorForeDlg.Color
        End If

    End Sub

    Private Sub buttonFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonFont.Click
        If fontDlg.ShowDialog() = DialogResult.OK Then
            Dim fontTest As Font

            Try
                ' Only the chosen font's name is kept, and it is rebuilt at 11 points regular. If
                ' that fails, a message is shown and the previous font stays in place.
                fontTest = New Font(fontDlg.Font.Name, 11, FontStyle.Regular, GraphicsUnit.Point)
            Catch
                MessageBox.Show("Error loading font.  Try another.")
                Return
            End Try

            Me.buttonFont.Text = fontDlg.Font.Name
            Me.buttonFont.Font = fontTest
            Me.labelSample.Font = Me.buttonFont.Font
        End If
    End Sub

    Private Sub panel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panelSep1.Paint, panelSep2.Paint
        ' The caption text comes from the panel's Tag.
        Dim separator As Panel = CType(sender, Panel)
        GuiHelper.DrawBevelLineCaption(e.Graphics, CStr(separator.Tag), separator)
    End Sub

#End Region

End Class
