' Plain public-field record giving one scanning device's identity, network address, software
' version and placement.
Namespace QuickScan
Public Class DeviceInfo
    Public HardwareId As String
    Public IpAddress As String
    Public SoftwareVersion As String
    Public Location As String
    Public DeviceName As String
End Class
End Namespace
