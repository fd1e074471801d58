#region Using directives

using System;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

#endregion

namespace Brivelin.CyCore.V2D
{
	/// <summary>
	/// A list of text modifications in which null entries are ignored when added.
	/// </summary>
	[Serializable]
	public class V2DTextModificationList : BaseList<V2DTextModification>
	{
		#region Construction

		/// <summary>
		/// Initializes a new instance of the <see cref="V2DTextModificationList"/> class.
		/// </summary>
		public V2DTextModificationList()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="V2DTextModificationList"/> class.
		/// </summary>
		/// <param name="capacity"></param>
		public V2DTextModificationList(int capacity)
			: base(capacity)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="V2DTextModificationList"/> class.
		/// </summary>
		/// <param name="source">Source.</param>
		public V2DTextModificationList(V2DTextModificationList source)
			: base(source)
		{
		}

		#endregion // Construction

		#region Serialization

		/// <summary>
		/// Initializes a new instance of the <see cref="V2DTextModificationList"/> class.
		/// </summary>
		/// <param name="info">Info.</param>
		/// <param name="context">Context.</param>
		protected V2DTextModificationList(SerializationInfo info,
			StreamingContext context)
			: base(info, context)
		{
		}

		#endregion // Serialization

		#region Overrides

		/// <summary>
		/// Clone this instance.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			return new V2DTextModificationList(this);
		}

		/// <summary>
		/// Copy this instance.
		/// </summary>
		/// <returns></returns>
		public override object Copy()
		{
			// Copy makes a deep copy of the fields, while Clone goes through the copy constructor.
			V2DTextModificationList mods = new V2DTextModificationList(Count);
			DeepCopyFieldsTo(mods);
			return mods;
		}

		#endregion // Overrides

		/// <summary>
		/// Adds the specified modification.
		/// </summary>
		/// <param name="modification">The modification.</param>
		public void Add(V2DTextModification modification)
		{
			// A null is dropped silently, so readers of the list usually see no null entries,
			// although callers still check for them.
			if (modification == null)
			{
				return;
			}
			base.Add(modification);
		}
	}
}
