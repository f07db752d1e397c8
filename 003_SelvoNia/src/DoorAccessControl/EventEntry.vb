Namespace DoorAccessControl
''' <summary>
''' One entry of the provider's event log. UserId is Nothing where the event has no user.
''' </summary>
Public Class EventEntry
    Public EventId As Integer
    Public EventType As Integer
    Public EventDateTime As Date
    Public UserId As Integer?
    Public Username As String
    Public EventDescription As String
    Public EventSubDescription As String
    Public DoorAddressId As String
    Public DoorSubAddressId As String
    Public Details As String
End Class
End Namespace
