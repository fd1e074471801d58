/*
 * A cloneable, serializable holder for one flag, EnableAllViewMans. The copy constructor and Clone
 * copy the flag directly. CopyValuesTo hands off to the destination's virtual CopyValuesFrom, so a
 * derived type that overrides CopyValuesFrom extends copying in both directions. Serialization
 * writes and reads the flag under the same key expression.
 */
using System.Runtime.Serialization;

using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	[System.Serializable]
	public class FoilUpdateResult : System.ICloneable, System.Runtime.Serialization.ISerializable
	{
		private bool enableAllViewMans;

		public FoilUpdateResult(bool enableViewMans)
		{
			this.enableAllViewMans = enableViewMans;
		}

		public FoilUpdateResult(Brivelin.CyCore.FoilUpdateResult source)
		{
			if (source == null)
			{
				throw new Brivelin.PrilaZo.BaseArgumentNullException(A.UA.L(9099));
			}
			this.enableAllViewMans = source.enableAllViewMans;
		}

		protected FoilUpdateResult(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			this.enableAllViewMans = info.GetBoolean(A.UA.L(9349));
		}

		public virtual object Clone()
		{
			return new Brivelin.CyCore.FoilUpdateResult(this);
		}

		public virtual void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			info.AddValue(A.UA.L(9349), this.enableAllViewMans);
		}

		public bool EnableAllViewMans
		{
			get
			{
				return this.enableAllViewMans;
			}
			set
			{
				this.enableAllViewMans = value;
			}
		}

		public void CopyValuesTo(Brivelin.CyCore.FoilUpdateResult destination)
		{
			if (destination == null)
			{
				throw new Brivelin.PrilaZo.BaseArgumentNullException(A.UA.L(7558));
			}
			// Copying onto itself returns early.
			if (destination == this)
			{
				return;
			}
			// Runs the destination's own CopyValuesFrom, which can be an override in a derived
			// type.
			destination.CopyValuesFrom(this);
		}

		public virtual void CopyValuesFrom(Brivelin.CyCore.FoilUpdateResult source)
		{
			if (source == null)
			{
				throw new Brivelin.PrilaZo.BaseArgumentNullException(A.UA.L(9099));
			}
			if (source == this)
			{
				return;
			}
			this.enableAllViewMans = source.enableAllViewMans;
		}
	}
}
