''' <summary>
''' Record of a registered core device, tagged with the RegisteredCores table name, with lock flags
''' for everyone, pupils or personnel.
''' </summary>
<DatabaseTableName("RegisteredCores")>
Public Class RegisteredCore
    Public ID As Guid
    Public HardwareID As String
    Public Name As String
    Public LocationName As String
    Public Locked As Boolean
    Public PupilLocked As Boolean
    Public PersonnelLocked As Boolean
    Public PupilUnlockSingleUse As Boolean
    Public LastSeen As Date
End Class
