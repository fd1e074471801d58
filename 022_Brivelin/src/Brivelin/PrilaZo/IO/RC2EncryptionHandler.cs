using System.IO;
using System.Security.Cryptography;


namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// File encryption handler using the RC2 algorithm.
	/// </summary>
	public class RC2EncryptionHandler : FileEncryptionHandler
	{
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="RC2EncryptionHandler"/> class.
		/// </summary>
		public RC2EncryptionHandler() : base()
		{
			this.algorithm = RC2.Create();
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
