' One device scan, typed as either an ID card or a fingerprint, carrying its reading and the
' hardware ID.
Namespace QuickScan
Public Class ScanEvent
    Public Type As ScanType
    Public Scancode As String
    Public Fingerprint As Fingerprint
    Public HardwareId As String
End Class
End Namespace
