/*
 * Holds the editable parameters of a bar in an NcNode beam node: length, width and height are
 * named parameters on that node and the name is the node's own name, while axis posture is kept in
 * a separate field. Instances start with default beam dimensions, are copied from another instance
 * by cloning its node and firing a create-box event, or are deserialized with the node under the
 * MasterNode key. ReadDefaults and WriteDefaults move these values between the node and a dialog
 * configuration category. For a dialog preview, a BarBaseElement is built from the properties and
 * its scene node is pushed into a BrivelinPreview widget, and two helpers translate between
 * cross-section reference point numbers and offsets of the first solid's origin.
 */
using System;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Drawing;
using Brivelin.CyNcStruct;
using Grammar = Brivelin.CyNcStruct.Grammar;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus.Elements.Common;
using AECEvents = Brivelin.AECPlus.AECEvents;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;

namespace DortaRo.Elements.BarElements
{
  [Serializable]
  /// <summary>
  /// Summary description for BarNcBaseProperties.
  /// </summary>
  public abstract class BarNcBaseProperties : ComponentBaseProperties, ICyDialogDefaultsProvider, ICloneable, ISerializable
  {
    /// <summary>
    /// Public flag carried along by every copy; this class only copies it.
    /// </summary>
    public bool lenXEditable;
    /// <summary>
    /// Axis posture lives here rather than on the node, so ReadDefaults and WriteDefaults handle it
    /// separately from the node parameters.
    /// </summary>
    protected eAxisPosture mAxisPosture;

    /// <summary>
    /// Beam node holding the dimension parameters and the name; Width, Height, Length and Name read
    /// and write through it and fall back to 0 or empty text when that fails.
    /// </summary>
    protected NcNode mNode;

    /// <summary>
    /// Preview widget supplied from outside; both preview methods do nothing while it is null.
    /// </summary>
    protected BrivelinPreview preview3D;
    /// <summary>
    /// Element built from these properties on the first preview call and reused afterwards.
    /// </summary>
    protected BarBaseElement previewObject;

    #region Create
    public BarNcBaseProperties(Type baseObjectType, int subType, bool createDefaultMaterials)
      : base(baseObjectType, subType)
    {
      // Default beam: identity matrix, centred posture, length 1.0, width 0.1 and height 0.2, the
      // same values ReadDefaults falls back to.
      Bough = new NcTree().Root.CreateBeamNode(true, "", new Matrix34(), eAxisPosture.eCenter, 1.0, 0.1, .2, 0x1);

      if (createDefaultMaterials)
      {
        CreateDefaultMaterials();
      }
    }

    /// <summary>
    /// Goes through the virtual CopyValuesFrom(CyDialogData), so the source node is cloned and the
    /// create-box event fires; because the call is virtual, a derived override runs here as well.
    /// </summary>
    public BarNcBaseProperties(BarNcBaseProperties source)
      : base(source)
    {
      CopyValuesFrom(source);
    }

    /// <summary>
    /// Copies only the flag, since copyMNode is false, and then takes as its node the result of
    /// adding ncNode as a client to the root of a new tree.
    /// </summary>
    public BarNcBaseProperties(BarNcBaseProperties source, NcNode ncNode)
      : base(source)
    {
      CopyValuesFrom(this, source, false);

      mNode = new NcTree().Root.AddClient(ncNode);
    }
    #endregion

    #region Copy
    /// <summary>
    /// Cloning gives the destination its own node, so later parameter edits do not reach the
    /// source; the create-box event carries the source node's box object. With copyMNode false or a
    /// null source node, the destination node is left as it was.
    /// </summary>
    private static void CopyValuesFrom(BarNcBaseProperties dest, BarNcBaseProperties src, bool copyMNode)
    {
      dest.lenXEditable = src.lenXEditable;

      if ((copyMNode) && (src.mNode != null))
      {
        dest.mNode = src.mNode.Clone() as NcNode;

        AECEvents.FireOnCreateBoxElement(dest, new Brivelin.AECPlus.AECEventArgs(src.mNode.boxObject));
      }
    }

    private static void CopyValuesFrom(BarNcBaseProperties dest, BarNcBaseProperties src)
    {
      CopyValuesFrom(dest, src, true);
    }


    #region ICloneable Members
    public abstract override object Clone();
    #endregion

    #region CyDialogData Members

