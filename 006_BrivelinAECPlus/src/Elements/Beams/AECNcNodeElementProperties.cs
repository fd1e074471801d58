/*
 * Holds the data for an abstract beam element's dialog: a single NcNode beam whose parameters back
 * the Length, Width, Height and Name properties. The constructors either build a fresh beam node
 * in a new NcTree or take data from an existing instance, and copy() moves values between
 * instances. ReadDefaults and WriteDefaults exchange the same five values with a configuration
 * category. A lazily created BaseNcBeam draws the node in an optional 3D preview.
 * GetCrosssectionCenterMovement and GetCrosssectionInfo use the same nine cross-section reference
 * points with opposite signs.
 */
namespace Brivelin.AECPlus.Elements.Beams
{
  using System;
  using System.Windows.Forms;
  using System.Runtime.Serialization;

  using Brivelin.CyCore;
  using Brivelin.CyMath;
  using Brivelin.PrilaZo;
  using Brivelin.CyGUI.Base;
  using Brivelin.CyNcStruct;
  using Brivelin.CyNcStruct.Solids;
  using Brivelin.MeltaBex.Public;
  using Brivelin.Preview;
  using Brivelin.PrilaZo.Attributes;
  using Brivelin.PrilaZo.Configuration;

  using Brivelin.AECPlus.Elements.Common;
  using ResourceHelper = Brivelin.AECPlus.ResourceHelper;

  [Serializable]
  public abstract class AECNcNodeElementProperties : ComponentBaseProperties, ICyDialogDefaultsProvider, ICloneable, ICyDialogPreviewProvider, ISerializable
  {
    /// <summary>
    /// Carried across by copy() in both its cloning and non-cloning forms.
    /// </summary>
    public bool lenXEditable;
    /// <summary>
    /// Stored on this object rather than on mNode, and exchanged with the configuration in
    /// ReadDefaults and WriteDefaults.
    /// </summary>
    protected eAxisPosture mAxisPosture;

    protected NcNode       mNode;
    protected Preview.BrivelinPreview preview3D;
    protected BaseNcBeam   previewObject;

    public abstract override object Clone();

    public AECNcNodeElementProperties(Type baseObjectType, int subType, bool createDefaultMaterials)
      : base(baseObjectType, subType)
    {
      // Each new instance gets its own tree, and the beam node is created under that tree's root.
      NcTree ncTree = new NcTree();
      mNode = ncTree.Root.CreateBeamNode(true, "", new Matrix34(), eAxisPosture.HORIZONTAL, 1.0, 0.1, 0.2, 1);

      if (createDefaultMaterials)
      {
        CreateDefaultMaterials();
      }
    }

    public AECNcNodeElementProperties(AECNcNodeElementProperties source)
      : base(source)
    {
      CopyValuesFrom(source);
    }

    /// <summary>
    /// Only lenXEditable comes from source, because copy() is called without cloning. The given
    /// node is attached as a client of a new tree's root, and mNode is set to the node that
    /// AddClient returns.
    /// </summary>
    public AECNcNodeElementProperties(AECNcNodeElementProperties source, NcNode ncNode)
      : base(source)
    {
      copy(this, source, false);
      NcTree ncTree = new NcTree();
      mNode = ncTree.Root.AddClient(ncNode);
    }

    /// <summary>
    /// Reads the "mNode" entry that GetObjectData writes, after the base class has restored its own
    /// data.
    /// </summary>
    protected AECNcNodeElementProperties(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      mNode = (NcNode)info.GetValue("mNode", typeof(NcNode));
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
      info.AddValue("mNode", mNode);
    }

    /// <summary>
    /// With doClone false, only lenXEditable is copied. With doClone true and a source node
    /// present, dest gets a clone of that node, and the create-box event is raised for dest with
    /// the source node's boxObject.
    /// </summary>
    private static void copy(AECNcNodeElementProperties dest, AECNcNodeElementProperties source, bool doClone)
    {
      dest.lenXEditable = source.lenXEditable;

      if (doClone)
      {
        if (source.mNode != null)
        {
          dest.mNode = source.mNode.Clone() as NcNode;
          AECEvents.FireOnCreateBoxElement(dest, new AECEventArgs(source.mNode.boxObject));
        }
      }
    }

    private static void copy(AECNcNodeElementProperties dest, AECNcNodeElementProperties source)
    {
      copy(dest, source, true);
    }

