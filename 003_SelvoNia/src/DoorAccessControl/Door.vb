Namespace DoorAccessControl
''' <summary>
''' A door as the provider lists it: its database id, the address of its controller and its name.
''' </summary>
Public Class Door
    Public DatabaseId As Integer
    Public DeviceId As Integer
    Public Name As String
End Class
End Namespace
