Namespace DoorAccessControl
''' <summary>
''' A card (token) and the user it belongs to, both as text.
''' </summary>
Public Class Token
    Public UserId As String
    Public CardNumber As String
End Class
End Namespace