    /// <summary>
    /// The order of checks matters: a null destination throws, copying onto itself does nothing, a
    /// destination of any other type throws, and only then are the base values and this class's
    /// values copied.
    /// </summary>
    public override void CopyValuesTo(CyDialogData destination)
    {
      if (destination == null)
      {
        throw new BaseArgumentNullException("destination");
      }

      if (destination == this)
      {
        return;
      }

      // A destination of a different type yields null and is rejected by the null check.
      AECNcNodeElementProperties dest = destination as AECNcNodeElementProperties;
      if (dest == null)
      {
        throw new BaseArgumentException(Res.strInvalidAbstractProperties, "destination");
      }

      base.CopyValuesTo(destination);

      // The two-argument copy() always clones, so dest never shares this instance's node.
      copy(dest, this);
    }

    /// <summary>
    /// Applies the same checks as CopyValuesTo in the opposite direction, and also ends with a
    /// cloning copy() into this instance.
    /// </summary>
    public override void CopyValuesFrom(CyDialogData source)
    {
      if (source == null)
      {
        throw new BaseArgumentNullException("source");
      }

      if (source == this)
      {
        return;
      }

      AECNcNodeElementProperties src = source as AECNcNodeElementProperties;
      if (src == null)
      {
        throw new BaseArgumentException(Res.strInvalidAbstractProperties, "source");
      }

      base.CopyValuesFrom(source);

      copy(this, src);
    }

    /// <summary>
    /// Returns false only when the event carries no config category, and in that case the node is
    /// left unchanged. The result of the base call does not affect the return value.
    /// </summary>
    public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      base.ReadDefaults(eventArgs);
      bool ok = true;

      CyConfigCategory category = eventArgs.ConfigCategory;
      if (category != null)
      {
        CyConfigOption opt;

        // For each option, a missing option or a null value falls back to a fixed value: width
        // 0.1, height 0.2, length 1.0, an empty name, and the zero value of eAxisPosture.
        opt = category.Options[@"dTupfe"];
        if (opt != null && opt.Value != null)
        {
          // Unboxing with (double) needs a boxed double, so a value stored under any other type
          // throws InvalidCastException here.
          mNode.SetParaDouble("Cut-CSecWidthBottom", (double)opt.Value);
        }
        else
        {
          mNode.SetParaDouble("Cut-CSecWidthBottom", 0.1);
        }

        opt = category.Options[@"dTupol"];
        if (opt != null && opt.Value != null)
        {
          mNode.SetParaDouble("Cut-CSecHeightMiddle", (double)opt.Value);
        }
        else
        {
          mNode.SetParaDouble("Cut-CSecHeightMiddle", 0.2);
        }

        opt = category.Options[@"dLen"];
        if (opt != null && opt.Value != null)
        {
          mNode.SetParaDouble("Part-LenX", (double)opt.Value);
        }
        else
        {
          mNode.SetParaDouble("Part-LenX", 1.0);
        }

        opt = category.Options[@"sName"];
        if (opt != null && opt.Value != null)
        {
          mNode.Name = (string)opt.Value;
        }
        else
        {
          mNode.Name = "";
        }

        opt = category.Options[@"Axis_Posture"];
        if (opt != null && opt.Value != null)
        {
          this.AxisPosture = (eAxisPosture)opt.Value;
        }
        else
        {
          this.AxisPosture = default(eAxisPosture);
        }
      }
      else
      {
        ok = false;
      }

      return ok;
    }

    /// <summary>
    /// Options are fetched with the create flag, and the current value is written to each option,
    /// including a freshly created empty one.
    /// </summary>
    public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      // As in ReadDefaults, the base result is ignored, and false is returned only when there is
      // no category.
      base.WriteDefaults(eventArgs);
      bool ok = true;

      CyConfigCategory category = eventArgs.ConfigCategory;
      if (category != null)
      {
        CyConfigOption opt;

        opt = category.Options[@"dTupfe", true];
        if (opt != null)
        {
          opt.Value = mNode.GetParaDouble("Cut-CSecWidthBottom");
        }

        opt = category.Options[@"dTupol", true];
        if (opt != null)
        {
          opt.Value = mNode.GetParaDouble("Cut-CSecHeightMiddle");
        }

        opt = category.Options[@"dLen", true];
        if (opt != null)
        {
          opt.Value = mNode.GetParaDouble("Part-LenX");
        }

        opt = category.Options[@"sName", true];
        if (opt != null)
        {
          opt.Value = mNode.Name;
        }

        opt = category.Options[@"Axis_Posture", true];
        if (opt != null)
        {
          opt.Value = this.AxisPosture;
        }
      }
      else
      {
        ok = false;
      }

