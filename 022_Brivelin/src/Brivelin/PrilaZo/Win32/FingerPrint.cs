/*
 * Builds a machine fingerprint. Identifier strings from cpuId, cdromId and macId are concatenated
 * with fixed separators, hashed with MD5 and rendered as hex. Each identifier is the first
 * readable value of a WMI class property, found by one of the two identifier overloads. The result
 * is cached in a static field and reused while it is non-empty.
 */
using System.Text;
using System.Management;

namespace Brivelin.PrilaZo.Win32
{
    public class FingerPrint
    {
        /// <summary>
        /// Cache for Value. An empty string means not yet computed, so an all-empty fingerprint is
        /// never cached.
        /// </summary>
        private static string _cpuId = string.Empty;

        public static string Value()
        {
            if (string.IsNullOrEmpty(_cpuId))
            {
                //Get a CPU id:
                string cpuid = cpuId();
                string cdrom = cdromId();
                string mac = macId();
                // The ASCII encoding in getHash turns any non-ASCII character in these identifiers
                // into '?'.
                _cpuId = getHash(A.PC.L(6381) + cpuid + A.PC.L(6396) + cdrom + A.PC.L(6415) + mac);
            }
            return _cpuId;
        }

        private static string getHash(string s)
        {
            System.Security.Cryptography.MD5CryptoServiceProvider provider = new System.Security.Cryptography.MD5CryptoServiceProvider();
            // The ASCIIEncoding object is fresh, so its default replacement of characters outside
            // 0 to 127 with '?' applies.
            byte[] bytes = new System.Text.ASCIIEncoding().GetBytes(s);

            return getHexString(provider.ComputeHash(bytes));
        }

        /// <summary>
        /// Writes each byte as two uppercase hex digits, high nibble first, so 0x3C gives "3C". A
        /// 16-byte MD5 hash gives 32 digits.
        /// </summary>
        private static string getHexString(byte[] bt)
        {
            string s = string.Empty;
            for (int i = 0; i < bt.Length; i++)
            {
                byte b = bt[i];
                int n, n1, n2;
                n = (int)b;
                n1 = n & 15;
                n2 = (n >> 4) & 15;
                if (n2 > 9)
                    s += ((char)(n2 - 10 + (int)'A')).ToString();
                else
                    s += n2.ToString();
                if (n1 > 9)
                    s += ((char)(n1 - 10 + (int)'A')).ToString();
                else
                    s += n1.ToString();
                // Puts the PC.L(2472) separator after every second byte except the last. Sixteen
                // bytes therefore get seven separators.
                if ((i + 1) != bt.Length && (i + 1) % 2 == 0)
                    s += A.PC.L(2472);
            }
            return s;
        }

        #region Original Device ID Getting Code
        //Return a hardware identifier
        private static string identifier(string wmiClass, string wmiProperty, 
            string wmiMustBeTrue)
        {
            // Returns the wmiProperty value of the first instance whose wmiMustBeTrue property
            // prints as PC.L(6434). Returns "" if there is none.
            string result = "";
            System.Management.ManagementClass mc =
                new System.Management.ManagementClass(wmiClass);
            System.Management.ManagementObjectCollection moc = mc.GetInstances();
            foreach (System.Management.ManagementObject mo in moc)
            {
                if (mo[wmiMustBeTrue].ToString() == A.PC.L(6434))
                {
                    //Only get the first one
                    if (result == "")
                    {
                        try
                        {
                            // A missing or null property throws here and is swallowed, and the
                            // search moves on to the next instance.
                            result = mo[wmiProperty].ToString();
                            break;
                        }
                        catch
                        {
                        }
                    }
                }
            }
            return result;
        }

        //Return a hardware identifier
        private static string identifier(string wmiClass, string wmiProperty)
        {
            // Returns the first instance's wmiProperty value that reads without throwing, or ""
            // when every instance fails or none exist.
            string result = "";
            System.Management.ManagementClass mc =
                new System.Management.ManagementClass(wmiClass);
            System.Management.ManagementObjectCollection moc = mc.GetInstances();
            foreach (System.Management.ManagementObject mo in moc)
            {
                //Only get the first one
                if (result == "")
                {
                    try
                    {
                        result = mo[wmiProperty].ToString();
                        break;
                    }
                    catch
                    {
                    }
                }
            }
            return result;
        }

        //Return a hardware identifier
        private static string cpuId()
        {
            //Uses first CPU identifier available in order of preference
            //Don't get all identifiers, as very time consuming
            string retVal = identifier(A.PC.L(6443), A.PC.L(6474));
            // Each fallback runs only when the previous property came back empty.
            if (retVal == "")
            {
                retVal = identifier(A.PC.L(6443), A.PC.L(6491));
                if (retVal == "")
                {
                    retVal = identifier(A.PC.L(6443), A.PC.L(6514));
                    if (retVal == "")
                    {
                        retVal = identifier(A.PC.L(6443), A.PC.L(6523));
                    }
                    // Appended whenever the first two properties were empty, whether the third or
                    // the fourth one supplied the value.
                    retVal += identifier(A.PC.L(6443), A.PC.L(6548));
                }
            }
            return retVal;
        }

        //Return a hardware identifier
        private static string cdromId()
        {
            // Six properties of one class are joined with no separator. Any property that is
            // missing becomes an empty string.
            return identifier(A.PC.L(6575), A.PC.L(6523))
                + identifier(A.PC.L(6575), A.PC.L(6596))
                + identifier(A.PC.L(6575), A.PC.L(6631))
                + identifier(A.PC.L(6575), A.PC.L(6668))
                + identifier(A.PC.L(6575), A.PC.L(6693))
                + identifier(A.PC.L(6575), A.PC.L(6716));
        }

        //Return a hardware identifier
        private static string diskId()
        {
            // Joins four properties of one WMI class. Value does not include this result.
            return identifier(A.PC.L(6731), A.PC.L(6762))
                + identifier(A.PC.L(6731), A.PC.L(6523))
                + identifier(A.PC.L(6731), A.PC.L(6773))
                + identifier(A.PC.L(6731), A.PC.L(6792));
        }

        //Return a hardware identifier
        private static string macId()
        {
            // Joins four properties of one WMI class. This is the third part hashed by Value.
            return identifier(A.PC.L(6813), A.PC.L(6762))
                + identifier(A.PC.L(6813), A.PC.L(6523))
                + identifier(A.PC.L(6813), A.PC.L(6514))
                + identifier(A.PC.L(6813), A.PC.L(6668));
        }

        #endregion
        #region RCF
        private static string videoId()
        {
            // Joins two properties of one WMI class with no separator.
            return identifier(A.PC.L(6844), A.PC.L(6887))
                    + identifier(A.PC.L(6844), A.PC.L(6514));
        }
        private static string networkId()
        {
            // Uses the filtered overload, so only an instance passing the PC.L(7002) property
            // check supplies the value.
            return identifier(A.PC.L(6914), A.PC.L(6981), A.PC.L(7002));
        }
        #endregion
    }
}
