' Plain record of a scanning device's registration state: its identity, security token, last
' contact, approval and whether questions are enabled.
Namespace QuickScan
Public Class QuickScanInfo
    Public HardwareId As String
    Public SecurityToken As Guid
    Public LastIpAddress As String
    Public LastConnection As Date
    Public SoftwareVersion As String
    Public Location As String
    Public DeviceName As String
    Public DevicePin As String
    Public DeviceApproved As Boolean
    ''' <summary>
    ''' Holds the default Date of year 0001 until it is assigned.
    ''' </summary>
    Public DateApproved As Date
    Public DateRegistered As Date
    Public QuestionsEnabled As Boolean
End Class
End Namespace
