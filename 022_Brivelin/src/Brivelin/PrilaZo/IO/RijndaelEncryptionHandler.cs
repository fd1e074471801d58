using System.IO;
using System.Security.Cryptography;


namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// File encryption handler using the Rijndael algorithm.
	/// </summary>
	public class RijndaelEncryptionHandler : FileEncryptionHandler
	{
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="RijndaelEncryptionHandler"/> class.
		/// </summary>
		public RijndaelEncryptionHandler() : base()
		{
			this.algorithm = Rijndael.Create();
			this.algorithm.Padding = PaddingMode.PKCS7;
			this.algorithm.Mode = CipherMode.CBC;
			this.algorithm.GenerateKey();
			this.algorithm.GenerateIV();
			this.encryptor = this.algorithm.CreateEncryptor();
			this.decryptor = this.algorithm.CreateDecryptor();
		}

		#endregion
	}
}
