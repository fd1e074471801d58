// Stand-in for the 32-bit Matrix dongle API: there is no dongle, so the count is 0 and every dongle call
// answers with the "no dongle" error.
namespace Start.Hardlock_Matrix_API
{
    public class Matrix32
    {
        /// <summary>The API's error code for "no dongle found".</summary>
        public const short NoDongle = -1;

        public static short Init_MatrixAPI() { return 0; }
        public static short Release_MatrixAPI() { return 0; }
        public static int GetVersionAPI() { return 0; }
        public static int GetVersionDRV() { return 0; }
        public static int GetVersionDRV_USB() { return 0; }
        public static short PausePrinterActivity() { return 0; }
        public static short ResumePrinterActivity() { return 0; }
        public static short GetPortAdr(short DNG_Port) { return 0; }
        public static short Dongle_Find() { return 0; }
        /// <summary>
        /// Always 0, so no dongle is ever counted, where the real API counts the dongles on the
        /// port.
        /// </summary>
        public static short Dongle_Count(short DNG_Port) { return 0; }
        public static short Dongle_Version(short DNG_Nummer, short DNG_Port) { return NoDongle; }
        public static short Dongle_Model(short DNG_Nummer, short DNG_Port) { return NoDongle; }
        public static short Dongle_MemSize(short DNG_Nummer, short DNG_Port) { return NoDongle; }
        /// <summary>
        /// Nothing is read and DataIn keeps its value, while the real call fills it from the
        /// dongle's memory.
        /// </summary>
        public static short Dongle_ReadData(int UserCode, ref long DataIn, short MaxVar, short DNG_Nummer, short DNG_Port) { return NoDongle; }
        public static short Dongle_ReadDataEx(int UserCode, ref long DataIn, short Fpos, short MaxVar, short DNG_Nummer, short DNG_Port) { return NoDongle; }
        public static short Dongle_WriteData(int UserCode, ref long DataOut, short MaxVar, short DNG_Nummer, short DNG_Port) { return NoDongle; }
        public static short Dongle_WriteDataEx(int UserCode, ref long DataOut, short Fpos, short MaxVar, short DNG_Nummer, short DNG_Port) { return NoDongle; }
        public static short Dongle_WriteKey(int UserCode, ref int KeyData, short DNG_Nummer, short DNG_Port) { return NoDongle; }
        public static int Dongle_ReadSerNr(int UserCode, short DNG_Nummer, short DNG_Port) { return NoDongle; }
        public static short Dongle_EncryptData(int UserCode, ref int DataBlock, short DNG_Nummer, short DNG_Port) { return NoDongle; }
        public static short Dongle_DecryptData(int UserCode, ref int DataBlock, short DNG_Nummer, short DNG_Port) { return NoDongle; }
        public static short SetConfig_MatrixNet(short nAccess, string nFile) { return NoDongle; }
        public static short LogIn_MatrixNet(int UserCode, short AppSlot, short DNG_Nr) { return NoDongle; }
        public static short LogOut_MatrixNet(int UserCode, short AppSlot, short DNG_Nr) { return NoDongle; }
    }
}
