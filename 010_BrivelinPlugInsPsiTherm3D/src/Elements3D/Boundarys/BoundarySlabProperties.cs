/*
 * Adds one serialized flag, IsDirectionVertical, to the slab properties of a boundary element. The
 * flag is written under "B-Direction-Vertical", and a missing key during reading leaves it false.
 * CopyValuesTo and CopyValuesFrom copy it both ways after the base data. Clone uses the copy
 * constructor.
 */
using System;

using System.Runtime.Serialization;


using DortaRo.Elements.SlabElements;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Geometry;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
	/// <summary>
	/// Properties of a slab-shaped boundary element.
	/// </summary>
	[Serializable()]
	public class BoundarySlabProperties : SlabNcBaseProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
        bool isDirectionVertical = false;
		public BoundarySlabProperties(Type baseObjectType, int subType, bool createDefaultMaterials)
			: base(baseObjectType, subType, createDefaultMaterials)
		{
		}

		/// <summary>
		/// The copy constructors pass only the source to the base and do not set
		/// isDirectionVertical here, so the flag keeps its field default of false in this
		/// constructor.
		/// </summary>
		public BoundarySlabProperties(BoundarySlabProperties source)
			: base(source)
		{
		}

		public BoundarySlabProperties(BoundarySlabProperties source, NcNode ncNode)
			: base(source, ncNode)
		{
		}

		protected BoundarySlabProperties(SerializationInfo info, StreamingContext context) :
				base (info, context)
		{
            // Older data without this key throws, and the empty catch keeps the default false.
            try { isDirectionVertical = (bool)info.GetValue("B-Direction-Vertical", typeof(bool)); }
			catch {}
		}


        public bool IsDirectionVertical
        {
            get { return isDirectionVertical; }
            set { isDirectionVertical = value; }
        }

		public override void  GetObjectData(SerializationInfo info, StreamingContext context)
		{
			 base.GetObjectData(info, context);
            // Written after the base data, under the same key the deserialization constructor
            // reads.
            info.AddValue("B-Direction-Vertical",isDirectionVertical);

		}
        #region ICloneable Members
        public override object Clone()
        {
            return new BoundarySlabProperties(this);
        }
        #endregion

		#region ICyDialogData Members

		private static void CopyFields(BoundarySlabProperties target, BoundarySlabProperties source)
		{

            target.isDirectionVertical = source.isDirectionVertical;

		}

		/// <summary>
		/// A null or wrong-typed destination throws; copying onto itself returns without doing
		/// anything.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new CyUtil.BaseArgumentNullException("destination");
			}

			if (destination == this)
				return;

			BoundarySlabProperties tgt = destination as BoundarySlabProperties;

			if (tgt == null)
			{
				throw new CyUtil.BaseArgumentException(ResourceHelper.GetString("CyCore.RefBaseObject.UI.IncorrectType"), "destination");
			}

			// Set the data of our base object.
			base.CopyValuesTo(destination);

			CopyFields(tgt, this);
		}


		/// <summary>
		/// Mirrors CopyValuesTo with the roles swapped. The base values are copied first, then the
		/// flag is copied from src into this object.
		/// </summary>
		public override void CopyValuesFrom(CyDialogData source)
		{
			if (source == null)
			{
				throw new CyUtil.BaseArgumentNullException("source");
			}

			if (source == this)
				return;

			BoundarySlabProperties src = source as BoundarySlabProperties;

			if (src == null)
			{
				throw new CyUtil.BaseArgumentException(ResourceHelper.GetString("CyCore.RefBaseObject.UI.IncorrectType"), "source");
			}

			// Set the data of our base object.
			base.CopyValuesFrom(source);

			CopyFields(this, src);

		}


		#endregion

		#region CyDialogPageProvider members

		/// <summary>
		/// Adds no pages itself; it raises the adding and added events with one shared argument
		/// object and returns true.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs addargs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(addargs);

			FireAddedDialogPages(addargs);

			return true;
		}

		#endregion


        public Vector3 GetExpandVector()
        {



            // Always returns the unit vector along the Z axis; the stored direction flag is not
            // read here.
            return new Vector3(0,0,1);
        }
	}
}
