using System;
using System.Security.Cryptography;
using System.Text;


namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Simple crypto service provider to validate the license file.
	/// </summary>
    public class CryptoHelper
    {
		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
        public CryptoHelper()
        {
        }

		#endregion // Constructors
		#region Members

		/// <summary>
		/// The key for file encryption and decryption
		/// </summary>
        private static byte[] Key = 
            ASCIIEncoding.UTF8.GetBytes(
                "CRYPTO_KEY_PLACEHOLDER");

		/// <summary>
		/// The IV for file encryption and decryption
		/// </summary>
        private static byte[] IV = 
			{ 0x02, 0x3f, 0x09, 0x24, 0xeb, 0xae, 0x4e, 0x0c };

		#endregion // Members
		#region Methods

		/// <summary>
		/// Encrypts a string value
		/// </summary>
		/// <param name="input">A string value</param>
		/// <returns>An encrypted string</returns>
        public static string EncryptString(string input)
        {
            try
            {
                DESCryptoServiceProvider des = new DESCryptoServiceProvider();
                ICryptoTransform encryptor = des.CreateEncryptor(Key, IV);
                byte[] bInput = Encoding.UTF8.GetBytes(input);
                string encrypted = Convert.ToBase64String(
                    encryptor.TransformFinalBlock(bInput, 0, bInput.Length));
                return encrypted;
            }
            catch (Exception e)
            {
                Logging.Log(null, "EncryptString", e.Message, 
                    LoggingType.ExceptionCaught);
            }
            return String.Empty;
        }

		
		/// <summary>
		/// Decrypts a string value
		/// </summary>
		/// <param name="input">An encrypted string</param>
		/// <returns>A decrypted string</returns>
        public static string DecryptString(string input)
        {
			try
			{
				DESCryptoServiceProvider des = new DESCryptoServiceProvider();
				ICryptoTransform decryptor = des.CreateDecryptor(Key, IV);
				byte[] bInput = Convert.FromBase64String(input);
				byte[] decrypted = decryptor.TransformFinalBlock(bInput, 0,
					bInput.Length);
				return Encoding.UTF8.GetString(decrypted);
			}
			catch (Exception e)
			{
                Logging.Log(null, "DecryptString", e.Message, 
                    LoggingType.ExceptionCaught);
			}
			return String.Empty;
		}

		#endregion // Methods
    }
}
