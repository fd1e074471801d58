/*
 * Reads a set of per-level records and a text message from a device. ReadLevels first creates one
 * LevelInfo per entry of its bits argument. It then calls the L and M overloads in order, passing
 * a handle from one call to the next. An early failure is recorded as text, and the finally block
 * raises it as an Exception. The Message, LoggedIn and LoggedOut properties share state: Message
 * yields the stored text only while logged in and not logged out.
 */
using System;
using System.Text;
using System.Security.Cryptography;
using System.Runtime.InteropServices;


namespace A
{
    internal partial class LedDevice
    {
        #region Class Members

        /// <summary>
        /// Replaced by ReadLevels on every call, before any device call is made. Until the first
        /// call it is null.
        /// </summary>
        LevelInfo[] levels = null;

        /// <summary>
        /// ReadLevels rebuilds this from device memory. It is read back through the Message
        /// property, which may hide it.
        /// </summary>
        string message;
        /// <summary>
        /// Message returns the stored text only when loggedIn is true and loggedOut is false.
        /// </summary>
        bool loggedIn = false;
        bool loggedOut = false;

        #endregion

        #region Win32 dll Callback Functions
        private const string LibraryName = "Enkysl.dll";

        /// <summary>
        /// Native entry point bound to the SLLedCtrl export of Enkysl.dll. The handle, code and
        /// value are passed through unchanged.
        /// </summary>
        [DllImport("Enkysl.dll", EntryPoint = "SLLedCtrl")]
        static extern int LedControl(uint handle, uint code, uint value);

        /// <summary>
        /// The ref byte parameters take the first element of a byte array, which gives native code
        /// that buffer's address. Because resultSize is ref, the native side can write a value back
        /// into it.
        /// </summary>
        [DllImport("Enkysl.dll", EntryPoint = "SLGenMemoryUptPkg")]
        static extern int UpdateMemoryPackage(uint handle, uint address, uint length, ref byte package,
                            uint keySize, ref byte key, ref uint resultSize);

        #endregion

        #region struct/constants
        /// <summary>
        /// Sequential layout makes the fields marshal in declaration order. ReadLevels passes
        /// Address, AccessMask, PasswordSize and Name from this struct to the second L call.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        public struct DeviceInfo
        {
            public uint Port;
            public uint Address;
            public uint AccessMask;
            public uint PasswordSize;
            public uint Name;
        };

