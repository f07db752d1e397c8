' A department, kept as an integer ID and a name.
Namespace DoorAccessControl
Public Class Department
    Public ID As Integer
    Public Name As String
End Class
End Namespace
