Namespace DoorAccessControl
''' <summary>
''' A person held by the door access provider. Id is the provider's own user id (0 until the
''' provider has one); NorletraUserId is the person's id on the Norletra side.
''' </summary>
Public Class User
    Public Id As Integer
    Public NorletraUserId As String
    Public ActiveAccount As Boolean
    Public FirstName As String
    Public MiddleName As String
    Public Surname As String
    Public MobileNo As String
    Public Email As String
    Public Address As String
    Public County As String
    Public PostCode As String
    Public CarRegistration As String
    Public StaffPosition As String
    Public Department As String
    Public PinCode As String
    Public TokenId As Integer
    Public TokenTypeId As Integer
    Public StartDate As Date
    Public EndDate As Date
End Class
End Namespace