        /// <summary>
        /// ReadLevels tests Flags against 0x8000 and 0x1000. It copies Expiry into LevelInfo only
        /// when both bits are set.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        public struct KeyLevel
        {
            public short Flags;
            public short Value1;
            public short Value2;
            /// <summary>
            /// Embedded by value, so its three shorts sit inline between Value2 and ExpiryDayOfWeek
            /// in the marshaled layout.
            /// </summary>
            public ExpiryDate Expiry;
            public short ExpiryDayOfWeek;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        public struct ExpiryDate
        {
            public short Year;
            public short Month;
            public short Day;
        }
        /// <summary>
        /// One partition record. Two of these sit inline at the end of PartitionTable.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        public struct PartitionEntry
        {
            public int Id;
            public short Size;
        }
        public const int Index00 = 0;
        public const int Index01 = 1;
        public const int Index02 = 2;
        public const int Index03 = 3;
        public const int Index04 = 4;
        public const int Index05 = 5;
        public const int Index06 = 6;
        public const int Index07 = 7;
        public const int Index08 = 8;
        public const int Index09 = 9;
        public const int Index10 = 10;
        public const int Index11 = 11;
        public const int Index12 = 12;
        public const int Index13 = 13;
        public const int Index14 = 14;
        public const int Index15 = 15;
        public const int Index16 = 16;
        public const int Index17 = 17;
        public const int Index18 = 18;
        public const int Index19 = 19;
        public const int Index20 = 20;
        public const int Index21 = 21;

        public struct PartitionTable
        {
            public uint Value0;
            public uint Value1;
            public uint Value2;
            public uint Value3;
            public uint Value4;
            public uint Value5;
            public uint Value6;
            public uint Value7;
            public uint Value8;
            public uint Value9;
            /// <summary>
            /// Marshaled inline as exactly two PartitionEntry records following the ten uint
            /// fields.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValArray,SizeConst=2 )]
            public PartitionEntry[] Entries;
        }
        /// <summary>
        /// All status codes share the high bit 0x80000000 and differ only in the low byte.
        /// ReadLevels compares results against StatusSuccess and StatusAuthorizeFailed.
        /// </summary>
        public static uint StatusSuccess = 0x80000000;
        public static uint StatusError01 = 0x80000001;
        public static uint StatusError02 = 0x80000002;
        public static uint StatusError03 = 0x80000003;
        public static uint StatusError04 = 0x80000004;
        public static uint StatusError05 = 0x80000005;
        public static uint StatusError06 = 0x80000006;
        public static uint StatusError07 = 0x80000007;
        public static uint StatusError08 = 0x80000008;
        public static uint StatusAuthorizeFailed = 0x80000009;
        public static uint StatusError0A = 0x8000000A;
        public static uint StatusError0B = 0x8000000B;
        public static uint StatusError0C = 0x8000000C;
        public static uint StatusError0D = 0x8000000D;
        public static uint StatusError0E = 0x8000000E;
        public static uint StatusError0F = 0x8000000F;
        public static uint StatusError10 = 0x80000010;
        public static uint StatusError11 = 0x80000011;
        public static uint StatusError12 = 0x80000012;
        public static uint StatusError13 = 0x80000013;
        public static uint StatusError14 = 0x80000014;
        public static uint StatusError15 = 0x80000015;
        public static uint StatusError16 = 0x80000016;
        public static uint StatusError17 = 0x80000017;
        public static uint StatusError18 = 0x80000018;
        public static uint StatusError19 = 0x80000019;
        public static uint StatusError1A = 0x8000001A;
        public static uint StatusError1B = 0x8000001B;
        public static uint StatusError1C = 0x8000001C;
        public static uint StatusErrorFF = 0x800000ff;
        public static uint Mask0002 = 0x00000002;
        public static uint Mask8000 = 0x00008000;
        public static uint Mask4000 = 0x00004000;
        public static uint Mask2000 = 0x00002000;
        public static uint Mask1000 = 0x00001000;
        public static uint Mask0800 = 0x00000800;
        public static uint Mask0400 = 0x00000400;
        public static uint Mode00 = 0x00000000;
        public static uint Mode01 = 0x00000001;
        public static uint Mode02 = 0x00000002;
        public static uint Mode04 = 0x00000004;
        public static uint Option001 = 0x00000001;
        public static uint Option004 = 0x00000004;
        public static uint Option100 = 0x00000100;
        public static uint Option200 = 0x00000200;
        public static uint LevelFlag10000 = 0x00010000;
        public static uint LevelFlag20000 = 0x00020000;
        /// <summary>
        /// LevelEnabled and LevelExpires hold the same values as the literals 0x8000 and 0x1000
        /// that ReadLevels tests in KeyLevel.Flags.
        /// </summary>
        public static uint LevelEnabled = 0x00008000;
        public static uint LevelFlag4000 = 0x00004000;
        public static uint LevelFlag2000 = 0x00002000;
        public static uint LevelExpires = 0x00001000;
        public static uint LevelFlag0800 = 0x00000800;
        public static uint Type01 = 0x00000001;

        public static uint Type02 = 0x00000002;

        public static uint Type04 = 0x00000004;
        public static uint Type1E = 0x0000001e;
        public static uint Type10 = 0x00000010;
        public static uint Select0 = 0x00000000;
        public static uint Select1 = 0x00000001;
        public static uint Select2 = 0x00000002;
        public static uint AuthorizeDefault = 0x00000000;
        public static uint Access01 = 0x00000001;
        public static uint Access10 = 0x00000010;
        public static uint Access40 = 0x00000040;
        public static uint Access00 = 0x00000000;
        public static uint Access80 = 0x00000080;
        public static uint Count1 = 0x00000001;
        /// <summary>
        /// Size of the memory buffer, 0x222 = 546 bytes. ReadLevels uses only the first 64 bytes
        /// for the message.
        /// </summary>
        public static uint MemorySize = 0x222;


        #endregion

        #region Class Properties
        internal LevelInfo[] Levels
        {
            get { return levels; }
            set { levels = value; }
        }

        /// <summary>
        /// Returns PC.L(4721) in every case except loggedIn true with loggedOut false. Setting a
        /// message is therefore not enough to read it back.
        /// </summary>
        public string Message
        {
            get
            {
                if (loggedIn == true)
                { 
                    if (loggedOut==false) 
                    { return message; } 
                    else 
                    { return PC.L(4721); } 
                }
                else 
                {
                    return PC.L(4721);
                }
            }
            set { message = value; }
        }
        public bool LoggedIn
        {
            get { return loggedIn; }
            set { loggedIn = value; }
        }

        public bool LoggedOut
        {
            get { return loggedOut; }
            set { loggedOut = value; }
        }

        string status = string.Empty;

        public string Status
        {
            get { return status; }
            set { status = value;  }
        }

        string tag = "";

        public string Tag
        {
            get { return tag; }
            set { tag = value; }
        }
        #endregion

        #region Helper Methods

        /// <summary>
        /// ASCII bytes of a fixed string, passed as the authorization argument to L in ReadLevels.
        /// </summary>
        byte[] GetPin()
        {
            return Encoding.ASCII.GetBytes("YOUR_DEVICE_PIN"); 
        }

        byte[] GetPuk()
        {
            return Encoding.ASCII.GetBytes("YOUR_DEVICE_PUK");
        }
        #endregion

        #region Class Methods

        /// <summary>
        /// Precondition: bits is non-null and non-empty. A null array fails at bits.Length, and an
        /// empty one fails at levels[0]. Either exception is caught, and the finally block then
        /// throws an Exception carrying PC.L(6294).
        /// </summary>
        public void ReadLevels(uint[] bits)
        {
            string logInFalse = "";
            try
            {

                // The previous array is dropped here, so a failed call still leaves fresh,
                // uninitialized entries behind.
                levels = new LevelInfo[bits.Length];

                for (int i = 0; i < bits.Length; i++)
                {
                    levels[i] = new LevelInfo();
                    
                }

                uint dx = 0;

                uint n = 0;
                DeviceInfo w = new DeviceInfo();

                // The same call is made twice, and only the second result decides whether to
                // continue. Its output is left in w and n.
                int ret0 = L(0, 0, ref w, ref n, (byte)0);
                ret0 = L(0, 0, ref w, ref n, (byte)0);
                // StatusSuccess is a uint and is cast to int to compare with the signed result. In
                // the default unchecked context, 0x80000000 becomes int.MinValue.
                if (ret0 != (int)StatusSuccess)
                {
                    Console.WriteLine(PC.L(5650));
                    Console.WriteLine(PC.L(5703), ret0.ToString(PC.L(5734)));

                    logInFalse = PC.L(4721); 
                    return;
                }
                Console.WriteLine(PC.L(5739));
                // Fills dx using the fields that the previous call wrote into w. Later calls all
                // pass dx.
                ret0 = L(ref dx, w.Address, w.AccessMask, w.PasswordSize, w.Name, (byte)Access40, (byte)0);
                if (ret0 != (int)StatusSuccess)
                {
                    Console.WriteLine(PC.L(5800));
                    Console.WriteLine(PC.L(5703), ret0.ToString(PC.L(5734)));

                    logInFalse = PC.L(5839);

                    return;
                }
                Console.WriteLine(PC.L(5918));

                byte[] h_pin = GetPin();
                byte[] h_puk = GetPuk();
                byte[] memory = new byte[MemorySize];

                // Starts at -1 and is passed by ref, so the call can overwrite it.
                int retries = -1;
                ret0 = L(dx, h_pin, (byte)AuthorizeDefault, ref retries);
                // Only StatusAuthorizeFailed aborts here. Any other non-success result lets the
                // level loop run.
                if (ret0 == (int)StatusAuthorizeFailed)
                {
                    Console.WriteLine(PC.L(5965));
                    Console.WriteLine(PC.L(5703), ret0.ToString(PC.L(5734)));

                    logInFalse = PC.L(5839);

                    return;
                }

                uint bitpos = 0;

                // Entry 0 is always marked initialized with bit 0 without a device call, so
                // bits[0] itself is never read.
                levels[0].Bit = 0;
                levels[0].Initialized = true;
                
                for (int i = 1; i < bits.Length; i++)
                {
                    bitpos = 0;
                    uint bitndx = bits[i];
                    // On failure the entry keeps Bit 0 and Initialized false. The loop still goes
                    // on to query KeyLevel for the same index.
                    ret0 = M(dx, bitndx, ref bitpos);
                    if (ret0 != (int)StatusSuccess)
                    {
                        Console.WriteLine(PC.L(6012) + bitndx.ToString());
                        Console.WriteLine(PC.L(5703), ret0.ToString(PC.L(5734)));
                    }
                    else
                    {
                        Console.WriteLine(PC.L(6055) + bitndx.ToString());
                        levels[i].Bit = bitndx;
                        levels[i].Initialized = true;
                    }


                    KeyLevel intVar = new KeyLevel();

                    // Runs whether or not the previous query succeeded, so expiry data can be
                    // stored on an entry whose Initialized flag is still false.
                    ret0 = M(dx, bitndx, ref intVar);

                    if (ret0 != (int)StatusSuccess)
                    {
                        Console.WriteLine(PC.L(6106));
                        Console.WriteLine(PC.L(5703), ret0.ToString(PC.L(5734)));
                    }
                    else
                    {
                        // Flags is a short, and it is widened to int before the AND. A negative
                        // Flags value therefore has bit 0x8000 set.
                        if ((intVar.Flags & 0x8000) != 0)
                        {
                            if ((intVar.Flags & 0x1000) != 0)
                            {
                                levels[i].Expires = true;

                                levels[i].ExpiryYear = intVar.Expiry.Year; //expiry year
                                levels[i].ExpiryMonth = intVar.Expiry.Month; //expiry month
                                levels[i].ExpiryDay = intVar.Expiry.Day; //expiry day number of month

                                // The stored month is raised by one, so a device value of 0 is
                                // kept as 1. LevelInfo.DaysRemaining uses this adjusted month.
                                levels[i].ExpiryMonth += 1;

                            }
                        }

                   
                    }
                    Console.WriteLine(PC.L(6151));

                }

                // Reads MemorySize bytes starting at address 0. On failure it returns without
                // setting logInFalse, so no exception is raised and message keeps its earlier
                // text.
                ret0 = M(dx, 0, memory, MemorySize);
                if (ret0 != (int)StatusSuccess)
                {
                    Console.WriteLine(PC.L(6204));
                    Console.WriteLine(PC.L(5703), ret0.ToString(PC.L(5734)));
                    return;
                }


                Console.WriteLine(PC.L(6245));
                // Cleared only once the memory read has succeeded.
                message = "";

                int nValueCount = 64;
                // Looks at no more than the first 64 of the 546 bytes. Zero bytes are skipped
                // rather than ending the text, so bytes 0x41, 0x00, 0x42 give "AB".
                for (int i = 0; (i < memory.Length) && (i < nValueCount); i++)
                {

                    if (memory[i] != 0)
                    {
                        try
                        {

                            // Each byte maps straight to the char with the same code, from 0 to
                            // 255. No text decoding is applied.
                            char ch = (char)memory[i];

                            message = message + Convert.ToString(ch);
                        }
                        catch { }
                    }
                }


            }
            catch
            {
                // Any exception thrown inside the try ends up here, including those from the L and
                // M calls and from bad bits input.
                logInFalse = PC.L(6294);
                return;
            }
            finally
            {
                // The finally block runs even after the early returns. That is how each recorded
                // failure text reaches the caller as an exception. An empty logInFalse means
                // success or a silent exit.
                if (logInFalse != "")
                {

                    throw new Exception(logInFalse);
                }
            }
        }

        public void Release(){}

        #endregion
    }

    }
