' Lists the scan outcome states, and None is zero, so an unassigned Status reads None.
Namespace QuickScan
Public Enum ScanResponseStatus
    None
    [Error]
    SignedIn
    SignedOut
End Enum
End Namespace
