using System;

namespace Brivelin.PrilaZo
{
	/// <summary>
	/// FlagSet's tests in the call form the parts use: value.AnyFlagsSet(flags).
	/// </summary>
	public static class FlagSetExtensions
	{
		/// <summary>
		/// True when at least one bit overlaps (as FlagSet.AnyFlagsSet).
		/// </summary>
		public static bool AnyFlagsSet(this int flagSet, int flags)
		{
			return FlagSet.AnyFlagsSet(flagSet, flags);
		}

		/// <summary>
		/// True when at least one bit of the flags is set in the enum value.
		/// </summary>
		public static bool AnyFlagsSet(this Enum flagSet, Enum flags)
		{
			return (Convert.ToInt64(flagSet) & Convert.ToInt64(flags)) != 0;
		}
	}
}
