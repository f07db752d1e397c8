' Lists the supported door control systems, and each member's Description attribute holds its
' display name.
Imports System.ComponentModel

Namespace DoorAccessControl
Public Enum DoorControlType
    <Description("Paxton Net2")>Paxton_Net2
End Enum
End Namespace