    /// <summary>
    /// Copies this object into destination: null throws, copying to itself does nothing, base
    /// fields go first, then the flag and a cloned node.
    /// </summary>
    public override void CopyValuesTo(CyDialogData destination)
    {
      if (destination == null)
      {
        throw new BaseArgumentNullException("destination");
      }

      if (destination == this)
        return;

      // A destination of a different type yields null and is rejected by the null check.
      BarNcBaseProperties dest = destination as BarNcBaseProperties;
      if (dest == null)
      {
        throw new BaseArgumentException(Resources.Strings.badTypeExceptionString, "destination");
      }

      // Call CopyValuesTo in base class
      base.CopyValuesTo(destination);

      // Copy values
      BarNcBaseProperties.CopyValuesFrom(dest, this);
    }

    /// <summary>
    /// Mirror of CopyValuesTo with the roles swapped: null throws, self is a no-op and a source
    /// that is not BarNcBaseProperties throws before anything is copied.
    /// </summary>
    public override void CopyValuesFrom(CyDialogData source)
    {
      if (source == null)
      {
        throw new BaseArgumentNullException("source");
      }

      if (source == this)
        return;

      BarNcBaseProperties src = source as BarNcBaseProperties;
      if (src == null)
      {
        throw new BaseArgumentException(Resources.Strings.badTypeExceptionString, "source");
      }

      //  Call CopyValuesFrom in base class
      base.CopyValuesFrom(source);

      // Copy values
      BarNcBaseProperties.CopyValuesFrom(this, src);
    }
    #endregion

    #region serialization

    /// <summary>
    /// Only the node travels in the stream, under the MasterNode key that GetObjectData writes;
    /// axis posture and lenXEditable are not part of it.
    /// </summary>
    protected BarNcBaseProperties(SerializationInfo info, StreamingContext context) : base(info, context)
    {
      mNode = (NcNode)info.GetValue("MasterNode", typeof(NcNode));
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
      info.AddValue("MasterNode", mNode);
    }

    #endregion
    #endregion

    #region ICyDialogDefaultsProvider Members

    /// <summary>
    /// Loads width, height, length, name and posture from the category into the node and the
    /// posture field, using 0.1, 0.2, 1, empty text and the default posture whenever an option or
    /// its value is missing. Returns false only when there is no category, and then nothing is
    /// changed.
    /// </summary>
    public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      bool result = base.ReadDefaults(eventArgs);
      bool theResult = true;

      CyConfigCategory configCategory = eventArgs.ConfigCategory;
      if (configCategory != null)
      {
        // Values are unboxed straight to double, so a width option holding any other boxed type
        // throws here.
        CyConfigOption option = configCategory.Options[Grammar.WDT];
        if (null != option)
        {
          if (null != option.Value)
          {
            mNode.SetParaDouble(Grammar.WDT, (double)option.Value);
          }
          else
          {
            mNode.SetParaDouble(Grammar.WDT, .1);
          }
        }
        else
        {
          mNode.SetParaDouble(Grammar.WDT, .1);
        }
        option = configCategory.Options[Grammar.HGT];
        if ((null != option) && (null != option.Value))
        {
          mNode.SetParaDouble(Grammar.HGT, (double)option.Value);
        }
        else
        {
          mNode.SetParaDouble(Grammar.HGT, .2);
        }
        option = configCategory.Options[Grammar.LEN];
        if ((null != option) && (null != option.Value))
        {
          mNode.SetParaDouble(Grammar.LEN, (double)option.Value);
        }
        else
        {
          mNode.SetParaDouble(Grammar.LEN, 1);
        }
        option = configCategory.Options[Grammar.NAM];
        if ((null != option) && (null != option.Value))
        {
          mNode.Name = (string)option.Value;
        }
        else
        {
          mNode.Name = "";
        }
        option = configCategory.Options[Grammar.POS];
        // The stored value is cast to the enum, so it must hold an eAxisPosture or a boxed value
        // of its underlying type.
        if ((null != option) && (null != option.Value))
        {
          AxisPosture = (eAxisPosture)option.Value;
        }
        else
        {
          AxisPosture = default(eAxisPosture);
        }
      }
      else
      {
        theResult = false;
      }
      return theResult;
    }

