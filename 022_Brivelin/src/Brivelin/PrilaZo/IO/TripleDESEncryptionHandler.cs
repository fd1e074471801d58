using System.IO;
using System.Security.Cryptography;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// File encryption handler using the TripleDES algorithm.
	/// </summary>
	public class TripleDESEncryptionHandler : FileEncryptionHandler
	{
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="TripleDESEncryptionHandler"/> class.
		/// </summary>
		public TripleDESEncryptionHandler() : base()
		{
			this.algorithm = TripleDES.Create();
			this.algorithm.GenerateKey();
			this.algorithm.GenerateIV();
			this.encryptor = this.algorithm.CreateEncryptor();
			this.decryptor = this.algorithm.CreateDecryptor();
		}

		#endregion
	}
}
