using System;
using Microsoft.Win32;

namespace Brivelin.PrilaZo.Win32
{
	/// <summary>
	/// Reads and writes the program's values under HKEY_CURRENT_USER\Software\Brivelin (language,
	/// temporary files). Read errors give the default value; write errors are logged.
	/// </summary>
	public sealed class RegistryAccess
	{
		/// <summary>
		/// The value that lists temporary files still to be deleted at the next start.
		/// </summary>
		public const string cREG_VALUE_TMPFILES = "TmpFiles";

		private const string cREG_KEY = @"Software\Brivelin";

		private RegistryAccess() {}

		public static string GetStringRegistryValue(string name, string defaultValue)
		{
			object value = GetValue(name);
			return (value != null) ? value.ToString() : defaultValue;
		}

		public static void SetStringRegistryValue(string name, string value)
		{
			SetValue(name, value, RegistryValueKind.String);
		}

		/// <summary>
		/// A stored value that is not a number gives the default value.
		/// </summary>
		public static int GetIntRegistryValue(string name, int defaultValue)
		{
			object value = GetValue(name);
			if (value is int)
				return (int)value;
			int result;
			if (value != null && int.TryParse(value.ToString(), out result))
				return result;
			return defaultValue;
		}

		public static void SetIntRegistryValue(string name, int value)
		{
			SetValue(name, value, RegistryValueKind.DWord);
		}

		/// <summary>
		/// Removes the named value; a missing value is not an error.
		/// </summary>
		public static void RemoveRegistryKey(string name)
		{
			try
			{
				using (RegistryKey key = Registry.CurrentUser.OpenSubKey(cREG_KEY, true))
				{
					if (key != null)
						key.DeleteValue(name, false);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, "RegistryAccess.RemoveRegistryKey", ex, LoggingType.ExceptionCaught);
			}
		}

		private static object GetValue(string name)
		{
			try
			{
				using (RegistryKey key = Registry.CurrentUser.OpenSubKey(cREG_KEY, false))
				{
					return (key != null) ? key.GetValue(name) : null;
				}
			}
			catch (Exception)
			{
				return null;
			}
		}

		private static void SetValue(string name, object value, RegistryValueKind kind)
		{
			try
			{
				using (RegistryKey key = Registry.CurrentUser.CreateSubKey(cREG_KEY))
				{
					key.SetValue(name, value, kind);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, "RegistryAccess.SetValue", ex, LoggingType.ExceptionCaught);
			}
		}
	}
}
