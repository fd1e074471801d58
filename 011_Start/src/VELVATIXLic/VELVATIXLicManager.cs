/*
 * Loads a licensing assembly at run time, finds in it a type that implements a named interface,
 * and calls that type's members by reflection. Load caches the assembly, the instance and its type
 * in static fields, so every manager instance shares them. GetReleaseInfo and GetUserInfo call
 * further members on that cached instance and copy the returned object arrays into plain result
 * classes. Member, interface and file names are kept as Base64 DES ciphertext and decrypted
 * through CryptoHelper. Load must succeed before the other calls; until then they throw inside
 * their try blocks and return default objects.
 */
using System;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using Microsoft.VisualBasic.CompilerServices;

namespace Start.VELVATIXLic
{
	internal class VELVATIXLicManager
	{
		/// <summary>
		/// Decrypts each reflection name once per instance. A string that fails to decrypt becomes
		/// empty, so the reflection call that uses it later fails and falls into that method's
		/// catch.
		/// </summary>
		public VELVATIXLicManager()
		{
			this.keyDll = VELVATIXLicManager.CryptoHelper.DecryptString(Convert.ToString((char)124) + Convert.ToString((char)114) + Convert.ToString((char)36) + Convert.ToString((char)96) + Convert.ToString((char)96));
			this.keyIPBSSpecial = VELVATIXLicManager.CryptoHelper.DecryptString(Convert.ToString((char)90) + Convert.ToString((char)248) + Convert.ToString((char)221) + Convert.ToString((char)122));
			this.keyGetReleaseInfo = VELVATIXLicManager.CryptoHelper.DecryptString(Convert.ToString((char)81) + Convert.ToString((char)42) + Convert.ToString((char)163) + Convert.ToString((char)229) + Convert.ToString((char)72) + Convert.ToString((char)13));
			this.keyGetUserInfo = VELVATIXLicManager.CryptoHelper.DecryptString(Convert.ToString((char)44) + Convert.ToString((char)2) + Convert.ToString((char)192) + Convert.ToString((char)45) + Convert.ToString((char)253) + Convert.ToString((char)88));
			this.keyInitialize = VELVATIXLicManager.CryptoHelper.DecryptString(Convert.ToString((char)170) + Convert.ToString((char)154) + Convert.ToString((char)189) + Convert.ToString((char)53) + Convert.ToString((char)8) + Convert.ToString((char)0));
			this.keyLicFileName = VELVATIXLicManager.CryptoHelper.DecryptString("azrHIxtI22KIL4w1JUiRAQ==");
		}

