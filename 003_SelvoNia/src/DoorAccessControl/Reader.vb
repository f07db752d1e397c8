Namespace DoorAccessControl
''' <summary>
''' A card reader, named by the door controller's serial number and its sub address on it.
''' </summary>
Public Class Reader
    Public DoorId As String
    Public SubAddressId As String
    Public ReaderName As String
End Class
End Namespace
