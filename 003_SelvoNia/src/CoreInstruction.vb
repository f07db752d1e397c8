''' <summary>
''' An instruction queued for one registered core, read back by that core's ID.
''' </summary>
Public Class CoreInstruction
    Public ID As Guid
    Public CoreID As Guid
    Public Instruction As String
End Class
