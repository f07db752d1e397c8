// Stand-in for the Paxton Net2 OEM client library: the event types and sub types named by the
// callers. A trailing _N is the member's value; the others follow the highest of them.
namespace Paxton.Net2.OemClientLibrary
{
    public static class EventViewEnums
    {
        public enum Net2EventTypes
        {
            ManualDoorRelease_13 = 13,
            PermissionGranted_15 = 15,
            DoorOpenAborted_16 = 16,
            AutoExit_20 = 20,
            AccessGrantViaExtendedOpening_21 = 21,
            AutoOpen_22 = 22,
            TraceRelease_26 = 26,
            DoorOpenedWithREX_27 = 27,
            AccessForced_30 = 30,
            InviteToTurnstile_110 = 110,
            OemClientConnectionCreateUserFailed_570 = 570,
            AutoExit_577 = 577,
            InputChanged,
            UnAuthorisedAccess,
        }

        public enum Net2EventSubTypes
        {
            NotApplicable_0 = 0,
            NotApplicable_590 = 590,
            OfflineUserUpdateFailed_592 = 592,
            CardIDChanged_Open,
            NotAvailable,
        }
    }
}
