#region Using Directives

using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Elements.Layer;

using System.Runtime.Serialization;

#endregion

namespace Brivelin.CyAEC.Elements
{

	#region BaseLayer

	/// <summary>
	/// Representation of a single layer
	/// </summary>
	[Serializable]
	public class BaseLayer : System.ICloneable, ISerializable
	{
        #region Members

		/// <summary>
		/// Indicates if material is load bearing
		/// </summary>
		private bool loadBearing;

		/// <summary>
		/// Name of layer
		/// </summary>
		private string name;

		/// <summary>
		/// Width of layer
		/// </summary>
		private double width;

		/// <summary>
		/// Visual line properties
		/// </summary>
		private LineProperties separator;

		/// <summary>
		/// Visibility flag
		/// </summary>
		private bool visible;

		/// <summary>
		/// Unique identifier
		/// </summary>
		private Guid layerGuid;

		/// <summary>
		/// Index to current material
		/// </summary>
		private int layerIndex;

		/// <summary>
		/// Pointer to parent layout
		/// </summary>
		private BaseLayoutProperties parentLayout;

        #endregion

		#region Constructor/Destructor Stuff

		/// <summary>
		/// Default constructor
		/// </summary>
		public BaseLayer() {
			// Defaults: not load bearing, resource name, width 0.365, new separator, visible, new
			// Guid, no material index and no parent layout.
			loadBearing = false;
            name = ResourceHelper.GetString("strLayer");
			width = 0.365;
			separator = new LineProperties();
            visible = true;
			layerGuid = Guid.NewGuid();
			layerIndex = -1;
			parentLayout = null;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="loadBearing">true for load bearing layer</param>
		/// <param name="name">Name of layer</param>
		/// <param name="width">Width of layer</param>
		/// <param name="lineProperties">Line style</param>
		public BaseLayer(bool loadBearing, string name, double width, LineProperties lineProperties) {            
            this.loadBearing = loadBearing;
            this.name = name;
            this.width = width;
            this.separator = lineProperties;
            this.visible = true;
            this.layerGuid = Guid.NewGuid();
            // An index of -1 means no material, so Material returns null until LayerIndex is set.
            this.layerIndex = -1;
            this.parentLayout = null;
        }

		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="source">Source object to copy values from</param>
		public BaseLayer(BaseLayer source) {
			if (source == null)
				throw new BaseArgumentNullException("source", "Source object must not be null.");

			loadBearing = source.loadBearing;
			name = source.name;
			width = source.width;
			// The separator is cloned so the two layers do not share one LineProperties object.
			separator = (LineProperties)source.separator.Clone();
			visible = source.visible;
			// The copy keeps the source Guid, so Clone gives a layer with the same identity.
			layerGuid = source.layerGuid;
			layerIndex = source.layerIndex;
			// The parent layout is shared, so the copy reads materials from the same layout.
			parentLayout = source.parentLayout;
		}

		/// <summary>
		/// Serialization constructor
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		protected BaseLayer(SerializationInfo info,
							StreamingContext context) {
			// Only these six values are read. layerIndex and parentLayout are set again by the
			// owning list once it is deserialized (BaseLayerList.OnDeserialization).
			loadBearing = (bool)info.GetValue("LoadBearing", typeof(bool));
			name = (string)info.GetValue("Name", typeof(string));
			width = (double)info.GetValue("Width", typeof(double));
			separator = (LineProperties)info.GetValue("Separator", typeof(LineProperties));
			visible = (bool)info.GetValue("Visible", typeof(bool));
			layerGuid = (Guid)info.GetValue("LayerGuid", typeof(Guid));
		}

        #endregion

		#region Public Properties

		/// <summary>
		/// Gets or sets if material is load bearing
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strLoadBearing", AssignablePropertyType.ReadWrite)]
		public bool LoadBearing {
			get { return loadBearing; }
			set { loadBearing = value; }
		}
        
		/// <summary>
		/// Gets or sets name of layer
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strName", AssignablePropertyType.ReadWrite)]
		public string Name {
			get { return name; }
			set { name = value; }
		}

		/// <summary>
		/// Gets or sets width of layer
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strThickness", AssignablePropertyType.ReadWrite)]
		public double Width {
			get { return width; }
			set { width = value; }
		}

		/// <summary>
		/// Gets layer visual line properties
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strSeparator", AssignablePropertyType.None)]
		public LineProperties Separator {
			get { return separator; }
		}

		/// <summary>
		/// Gets or sets layer visibility.
		/// </summary>
		public bool Visible {
			get { return visible; }
			set { visible = value; }
		}

		/// <summary>
		/// Unique identifier
		/// </summary>
		public Guid LayerGuid {
			get { return layerGuid; }
		}

		/// <summary>
		/// Gets the material in the parent layout definition using
		/// the current index.
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strMaterial", AssignablePropertyType.Write)]
		public IAECMaterial Material
		{
			get
			{
				// Returns null when there is no parent layout or the index lies outside the
				// parent's material list.
				if (ParentLayout != null)
                    if (LayerIndex >= 0)
                        if (LayerIndex < ParentLayout.Materials.Count)
                            return ParentLayout.Materials[LayerIndex];

				return null;
			}
		}

		/// <summary>
		/// Gets or Sets material index of layer.
		/// NOTE: This code is NOT part of the public API and may change without notice!
		/// </summary>
		internal int LayerIndex {
			get { return layerIndex; }
			set { layerIndex = value; }
		}

		/// <summary>
		/// Gets or sets parent layout that owns this object
		/// NOTE: This code is NOT part of the public API and may change without notice!
		/// </summary>
		internal BaseLayoutProperties ParentLayout {
			get { return parentLayout; }
			set { parentLayout = value; }
		}

		#endregion
        
		#region Public Methods

        /// <summary>
		/// Copy values of this object to the destination object.
		/// </summary>
		/// <param name="destination">Copy values to this destination</param>
		public virtual void CopyValuesTo(BaseLayer destination) {
			if (destination == null)
				throw new BaseArgumentNullException("destination");
			// Copying a layer onto itself does nothing.
			if (destination == this)
				return;

			destination.CopyValuesFrom(this);
		}

		/// <summary>
		/// Copy values of source object to this object.
		/// </summary>
		/// <param name="source">Copy values from this source</param>
		public virtual void CopyValuesFrom(BaseLayer source) {
			if (source == null)
				throw new BaseArgumentNullException("source");
			if (source == this)
				return;

			// Only the visible values are copied. The Guid, material index and parent layout of
			// this layer stay as they are.
			loadBearing = source.loadBearing;
			name = source.name;
			width = source.width;
			// Values go into the existing separator object, so any reference already handed out by
			// Separator stays valid.
			separator.CopyValuesFrom(source.separator);
			visible = source.visible;
		}

		/// <summary>
		/// Object clone
		/// </summary>
		/// <returns>Copy of this object</returns>
		public object Clone() {
			return new BaseLayer(this);
		}

		/// <summary>
		/// Serialization method
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// BaseObject properties
			info.AddValue("LoadBearing", loadBearing);
			// These keys must match the ones read in the serialization constructor.
			info.AddValue("Name", name);
			info.AddValue("Width", width);
			info.AddValue("Separator", separator);
			info.AddValue("Visible", visible);
            info.AddValue("LayerGuid", layerGuid);
		}

		#endregion
	}

	#endregion
}
