' Says whether a scan reply carries a message or a question; Message is zero, the default.
Namespace QuickScan
Public Enum ScanResponseType
    Message
    Question
End Enum
End Namespace
