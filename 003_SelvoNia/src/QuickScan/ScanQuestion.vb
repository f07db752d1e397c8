' A numbered question whose possible answers are held as an enumerable of strings.
Namespace QuickScan
Public Class ScanQuestion
    Public QuestionId As Integer
    Public Question As String
    Public Answers As IEnumerable(Of String)
End Class
End Namespace
