' Lists the personnel categories, numbered from zero, so the members after Staff take consecutive
' values and Visitor is 3.
Namespace QuickScan
Public Enum PersonnelType
    Staff = 0
    DBS
    Pupil
    Visitor
End Enum
End Namespace
