using System;
using System.IO;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;

using Brivelin.CyAEC.Elements.OpeningConstruction;


namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	/// <summary>
	/// Base class for the properties of opening constructions.
	/// </summary>
	[Serializable]
	public abstract class OpeningConstructionProperties : AECProperties, ICyDialogDefaultsProvider
	{
    #region Fields Of OpeningConstructionProperties
    /// <summary>
    /// Path of a construction file; when it exists and a loader matches its extension, its
    /// construction replaces the current one.
    /// </summary>
    protected string							constructionFile;

		protected Construction				construction;

		protected double							width;
		protected double							height;
		protected double							parapetHeight;
		protected bool								leftHinge;
		protected bool								autoElementFloorOffset;
		protected double							elementFloorOffset;

		/// <summary>
		/// Holds one texture transform per material; ValidateTexTransformations keeps the counts
		/// matched.
		/// </summary>
		protected BaseList <Transform3D>	texTransformations;

    #endregion

    #region Constructors and Destructors

    /// <summary>
    /// Constructor of the OpeningConstructionProperties class
    /// </summary>
    /// <param name="baseObjectType"></param>
    /// <param name="subType"></param>
    /// <param name="createDefaultConstruction"></param>
    public OpeningConstructionProperties(Type baseObjectType, 
																				 int subType, 
																				 bool createDefaultConstruction) 
			: base(baseObjectType, subType)
		{
			constructionFile = string.Empty;
	
			// Without a default construction an empty one is created, so construction is never
			// null after this constructor.
			if (createDefaultConstruction)
				construction = Construction.CreateDefaultConstruction();
			else 
				construction = new Construction();

			width						= 1.0;
			height					= 1.0;
			parapetHeight		= 0.9;
			leftHinge				= false;
			autoElementFloorOffset	= true;
			elementFloorOffset		= 0.0;

			texTransformations = new BaseList <Transform3D>(2);
		}


    /// <summary>
    /// Copy/Copy-Constructor. Copies all values from the source.
    /// </summary>
    public OpeningConstructionProperties(OpeningConstructionProperties source)
      :
      base(source)
    {
      //Param check:
      if(source == null)
        throw new BaseArgumentNullException("source");

      // An empty construction is created first because AssignValuesTo copies into the target's
      // construction rather than sharing the source's instance.
      construction = new Construction();
      texTransformations = new BaseList<Transform3D>(source.texTransformations.Count);

      source.AssignValuesTo(this);
    }


    /// <summary>
    /// Deserialization constructor.
    /// </summary>
    /// <param name="info">The SerializationInfo object holding the serialized data.</param>
    /// <param name="context">The StreamingContext object describing the serialization source.</param>
    protected OpeningConstructionProperties(SerializationInfo info, StreamingContext context) : base(info, context)
    {
      constructionFile = info.GetString("constructionFile");
      construction = (Construction)info.GetValue("construction", typeof(Construction));
      width = info.GetDouble("width");
      height = info.GetDouble("height");
      parapetHeight = info.GetDouble("parapetHeight");
      leftHinge = info.GetBoolean("leftHinge");
      autoElementFloorOffset = info.GetBoolean("autoElementFloorOffset");
      elementFloorOffset = info.GetDouble("elementFloorOffset");
      texTransformations = (BaseList<Transform3D>)info.GetValue("texTransformations", typeof(BaseList<Transform3D>));
    }

    #endregion

    #region Abstract Methods

    /// <summary>
    /// Gets or sets the construction file.
    /// </summary>
    public abstract string ConstructionFile
    {
      get;
      set;
    }

    /// <summary>
    /// Called to copy all values to a specific destination.
    /// </summary>
    /// <param name="destination">The destination of the value copy.</param>
    public override void CopyValuesTo(CyDialogData destination)
    {
      // Param check
      if (destination == null)
        throw new BaseArgumentNullException("destination");

      // Don't operate on ourselves.
      if (destination == this)
        return;

      OpeningConstructionProperties dest = destination as OpeningConstructionProperties;
      if (dest == null)
        throw new BaseArgumentException("invalid destination", "destination");

      // Call the base method.
      base.CopyValuesTo(destination);

      // Assign the values.
      this.AssignValuesTo(dest);
    }

    #endregion

    #region Methods

    //--------------------------------------------
    //
    // ICyDialogDefaultsProvider members
    //
    /// <summary>
    /// Called by the data manager when the provider should reread its defaults
    /// to get rid of any kind of dirty state.
    /// </summary>
    /// <param name="eventArgs">Context for the read defaults operation.</param>
    /// <returns>True if the defaults were actually read, false if for any reason the
    /// operation failed or was aborted.</returns>
    public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      CyConfigCategory category = eventArgs.ConfigCategory;

      if (category == null)
        return false;

      // Missing options or null values keep the current field values, so a partial configuration
      // only overrides what it contains.
      CyConfigOption option = category.Options["ConstructionFile"];
      if(option != null)
      {
        if(option.Value != null)
          constructionFile = ((string)option.Value);
      }
      option = category.Options["Width"];
      if(option != null)
      {
        if(option.Value != null)
          width = ((double)option.Value);
      }
      option = category.Options["Height"];
      if(option != null)
      {
        if(option.Value != null)
          height = ((double)option.Value);
      }
      option = category.Options["ParapetHeight"];
      if(option != null)
      {
        if(option.Value != null)
          parapetHeight = ((double)option.Value);
      }
      option = category.Options["LeftHinge"];
      if(option != null)
      {
        if(option.Value != null)
          leftHinge = ((bool)option.Value);
      }
      option = category.Options["AutoElementFloorOffset"];
      if(option != null)
      {
        if(option.Value != null)
          autoElementFloorOffset = ((bool)option.Value);
      }
      option = category.Options["ElementFloorOffset"];
      if(option != null)
      {
        if(option.Value != null)
          elementFloorOffset = ((double)option.Value);
      }

      // The construction from the file replaces the current one, but width and height are kept as
      // read from the defaults.
      LoadConstructionFile(false);

      return true;
    }

    /// <summary>
    /// Called by the data manager when the provider should save its current state
    /// as their new defaults.
    /// </summary>
    /// <param name="eventArgs">Context for the write defaults operation.</param>
    /// <returns>True if the write succeeded, otherwise false.</returns>
    public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      CyConfigCategory category = eventArgs.ConfigCategory;
      if (category == null)
        return (false);

      // The true argument makes the option if it is missing, so every value gets written.
      CyConfigOption option = category.Options["ConstructionFile", true];
      if(option != null)
      {
        option.Value = constructionFile;
      }//if!=null
      option = category.Options["Width", true];
      if(option != null)
      {
        option.Value = width;
      }//if!=null
      option = category.Options["Height", true];
      if(option != null)
      {
        option.Value = height;
      }//if!=null
      option = category.Options["ParapetHeight", true];
      if(option != null)
      {
        option.Value = parapetHeight;
      }//if!=null
      option = category.Options["LeftHinge", true];
      if(option != null)
      {
        option.Value = leftHinge;
      }//if!=null
      option = category.Options["AutoElementFloorOffset", true];
      if(option != null)
      {
        option.Value = autoElementFloorOffset;
      }//if!=null
      option = category.Options["ElementFloorOffset", true];
      if(option != null)
      {
        option.Value = elementFloorOffset;
      }//if!=null

      // The result reports only whether the configuration could be saved.
      return category.Configuration.PersistChanges();
    }

    /// <summary>
    /// ISerializable.GetObjectData implementation.
    /// </summary>
    /// <param name="info">The SerializationInfo object that's going to be filled.</param>
    /// <param name="context">The StreamingContext object describing the serialization target.</param>
    [System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter = true)]
    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      // Let our base impl do his work first.
      base.GetObjectData(info, context);

      info.AddValue("constructionFile", constructionFile);
      info.AddValue("construction", construction);
      info.AddValue("width", width);
      info.AddValue("height", height);
      info.AddValue("parapetHeight", parapetHeight);
      info.AddValue("leftHinge", leftHinge);
      info.AddValue("autoElementFloorOffset", autoElementFloorOffset);
      info.AddValue("elementFloorOffset", elementFloorOffset);
      info.AddValue("texTransformations", texTransformations);
    }

    /// <summary>
    ///  Method for all decendents to read a loaded constructionFile.
    /// </summary>
    /// <param name="useConstructionDimensions">Flag, wether to use loaded construction dimensions. If True width and height.</param>
    public void LoadConstructionFile(bool useConstructionDimensions)
    {
      // Each step that fails (no path, no file, no category, no loader or a null result) returns
      // silently and leaves the current construction.
      string file = ConstructionFile;

      if (string.IsNullOrEmpty(file) == true)
        return;

      if (File.Exists(file) == false)
        return;

      IFileTypeCategory category = IOManager.IOCategories[AECCategoryType.WindowConstructions];

      if (category == null)
        return;

      IConstructionLoader loader = category.IORegister.FindLoaderByExtension(file) as IConstructionLoader;

      if (loader == null)
        return;

      Construction newconstruction = loader.Load(file);

      if (newconstruction == null)
        return;

      // Assign construction.
      construction = newconstruction;

      // The opening size is taken from the loaded construction only when asked, otherwise the
      // user's size is kept.
      if (useConstructionDimensions)
      {
        width = construction.Width;
        height = construction.Height;
      }
    }


    /// <summary>
    /// Validate texture transformation elements. Fill list to every material available.
    /// </summary>
    /// <param name="sourceIndex">The source index for a transformation clone.</param>
    public void ValidateTexTransformations(int sourceIndex)
    {
      if (materials.Count == texTransformations.Count)
        return;

      // Surplus transforms are removed from the end, so each remaining transform keeps its
      // material position.
      if (texTransformations.Count > materials.Count)
      {
        texTransformations.RemoveRange(materials.Count,
            texTransformations.Count - materials.Count);
        return;
      }

      int texTransCount = materials.Count - texTransformations.Count;
      for (int i = 0; i < texTransCount; i++)
      {
        // New entries copy the transform at sourceIndex, if valid, so added materials keep its
        // texture alignment; otherwise a default transform is used.
        if (sourceIndex >= 0 && sourceIndex < texTransformations.Count)
          texTransformations.Add((Transform3D)texTransformations[sourceIndex].Clone());
        else
          texTransformations.Add(new Transform3D());
      }
    }

    /// <summary>
    /// Gets the Construction property.
    /// </summary>
    [AssignableProperty(typeof(ResourceHelper), "strConstruction", AssignablePropertyType.UiReadonly)]
    public Construction Construction
    {
      get { return construction; }
    }
    /// <summary>
    /// Returns the width of the construction.
    /// </summary>
    [AssignableProperty(typeof(ResourceHelper), "strWidth", AssignablePropertyType.Editable | AssignablePropertyType.UiVisible)]
    public double Width
    {
      get { return this.width; }
      set { this.width = value; }
    }

    /// <summary>
    /// Returns the height of the construction.
    /// </summary>
    [AssignableProperty(typeof(ResourceHelper), "strHeight", AssignablePropertyType.Editable | AssignablePropertyType.UiVisible)]
    public double Height
    {
      get { return this.height; }
      set { this.height = value; }
    }

    /// <summary>
    /// Returns the parapet height of this construction.
    /// </summary>
    [AssignableProperty(typeof(ResourceHelper), "strParapetHeight", AssignablePropertyType.Editable | AssignablePropertyType.UiVisible)]
    public double ParapetHeight
    {
      get { return this.parapetHeight; }
      set { this.parapetHeight = value; }
    }

    /// <summary>
    /// Returns wether hinges are available.
    /// </summary>
    public bool ChoosableHinge
    {
      get
      {
        // With no opening or contour the hinge stays choosable; only the single-leaf types allow
        // it.
        BaseOpening baseOpening = Parent as BaseOpening;

        if (baseOpening == null || baseOpening.ElementContour == null) return true;

        switch (baseOpening.ElementContour.ElementType)
        {
          case BaseOpeningObject.OpeningObjectType.SingleLeafLeftHinge:
          case BaseOpeningObject.OpeningObjectType.SingleLeafRightHinge:
            return true;
        }
        return false;
      }
    }

    /// <summary>
    /// Returns the left hinge flag for this object.
    /// </summary>
    [AssignableProperty(typeof(ResourceHelper), "strLeftHinge", AssignablePropertyType.Editable | AssignablePropertyType.UiVisible)]
    public bool LeftHinge
    {
      get { return this.leftHinge; }
      set { this.leftHinge = value; }
    }

    /// <summary>
    /// Returns the auto element floor offset flag for this object.
    /// </summary>
    [AssignableProperty(typeof(ResourceHelper), "strAutoElementFloorOffset", AssignablePropertyType.Editable | AssignablePropertyType.UiVisible)]
    public bool AutoElementFloorOffset
    {
      get { return this.autoElementFloorOffset; }
      set { this.autoElementFloorOffset = value; }
    }

    /// <summary>
    /// Returns the constant element floor offset for this object.
    /// </summary>
    [AssignableProperty(typeof(ResourceHelper), "strElementFloorOffset", AssignablePropertyType.Editable | AssignablePropertyType.UiVisible)]
    public double ElementFloorOffset
    {
      get { return this.elementFloorOffset; }
      set { this.elementFloorOffset = value; }
    }

    /// <summary>
    /// Gets the texture transformations.
    /// </summary>
    public BaseList<Transform3D> TexTransformations
    {
      get { return texTransformations; }
    }

    /// <summary>
    /// Moves every edge running in negative x (within 0.001 in y) parallel by -amount; the edges
    /// next to it follow the move.
    /// </summary>
    internal static void MoveProfile(Poly2 polygon, double amount)
		{
			if (polygon.EdgeCount < 1)
				return;


			Line2		edge = new Line2();

			for (int i = 0; i < polygon.EdgeCount; i++)
			{
				polygon.GetEdge(i, edge);


				// Check if edge is parallel to the profile.
				//
				// Note: dx<0 and dy=0 
				//				expresses a profile edge parallel to the left bounds.
				//				outline with smaller x.
				double dx = edge.p2.x - edge.p1.x;
				double dy = edge.p2.y - edge.p1.y;


				// We have to move parallel edges.
				// However, non parallel edges will therefore move in general.
				if 
				(
						dx < 0.0
					&&	Util.NearZero(dy, 0.001)
				)
				{
					bool result = polygon.MoveEdgeParallel(i, -amount);
				}
			}
		}


    private void AssignValuesTo(OpeningConstructionProperties target)
		{
			target.constructionFile					= constructionFile;
      target.construction.CopyValuesFrom(construction);
			target.width									= width;
			target.height								= height;
			target.parapetHeight							= parapetHeight;
			target.leftHinge								= leftHinge;
			target.autoElementFloorOffset				= autoElementFloorOffset;
			target.elementFloorOffset					= elementFloorOffset;

			// Transforms are copied into the target's own list, not shared by reference.
			texTransformations.CopyValuesTo(target.texTransformations);
		}

    #endregion
	}
}