    /// <summary>
    /// Writes the node values and the posture back into the category, looking each option up with
    /// the extra true argument. An option whose current value is null is left untouched, so only
    /// options that already hold a value are overwritten. Returns false only when there is no
    /// category.
    /// </summary>
    public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      bool result = base.WriteDefaults(eventArgs);
      bool theResult = true;

      CyConfigCategory configCategory = eventArgs.ConfigCategory;
      if (configCategory != null)
      {
        CyConfigOption option = configCategory.Options[Grammar.WDT, true];
        if (null != option)
        {
          if (null != option.Value)
          {
            option.Value = mNode.GetParaDouble(Grammar.WDT);
          }
        }
        option = configCategory.Options[Grammar.HGT, true];
        if (null != option)
        {
          if (null != option.Value)
          {
            option.Value = mNode.GetParaDouble(Grammar.HGT);
          }
        }
        option = configCategory.Options[Grammar.LEN, true];
        if (null != option)
        {
          if (null != option.Value)
          {
            option.Value = mNode.GetParaDouble(Grammar.LEN);
          }
        }
        option = configCategory.Options[Grammar.NAM, true];
        if (null != option)
        {
          if (null != option.Value)
          {
            option.Value = mNode.Name;
          }
        }
        option = configCategory.Options[Grammar.POS, true];
        if (null != option)
        {
          if (null != option.Value)
          {
            option.Value = AxisPosture;
          }
        }
      }
      else
      {
        theResult = false;
      }

