' An answer to a numbered question, tied to the device, the person, their personnel type, an event
' ID and a reason text.
Namespace QuickScan
Public Class ScanQuestionResponse
    Public HardwareId As String
    Public PersonnelId As String
    Public PersonnelType As PersonnelType
    Public EventId As Integer
    Public Reason As String
    Public QuestionId As Integer
    Public Answer As String
End Class
End Namespace