      return ok;
    }

    public Preview.BrivelinPreview Preview3D
    {
      get { return this.preview3D; }
      set
      {
        this.preview3D = value;
      }
    }

    public object PreviewObject
    {
      get { return this.previewObject; }
    }

    #region Arbeitsmethoden

    /// <summary>
    /// Needs previewObject to be set, so both callers create it first.
    /// </summary>
    private Brivelin.MeltaBex.Public.ISceneNode createPreviewScene()
    {
      return this.previewObject.CreateVisualizationObject();
    }

    /// <summary>
    /// Does nothing when no preview control has been assigned. Otherwise it builds the preview beam
    /// once, tags the control with it, replaces the scene with a fresh visualization and calls
    /// ShowAll.
    /// </summary>
    public void CreatePreviewObject()
    {
      if (this.preview3D != null)
      {
        if (this.previewObject == null)
        {
          this.previewObject = new BaseNcBeam(null, this);
          this.preview3D.Tag = this.previewObject;
        }
        this.preview3D.Scene.ClearScene();
        this.preview3D.Scene.AddObject(this.createPreviewScene());
        this.preview3D.ShowAll();
      }
    }

    /// <summary>
    /// When the preview beam is created on this call, ApplyDataToObject is skipped, because the new
    /// beam was just built from this instance. Any exception is caught and its text discarded, so
    /// callers never see a failure.
    /// </summary>
    public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
    {
      try
      {
        if (this.preview3D != null)
        {
          if (this.previewObject == null)
          {
            this.previewObject = new BaseNcBeam(null, this);
            this.preview3D.Tag = this.previewObject;
          }
          else
          {
            bool ok = this.previewObject.ApplyDataToObject((CyDialogData)this, eventArgs);
          }
          this.preview3D.Scene.ClearScene();
          this.preview3D.Scene.AddObject(this.createPreviewScene());
          this.preview3D.Refresh();
        }
      }
      catch (System.Exception e)
      {
        string str = e.ToString();
      }
    }

    void object_Selected(object sender, IObjectPickedEventArgs e)
    {
    }

    void object_Preselected(object sender, IObjectPickedEventArgs e)
    {
    }

    #endregion Arbeitsmethoden

    /// <summary>
    /// Gives the offset in the y/z cross-section plane for reference points 0 to 8, and unknown
    /// values fall back to 0. For example, with Width 0.1 and Height 0.2, refPoint 1 gives (0,
    /// -0.05, 0.1). GetCrosssectionInfo reports the same point when the first solid's origin is the
    /// negated offset, here (0, 0.05, -0.1).
    /// </summary>
    public Vector3 GetCrosssectionCenterMovement(int refPoint)
    {
      double w = Width*0.5;
      double h = Height*0.5;

      switch (refPoint)
      {
        case 0:
        default:
          return new Vector3(0, 0, 0);

        case 1:
          return new Vector3(0, -w, h);

        case 2:
          return new Vector3(0, w, h);

        case 3:
          return new Vector3(0, w, -h);

        case 4:
          return new Vector3(0, -w, -h);

        case 5:
          return new Vector3(0, 0, h);

        case 6:
          return new Vector3(0, w, 0);

        case 7:
          return new Vector3(0, 0, -h);

        case 8:
          return new Vector3(0, -w, 0);
      }
    }

    /// <summary>
    /// Sets refPoint to -1 and the matrix to null up front, so the out values are defined on every
    /// return path, including the exception path.
    /// </summary>
    public virtual bool GetCrosssectionInfo(out int refPoint, out Matrix34 localAxisMatrix)
    {
      refPoint = -1;
      localAxisMatrix = null;

      try
      {
        SolidBrick solidBrick;

        // Only a SolidBrick as the first solid is recognized, and any other solid returns false.
        solidBrick = mNode.Solids[0] as SolidBrick;
        if (solidBrick != null)
        {
          // All nine comparisons use this tolerance, and none of them is exclusive, so when
          // several match the last matching test decides. For example, with Width 0 the origin (0,
          // 0) matches refPoint 0, then 8, then 6, and 6 is returned.
          double epsilon = 0.0001;

          Vector3 origin = solidBrick.Matrix.Origin;

          double w = 0.5 * this.Width;
          double h = 0.5 * this.Height;

          if (Util.NearEqual(origin.y, 0.0, epsilon))
          {
            if (Util.NearEqual(origin.z, 0.0, epsilon))
            {
              refPoint = 0;
            }
          }

          if (Util.NearEqual(origin.y, -w, epsilon))
          {
            if (Util.NearEqual(origin.z, -h, epsilon))
            {
              refPoint = 2;
            }
          }
          if (Util.NearEqual(origin.y, w, epsilon))
          {
            if (Util.NearEqual(origin.z, -h, epsilon))
            {
              refPoint = 1;
            }
          }
          if (Util.NearEqual(origin.y, w, epsilon))
          {
            if (Util.NearEqual(origin.z, h, epsilon))
            {
              refPoint = 4;
            }
          }
          if (Util.NearEqual(origin.y, -w, epsilon))
          {
            if (Util.NearEqual(origin.z, h, epsilon))
            {
              refPoint = 3;
            }
          }

          if (Util.NearEqual(origin.y, 0.0, epsilon))
          {
            if (Util.NearEqual(origin.z, -h, epsilon))
            {
              refPoint = 5;
            }
          }
          if (Util.NearEqual(origin.y, w, epsilon))
          {
            if (Util.NearEqual(origin.z, 0.0, epsilon))
            {
              refPoint = 8;
            }
          }
          if (Util.NearEqual(origin.y, 0.0, epsilon))
          {
            if (Util.NearEqual(origin.z, h, epsilon))
            {
              refPoint = 7;
            }
          }
          if (Util.NearEqual(origin.y, -w, epsilon))
          {
            if (Util.NearEqual(origin.z, 0.0, epsilon))
            {
              refPoint = 6;
            }
          }

          // The matrix is assigned even when no reference point matched, but the return value is
          // then false.
          localAxisMatrix = Matrix34.Translation(0.0, origin.y, origin.z);
          return (refPoint >= 0);
        }
        return false;
      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.Error);
        return false;
      }
    }

    #region Getter / Setter

    public int Typ
    {
      // Returns the subType that was passed to the base constructor.
      get { return subType; }
    }

    public NcNode Bough
    {
      // The setter stores the given node as it is, without cloning it.
      get { return mNode; }
      set { mNode = value; }
    }

    /// <summary>
    /// True only when the first solid is a SolidPolyAlongSpline. Any exception, for example from
    /// reading Solids[0], yields false.
    /// </summary>
    public bool WithCurvedAxis
    {
      get
      {
        try
        {
          if (mNode.Solids[0] is SolidPolyAlongSpline)
          {
            return true;
          }
          return false;
        }
        catch
        {
          return false;
        }
      }
    }

    /// <summary>
    /// The Length, Width and Height properties use the same node parameters that ReadDefaults and
    /// WriteDefaults use. Their getters log an error and return 0.0 on failure, and their setters
    /// log the error and drop the value.
    /// </summary>
    public double Length
    {
      get
      {
        try
        {
          return mNode.GetParaDouble("Part-LenX");
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
          return 0.0;
        }
      }
      set
      {
        try
        {
          mNode.SetParaDouble("Part-LenX", value);
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
        }
      }
    }

    public double Width
    {
      get
      {
        try
        {
          return mNode.GetParaDouble("Cut-CSecWidthBottom");
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
          return 0.0;
        }
      }
      set
      {
        try
        {
          mNode.SetParaDouble("Cut-CSecWidthBottom", value);
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
        }
      }
    }

    public double Height
    {
      get
      {
        try
        {
          return mNode.GetParaDouble("Cut-CSecHeightMiddle");
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
          return 0.0;
        }
      }
      set
      {
        try
        {
          mNode.SetParaDouble("Cut-CSecHeightMiddle", value);
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
        }
      }
    }

    [AssignableProperty(typeof(ResourceHelper), @"strTransmitName", AssignablePropertyType.Comment)]
    public string Name
    {
      get
      {
        try
        {
          return mNode.Name;
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
          // Read failures are logged and reported as an empty name, which matches the fallback
          // value in ReadDefaults.
          return "";
        }
      }
      set
      {
        try
        {
          mNode.Name = value;
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
        }
      }
    }

    /// <summary>
    /// Stores the value and the list flag in the node's "Betonung" attribute, which is the same one
    /// GetComment reads.
    /// </summary>
    public void SetComment(string value, bool useInList)
    {
      try
      {
        this.mNode.Attributes.SetValue("Betonung", value, useInList);
      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.Error);
      }
    }

    /// <summary>
    /// Returns false when reading throws, so the comment and flag are not reported as filled in.
    /// </summary>
    public bool GetComment(ref string comment, ref bool useInList)
    {
      try
      {
        return this.mNode.Attributes.GetValue("Betonung", ref comment, ref useInList);
      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.Error);
        return false;
      }
    }

    /// <summary>
    /// A plain field accessor, with no link to the node's geometry.
    /// </summary>
    public eAxisPosture AxisPosture
    {
      get { return this.mAxisPosture; }
      set { this.mAxisPosture = value; }
    }

    #endregion Getter / Setter
  }
}
