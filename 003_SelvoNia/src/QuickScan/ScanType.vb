' Lists the kinds of scan input, and IdCard is zero, so an unset ScanEvent.Type means IdCard.
Namespace QuickScan
Public Enum ScanType
    IdCard
    Fingerprint
End Enum
End Namespace
