Namespace DoorAccessControl
''' <summary>
''' The name and description of a door access integration.
''' </summary>
Public Class InstanceInfo
    Public Name As String
    Public Description As String
End Class
End Namespace