		/// <summary>
		/// Returns 0 when the licensing member returns 0, 7 for 1, 8 for 3, 3 if the assembly file
		/// is absent, 4 if it cannot be loaded, and 1 otherwise or on any exception. For example, a
		/// member result of 3 is returned as 8.
		/// </summary>
		public int Load(string applicationName, string licFileDir, string dllDir)
		{
			int result;
			try
			{
				if (licFileDir == null)
				{
					licFileDir = VELVATIXLicManager.GetLicFileDir();
				}
				// A later call skips loading and scanning and initializes the cached instance
				// again with the new arguments.
				if (VELVATIXLicManager.assDll != null)
				{
					object[] array = new object[] { applicationName, licFileDir };
					switch ((int)RuntimeHelpers.GetObjectValue(VELVATIXLicManager.typeVELVATIX.InvokeMember(this.keyInitialize, BindingFlags.Instance | BindingFlags.Public | BindingFlags.InvokeMethod, null, RuntimeHelpers.GetObjectValue(VELVATIXLicManager.instanceVELVATIX), array)))
					{
					case 0:
						result = 0;
						return result;
					case 1:
						result = 7;
						return result;
					case 3:
						result = 8;
						return result;
					default:
						result = 1;
						return result;
					}
				}
				string text = VELVATIXLicManager.keyDllName;
				Path.Combine(dllDir, text);
				// Existence is checked in the application base directory, not in dllDir.
				if (!VELVATIXLicManager.IsExistVELVATIXDll())
				{
					result = 3;
				}
				else
				{
					// Removes the decrypted keyDll text from the file name to form the name passed
					// to AppDomain.Load.
					text = text.Replace(this.keyDll, string.Empty);
					try
					{
						VELVATIXLicManager.assDll = AppDomain.CurrentDomain.Load(text);
					}
					catch (Exception ex)
					{
						ProjectData.SetProjectError(ex);
						result = 4;
						ProjectData.ClearProjectError();
						return result;
					}
					// Types are tried in GetTypes order. The interface name is matched ignoring
					// case. The first type whose initialize member returns 0, 1 or 3 is cached.
					// Any other result moves on to the next type.
					foreach (Type type in VELVATIXLicManager.assDll.GetTypes())
					{
						if (type.GetInterface(this.keyIPBSSpecial, true) != null)
						{
							object objectValue = RuntimeHelpers.GetObjectValue(Activator.CreateInstance(type));
							if (objectValue != null)
							{
								object[] array2 = new object[] { applicationName, licFileDir };
								switch ((int)RuntimeHelpers.GetObjectValue(type.InvokeMember(this.keyInitialize, BindingFlags.Instance | BindingFlags.Public | BindingFlags.InvokeMethod, null, RuntimeHelpers.GetObjectValue(objectValue), array2)))
								{
								case 0:
									VELVATIXLicManager.instanceVELVATIX = RuntimeHelpers.GetObjectValue(objectValue);
									VELVATIXLicManager.typeVELVATIX = type;
									result = 0;
									return result;
								case 1:
									VELVATIXLicManager.instanceVELVATIX = RuntimeHelpers.GetObjectValue(objectValue);
									VELVATIXLicManager.typeVELVATIX = type;
									result = 7;
									return result;
								case 3:
									VELVATIXLicManager.instanceVELVATIX = RuntimeHelpers.GetObjectValue(objectValue);
									VELVATIXLicManager.typeVELVATIX = type;
									result = 8;
									return result;
								}
							}
						}
					}
					// Reached when no type implements the interface or none returned a recognised
					// code.
					result = 1;
				}
			}
			catch (Exception ex3)
			{
				ProjectData.SetProjectError(ex3);
				result = 1;
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// Expects a six-element object array in this fixed order: option flag, expiration date,
		/// enabled flag, version, error code and message. A wrong shape, a failed cast or a missing
		/// Load gives a default object with error set to 1.
		/// </summary>
		public VELVATIXLicManager.VELVATIXReleaseInfo GetReleaseInfo(string key, string optionKey)
		{
			VELVATIXLicManager.VELVATIXReleaseInfo result;
			try
			{
				VELVATIXLicManager.VELVATIXReleaseInfo pbsreleaseInfo = new VELVATIXLicManager.VELVATIXReleaseInfo();
				object[] array = new object[] { key, optionKey };
				object objectValue = RuntimeHelpers.GetObjectValue(VELVATIXLicManager.typeVELVATIX.InvokeMember(this.keyGetReleaseInfo, BindingFlags.Instance | BindingFlags.Public | BindingFlags.InvokeMethod, null, RuntimeHelpers.GetObjectValue(VELVATIXLicManager.instanceVELVATIX), array));
				pbsreleaseInfo.isOptionEnabled = (bool)((object[])objectValue)[0];
				pbsreleaseInfo.expirationDate = (DateTime)((object[])objectValue)[1];
				pbsreleaseInfo.isEnabled = (bool)((object[])objectValue)[2];
				pbsreleaseInfo.version = (Version)((object[])objectValue)[3];
				pbsreleaseInfo.error = (int)((object[])objectValue)[4];
				pbsreleaseInfo.errorMsg = (string)((object[])objectValue)[5];
				result = pbsreleaseInfo;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				result = new VELVATIXLicManager.VELVATIXReleaseInfo
				{
					error = 1
				};
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// Expects a three-element string array of name, number and license number. On failure it
		/// returns empty strings, and this class has no error field to signal it.
		/// </summary>
		public VELVATIXLicManager.VELVATIXUserInfo GetUserInfo()
		{
			VELVATIXLicManager.VELVATIXUserInfo result;
			try
			{
				VELVATIXLicManager.VELVATIXUserInfo pbsuserInfo = new VELVATIXLicManager.VELVATIXUserInfo();
				object objectValue = RuntimeHelpers.GetObjectValue(VELVATIXLicManager.typeVELVATIX.InvokeMember(this.keyGetUserInfo, BindingFlags.Instance | BindingFlags.Public | BindingFlags.InvokeMethod, null, RuntimeHelpers.GetObjectValue(VELVATIXLicManager.instanceVELVATIX), new object[0]));
				pbsuserInfo.userName = (string)((object[])objectValue)[0];
				pbsuserInfo.userNumber = (string)((object[])objectValue)[1];
				pbsuserInfo.licenseNumber = (string)((object[])objectValue)[2];
				result = pbsuserInfo;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				result = new VELVATIXLicManager.VELVATIXUserInfo();
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// Decrypted again on every read; nothing is cached.
		/// </summary>
		public string SellerKey
		{
			get
			{
				return VELVATIXLicManager.CryptoHelper.DecryptString("mmEOwsxE244=");
			}
		}

		public static bool IsExistVELVATIXDll()
		{
			return File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, VELVATIXLicManager.keyDllName));
		}

		/// <summary>
		/// Default is CommonApplicationData combined with two decrypted folder names. If a settings
		/// XML file exists there, the name attribute of root/path replaces that default. A missing
		/// root element or attribute throws, is caught, and leaves the default in place.
		/// </summary>
		private static string GetLicFileDir()
		{
			string text = VELVATIXLicManager.CryptoHelper.DecryptString(Convert.ToString((char)174) + Convert.ToString((char)217) + Convert.ToString((char)177) + Convert.ToString((char)109) + Convert.ToString((char)87));
			string text2 = VELVATIXLicManager.CryptoHelper.DecryptString("2n1oLIDicEs=");
			string text3 = VELVATIXLicManager.CryptoHelper.DecryptString("hYqeUPnofFbYDQW3BuiJQAKpXPwrml5dAULuWWF7kR3qpOUDlYo/bc1EaJTNyIIl");
			string text4 = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), text), text2);
			string path = Path.Combine(text4, text3);
			if (File.Exists(path))
			{
				try
				{
					XmlDocument xmlDocument = new XmlDocument();
					xmlDocument.Load(path);
					XmlNode xmlElement = xmlDocument.SelectSingleNode("root").SelectSingleNode("path");
					if (xmlElement != null)
					{
						text4 = xmlElement.Attributes.GetNamedItem("name").Value;
					}
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					ProjectData.ClearProjectError();
				}
			}
			return text4;
		}

		public static string EncryptString(string input)
		{
			return VELVATIXLicManager.CryptoHelper.EncryptString(input);
		}

		public static string DecryptString(string input)
		{
			return VELVATIXLicManager.CryptoHelper.DecryptString(input);
		}

		private string keyDll;

		private string keyIPBSSpecial;

		private string keyGetReleaseInfo;

		private string keyGetUserInfo;

		private string keyInitialize;

		private string keyLicFileName;

		/// <summary>
		/// Decrypts the same ciphertext as keyLicFileName. Because it is static, it is ready before
		/// any instance exists, which IsExistVELVATIXDll relies on.
		/// </summary>
		private static string keyDllName = VELVATIXLicManager.CryptoHelper.DecryptString("azrHIxtI22KIL4w1JUiRAQ==");

		/// <summary>
		/// These three statics are written only by Load and are read by the instance methods.
		/// </summary>
		private static Assembly assDll = null;

		private static object instanceVELVATIX = null;

		private static Type typeVELVATIX = null;

		/// <summary>
		/// Uses DES with a fixed key and IV, UTF-8 text and Base64 transport. Both methods return
		/// an empty string instead of throwing, for example on bad Base64 or padding.
		/// </summary>
		private class CryptoHelper
		{
			public static string EncryptString(string input)
			{
				string result;
				try
				{
					ICryptoTransform cryptoTransform = new DESCryptoServiceProvider().CreateEncryptor(VELVATIXLicManager.CryptoHelper.key, VELVATIXLicManager.CryptoHelper.iv);
					byte[] bytes = Encoding.UTF8.GetBytes(input);
					result = Convert.ToBase64String(cryptoTransform.TransformFinalBlock(bytes, 0, bytes.Length));
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					ProjectData.ClearProjectError();
					result = string.Empty;
				}
				return result;
			}

			public static string DecryptString(string input)
			{
				string result;
				try
				{
					ICryptoTransform cryptoTransform = new DESCryptoServiceProvider().CreateDecryptor(VELVATIXLicManager.CryptoHelper.key, VELVATIXLicManager.CryptoHelper.iv);
					byte[] array = Convert.FromBase64String(input);
					byte[] bytes = cryptoTransform.TransformFinalBlock(array, 0, array.Length);
					result = Encoding.UTF8.GetString(bytes);
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					ProjectData.ClearProjectError();
					result = string.Empty;
				}
				return result;
			}

			private static byte[] key = Encoding.UTF8.GetBytes("CHANGEME");

			/// <summary>
			/// Eight bytes, matching the DES block size that the IV must have.
			/// </summary>
			private static byte[] iv = new byte[]
			{
				2,
				63,
				9,
				36,
				235,
				174,
				78,
				12
			};
		}

		internal class VELVATIXReleaseInfo
		{
			/// <summary>
			/// These defaults are what callers receive on failure: today's date, both flags false,
			/// a null version and an empty message.
			/// </summary>
			public VELVATIXReleaseInfo()
			{
				this.isOptionEnabled = false;
				this.expirationDate = DateTime.Today;
				this.isEnabled = false;
				this.version = null;
				this.error = 0;
				this.errorMsg = string.Empty;
			}
		
			public bool isOptionEnabled;

			public DateTime expirationDate;

			public bool isEnabled;

			public Version version;

			/// <summary>
			/// 0 unless the licensing member reports otherwise; 1 is also set when the reflection
			/// call itself fails.
			/// </summary>
			public int error;

			public string errorMsg;
		}

		internal class VELVATIXUserInfo
		{
			/// <summary>
			/// Empty strings rather than null, so callers see empty fields when GetUserInfo fails.
			/// </summary>
			public VELVATIXUserInfo()
			{
				this.userName = string.Empty;
				this.userNumber = string.Empty;
				this.licenseNumber = string.Empty;
			}

			public string userName;

			public string userNumber;

			public string licenseNumber;
		}
	}
}
