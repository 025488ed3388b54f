' Orders FileInfo objects by Name with String.CompareTo, which compares by the current culture
' rather than by ordinal order.
Imports System.IO

Public Class FileCompareNames
    Implements System.Collections.IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim File1 As FileInfo
        Dim File2 As FileInfo

        File1 = DirectCast(x, FileInfo)
        File2 = DirectCast(y, FileInfo)

        Compare = File1.Name.CompareTo(File2.Name)
    End Function

End Class
