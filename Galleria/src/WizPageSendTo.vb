' A wizard page that edits the GalleryProject held in its Tag. On validation, the pathname is cut
' to letters, digits and spaces, then passed through StringUtilities.FixFilename with that
' project. Tag must hold the project before these handlers run.
Imports JALVETOR.Indolence

Public Class WizPageSendTo
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region "Disk/FTP Validation"

    Private Sub textPathname_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles textPathname.Validating
        'Remove non-letter and non-number characters from pathname (except spaces)
        Dim letter As Char
        Dim strPath As String = ""
        For Each letter In textPathname.Text
            ' For example, "my-pics 2!" becomes "mypics 2".
            If Char.IsLetterOrDigit(letter) Or letter = " " Then
                strPath = strPath & letter
            End If
        Next

        textPathname.Text = StringUtilities.FixFilename(strPath, CType(Tag, GalleryProject))
    End Sub


#End Region

    Private Sub checkToLowercase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkToLowercase.CheckedChanged
        Dim project As GalleryProject = CType(Tag, GalleryProject)
        ' Set before the FixFilename call below, so the project it receives already has the new
        ' setting; unchecking leaves the text as it is.
        project.ToLowercase = checkToLowercase.Checked

        If checkToLowercase.Checked Then

            textPathname.Text = StringUtilities.FixFilename(textPathname.Text, project)

        End If
    End Sub

    Private Sub panel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panelSep1.Paint, panelSep2.Paint
        Dim separator As Panel = CType(sender, Panel)
        ' One handler draws both separators, taking each caption from that panel's Tag.
        GuiHelper.DrawBevelLineCaption(e.Graphics, CStr(separator.Tag), separator)
    End Sub

End Class
