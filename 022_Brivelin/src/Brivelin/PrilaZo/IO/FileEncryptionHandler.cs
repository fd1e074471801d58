using System;
using System.IO;
using System.Security.Cryptography;
using Brivelin.PrilaZo.Globalization;


namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Base class for encrypting and decrypting files with a symmetric algorithm.
	/// </summary>
	public abstract class FileEncryptionHandler : IFileEncryptionHandler
	{
		#region Protected Fields

		/// <summary>
		/// The symmetric algorithm to use for encrypting and decrypting.
		/// </summary>
		protected SymmetricAlgorithm	algorithm;

		/// <summary>
		/// The cryptographic encryptor according to the algorithm.
		/// </summary>
		protected ICryptoTransform		encryptor;

		/// <summary>
		/// The cryptographic decryptor according to the algorithm.
		/// </summary>
		protected ICryptoTransform		decryptor;

		/// <summary>
		/// The key used during encryption/decryption.
		/// </summary>
		protected string key = string.Empty;

		/// <summary>
		/// The initialization vector used during encryption/decryption.
		/// </summary>
		protected string iv = string.Empty;

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="FileEncryptionHandler"/> class.
		/// </summary>
		protected FileEncryptionHandler()
		{
		}

		#endregion

		#region IFileEncryptionHandler Members

		/// <summary>
		/// Creates an encryptor <see cref="Stream"/> for streammed encrypting to a file.
		/// </summary>
		/// <param name="filename">The file to open with a <see cref="Stream"/>.</param>
		/// <returns>A <see cref="Stream"/> if successful; otherwise, <see langword="null"/>.</returns>
		public Stream CreateEncryptorStream(string filename)
		{
			try
			{
				return 
					new CryptoStream(
						new FileStream(filename, FileMode.Create, FileAccess.Write, FileShare.None),
						encryptor, 
						CryptoStreamMode.Write
						);
			}
			catch (System.Security.SecurityException se)
			{
				Logging.Log(this, 15790.L(), se.ToString(), LoggingType.ExceptionCaught);
			}
			
			return null;
		}

		/// <summary>
		/// Creates an descrpytor <see cref="Stream"/> that encrypted data can be read from.
		/// </summary>
		/// <param name="filename">The file to open with a <see cref="Stream"/>.</param>
		/// <returns>A <see cref="Stream"/> if successful; otherwise, <see langword="null"/>.</returns>
		public Stream CreateDecryptorStream(string filename)
		{
			try
			{
				return 
					new CryptoStream(
						new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read),
						decryptor, 
						CryptoStreamMode.Read
						);
			}
			catch (System.Security.SecurityException se)
			{
				Logging.Log(this, 15833.L(), se.ToString(), LoggingType.ExceptionCaught);
			}
			
			return null;
		}

		/// <summary>
		/// Encrypts a file by streaming through a crypto stream.
		/// </summary>
		/// <param name="inputFile">The file to encrypt.</param>
		/// <param name="outputFile">The output file with the encrypted data.</param>
		/// <returns>A boolean value indicating whether or not the file was encrypted.</returns>
		public bool Encrypt(string inputFile, string outputFile)
		{
			try
			{
				using (FileStream fin = new FileStream(inputFile, FileMode.Open, FileAccess.Read))
				using (CryptoStream cout =
					new CryptoStream(
						new FileStream(outputFile, FileMode.Create, FileAccess.Write),
						this.encryptor, 
						CryptoStreamMode.Write
						))
				{

				int bs = 4096;
				byte[] data = new byte[bs];
				int bytesRead = 0;
			
				// Write the encrypted data to the outputstream.
				do
				{
					bytesRead = fin.Read(data, 0, bs);
					cout.Write(data, 0, bytesRead);
				} while (bytesRead != 0);

				cout.Close();
				fin.Close();

				return true;
				}
			}
			catch (Exception e)
			{
				Logging.Log(this, 15876.L(), e.ToString(), LoggingType.ExceptionCaught);
			}

			return false;
		}

		/// <summary>
		/// Decrypts a file by streaming through a crypto stream.
		/// </summary>
		/// <param name="inputFile">The file to decrypt.</param>
		/// <param name="outputFile">The output file with the decrypted data.</param>
		/// <returns>A boolean value indicating whether or not the file was decrypted.</returns>
		public bool Decrypt(string inputFile, string outputFile)
		{
			try
			{
				using (FileStream fin = new FileStream(inputFile, FileMode.Open, FileAccess.Read))
				using (CryptoStream cout =
					new CryptoStream(
						new FileStream(outputFile, FileMode.Create, FileAccess.Write),
						this.decryptor, 
						CryptoStreamMode.Write
						))
				{

				int bs = 4096;
				byte[] data = new byte[bs];
				int bytesRead = 0;
			
				// Write the decrypted data to the outputstream
				do
				{
					bytesRead = fin.Read(data, 0, bs);
					cout.Write(data, 0, bytesRead);
				} while (bytesRead != 0);

				cout.Close();
				fin.Close();

				return true;
				}
			}
			catch (Exception e)
			{
				Logging.Log(this, 15891.L(), e.ToString(), LoggingType.ExceptionCaught);
			}

			return false;
		}

		#endregion
	}
}
