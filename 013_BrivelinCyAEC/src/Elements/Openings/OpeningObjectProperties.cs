using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;

using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC.Elements.Openings
{
	/// <summary>	A opening base properties. </summary>

	[Serializable]
	public abstract class OpeningObjectProperties : AECProperties, ICyDialogDefaultsProvider
	{
		/// <summary>	Filename of the object. </summary>
		protected string objectFile;
		/// <summary>	The width. </summary>
		protected double width;
		/// <summary>	The height. </summary>
		protected double height;
		/// <summary>	Height of the parapet. </summary>
		protected double parapetHeight;
		/// <summary>	true to left hinge. </summary>
		protected bool leftHinge;
		/// <summary>	true to automatic element floor offset. </summary>
		protected bool autoElementFloorOffset;
		/// <summary>	The element floor offset. </summary>
		protected double elementFloorOffset;

		/// <summary>	Gets or sets the full pathname of the object file. </summary>
		///
		/// <value>	The full pathname of the object file. </value>

		public abstract string ObjectFile { get; set; }
	
		/// <summary>	Constructor. </summary>
		///
		/// <param name="baseObjectType">	Type of the base object. </param>
		/// <param name="subType">			Type of the sub. </param>

		public OpeningObjectProperties(Type baseObjectType, int subType)
			: base(baseObjectType, subType)
		{
			// New properties start as a 1 x 1 opening with a 0.9 parapet, a right-side hinge and
			// an automatic floor offset.
			objectFile = DefaultObjectFile;
			width = 1;
			height = 1;
			parapetHeight = 0.9;
			leftHinge = false;
			autoElementFloorOffset = true;
			elementFloorOffset = 0;
		}

		/// <summary>	Constructor, Creates a clone of source. </summary>
		///
		/// <exception cref="BaseArgumentNullException">	Thrown when source is null. </exception>
		///
		/// <param name="source">	Source for the. </param>

		public OpeningObjectProperties(OpeningObjectProperties source)
			: base(source)
		{
			// The base constructor runs before this check, so a null source reaches the base
			// first.
			if (source == null)
				throw new BaseArgumentNullException("source");

			// Copy the contents
			source.CopyValuesTo(this);
		}

		/// <summary>	Constructor, For Serialization. </summary>
		///
		/// <param name="info">	Serialization info. </param>
		/// <param name="context">	The source. </param>

		protected OpeningObjectProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			objectFile = (string)info.GetValue("objFile", typeof(string));
			// The stored object file path is normalised after loading, before anything else uses
			// it.
			BaseObject.ConvertToCaadOne(ref objectFile);
			width = (double)info.GetValue("Width", typeof(double));
			height = (double)info.GetValue("Height", typeof(double));
			parapetHeight = (double)info.GetValue("ParapetHeight", typeof(double));
			leftHinge = (bool)info.GetValue("LeftHinge", typeof(bool));
			autoElementFloorOffset = (bool)info.GetValue("AutoElementFloorOffset", typeof(bool));
			elementFloorOffset = (double)info.GetValue("ElementFloorOffset", typeof(double));
		}

		/// <summary>	Makes a deep copy of this object. </summary>
		///
		/// <exception cref="BaseArgumentNullException">	Thrown when the specified copy is null. </exception>
		///
		/// <param name="destination">	Destination for the copy. </param>

		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			// Copying onto itself is a no-op, which also keeps the base copy from running on the
			// same object.
			if (destination == this)
				return;

			var dest = destination as OpeningObjectProperties;

			if (dest == null)
				throw new BaseArgumentException("Must be (derived from) OpeningObjectProperties", "destination");

			// Call base class
			base.CopyValuesTo(destination);

			// Copy attributes
			CopyValuesTo(dest);
		}

		/// <summary>	Reads the defaults. </summary>
		///
		/// <param name="eventArgs">	Event information. </param>
		///
		/// <returns>	true if it succeeds, false if it fails. </returns>

		public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;

			// Without a config category nothing is read and the current values stay as they are.
			if (category == null) 
				return false;

			CyConfigOption option;

			option = category.Options["objFile"];

			// Missing or null options leave the field unchanged, so partial defaults only override
			// what they contain.
			if (option != null && option.Value != null)
				objectFile = (string) option.Value;

			option = category.Options["Width"];

			if (option != null && option.Value != null)
				width = (double) option.Value;

			option = category.Options["Height"];

			if (option != null && option.Value != null)
				height = (double) option.Value;

			option = category.Options["ParapetHeight"];

			if (option != null && option.Value != null)
				parapetHeight = (double) option.Value;

			option = category.Options["LeftHinge"];

			if (option != null && option.Value != null)
				leftHinge = (bool) option.Value;

			option = category.Options["AutoElementFloorOffset"];

			if (option != null && option.Value != null)
				autoElementFloorOffset = (bool)option.Value;

			option = category.Options["ElementFloorOffset"];

			if (option != null && option.Value != null)
				elementFloorOffset = (double)option.Value;

			return true;
		}

		/// <summary>	Writes the defaults. </summary>
		///
		/// <param name="eventArgs">	Event information. </param>
		///
		/// <returns>	true if it succeeds, false if it fails. </returns>

		public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;

			if (category == null) 
				return false;

			CyConfigOption option;

			// The second argument creates the option when it does not exist yet, so every field is
			// written.
			option = category.Options["objFile", true];

			if (option != null)
				option.Value = objectFile;

			option = category.Options["Width", true];

			if (option != null)
				option.Value = width;

			option = category.Options["Height", true];

			if (option != null)
				option.Value = height;

			option = category.Options["ParapetHeight", true];

			if (option != null)
				option.Value = parapetHeight;

			option = category.Options["LeftHinge", true];

			if (option != null)
				option.Value = leftHinge;

			option = category.Options["AutoElementFloorOffset", true];

			if (option != null)
				option.Value = autoElementFloorOffset;

			option = category.Options["ElementFloorOffset", true];

			if (option != null)
				option.Value = elementFloorOffset;

			// The result reports whether the configuration was saved, not only whether the options
			// were set.
			return category.Configuration.PersistChanges();
		}

		/// <summary>	Gets an object data. </summary>
		///
		/// <param name="info"> 	Serialization info. </param>
		/// <param name="context">	The source. </param>

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Call base class GetObjectdata
			base.GetObjectData(info, context);

			// add values
			info.AddValue("objFile", objectFile);
			// These keys must match the names read in the serialization constructor and in
			// ReadDefaults.
			info.AddValue("Width", width);
			info.AddValue("Height", height);
			info.AddValue("ParapetHeight", parapetHeight);
			info.AddValue("LeftHinge", leftHinge);
			info.AddValue("AutoElementFloorOffset", autoElementFloorOffset);
			info.AddValue("ElementFloorOffset", elementFloorOffset);
		}

		/// <summary>	Gets the full pathname of the default object file. </summary>
		///
		/// <value>	The full pathname of the default object file. </value>
		
		internal virtual string DefaultObjectFile
		{
			// The default file name comes from resources, so it follows the resource set in use.
			get { return string.Format("{0}", ResourceHelper.GetString("DefFile")); }
		}

		/// <summary>   Gets or sets the width. </summary>
		///
		/// <value>	The width. </value>

		[AssignableProperty(typeof(ResourceHelper), "strWidth", AssignablePropertyType.Length)]
		public double Width
		{
			get { return width; }
			set { width = value; }
		}

		/// <summary>   Gets or sets the height. </summary>
		///
		/// <value>	The height. </value>

		[AssignableProperty(typeof(ResourceHelper), "strHeight", AssignablePropertyType.Length)]
		public double Height
		{
			get { return height; }
			set { height = value; }
		}

		/// <summary>   Gets or sets the height of the parapet. </summary>
		///
		/// <value>	The height of the parapet. </value>

		[AssignableProperty(typeof(ResourceHelper), "strParapetHeight", AssignablePropertyType.Length)]
		public double ParapetHeight
		{
			get { return parapetHeight; }
			set { parapetHeight = value; }
		}

		/// <summary>   Gets a value indicating whether choosable hinge. </summary>
		///
		/// <value>	true if choosable hinge, false if not. </value>

		public bool ChoosableHinge { get
		{
			{
				// With no parent opening or no contour the hinge is treated as choosable.
				var parent = Parent as BaseOpening;
				if (parent != null)
				{
					// Only the two single-leaf types allow the hinge side to be chosen.
					if (parent.ElementContour != null)
						return parent.ElementContour.ElementType == BaseOpeningObject.OpeningObjectType.SingleLeafLeftHinge ||
						       parent.ElementContour.ElementType == BaseOpeningObject.OpeningObjectType.SingleLeafRightHinge;
				}
			}

			return true;
		}}

		/// <summary>   Gets or sets a value indicating whether the left hinge. </summary>
		///
		/// <value>	true if left hinge, false if not. </value>

		[AssignableProperty(typeof(ResourceHelper), "strLeftHinge", AssignablePropertyType.Length)]
		public bool LeftHinge
		{
			get { return leftHinge; }
			set { leftHinge = value; }
		}

		/// <summary>   Gets or sets a value indicating whether the automatic element floor offset. </summary>
		///
		/// <value>	true if automatic element floor offset, false if not. </value>

		[AssignableProperty(typeof(ResourceHelper), "strAutoElementFloorOffset", AssignablePropertyType.Length)]
		public bool AutoElementFloorOffset
		{
			get { return autoElementFloorOffset; }
			set { autoElementFloorOffset = value; }
		}

		/// <summary>   Gets or sets the element floor offset. </summary>
		///
		/// <value>	The element floor offset. </value>

		[AssignableProperty(typeof(ResourceHelper), "strElementFloorOffset", AssignablePropertyType.Length)]
		public double ElementFloorOffset
		{
			get { return elementFloorOffset; }
			set { elementFloorOffset = value; }
		}

		/// <summary>   Moves the horizontal edges running in negative x direction parallel by the given increment. </summary>
		///
		/// <param name="poly">		The polygon to modify. </param>
		/// <param name="dimPerimeter">	The increment. </param>

		internal static void EnlargeOpeningPolygon(Poly2 poly, double dimPerimeter)
		{
			// Nothing to do?
			if (poly.EdgeCount < 1)
				return;

			var edge = new Line2();

			double dx = 0, dy = 0;

			for (int ix = 0; ix < poly.EdgeCount; ix++)
			{
				// Get edge
				poly.GetEdge(ix, edge);

				// An edge counts as a horizontal edge running in negative X when dx is below zero
				// and |dy| is under 0.001, e.g. from (2,1) to (0,1.0005).
				dx = edge.p2.x - edge.p1.x;
				dy = edge.p2.y - edge.p1.y;

				// Only those edges move by the negative increment; all other edges keep their
				// place.
				if (dx < 0 && Util.NearZero(dy, 0.001))
				{
					// Move edge parallel by the negative increment
					bool ok = poly.MoveEdgeParallel(ix, -dimPerimeter);
				}
			}
		}

		/// <summary>	Copies the values to described by destination. </summary>
		///
		/// <param name="destination">	Destination for the copy. </param>

		private void CopyValuesTo(OpeningObjectProperties destination)
		{
			// The field list here must stay in step with the serialization and defaults members
			// when a field is added.
			destination.objectFile = objectFile;
			destination.width = width;
			destination.height = height;
			destination.parapetHeight = parapetHeight;
			destination.leftHinge = leftHinge;
			destination.autoElementFloorOffset = autoElementFloorOffset;
			destination.elementFloorOffset = elementFloorOffset;
		}
	}
}
