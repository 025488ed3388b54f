Imports System.Runtime.InteropServices

Public Class ViewPictureForm

  Private Sub ViewPictureForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictureBox.MouseDown
    Me.Close()
  End Sub

End Class

''' <summary>
''' Wraps a ViewPictureForm sized to one picture. The picture fills the client area, so a click on
''' it closes the window.
''' </summary>
Public Class ViewPicture

  Private pForm As New ViewPictureForm

  ' Instantiate and populate the form
  Public Sub New(ByVal Filename As String, Optional ByVal Rotation As Integer = 0)
    Dim pic As Bitmap
    If Rotation <> 0 Then
      Dim img As New NIPX.NXBitmap
      img.Load(Filename, Nothing)
      img.Rotate(Rotation * 90, 0)
      ' FromHbitmap copies the pixels, so img can be disposed and its COM reference released
      ' straight after.
      pic = System.Drawing.Image.FromHbitmap(New System.IntPtr(img.hBitmap))
      img.Dispose()
      If Marshal.IsComObject(img) Then Marshal.ReleaseComObject(img)
    Else
      ' GDI+ keeps the file open while this Bitmap is in use, until ShowDialog ends.
      pic = New Bitmap(Filename)
    End If
    pForm.pictureBox.Image = pic
    pForm.pictureBox.Location = New Point(0, 0)
    ' With AutoSize the box already matches the image, so the window fits it exactly.
    pForm.ClientSize = New Size(pForm.pictureBox.Width, pForm.pictureBox.Height)
  End Sub

  ' Give control programmatically. Once closed, the picture and the window are released, so the
  ' file is no longer held open.
  Public Sub ShowDialog(ByRef Parent As System.Windows.Forms.IWin32Window)
    pForm.ShowDialog(Parent)
    pForm.pictureBox.Image.Dispose()
    pForm.Dispose()
  End Sub

  ' Setting the picture form icon
  Public Property Icon() As System.Drawing.Icon
    Get
      Return pForm.Icon
    End Get
    Set(ByVal Value As System.Drawing.Icon)
      pForm.Icon = Value
    End Set
  End Property

End Class
