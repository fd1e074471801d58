using System.IO;
using System.Security.Cryptography;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// File encryption handler using the DES algorithm.
	/// </summary>
	public class DESEncryptionHandler : FileEncryptionHandler
	{
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="DESEncryptionHandler"/> class.
		/// </summary>
		public DESEncryptionHandler() : base()
		{
			this.algorithm = DES.Create();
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
