/*
 * Holds the settings of a U-value section element: its fill and line style, the list of material
 * layers with the inner and outer surface resistances, a U value that is either computed or
 * entered freely, a boundary-factor choice, arrow dimensions and two letterings. The copy
 * constructor, Clone and CopyValuesTo all go through copyPropertiesTo, so a new field must be
 * added there as well as in GetObjectData and the deserialization constructor. CalcUValue feeds
 * the layers into a Class_UWert calculator and stores the result in UValue. GetFx, GetFxName and
 * GetFxLongName look up the entry in PsiTherm.Boundary4108Table.Fxlist whose ComboIndex equals
 * FxTypeIndex.
 */
using System;
using System.Runtime.Serialization;
using System.Security.Permissions;

using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;

using Brivelin.MeltaBex;

using DLL_6946;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
  [Serializable]
  public class UValueSectionProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
  {
    private Filled2DType    filled2DType;
    private LineProperties  lineProps;
    private FillProperties  fillProps;

    /// <summary>
    /// The list object is created once and never replaced outside deserialization; copying fills it
    /// through CopyValuesFrom instead of sharing another instance's list.
    /// </summary>
    private readonly BaseList<UValueSectionLayer>  layerList  = new BaseList<UValueSectionLayer>();
    private double uValueLenght = 1;
    /// <summary>
    /// Used as the ComboIndex key when searching the boundary table in GetFx and the name getters.
    /// </summary>
    private int    fxTypeIndex = 1;
    /// <summary>
    /// Used as the factor only when the matching boundary entry has Id 0 or -1; otherwise the
    /// table's own Fx wins.
    /// </summary>
    private double fxValue = 1;

    private double  rsi;
    private double  rse;
    private bool    isFreeUValue = false;
    private double  uValue;
    /// <summary>
    /// Arrow dimensions read by GetArrowPolyLocationZero and LineLenght: offs is how far the shaft
    /// starts behind the origin, len1 is the shaft length and len2 the head length of the
    /// fixed-size arrow, w1 is the half shaft width and w2 is how far the head sticks out past the
    /// shaft on each side.
    /// </summary>
    private double   offs  = 0.040;
    private double   len1  = 0.050;
    private double   len2  = 0.150;
    private double   w1    = 0.050;
    private double   w2 = 0.025;
    private string  lettering = "q";
    private string  lettering2 = "i";

    #region Constructor's

    public UValueSectionProperties(Type baseObjectType, int subType)
      : base(baseObjectType, subType)
    {
      this.filled2DType = Filled2DType.JisauberfuellteFlaechen;
      this.lineProps = new LineProperties();
      this.fillProps = new FillProperties();
    }

    /// <summary>
    /// Line and fill properties are created fresh so that copyPropertiesTo copies values into them
    /// and the new instance shares no style objects with the source.
    /// </summary>
    public UValueSectionProperties(UValueSectionProperties source)
      : base(source)
    {
      this.lineProps = new LineProperties();
      this.fillProps = new FillProperties();
      source.copyPropertiesTo(this);
    }

    #endregion

    #region Properties

    public Filled2DType Filled2DType
    {
      get { return this.filled2DType; }
      set { this.filled2DType = value; }
    }
    public LineProperties LineProps
    {
      get { return this.lineProps; }
      set { this.lineProps = value; }
    }
    public FillProperties FillProps
    {
      get { return this.fillProps; }
      set { this.fillProps = value; }
    }

    public BaseList<UValueSectionLayer> LayerList
    {
      get { return this.layerList; }
    }
    public double Rsi
    {
      get { return this.rsi; }
      set { this.rsi = value; }
    }
    public double Rse
    {
      get { return this.rse; }
      set { this.rse = value; }
    }
    public bool IsFreeUValue
    {
      get { return this.isFreeUValue; }
      set { this.isFreeUValue = value; }
    }
    public double UValue
    {
      get { return this.uValue; }
      set { this.uValue = value; }
    }

    public double UValueLenght
    {
      get { return this.uValueLenght; }
      set { this.uValueLenght = value; }
    }
    public int FxTypeIndex
    {
      get { return this.fxTypeIndex; }
      set { this.fxTypeIndex = value; }
    }
    public double FxValue
    {
      get { return this.fxValue; }
      set { this.fxValue = value; }
    }
    public double Offs
    {
      get { return this.offs; }
      set { this.offs = value; }
    }
    public double Len1
    {
      get { return this.len1; }
      set { this.len1 = value; }
    }
    public double Len2
    {
      get { return this.len2; }
      set { this.len2 = value; }
    }
    public double W1
    {
      get { return this.w1; }
      set { this.w1 = value; }
    }
    public double W2
    {
      get { return this.w2; }
      set { this.w2 = value; }
    }
    public string Lettering
    {
      get { return this.lettering; }
      set { this.lettering = value; }
    }
    public string Lettering2
    {
      get { return this.lettering2; }
      set { this.lettering2 = value; }
    }
    


    #endregion

    /// <summary>
    /// Keys are read in separate try blocks, so data lacking newer keys still loads: a failing
    /// group keeps the field initializer values or sets the defaults in its catch. Within a group,
    /// values read before the failing key stay set, except where the catch resets the whole group.
    /// </summary>
    protected UValueSectionProperties(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      try
      {
        this.filled2DType = (Filled2DType)info.GetValue("Filled2DType", typeof(Filled2DType));
        this.lineProps = (LineProperties)info.GetValue("LineProps", typeof(LineProperties));
        this.fillProps = (FillProperties)info.GetValue("FillProps", typeof(FillProperties));
      }
      catch
      {
        // All three style values are reset together, even if some of them were read before the
        // failure.
        this.filled2DType = Filled2DType.JisauberfuellteFlaechen;
        this.lineProps = new LineProperties();
        this.fillProps = new FillProperties();
      }
      try
      {
        this.offs  = (double)info.GetValue("Offs",  typeof(double));
        this.len1  = (double)info.GetValue("Len1",  typeof(double));
        this.len2  = (double)info.GetValue("Len2",  typeof(double));
        this.w1    = (double)info.GetValue("W1",    typeof(double));
        this.w2    = (double)info.GetValue("W2",    typeof(double));
      }
      catch 
      {
      }
      try
      {
        this.layerList = (BaseList<UValueSectionLayer>)info.GetValue("LayerList",typeof(BaseList<UValueSectionLayer>));
        this.rsi  = (double)info.GetValue("Rsi" , typeof(double));
        this.rse  = (double)info.GetValue("Rse" , typeof(double));
        this.uValue = (double)info.GetValue("UValue", typeof(double));

      }
      catch
      {
      }
      try
      {
        this.uValueLenght = (double)info.GetValue("UValueLenght", typeof(double));
        this.lettering  = (string)info.GetValue("Lettering" , typeof(string));
      }
      catch
      {
        this.uValueLenght = 1;
        this.lettering = "q";
      }
      try
      {
        this.lettering2 = (string)info.GetValue("Lettering2", typeof(string));
      }
      catch
      {
        this.lettering2 = "i";
      }

      try
      {
        this.fxTypeIndex = (int)info.GetValue("fxTypeIndex", typeof(int));
        this.fxValue = (double)info.GetValue("fxValue", typeof(double));
      }
      catch
      {
        this.fxValue = 1.0;
        this.fxTypeIndex = 1;
      }
      try
      {
        this.isFreeUValue = (bool)info.GetValue("isFreeUValue", typeof(bool));
      }
      catch
      {
        this.isFreeUValue = false;
      }
    }


    #region ISerializable implementation

    /// <summary>
    /// Every key written here must match the names read by the deserialization constructor,
    /// including the lower-case fx and isFreeUValue keys.
    /// </summary>
    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
      info.AddValue("Filled2DType", this.filled2DType);
      info.AddValue("LineProps", this.lineProps);
      info.AddValue("FillProps", this.fillProps);
      info.AddValue("Offs", this.offs);
      info.AddValue("Len1", this.len1);
      info.AddValue("Len2", this.len2);
      info.AddValue("W1", this.w1);
      info.AddValue("W2", this.w2);
      info.AddValue("LayerList", this.layerList);
      info.AddValue("Rsi", this.rsi);
      info.AddValue("Rse", this.rse);
      info.AddValue("UValue", this.uValue);
      info.AddValue("UValueLenght", this.uValueLenght);
      info.AddValue("Lettering", this.lettering);
      info.AddValue("Lettering2", this.lettering2);
      info.AddValue("fxTypeIndex", this.fxTypeIndex);
      info.AddValue("fxValue", this.fxValue);
      info.AddValue("isFreeUValue", this.isFreeUValue);
    }

    #endregion

    #region ICloneable Member


    public override object Clone()
    {
      return new UValueSectionProperties(this);
    }

    #endregion

    #region override
    /// <summary>
    /// Existing materials are freed through DisposeVisuMaterials before the collection is cleared.
    /// Afterwards the element holds only the default material, or nothing if the database returns
    /// null.
    /// </summary>
    public override void CreateDefaultMaterials()
    {
      if (this.Materials != null)
      {
        if (this.Materials.Count > 0) 
        {
          this.Materials.DisposeVisuMaterials();
          this.Materials.Clear();
        }
      }
      AECMaterial material = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(@"MDefault"), false, true);
      if (material != null)
      {
        this.Materials.Add(material);
      }
    }
    #endregion


    #region CopyValuesTo
    private void copyPropertiesTo(UValueSectionProperties p)
    {
      p.filled2DType = this.filled2DType;
      this.lineProps.CopyValuesTo(p.lineProps);
      this.fillProps.CopyValuesTo(p.fillProps);

      p.offs  = this.offs;
      p.len1  = this.len1;
      p.len2  = this.len2;
      p.w1    = this.w1;
      p.w2    = this.w2;

      p.layerList.CopyValuesFrom(this.layerList);
      p.rsi   = this.rsi;
      p.rse = this.rse;
      p.uValue = this.uValue;
      p.uValueLenght = this.uValueLenght;

      p.lettering   = this.lettering;
      p.lettering2 = this.lettering2;

      p.fxValue     = this.fxValue;
      p.fxTypeIndex = this.fxTypeIndex;

      p.isFreeUValue = this.isFreeUValue;
    }

    /// <summary>
    /// Passing null throws, passing the instance itself does nothing, and any destination that is
    /// not a UValueSectionProperties throws. Otherwise the base values are copied first and then
    /// this class's own fields.
    /// </summary>
    public override void CopyValuesTo(CyDialogData destination)
    {
      if (destination == null)
      {
        throw new BaseArgumentNullException(@"destination");
      }
      if (destination == this)
      {
        return;
      }
      UValueSectionProperties props = destination as UValueSectionProperties;
      if (props == null)
      {
        throw new BaseArgumentException(Res.String.EX_Destination_parameter_must_be_of_type_0, @"destination");
      }
      base.CopyValuesTo(destination);
      copyPropertiesTo(props);
    }
    #endregion

    #region OnReconstructReferences
    /// <summary>
    /// Errors from the base reconstruction are logged as warnings and swallowed, so loading
    /// continues.
    /// </summary>
    public override void OnReconstructReferences()
    {
      try
      {
        base.OnReconstructReferences();
      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.Warning);
      }
    }
    #endregion

    #region ICyDialogPageProvider Member

    /// <summary>
    /// Both events are raised with the same arguments, adding before added, and the method always
    /// reports success.
    /// </summary>
    public bool AddDialogPages(CyDialogPageArgs args)
    {
      AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
      FireAddingDialogPages(eventArgs);
      FireAddedDialogPages(eventArgs);
      return true;
    }

    #endregion

    #region ICyDialogDefaultsProvider Member

    /// <summary>
    /// Returns true only when a config category is present and the line and fill defaults were
    /// read. An element without materials gets the default material whether or not the category
    /// exists. Any exception is logged and yields false.
    /// </summary>
    public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      try
      {
        bool result = false;

        if (eventArgs.ConfigCategory != null)
        {
          lineProps.ReadDefaults(eventArgs);
          bool changed = fillProps.ReadDefaults(eventArgs);
          result = true;
        }
        if (this.Materials.Count == 0)
        {          
          CreateDefaultMaterials();
        }

        return result;
      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.Warning);
        return false;
      }
    }
    /// <summary>
    /// Writes the line and fill defaults when a category is present. It returns false on every
    /// path.
    /// </summary>
    public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      try
      {
        if (eventArgs.ConfigCategory != null)
        {
          lineProps.WriteDefaults(eventArgs);
          fillProps.WriteDefaults(eventArgs);
        }

        return false;
      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.Warning);
        return false;
      }
    }

    /// <summary>
    /// Only component index 1 of the calculator is filled. Layers go to 1-based slots, so three
    /// layers occupy [1,1], [1,2] and [1,3]. Values are narrowed to float. On any exception the
    /// result is logged, false is returned and UValue keeps its previous value.
    /// </summary>
    public bool CalcUValue()
    {
      try
      {

        Class_UWert UwertCalc = new Class_UWert();
        UwertCalc.Clear();
        //B101 Selbststaendiges Bauteil mit bauteilflaechenbezogenen Wert der flaechigen Waermebrueckenwirkung
        UwertCalc.VB_Class_Anteil[1]  = 100;

        UwertCalc.VB_Class_RSI = (float)Rsi;
        UwertCalc.VB_Class_RSE = (float)Rse;
        int iLayer = 0; 
        for (int i = 0; i < this.LayerList.Count; i++)
        {
          // The counter is incremented before use, so the first layer lands in slot 1, not slot 0.
          ++iLayer;
          UValueSectionLayer layer = this.LayerList[i];
          //(Bauteil,Schicht)
          UwertCalc.VB_Class_BT_Dicke[1,iLayer]  = (float)layer.Thickness;
          UwertCalc.VB_Class_BT_Lambda[1,iLayer] = (float)layer.Material.ThermalConductivity;
        }
        UwertCalc.UWert_Berechnen();
        this.UValue = UwertCalc.VB_UWert;       

      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.Warning);
        return false;
      }
      return true;
    }

    /// <summary>
    /// Builds the text from "i" followed by the number, e.g. 3 gives "i3".
    /// </summary>
    public void SetLettering2(int num)
    {
      lettering2 = "i"+num.ToString();
    }

    /// <summary>
    /// Returns 1 when no table entry matches FxTypeIndex. Entries with Id 0 or -1 return the stored
    /// fxValue, and every other entry returns its table Fx.
    /// </summary>
    public double GetFx()
    {
      double val = 1;

      BoundaryFxEntry fx =PsiTherm.Boundary4108Table.Fxlist.Find(
                          delegate(BoundaryFxEntry f) { return f.ComboIndex == FxTypeIndex; }
                                  );
      if (fx != null) 
      {
        if (fx.Id == 0)
        {
          val = fxValue;
        }
        else if (fx.Id == -1)
        {
          val = fxValue;
        }
        else
        {
          val = fx.Fx;
        }
      }
      return val;
    }
    /// <summary>
    /// Returns the fixed placeholder text when no entry matches FxTypeIndex.
    /// </summary>
    public string GetFxName()
    {
      string name = @"ChangeMe";

      BoundaryFxEntry fx =PsiTherm.Boundary4108Table.Fxlist.Find(
                          delegate(BoundaryFxEntry f) { return f.ComboIndex == FxTypeIndex; }
                                  );
      if (fx != null) 
      {
        name = fx.ShortName;
      }
      return name;
    }
    /// <summary>
    /// Returns an empty string when no entry matches FxTypeIndex.
    /// </summary>
    public string GetFxLongName()
    {
      string name = "";

      BoundaryFxEntry fx =PsiTherm.Boundary4108Table.Fxlist.Find(
                          delegate(BoundaryFxEntry f) { return f.ComboIndex == FxTypeIndex; }
                                  );
      if (fx != null)
      {
        name = fx.LongName;
      }
      return name;
    }

    /// <summary>
    /// Builds a closed seven-point arrow along the x axis, symmetric about y = 0. Its tip lies at
    /// the requested length when that exceeds 1.01 × len2. Otherwise it uses the fixed size and
    /// ignores len.
    /// </summary>
    public Poly2 GetArrowPolyLocationZero(double len)
    {
      Poly2 p = new Poly2();
      
      // With the defaults the threshold is 1.01 × 0.150 = 0.1515. For len 0.5, width is 0.54 and
      // the head base sits at x = 0.39, with the shaft at y ±0.05, the head at ±0.075 and the tip
      // at (0.5, 0).
      if (len > (1.01 * len2))
      {
        double width = offs + len;
        int pi0 = p.Points.Add(new Vector2(-offs, -w1));
        int pi1 = p.Points.Add(new Vector2((width - len2), -w1));
        int pi2 = p.Points.Add(new Vector2((width - len2), -w1 - w2));
        int pi3 = p.Points.Add(new Vector2((len), 0.0));
        int pi4 = p.Points.Add(new Vector2((width - len2), w1 + w2));
        int pi5 = p.Points.Add(new Vector2((width - len2), w1));
        int pi6 = p.Points.Add(new Vector2(-offs, w1));

      }
      else
      {
        // Fixed arrow with the defaults: the shaft runs from -0.04 to 0.01, the head base is at
        // 0.01 and the tip is at 0.16.
        int pi0 = p.Points.Add(new Vector2(-offs, -w1));
        int pi1 = p.Points.Add(new Vector2(-offs + len1, -w1));
        int pi2 = p.Points.Add(new Vector2(-offs + len1, -w1 - w2));
        int pi3 = p.Points.Add(new Vector2(-offs + len1 + len2, 0.0));
        int pi4 = p.Points.Add(new Vector2(-offs + len1, w1 + w2));
        int pi5 = p.Points.Add(new Vector2(-offs + len1, w1));
        int pi6 = p.Points.Add(new Vector2(-offs , w1));
      }

      p.Closed = true;
      return p;
    }
    /// <summary>
    /// Sum of the fixed shaft and head lengths: 0.050 + 0.150 = 0.200 with the defaults. Unlike the
    /// arrow polygon, it does not include offs.
    /// </summary>
    public double LineLenght
    {
      get
      {
        return len1+len2;
      }
    }

    #endregion
  }
}
