' Reply to a scan, giving a status and whether a message or a question follows, plus the person
' and event concerned.
Namespace QuickScan
Public Class ScanResponse
    Public Status As ScanResponseStatus
    Public Type As ScanResponseType
    Public Message As String
    Public CustomQuestion As ScanQuestion
    ''' <summary>
    ''' Typed as ScanQuestion, so it also has an ID, question text and answers.
    ''' </summary>
    Public Reason As ScanQuestion
    Public PersonnelId As String
    Public PersonnelType As PersonnelType
    Public EventId As Integer
End Class
End Namespace