      return theResult;
    }

    #endregion
    #region Preview
    #region Properties
    public BrivelinPreview Preview3D
    {
      get { return this.preview3D; }
      set { this.preview3D = value; }
    }

    public object PreviewObject
    {
      get
      { return this.previewObject; }
    }
    #endregion Properties

    /// <summary>
    /// Requires previewObject to be set; both callers create it before calling this.
    /// </summary>
    private ISceneNode CreateVisualizationObject()
    {
      return this.previewObject.CreateVisualizationObject();
    }

    /// <summary>
    /// Creates the preview element on first use and tags the widget with it, then clears the whole
    /// scene, adds a fresh visualization and calls ShowAll.
    /// </summary>
    public void CreatePreviewObject()
    {
      if (preview3D != null)
      {
        if (previewObject == null)
        {
          previewObject = new BarBaseElement(null, this);

          preview3D.Tag = this.previewObject;
        }

        preview3D.Scene.ClearScene();
        preview3D.Scene.AddObject(this.CreateVisualizationObject());
        preview3D.ShowAll();
      }
    }

    /// <summary>
    /// Like CreatePreviewObject, except that an existing preview element is updated in place
    /// through ApplyDataToObject with the dialog change and the widget is refreshed instead of
    /// shown. Any exception is caught and not rethrown.
    /// </summary>
    public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
    {
      try
      {
        if (preview3D != null)
        {
          if (null == this.previewObject)
          {
            previewObject = new BarBaseElement(null, this);
            preview3D.Tag = this.previewObject;
          }
          else
          {
            bool success = previewObject.ApplyDataToObject(this, eventArgs);
          }
          preview3D.Scene.ClearScene();
          preview3D.Scene.AddObject(this.CreateVisualizationObject());
          preview3D.Refresh();
        }
      }
      catch (Exception e)
      {
        e.ToString();
      }
    }

    private void HandleObjectPicked(object sender, IObjectPickedEventArgs e)
    {
    }

    private void HandleObjectDeselected(object sender, IObjectPickedEventArgs e)
    {
    }


    // contributes a vector to be added to mouse position in
    // order to shift position of crosssection from sectionpoint (see below) to
    // centerpoint of section
    // refPoint is predefined point of reference in the visual
    //   representation in 3D - see FormQuery Dialog graphic display
    // refPoint:
    // 0 ... center
    // 1 ... top/left
    // 2 ... bot/left
    // 3 ... top/right
    // 4 ... bot/right
    // 5 ... mid/left
    // 6 ... mid/right
    // 7 ... top/mid
    // 8 ... bot/mid
    public Vector3 GetCrosssectionCenterMovement(int refPoint)
    {
      // Offsets use half the width in y and half the height in z, with x always 0; width 0.1 and
      // height 0.2 give 0.05 and 0.1, so refPoint 1 yields (0, -0.05, 0.1). A refPoint outside 0
      // to 8 returns a default-constructed Vector3.
      double halfWidth = Width * 0.5;
      double halfHeight = Height * 0.5;

      switch (refPoint)
      {
        case 0:
          return new Vector3(0.0, 0.0, 0.0);
        case 1:
          return new Vector3(0.0, -halfWidth, halfHeight);
        case 2:
          return new Vector3(0.0, +halfWidth, +halfHeight);
        case 3:
          return new Vector3(0.0, +halfWidth, -halfHeight);
        case 4:
          return new Vector3(0.0, -halfWidth, -halfHeight);
        case 5:
          return new Vector3(0.0, 0.0, halfHeight);
        case 6:
          return new Vector3(0.0, +halfWidth, 0.0);
        case 7:
          return new Vector3(0.0, 0.0, -halfHeight);
        case 8:
          return new Vector3(0.0, -halfWidth, 0.0);
      }
      return new Vector3();
    }

    // to determine the refPoint of the beam graphics (see FormQuery dialog)
    // corresponding with the current position of MouseInput in SoWin3D widget
    // 0 ... center
    // 1 ... bot/left
    // 4 ... bot/right
    // 3 ... top/right
    // 2 ... top/left
    // 7 ... mid/top
    // 6 ... right/mid
    // 5 ... mid/bot
    // 8 ... left/mid
    public virtual bool GetCrosssectionInfo(out Int32 refPoint, out Matrix34 localAxisMatrix)
    {
      // refPoint stays -1 unless one of the comparisons below matches.
      refPoint = -1;
      localAxisMatrix = null;
      try
      {
        NcNode root = this.Bough;
        double epsilon = 1.0e-4;            // for matching equal
        double halfWidth = 0.5 * Width;
        double halfHeight = 0.5 * Height;
        Vector3 shift = new Vector3();            // contains position of shiftpoint

        // Only a brick, spline-sweep or ellipse first solid supplies the shift; for any other
        // solid type the shift keeps its initial new Vector3. An empty solid list throws and ends
        // in the catch.
        if (root.Solids[0] is SolidBrick)	    // if root (first) solid is box solid
        {
          shift = ((SolidBrick)root.Solids[0]).Matrix.Origin;
        }

        if (root.Solids[0] is SolidPolyAlongSpline)	    // if root (first) solid is spline solid
        {
          shift = ((SolidPolyAlongSpline)root.Solids[0]).Matrix.Origin;
        }

        if (root.Solids[0] is SolidEllipse)	    // if root (first) solid is ellipse solid
        {
          shift = ((SolidEllipse)root.Solids[0]).Matrix.Origin;
        }

        // Each check compares y and z with 0 or plus or minus half the width and height within
        // 1e-4, in sequence, and a later match overwrites an earlier one. With width 0.1, height
        // 0.2 and shift y 0.05, z 0.1, the test y = halfWidth, z = halfHeight matches and refPoint
        // becomes 4.
        if ((null != shift))
        {
          if (Util.NearEqual(shift.y, 0.0, epsilon))
          {
            if (Util.NearEqual(shift.z, 0.0, epsilon))
            {
              refPoint = 0;
            }
          }

          if (Util.NearEqual(shift.y, -halfWidth, epsilon))
          {
            if (Util.NearEqual(shift.z, -halfHeight, epsilon))
            {
              refPoint = 2;
            }
          }

          if (Util.NearEqual(shift.y, halfWidth, epsilon))
          {
            if (Util.NearEqual(shift.z, -halfHeight, epsilon))
            {
              refPoint = 1;
            }
          }

          if (Util.NearEqual(shift.y, halfWidth, epsilon))
          {
            if (Util.NearEqual(shift.z, halfHeight, epsilon))
            {
              refPoint = 4;
            }
          }

          if (Util.NearEqual(shift.y, -halfWidth, epsilon))
          {
            if (Util.NearEqual(shift.z, halfHeight, epsilon))
            {
              refPoint = 3;
            }
          }

          if (Util.NearEqual(shift.y, 0.0, epsilon))
          {
            if (Util.NearEqual(shift.z, -halfHeight, epsilon))
            {
              refPoint = 5;
            }
          }

          if (Util.NearEqual(shift.y, halfWidth, epsilon))
          {
            if (Util.NearEqual(shift.z, 0.0, epsilon))
            {
              refPoint = 8;
            }
          }

          if (Util.NearEqual(shift.y, 0.0, epsilon))
          {
            if (Util.NearEqual(shift.z, halfHeight, epsilon))
            {
              refPoint = 7;
            }
          }

          if (Util.NearEqual(shift.y, -halfWidth, epsilon))
          {
            if (Util.NearEqual(shift.z, 0.0, epsilon))
            {
              refPoint = 6;
            }
          }

          // The translation is built whether or not a reference point matched; only the return
          // value tells whether one did.
          localAxisMatrix = Matrix34.Translation(0.0, shift.y, shift.z);	// axismatrix with origin of sectionpoint

          return (refPoint >= 0);
        }
        return false;
      }
      catch (Exception e)
      {
        // The stack trace is logged and false is returned with refPoint -1 and a null matrix.
        Logging.Log(this, e.StackTrace, LoggingType.Error);

        return false;
      }
    }

    #endregion Preview
    public int Typ
    {
      // Returns the subtype passed in at construction.
      get { return subType; }
    }

    public NcNode Bough
    {
      get { return mNode; }
      set { mNode = value; }
    }

    // check whether box axis is polygonal:
    public bool WithCurvedAxis
    {
      // True only when the first solid is a spline sweep; a null node or an empty solid list ends
      // in the catch and gives false.
      get
      {
        try
        {
          if (this.Bough.Solids[0] is SolidPolyAlongSpline)	// if root (first) solid is spline solid
            return true;

          return false;
        }
        catch (Exception)
        {
          return false;
        }
      }
    }

    /// <summary>
    /// Parameter LEN on the node; a failing read is logged and yields 0.0, and a failing write is
    /// logged and dropped.
    /// </summary>
    public double Length
    {
      get
      {
        try
        {
          return mNode.GetParaDouble(Grammar.LEN);
        }
        catch (Exception ee)
        {
          Logging.Log(this, ee.StackTrace, LoggingType.Error);

          return 0.0;
        }
      }
      set
      {
        try
        {
          mNode.SetParaDouble(Grammar.LEN, value);
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
        }
      }
    }

    /// <summary>
    /// Parameter WDT on the node, with the same logging and 0.0 fallback as Length.
    /// </summary>
    public double Width
    {
      get
      {
        try
        {
          return mNode.GetParaDouble(Grammar.WDT);
        }
        catch (Exception eee)
        {
          Logging.Log(this, eee.StackTrace, LoggingType.Error);

          return 0.0;
        }
      }
      set
      {
        try
        {
          mNode.SetParaDouble(Grammar.WDT, value);
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
        }
      }
    }

    /// <summary>
    /// Parameter HGT on the node, with the same logging and 0.0 fallback as Length.
    /// </summary>
    public double Height
    {
      get
      {
        try
        {
          return mNode.GetParaDouble(Grammar.HGT);
        }
        catch (Exception eee)
        {
          Logging.Log(this, eee.StackTrace, LoggingType.Error);

          return 0.0;
        }
      }
      set
      {
        try
        {
          mNode.SetParaDouble(Grammar.HGT, value);
        }
        catch (Exception e)
        {
          Logging.Log(this, e.StackTrace, LoggingType.Error);
        }
      }
    }

    /// <summary>
    /// The node's own name; a failing read is logged and returns empty text.
    /// </summary>
    public string Name
    {
      get
      {
        try
        {
          return mNode.Name;
        }
        catch (Exception ee)
        {
          Logging.Log(this, ee.StackTrace, LoggingType.Error);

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
    /// The comment is stored as the node attribute "comment" together with the useInList flag; a
    /// failure is logged and dropped.
    /// </summary>
    public void SetComment(string value, bool useInList)
    {
      try
      {
        this.Bough.Attributes.SetValue("comment", value, useInList);
      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.Error);
      }
    }

    public bool GetComment(ref string comment, ref bool useInList)
    {
      try
      {
        // Returns the attribute lookup's own result, which fills the ref arguments.
        return this.Bough.Attributes.GetValue("comment", ref comment, ref useInList);
      }
      catch (Exception ee)
      {
        // On an exception the error is logged and true is returned.
        Logging.Log(this, ee.StackTrace, LoggingType.Error);

        return true;
      }
    }

    /// <summary>
    /// Plain field accessor; the value is not stored on the node, so serialization does not keep
    /// it.
    /// </summary>
    public eAxisPosture AxisPosture
    {
      get { return this.mAxisPosture; }
      set { this.mAxisPosture = value; }
    }

  } // end class BarNcBaseProperties
} // end namespace
