' Lists the user kinds, whose values are the character codes of single letters, so StaffMember is
' 83.
Namespace DoorAccessControl
Public Enum NorletraUserType
    StaffMember = Asc("S")
    Visitor = Asc("V")
    PrebookVisitor = Asc("P")
End Enum
End Namespace
