/*
 * A serializable bar property set adds a cross-section type and flange, web and wall thickness to
 * the base bar properties, and builds the beam node from them. The thickness setters also write to
 * the node parameter of the same name when it exists. Values move through the copy constructor,
 * the serialization keys and the dialog CopyValuesTo/CopyValuesFrom pair, which copy base values
 * first. CreateCrossSection takes the length from the current node's center page and replaces
 * Bough with a new beam node shaped by crossSecType.
 */
namespace DortaRo.Elements.BarElements
{
  using System;

  using System.Runtime.Serialization;
  using System.Xml.Serialization;

  using Brivelin.CyAEC;
  using Brivelin.CyCore;
  using Brivelin.CyCore.Tools;
  using Brivelin.CyCore.Collections;
  using Brivelin.CyGUI;
  using Brivelin.CyGUI.Base;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Geo3D;
  using Brivelin.CyMath.Collections;
  using Brivelin.CyNcStruct;
  using Brivelin.CyNcStruct.CAM;
  using Brivelin.PrilaZo;

  using global::DortaRo.Common;
  using global::DortaRo.Elements;

  [Serializable()]
  public class BarBaseProperties : BarNcBaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
  {
    private eBarCrossSectionType crossSecType;
    private double wallThickness;
    /// <summary>
    /// Flange and web default to 0.01, while wall thickness and crossSecType start at their type
    /// defaults.
    /// </summary>
    private double flangeThickness = 1.0e-2;
    private double webThickness = 1.0e-2;

    public BarBaseProperties(Type baseObjectType, int subType, bool createDefaultMaterials)
      : base(baseObjectType, subType, createDefaultMaterials)
    {
    }

    public BarBaseProperties(BarBaseProperties source)
    : base(source)
    {
      this.crossSecType = source.crossSecType;
      this.flangeThickness = source.flangeThickness;
      this.webThickness = source.webThickness;
      this.wallThickness = source.wallThickness;
    }

    /// <summary>
    /// This overload copies none of this class's fields, so they keep their defaults.
    /// </summary>
    public BarBaseProperties(BarBaseProperties source, NcNode ncNode)
    : base(source, ncNode)
    {
    }

    protected BarBaseProperties(
    SerializationInfo info, StreamingContext context)
    : base(info, context)
    {
      // If a key is missing, the remaining reads are skipped: a stream without WebThickness keeps
      // the read crossSecType and flange value, web stays 0.01 and wall stays 0.
      try
      {
        this.crossSecType = (eBarCrossSectionType)info.GetValue("CrossSecType", typeof(eBarCrossSectionType));
        this.flangeThickness = (double)info.GetValue("FlangeThickness", typeof(double));
        this.webThickness = (double)info.GetValue("WebThickness", typeof(double));
        this.wallThickness = (double)info.GetValue("WallThickness", typeof(double));
      }
      catch { }
    }

    public eBarCrossSectionType CrossSecType
    {
      get { return this.crossSecType; }
      set { this.crossSecType = value; }
    }

    public double FlangeThickness
    {
      get { return this.flangeThickness; }
      set
      {
        // Requires mNode; the parameter is updated only if the node already defines it.
        if (this.mNode.Parameter.Find("flangeThickness") != null)
        {
          this.mNode.SetParaDouble("flangeThickness", value);
        }
        this.flangeThickness = value;
      }
    }
    public double WebThickness
    {
      get { return this.webThickness; }
      set
      {
        if (this.mNode.Parameter.Find("webThickness") != null)
        {
          this.mNode.SetParaDouble("webThickness", value);
        }
        this.webThickness = value;
      }
    }
    public double WallThickness
    {
      get { return this.wallThickness; }
      set
      {
        if (this.mNode.Parameter.Find("wallThickness") != null)
        {
          this.mNode.SetParaDouble("wallThickness", value);
        }
        this.wallThickness = value;
      }
    }

    public override void GetObjectData(
    SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);

      // These keys must match those read by the serialization constructor.
      info.AddValue("CrossSecType", this.crossSecType);
      info.AddValue("FlangeThickness", this.flangeThickness);
      info.AddValue("WebThickness", this.webThickness);
      info.AddValue("WallThickness", this.wallThickness);
    }

    public override object Clone()
    {
      return new BarBaseProperties(this);
    }

    private static void CopyValues(BarBaseProperties source, BarBaseProperties destination)
    {
      destination.crossSecType = source.crossSecType;
      // Unlike the copy constructor, this goes through the setters, so the destination's node
      // parameters are updated as well.
      destination.WebThickness = source.WebThickness;
      destination.FlangeThickness = source.FlangeThickness;
      destination.WallThickness = source.WallThickness;

    }

    public override void CopyValuesTo(CyDialogData destination)
    {
      if (destination == null)
      {
        throw new BaseArgumentNullException("destination");
      }
      // Copying onto itself does nothing.
      if (destination == this)
      {
        return;
      }

      BarBaseProperties cppArgs = destination as BarBaseProperties;
      if (cppArgs == null)
      {
        throw new BaseArgumentException("CWrongDialogData", "destination");
      }

      // Base values are copied first, then this class's fields.
      base.CopyValuesTo(destination);
      CopyValues(this, cppArgs);
    }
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

      BarBaseProperties cppArgs = source as BarBaseProperties;
      if (cppArgs == null)
      {
        throw new BaseArgumentException("CWrongDialogData", "source");
      }

      base.CopyValuesFrom(source);
      CopyValues(cppArgs, this);
    }

    public bool AddDialogPages(CyDialogPageArgs args)
    {
      // Both events receive the same event args, and the method always reports success.
      AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);
      FireAddingDialogPages(e);
      FireAddedDialogPages(e);
      return true;
    }

    /// <summary>
    /// erstellt cs im Modell. Dieser Formulierung zu Folge handelt es sich notwendigerweise um eine Methode der Modellklasse BarBaseProperties
    /// </summary>
    public void CreateCrossSection()
    {
      NcTree tree = this.Bough.GetParentTree() as NcTree;

      eRefPageTyp refPage = this.Bough.GetRefPage();

      // The bar length is the X size of the current node's center page.
      NcPage page = new NcPage(this.Bough, eRefPageTyp.eCenter, false);
      Matrix34 m34 = this.Bough.ComputeGlobalMatrix();
      double l = page.sizeX;
      CreateCrossSection(tree, m34, l);
    }

    public void CreateCrossSection(NcTree tree, Matrix34 m34, double lenX)
    {
      // AxisPosture: 0 := vertikal; 1 := horizontal; 2 := gerichtet
      switch (crossSecType)
      {
        case eBarCrossSectionType.ellipse:
          Bough = tree.Root.CreateBeamNodeEllipse(true, "", m34, eAxisPosture.gerichtet,
                  lenX, this.Width, this.Height, this.WallThickness, 12, 1);
          break;
        case eBarCrossSectionType.doubleT:
          Bough = tree.Root.CreateBeamNodeDoubleT(true, "", m34, eAxisPosture.gerichtet,
                  lenX, this.Width, this.Height, this.FlangeThickness,
                  this.WebThickness, 1);
          break;
        default:
          Bough = tree.Root.CreateBeamNode(true, "", m34, eAxisPosture.gerichtet,
                  lenX, this.Width, this.Height, 1);
          break;
      }
    }
  }
}
