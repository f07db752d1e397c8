''' <summary>
''' A directory user as GetADUsers lists it.
''' </summary>
Public Class ADUserResponse
    Public ADUsername As String
    Public ADSID As String
    Public DistinguishedName As String
End Class
