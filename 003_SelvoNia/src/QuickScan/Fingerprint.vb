' Plain record that carries fingerprint data as a string, along with an integer format and a
' version string.
Namespace QuickScan
Public Class Fingerprint
    Public Data As String
    Public Format As Integer
    Public Version As String
End Class
End Namespace
