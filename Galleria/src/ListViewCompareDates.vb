' Orders ListView items by the Modified value of the GalleryPictureInfo kept in each item's Tag,
' oldest first, which suits ListView.ListViewItemSorter.
Imports System.Windows.Forms

Public Class ListViewCompareDates
    Implements System.Collections.IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim Item1 As ListViewItem
        Dim Item2 As ListViewItem
        Dim Pic1 As GalleryPictureInfo
        Dim Pic2 As GalleryPictureInfo

        Item1 = DirectCast(x, ListViewItem)
        Item2 = DirectCast(y, ListViewItem)
        ' Each item's Tag must hold a GalleryPictureInfo; any other type throws, and an empty Tag
        ' fails when Modified is read.
        Pic1 = DirectCast(Item1.Tag, GalleryPictureInfo)
        Pic2 = DirectCast(Item2.Tag, GalleryPictureInfo)

        Compare = Pic1.Modified.CompareTo(Pic2.Modified)
    End Function

End Class
