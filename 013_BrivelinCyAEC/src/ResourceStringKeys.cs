// stand-in: the AEC manager's message keys (the table is in no file); each member holds its own name.
namespace Brivelin.CyAEC
{
    internal static class ResourceStringKeys
    {
        public const string ROOMVOLUMECOULDNOTBECALCULATEDDUETOOVERLAPPINGWALLSKey = "ROOMVOLUMECOULDNOTBECALCULATEDDUETOOVERLAPPINGWALLSKey";
    }
}
