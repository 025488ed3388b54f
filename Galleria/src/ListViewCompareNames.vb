' Orders ListView items by the file name part of each Tag's GalleryPictureInfo.Filename, so the
' folders are ignored and pictures from different folders mix alphabetically.
Imports System
Imports System.IO
Imports System.Windows.Forms

Public Class ListViewCompareNames
    Implements System.Collections.IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim Item1 As ListViewItem
        Dim Item2 As ListViewItem
        Dim Pic1 As GalleryPictureInfo
        Dim Pic2 As GalleryPictureInfo

        Item1 = DirectCast(x, ListViewItem)
        Item2 = DirectCast(y, ListViewItem)
        Pic1 = DirectCast(Item1.Tag, GalleryPictureInfo)
        Pic2 = DirectCast(Item2.Tag, GalleryPictureInfo)

        ' GetFileName keeps only the text after the last separator, so C:\a\z.jpg and D:\b\a.jpg
        ' compare as z.jpg against a.jpg, and the second sorts first.
        Compare = Path.GetFileName(Pic1.Filename).CompareTo(Path.GetFileName(Pic2.Filename))
    End Function

End Class
