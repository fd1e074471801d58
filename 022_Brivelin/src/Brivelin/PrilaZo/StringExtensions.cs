using System;
using System.Globalization;

namespace Brivelin.PrilaZo
{
	/// <summary>
	/// String helpers used by the file classes.
	/// </summary>
	internal static class StringExtensions
	{
		/// <summary>
		/// string.Format with the invariant culture.
		/// </summary>
		public static string FormatInvar(this string format, params object[] args)
		{
			return String.Format(CultureInfo.InvariantCulture, format, args);
		}
	}
}
