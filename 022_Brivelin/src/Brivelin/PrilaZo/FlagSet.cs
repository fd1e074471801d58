/*
 * Static helpers that treat an integer as a bit set: they set and clear bits, and test whether
 * all, any or exactly the given bits are present. Each test or change has int and uint forms, and
 * AnyFlagsSet also has a byte form. The object form unboxes both arguments to int and calls the
 * int form. Any failure, such as a null or a boxed long, is wrapped in BaseInvalidCastException.
 */
using System;

namespace Brivelin.PrilaZo
{
	public sealed class FlagSet
	{
		private FlagSet( )
		{
		}

		#region Set Flag

		/// <summary>
		/// OR keeps every existing bit: 0b0101 with flags 0b0010 gives 0b0111.
		/// </summary>
		public static void SetFlag( ref int flagSet, int flags )
		{
			flagSet = flagSet | flags;
		}
		public static void SetFlag( ref uint flagSet, uint flags )
		{
			flagSet = flagSet | flags;
		}
		/// <summary>
		/// The reference receives a new boxed int only after both unboxings and the OR succeed, so
		/// on failure it keeps its old value.
		/// </summary>
		public static void SetFlag(ref object flagSet, object flags)
		{
			try
			{
				int flagSetInt = (int) flagSet;
				SetFlag(ref flagSetInt, (int) flags);
				flagSet = flagSetInt;
			}
			catch(Exception ex)
			{
				throw new BaseInvalidCastException("Flags must be of type Int32", ex);
			}
		}

		#endregion

		#region Remove Flag

		/// <summary>
		/// AND with the complement clears only the given bits: 0b0111 with flags 0b0010 gives
		/// 0b0101.
		/// </summary>
		public static void RemoveFlag( ref int flagSet, int flags )
		{
			flagSet = flagSet & ( ~flags );
		}
		public static void RemoveFlag( ref uint flagSet, uint flags )
		{
			flagSet = flagSet & ( ~flags );
		}
		public static void RemoveFlag(ref object flagSet, object flags)
		{
			try
			{
				int flagSetInt = (int) flagSet;
				RemoveFlag(ref flagSetInt, (int) flags);
				flagSet = flagSetInt;
			}
			catch(Exception ex)
			{
				throw new BaseInvalidCastException("Flags must be of type Int32", ex);
			}
		}

		#endregion

		#region Is All Flags Set

		/// <summary>
		/// 0b0111 against 0b0101 is true, but 0b0101 against 0b0011 is false. Flags 0 always gives
		/// true.
		/// </summary>
		public static bool AllFlagsSet(int flagSet, int flags)
		{
			return ( flagSet & flags ) == flags;
		}
		public static bool AllFlagsSet( uint flagSet, uint flags )
		{
			return ( flagSet & flags ) == flags;
		}
		public static bool AllFlagsSet(object flagSet, object flags)
		{
			try
			{
				return AllFlagsSet( (int) flagSet, (int) flags );
			}
			catch(Exception ex)
			{
				throw new BaseInvalidCastException("Flags must be of type Int32", ex);
			}
		}

		#endregion

		#region Is Any Flag Set

		/// <summary>
		/// True when at least one bit is shared, so flags 0 always gives false.
		/// </summary>
		public static bool AnyFlagsSet( int flagSet, int flags )
		{
			return (flagSet & flags) != 0;
		}
		public static bool AnyFlagsSet(byte flagSet, byte flags)
		{
			return (flagSet & flags) != 0;
		}
		public static bool AnyFlagsSet( UInt32 flagSet, UInt32 flags )
		{
			return (flagSet & flags) != 0;
		}
		public static bool AnyFlagsSet(object flagSet, object flags)
		{
			try
			{
				return AnyFlagsSet( (int) flagSet, (int) flags );
			}
			catch(Exception ex)
			{
				throw new BaseInvalidCastException("Flags must be of type Int32", ex);
			}
		}

		#endregion

		#region Only Flags Set

		/// <summary>
		/// Plain equality, so extra bits in the set make it false.
		/// </summary>
		public static bool OnlyFlagsSet(int flagSet, int flags)
		{
			return ( flagSet == flags );
		}
		public static bool OnlyFlagsSet( uint flagSet, uint flags )
		{
			return ( flagSet == flags );
		}
		public static bool OnlyFlagsSet(object flagSet, object flags)
		{
			try
			{
				return OnlyFlagsSet( (int) flagSet, (int) flags );
			}
			catch(Exception ex)
			{
				throw new BaseInvalidCastException("Flags must be of type Int32", ex);
			}
		}
		#endregion
	}
}
