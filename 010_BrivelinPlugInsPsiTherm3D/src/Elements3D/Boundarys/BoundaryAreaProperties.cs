/*
 * Stores the settings of one boundary area in a single Boundary4108Entry owned by each instance.
 * The entry's type comes from the subtype at creation and is copied from a source entry in the
 * copy constructors. The entry is written and read under fixed serialization keys, and copied
 * between dialog data objects after the base values. Boundary areas are swept backwards by a fixed
 * depth, and their expand direction is +Z.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using DortaRo.Elements.SlabElements;


namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
	[Serializable]
	public class BoundaryAreaProperties : SlabNcBaseProperties, ICloneable,
										ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// Each instance gets its own entry, and copies fill it through CopyValuesFrom instead of
		/// taking the source's entry.
		/// </summary>
		private Boundary4108Entry data = new Boundary4108Entry();

		#region Implementation
		public BoundaryAreaProperties(Type baseObjectType, int subType, bool createDefaultMaterials)
			: base(baseObjectType, subType, createDefaultMaterials)
		{
			// The subtype number is cast directly to BoundaryType, so it selects the boundary
			// type.
			data.type = (BoundaryType)subType;
		}
		public BoundaryAreaProperties(BoundaryAreaProperties source)
			: base(source)
		{
			data.CopyValuesFrom(source.data);
		}
		public BoundaryAreaProperties(BoundaryAreaProperties source, NcNode ncNode)
			: base(source, ncNode)
		{
			data.CopyValuesFrom(source.data);
		}
		protected BoundaryAreaProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// A missing key or bad cast stops reading silently. Values read before the failure are
			// kept, and the rest stay at their defaults. psiTemp and fTemp are read under the keys
			// "writePsiTemp" and "writeFTemp", matching GetObjectData.
			try
			{
                data.type = (BoundaryType)info.GetValue("type", typeof(BoundaryType));
                data.name = (string)info.GetValue("name", typeof(string));
                data.name2 = (string)info.GetValue("name2", typeof(string));
                data.psiTemp = (double)info.GetValue("writePsiTemp", typeof(double));
                data.psiRs = (double)info.GetValue("psiRs", typeof(double));
                data.fTemp = (double)info.GetValue("writeFTemp", typeof(double));
                data.fRs = (double)info.GetValue("fRs", typeof(double));
                data.color = (Color)info.GetValue("color", typeof(Color));
                data.tableIndex = (int) info.GetValue("tableIndex", typeof (int));

			}
			catch
			{
			}
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("type", data.type);
            // The type is written a second time under "textureType", but the deserialization
            // constructor does not read that key.
            info.AddValue("textureType", data.type);
            info.AddValue("name", data.name);
            info.AddValue("name2", data.name2);
			info.AddValue("writePsiTemp", data.psiTemp);
			info.AddValue("psiRs", data.psiRs);
			info.AddValue("writeFTemp", data.fTemp);
			info.AddValue("fRs", data.fRs);
			info.AddValue("color", data.color);
			info.AddValue("tableIndex", data.tableIndex);
		}
		#endregion

		#region SlabProps override
		public override object Clone()
		{
			return new BoundaryAreaProperties(this);
		}

		#region DialogData CopyValues
		private static void CopyValues(BoundaryAreaProperties source, BoundaryAreaProperties destination, bool name2Changed)
		{
		}
		/// <summary>
		/// The destination comes first, which is the reverse of the three-argument overload.
		/// </summary>
		private static void CopyValues(BoundaryAreaProperties destination, BoundaryAreaProperties source)
		{
			destination.Data.CopyValuesFrom(source.Data);
		}

		public override void CopyValuesTo(CyDialogData destination)
		{
			// A null destination throws, and copying onto itself does nothing. Base values are
			// copied before the boundary entry.
			if (destination == null) throw new BaseArgumentNullException("destination");
			if (destination == this) return;
			// A destination of a different type yields null and is rejected by the null check.
			BoundaryAreaProperties props = destination as BoundaryAreaProperties;
			if (props == null)
			{
				throw new BaseArgumentException("strDestNotThisType", "destination");
			}
			base.CopyValuesTo(destination);
			CopyValues(props, this);
		}

		public override void CopyValuesFrom(CyDialogData source)
		{
			// Same rules as CopyValuesTo: null throws, self returns, and a foreign type throws
			// before anything is copied.
			if (source == null) throw new BaseArgumentNullException("source");
			if (source == this) return;

			var area = source as BoundaryAreaProperties;
			if (area == null)
			{
				throw new BaseArgumentException("strSrcNotThisType", "source");
			}

			base.CopyValuesFrom(source);
			CopyValues(this, area);

		}
		#endregion //DialogData CopyValues

		public bool AddDialogPages(CyDialogPageArgs args)
		{
			// Fires the adding event and then the added event with the same arguments, and reports
			// success in every case.
			var eventArgs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(eventArgs);
			FireAddedDialogPages(eventArgs);
			return true;
		}
		#endregion

		#region Boundary properties

		public BoundaryType BoundType
		{
			get
			{
				return data.type;
			}
		}

		public Color BoundColor
		{
			get
			{
				return data.color;
			}
		}

		public double PsiTemp
		{
			get
			{
				return data.psiTemp;
			}
		}
		public Boundary4108Entry Data
		{
			get
			{
				return data;
			}
		}

	    public int TableIndex
	    {
            get {return data.tableIndex;}
            set {data.tableIndex = value;}

	    }
		#endregion

		#region Öffenlichen Methoden
		/// <summary>
		/// Forces a backward sweep and ignores the thickness argument.
		/// </summary>
		public override Vector3 GetSweepVector(Matrix34 refPlaneMatrix, double thickness)
		{
			SweepDirection = eSlabSweepDirection.sweepBack;
            return base.GetSweepVector(refPlaneMatrix, 0.005); //0.005: Dummy-Wert
        }
		public Vector3 GetExpandVector()
        {
            return new Vector3(0, 0, 1);
        }
		
		#endregion
	}
}
