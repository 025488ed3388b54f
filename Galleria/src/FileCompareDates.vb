' Orders FileInfo objects by creation time, earliest first, for sorts that take a non-generic
' IComparer.
Imports System.IO

Public Class FileCompareDates
    Implements System.Collections.IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim File1 As FileInfo
        Dim File2 As FileInfo

        ' Either argument that is not a FileInfo makes DirectCast throw InvalidCastException.
        File1 = DirectCast(x, FileInfo)
        File2 = DirectCast(y, FileInfo)

        Compare = File1.CreationTime.CompareTo(File2.CreationTime)
    End Function

End Class
