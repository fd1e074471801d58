/*
 * Holds one set of show/hide flags for a printout picture, together with the bitmap kind the
 * picture is for and a display mode from 0 to 3. Flag sets come from a preset chosen by bitmap
 * kind, from binary serialization, from a copy of another instance, or from dialog defaults kept
 * under config keys prefixed with the kind's index, such as "Bmp3_". The display mode is not a
 * separate switch: whenever it is applied, it overrides the psiDetailElement, superElementPoly and
 * superElementRect flags. Because of that, code that sets the mode through the DisplayMode
 * property must do so after any direct writes to those three flags. The kind is stored as an index
 * from 0 to 6, and SetBitmapTypeFrom and GetBitmapTypeAsInt convert between the enum and that
 * index.
 */
using System;
using System.Diagnostics;
using System.Text;
using System.Runtime.Serialization;
using System.ComponentModel;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm.Utils;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.PlugIns.PsiTherm.Printout
{
   /// <summary>
   /// Serialized through the ISerializable pair formed by the SerializationInfo constructor and
   /// GetObjectData, so the key strings in both must stay identical. The class also copies itself
   /// through CyDialogData and keeps per-kind defaults through ICyDialogDefaultsProvider.
   /// </summary>
   [Serializable]
   public class PictureSettingProperties : AECProperties, ICloneable, ISerializable, ICyDialogDefaultsProvider, INotifyPropertyChanged
   {
      #region fields

      /// <summary>
      /// The first five flags start false and all the others start true. These initial values are
      /// what remain when deserialization stops part way, and for every field that a later step
      /// does not overwrite.
      /// </summary>
      private bool boundaryLegendElement;
      private bool materialLegendElement;
      private bool guideLine;
      private bool bText;
      private bool measure;
      /// <summary>
      /// The bitmap kind decides which preset ApplyWorksSettings and ApplyWorksSettingsV71 apply
      /// and which "Bmp{n}_" prefix the config keys use. No public setter exists, so it changes
      /// only through a constructor, deserialization or CopyLocalValuesTo.
      /// </summary>
      private PictureSetting.BitmapType bitmapType = PictureSetting.BitmapType.Measure;
      private bool superElementPoly = true;
      private bool superCrossSecElement = true;
      private bool superElementRect = true;
      private bool baseLine = true;
      private bool applyVisiFromCurrentView = true;
      private bool heatSourceElement = true;
      private bool uvValueSectionElement = true;
      private bool psiColorElement = true;
      private bool psiNetElement = true;
      private bool psiDetailElement = true;
      private bool temperatureLabel = true;
      private bool colorBarElement = true;
      private bool boundaryElement = true;
      private bool psiIsoElement = true;
      private bool psiPrintBoxElement = true;
      private bool heatFlowColorElement = true;
      private bool heatFlowIsoElement = true;
      private bool heatFlowArrowElement = true;
      /// <summary>
      /// Valid range is 0 to 3. The DisplayMode setter clamps to that range, but deserialization
      /// and ReadDefaults write this field directly without clamping.
      /// </summary>
      private int displayMode = 3;

      #endregion fields

      #region serialization

      /// <summary>
      /// Restores state written by GetObjectData. The try block stops at the first missing key or
      /// bad value. Every field read after that point keeps its initial value, and the error is
      /// only logged, so no exception reaches the caller.
      /// </summary>
      public PictureSettingProperties(SerializationInfo info, StreamingContext context) : base(info, context)
      {
         try
         {
            // The kind is stored as an index, not as the enum. An index outside 0 to 6 makes
            // SetBitmapTypeFrom throw, and because that happens first, every flag then keeps its
            // initial value.
            int bmpType = (int)info.GetValue("BitmapType", typeof(int));
            this.SetBitmapTypeFrom(bmpType);
            superElementPoly = (bool)info.GetValue("SuperElementPoly", typeof(bool));
            superCrossSecElement = (bool)info.GetValue("SuperCrossSecElement", typeof(bool));
            superElementRect = (bool)info.GetValue("SuperElementRect", typeof(bool));
            this.applyVisiFromCurrentView = (bool)info.GetValue("ApplyVisiFromCurrentView", typeof(bool));
            this.baseLine = (bool)info.GetValue("BaseLine", typeof(bool));
            this.heatSourceElement = (bool)info.GetValue("HeatSourceElement", typeof(bool));
            this.uvValueSectionElement = (bool)info.GetValue("UvValueSectionElement", typeof(bool));
            this.psiColorElement = (bool)info.GetValue("PsiColorElement", typeof(bool));
            this.psiNetElement = (bool)info.GetValue("PsiNetElement", typeof(bool));
            this.psiDetailElement = (bool)info.GetValue("PsiDetailElement", typeof(bool));
            this.temperatureLabel = (bool)info.GetValue("TemperatureLabel", typeof(bool));
            this.colorBarElement = (bool)info.GetValue("ColorBarElement", typeof(bool));
            this.boundaryElement = (bool)info.GetValue("BoundaryElement", typeof(bool));
            this.psiIsoElement = (bool)info.GetValue("PsiIsoElement", typeof(bool));
            this.psiPrintBoxElement = (bool)info.GetValue("PsiPrintBoxElement", typeof(bool));
            this.heatFlowColorElement = (bool)info.GetValue("HeatFlowColorElement", typeof(bool));
            this.heatFlowIsoElement = (bool)info.GetValue("HeatFlowIsoElement", typeof(bool));
            this.heatFlowArrowElement = (bool)info.GetValue("HeatFlowArrowElement", typeof(bool));
            this.boundaryLegendElement = (bool)info.GetValue("BoundaryLegendElement", typeof(bool));
            this.materialLegendElement = (bool)info.GetValue("MaterialLegendElement", typeof(bool));
            this.bText = (bool)info.GetValue("BText", typeof(bool));
            this.guideLine = (bool)info.GetValue("GuideLine", typeof(bool));
            // Unlike the lines above it, this goes through the Measure property. That setter only
            // stores the value, so the result is the same as a direct field write.
            this.Measure = (bool)info.GetValue("Measure", typeof(bool));
            // Assigned to the field rather than through DisplayMode, so the stored value is
            // neither clamped nor passed to SetDisplayMode, and the three dependent flags keep the
            // values just read.
            this.displayMode = (int)info.GetValue("DisplayMode", typeof(int));
         }
         catch (Exception ex)
         {
            // Only the stack trace is logged and the half-restored object is kept, so callers
            // cannot tell that restoration failed.
            Logging.Log(this, ex.StackTrace, LoggingType.ERROR);
         }
      }

      #endregion serialization

   #region constructors

      /// <summary>
      /// Builds a fresh instance for one bitmap kind and fills it with that kind's preset.
      /// </summary>
      internal PictureSettingProperties(Type formType, int xfmMode, PictureSetting.BitmapType bmpType)
         : base(formType, xfmMode)
      {
         this.bitmapType = bmpType;
         // Must run after bitmapType is assigned, because the preset switches on that field. With
         // the two lines reversed, the preset for the initial kind (Measure) would be applied
         // instead.
         this.ApplyWorksSettingsV71();
      }

      /// <summary>
      /// The base class copies its own state first, then the source pushes its local fields into
      /// this object. CopyLocalValuesTo therefore also applies the source's display mode here.
      /// </summary>
      public PictureSettingProperties(PictureSettingProperties source) : base(source)
      {
         source.CopyLocalValuesTo(this);
      }

      #endregion constructors

   #region publiv methods
    #region properties
      /// <summary>
      /// Read-only from outside. Changing the kind means building a new instance or copying one in.
      /// </summary>
      internal PictureSetting.BitmapType BitmapType
      {
         get { return this.bitmapType; }
      }
      /// <summary>
      /// diaplays Elementboundaries
      /// </summary>
      public bool SuperElementPoly
      {
         get { return this.superElementPoly; }
         set { this.superElementPoly = value; }
      }
      /// <summary>
      /// displays Elementboundaries
      /// </summary>
      public bool SuperCrossSecElement
      {
         get { return this.superCrossSecElement; }
         set { this.superCrossSecElement = value; }
      }
      public bool SuperElementRect
      {
         get { return this.superElementRect; }
         set { this.superElementRect = value; }
      }
      public bool BaseLine
      {
         get { return this.baseLine; }
         set { this.baseLine = value; }
      }
      /// <summary>
      /// Determinsts, if the visibility becomes appliued from the current view.
      /// </summary>
      public bool ApplyVisiFromCurrentView
      {
         get { return this.applyVisiFromCurrentView; }
         set { this.applyVisiFromCurrentView = value; }
      }
      public bool HeatSourceElement
      {
         get { return this.heatSourceElement; }
         set { this.heatSourceElement = value; }
      }
      /// <summary>
      /// Displays section "U-VALUES".
      /// </summary>
      public bool UvValueSectionElement
      {
         get { return this.uvValueSectionElement; }
         set { this.uvValueSectionElement = value; }
      }
      public bool PsiColorElement
      {
         get { return this.psiColorElement; }
         set { this.psiColorElement = value; }
      }
      /// <summary>
      /// Contolls if the the thermal mesh is shown.
      /// </summary>
      public bool PsiNetElement
      {
         get { return this.psiNetElement; }
         set { this.psiNetElement = value; }
      }
      public bool PsiDetailElement
      {
         get { return this.psiDetailElement; }
         set { this.psiDetailElement = value; }
      }
      public bool TemperatureLabel
      {
         get { return this.temperatureLabel; }
         set { this.temperatureLabel = value; }
      }
      public bool ColorBarElement
      {
         get { return this.colorBarElement; }
         set { this.colorBarElement = value; }
      }
      public bool BoundaryElement
      {
         get { return this.boundaryElement; }
         set { this.boundaryElement = value; }
      }
      public bool PsiIsoElement
      {
         get { return this.psiIsoElement; }
         set { this.psiIsoElement = value; }
      }
      public bool PsiPrintBoxElement
      {
         get { return this.psiPrintBoxElement; }
         set { this.psiPrintBoxElement = value; }
      }
      public bool HeatFlowColorElement
      {
         get { return this.heatFlowColorElement; }
         set { this.heatFlowColorElement = value; }
      }
      public bool HeatFlowIsoElement
      {
         get { return this.heatFlowIsoElement; }
         set { this.heatFlowIsoElement = value; }
      }
      public bool HeatFlowArrowElement
      {
         get { return this.heatFlowArrowElement; }
         set { this.heatFlowArrowElement = value; }
      }
      public bool BoundaryLegendElement
      {
         get { return this.boundaryLegendElement; }
         set { this.boundaryLegendElement = value; }
      }
      public bool MaterialLegendElement
      {
         get { return this.materialLegendElement; }
         set { this.materialLegendElement = value; }
      }
      public bool GuideLine
      {
         get { return this.guideLine; }
         set { this.guideLine = value; }
      }
      public bool BText
      {
         get { return this.bText; }
         set { this.bText = value; }
      }
      public bool Measure
      {
        get { return this.measure; }
        set { this.measure = value; }
     }

      /// <summary>
      /// The value is clamped to 0–3 and then applied, so reading DisplayMode right after setting
      /// it can return a different number. The three flags tied to the mode are overwritten on
      /// every set.
      /// </summary>
      public int DisplayMode
      {
         get { return this.displayMode; }
         set
         {
            this.displayMode = value;
            // Example: setting 7 stores 3, and setting -2 stores 0, before SetDisplayMode runs.
            if (this.displayMode < 0) { this.displayMode = 0; }
            if (this.displayMode > 3) { this.displayMode = 3; }
            // After this call psiDetailElement, superElementPoly and superElementRect match the
            // mode. Any earlier direct change to those three flags is lost.
            this.SetDisplayMode();
         }
      }
    #endregion properties

      #region ICyDialogDefaultsProvider Members
      /// <summary>
      /// Loads this kind's saved defaults from the dialog's config category. It returns true only
      /// when a category exists. A null category returns false, and any exception is logged and
      /// returns false.
      /// </summary>
      public Boolean ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
      {
         try
         {
            Boolean result = false;
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category != null)
            {
             // Each key carries the kind's index. For HeatFlow (index 6) the polygon flag is read
             // from "Bmp6_SuperElementPoly", so each bitmap kind keeps its own set of defaults.
             int bitmapType = this.GetBitmapTypeAsInt();
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_SuperElementPoly", bitmapType), ref this.superElementPoly);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_SuperCrossSecElement", bitmapType), ref this.superCrossSecElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_SuperElementRect", bitmapType), ref this.superElementRect);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_ApplyVisiFromCurrentView", bitmapType), ref this.applyVisiFromCurrentView);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_BaseLine", bitmapType), ref this.baseLine);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_HeatSourceElement", bitmapType), ref this.heatSourceElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_UvValueSectionElement", bitmapType), ref this.uvValueSectionElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_PsiColorElement", bitmapType), ref this.psiColorElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_PsiNetElement", bitmapType), ref this.psiNetElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_PsiDetailElement", bitmapType), ref this.psiDetailElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_TemperatureLabel", bitmapType), ref this.temperatureLabel);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_ColorBarElement", bitmapType), ref this.colorBarElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_BoundaryElement", bitmapType), ref this.boundaryElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_PsiIsoElement", bitmapType), ref this.psiIsoElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_PsiPrintBoxElement", bitmapType), ref this.psiPrintBoxElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_HeatFlowColorElement", bitmapType), ref this.heatFlowColorElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_HeatFlowIsoElement", bitmapType), ref this.heatFlowIsoElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_HeatFlowArrowElement", bitmapType), ref this.heatFlowArrowElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_BoundaryLegendElement", bitmapType), ref this.boundaryLegendElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_MaterialLegendElement", bitmapType), ref this.materialLegendElement);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_GuideLine", bitmapType), ref this.guideLine);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_BText", bitmapType), ref this.bText);
             PsiThermUtils.GetConfigValueBool(category, String.Format("Bmp{0}_Measure", bitmapType), ref this.measure);
             // Read by ref straight into the field. The mode is neither clamped nor applied to the
             // three dependent flags here, so those flags keep whatever values they were given by
             // the lines above.
             PsiThermUtils.GetConfigValueInt(category, String.Format("Bmp{0}_DisplayMode", bitmapType), ref this.displayMode);
             result = true;
            }
            return result;
         }
         catch (Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ERROR);
            return false;
         }
      }

      /// <summary>
      /// Mirrors ReadDefaults with the same per-kind keys. It returns true after writing and false
      /// when there is no category or when an exception is logged.
      /// </summary>
      public Boolean WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
      {
         try
         {
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category != null)
            {
             int bitmapType = this.GetBitmapTypeAsInt();
             // Also stores the kind's own index under "Bmp{n}_BmpType", for example "Bmp2_BmpType"
             // = 2 for ThermalMesh.
             PsiThermUtils.SetConfigValueInt(category, String.Format("Bmp{0}_BmpType", bitmapType), bitmapType);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_SuperElementPoly", bitmapType), this.superElementPoly);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_SuperCrossSecElement", bitmapType), this.superCrossSecElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_SuperElementRect", bitmapType), this.superElementRect);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_ApplyVisiFromCurrentView", bitmapType), this.applyVisiFromCurrentView);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_BaseLine", bitmapType), this.baseLine);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_HeatSourceElement", bitmapType), this.heatSourceElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_UvValueSectionElement", bitmapType), this.uvValueSectionElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_PsiColorElement", bitmapType), this.psiColorElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_PsiNetElement", bitmapType), this.psiNetElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_PsiDetailElement", bitmapType), this.psiDetailElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_TemperatureLabel", bitmapType), this.temperatureLabel);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_ColorBarElement", bitmapType), this.colorBarElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_BoundaryElement", bitmapType), this.boundaryElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_PsiIsoElement", bitmapType), this.psiIsoElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_PsiPrintBoxElement", bitmapType), this.psiPrintBoxElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_HeatFlowColorElement", bitmapType), this.heatFlowColorElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_HeatFlowIsoElement", bitmapType), this.heatFlowIsoElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_HeatFlowArrowElement", bitmapType), this.heatFlowArrowElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_BoundaryLegendElement", bitmapType), this.boundaryLegendElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_MaterialLegendElement", bitmapType), this.materialLegendElement);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_GuideLine", bitmapType), this.guideLine);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_BText", bitmapType), this.bText);
             PsiThermUtils.SetConfigValueBool(category, String.Format("Bmp{0}_Measure", bitmapType), this.measure);
             PsiThermUtils.SetConfigValueInt(category, String.Format("Bmp{0}_DisplayMode", bitmapType), this.displayMode);
             return true;
            }
            return false;
         }
         catch (Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ERROR);
            return false;
         }
      }
      #endregion ICyDialogDefaultsProvider Members

      /// <summary>
      ///  turns visibilities of obj. elements in accordance to current works settings
      /// </summary>
      public void ApplyWorksSettings()
      {
         // Builds a preset for the current kind. It first turns flags off and sets the mode to 3,
         // then switches on the flags that belong to this kind. Unlike the DisplayMode setter, the
         // mode field is set directly here, so it is applied only at the end or by the cases that
         // set DisplayMode.
         PictureSetting.BitmapType bmpType = this.bitmapType;
         this.displayMode = 3;
         // guideLine and bText are not part of the SetVisibilities chain, so this step leaves them
         // at their previous values. Only the Measure case below sets them.
         this.SetVisibilities(false);
         this.applyVisiFromCurrentView = false;
         this.superCrossSecElement = true;
         this.superElementPoly = true;
         this.superElementRect = true;
         // Each case only turns flags on. Flags the case does not name stay off from the reset
         // above, except for the three super flags that were just set to true.
         switch (bmpType)
         {
            case PictureSetting.BitmapType.Layout:
               this.boundaryElement = true;
               this.heatSourceElement = true;
               this.uvValueSectionElement = true;
               this.baseLine = true;
               break;
            case PictureSetting.BitmapType.ThermalMesh:
               this.psiColorElement = true;
               this.psiNetElement = true;
               this.heatSourceElement = true;
               break;
            case PictureSetting.BitmapType.Measure:
               this.applyVisiFromCurrentView = true;
               this.psiColorElement = true;
               this.uvValueSectionElement = true;
               this.temperatureLabel = true;
               this.colorBarElement = true;
               this.boundaryLegendElement = true;
               this.materialLegendElement = true;
               this.heatSourceElement = true;
               this.baseLine = true;
               this.measure = true;
               this.bText = true;
               this.guideLine = true;
               break;
            case PictureSetting.BitmapType.PsiResults:
               this.psiIsoElement = true;
               this.temperatureLabel = true;
               this.heatSourceElement = true;
               // Setting the mode through the property applies mode 1 immediately:
               // psiDetailElement, superElementPoly and superElementRect become true. The final
               // SetDisplayMode call applies mode 1 again.
               this.DisplayMode = 1;
               break;
            case PictureSetting.BitmapType.HeatFlow:
               this.heatFlowColorElement = true;
               this.heatFlowArrowElement = true;
               this.colorBarElement = true;
               this.psiIsoElement = true;
               this.heatSourceElement = true;
               this.DisplayMode = 1;
               break;
            // Results and None add nothing, so only the three super flags are on, and
            // SetDisplayMode then keeps superElementPoly and superElementRect on under mode 3.
            case PictureSetting.BitmapType.Results:
               break;
            case PictureSetting.BitmapType.None:
               break;
            // An unlisted kind gets every flag in the SetVisibilities chain turned on. The final
            // SetDisplayMode under mode 3 then turns psiDetailElement back off.
            default:
               this.SetVisibilities(true);
               break;
         }
         // Runs for every kind. With the default mode 3 it forces psiDetailElement off and the
         // polygon and rectangle flags on. With mode 1 it repeats what the property setter already
         // did.
         this.SetDisplayMode();
      }

      /// <summary>
      ///  turns visibilities of obj. elements in accordance to current works settings
      /// </summary>
      public void ApplyWorksSettingsV71()
      {
         // Same steps as ApplyWorksSettings, and this is the preset the internal constructor uses.
         // It differs only in the Layout and Measure cases.
         PictureSetting.BitmapType bmpType = this.bitmapType;
         this.displayMode = 3;
         this.SetVisibilities(false);
         this.applyVisiFromCurrentView = false;
         this.superCrossSecElement = true;
         this.superElementPoly = true;
         this.superElementRect = true;
         switch (bmpType)
         {
            // Here Layout also takes visibility from the current view and turns on measure, bText
            // and guideLine. ApplyWorksSettings gives those four flags to Measure instead.
            case PictureSetting.BitmapType.Layout:
               this.applyVisiFromCurrentView = true;
               this.boundaryElement = true;
               this.heatSourceElement = true;
               this.uvValueSectionElement = true;
               this.baseLine = true;
               this.measure = true; // Zeige Bemassung in Visibility
               this.bText = true; // Zeige Beschriftungen in Visibility
               this.guideLine = true;
               break;
            case PictureSetting.BitmapType.ThermalMesh:
               this.psiColorElement = true;
               this.psiNetElement = true;
               this.heatSourceElement = true;
               break;
            // Here Measure leaves applyVisiFromCurrentView, measure, bText and guideLine as the
            // reset left them: the first two off, and bText and guideLine unchanged.
            case PictureSetting.BitmapType.Measure:
               this.psiColorElement = true;
               this.uvValueSectionElement = true;
               this.temperatureLabel = true;
               this.colorBarElement = true;
               this.boundaryLegendElement = true;
               this.materialLegendElement = true;
               this.heatSourceElement = true;
               this.baseLine = true;
               break;
            case PictureSetting.BitmapType.PsiResults:
               this.psiIsoElement = true;
               this.temperatureLabel = true;
               this.heatSourceElement = true;
               this.DisplayMode = 1;
               break;
            case PictureSetting.BitmapType.HeatFlow:
               this.heatFlowColorElement = true;
               this.heatFlowArrowElement = true;
               this.colorBarElement = true;
               this.psiIsoElement = true;
               this.heatSourceElement = true;
               this.DisplayMode = 1;
               break;
            case PictureSetting.BitmapType.Results:
               break;
            case PictureSetting.BitmapType.None:
               break;
            default:
               this.SetVisibilities(true);
               break;
         }
         this.SetDisplayMode();
      }

      public void CopyLocalValuesTo(PictureSettingProperties destProps)
      {
         // Copies the kind and every flag field by field into destProps, which must not be null.
         // Both the copy constructor and the two CyDialogData copy methods depend on this method.
         destProps.bitmapType = this.bitmapType;
         destProps.superElementPoly = this.superElementPoly;
         destProps.superCrossSecElement = this.superCrossSecElement;
         destProps.superElementRect = this.superElementRect;
         destProps.applyVisiFromCurrentView = this.applyVisiFromCurrentView;
         destProps.baseLine = this.baseLine;
         destProps.heatSourceElement = this.heatSourceElement;
         destProps.uvValueSectionElement = this.uvValueSectionElement;
         destProps.psiColorElement = this.psiColorElement;
         destProps.psiNetElement = this.psiNetElement;
         destProps.psiDetailElement = this.psiDetailElement;
         destProps.temperatureLabel = this.temperatureLabel;
         destProps.colorBarElement = this.colorBarElement;
         destProps.boundaryElement = this.boundaryElement;
         destProps.psiIsoElement = this.psiIsoElement;
         destProps.psiPrintBoxElement = this.psiPrintBoxElement;
         destProps.heatFlowColorElement = this.heatFlowColorElement;
         destProps.heatFlowIsoElement = this.heatFlowIsoElement;
         destProps.heatFlowArrowElement = this.heatFlowArrowElement;
         destProps.boundaryLegendElement = this.boundaryLegendElement;
         destProps.materialLegendElement = this.materialLegendElement;
         destProps.guideLine = this.guideLine;
         destProps.bText = this.bText;
         destProps.measure = this.measure;
         // Copied last and through the property, so the destination's mode-dependent flags are
         // recomputed from the mode. For a source with mode 0 and psiDetailElement true, the copy
         // ends with psiDetailElement false.
         destProps.DisplayMode = this.displayMode;
      }

      #region INotifyPropertyChanged Members

      /// <summary>
      /// Declared for INotifyPropertyChanged. None of the setters in this class raise it.
      /// </summary>
      public event PropertyChangedEventHandler PropertyChanged;


      #endregion INotifyPropertyChanged Members

      #endregion publiv methods

      #region Overrides

      /// <summary>
      /// Writes the base state and then every local field under the keys the deserialization
      /// constructor reads. Adding a field means adding it in both places.
      /// </summary>
      public override void GetObjectData(SerializationInfo info, StreamingContext context)
      {
         base.GetObjectData(info, context);
         // The kind is written as its index (0–6) so that SetBitmapTypeFrom can map it back on
         // load.
         info.AddValue("BitmapType", this.GetBitmapTypeAsInt());
         info.AddValue("SuperElementPoly",this.superElementPoly);
         info.AddValue("SuperCrossSecElement",this.superCrossSecElement);
         info.AddValue("SuperElementRect",this.superElementRect);
         info.AddValue("BaseLine", this.baseLine);
         info.AddValue("ApplyVisiFromCurrentView", this.applyVisiFromCurrentView);
         info.AddValue("HeatSourceElement", this.heatSourceElement);
         info.AddValue("UvValueSectionElement", this.uvValueSectionElement);
         info.AddValue("PsiColorElement", this.psiColorElement);
         info.AddValue("PsiNetElement", this.psiNetElement);
         info.AddValue("PsiDetailElement", this.psiDetailElement);
         info.AddValue("TemperatureLabel", this.temperatureLabel);
         info.AddValue("ColorBarElement", this.colorBarElement);
         info.AddValue("BoundaryElement", this.boundaryElement);
         info.AddValue("PsiIsoElement", this.psiIsoElement);
         info.AddValue("PsiPrintBoxElement", this.psiPrintBoxElement);
         info.AddValue("HeatFlowColorElement", this.heatFlowColorElement);
         info.AddValue("HeatFlowIsoElement", this.heatFlowIsoElement);
         info.AddValue("HeatFlowArrowElement", this.heatFlowArrowElement);
         info.AddValue("BoundaryLegendElement", this.boundaryLegendElement);
         info.AddValue("MaterialLegendElement", this.materialLegendElement);
         info.AddValue("BText", this.bText);
         info.AddValue("GuideLine", this.guideLine);
         info.AddValue("Measure", this.measure);
         info.AddValue("DisplayMode", this.displayMode);
      }
      #endregion Overrides

      #region ICloneable Members

      /// <summary>
      /// Creates a new object that is a copy of the current instance.
      /// </summary>
      public override Object Clone()
      {
         // Goes through the copy constructor, so the clone gets the base state plus all local
         // fields, with the display mode re-applied.
         return new PictureSettingProperties(this);
      }

      #endregion  ICloneable Members

      #region CyDialogData Members

      /// <summary>
      /// Pulls values from another instance of this class. Any other CyDialogData type is rejected
      /// with an argument exception.
      /// </summary>
      public override void CopyValuesFrom(CyDialogData source)
      {
         // The base copy runs before the type check, so a source of the wrong type still has its
         // base values copied in before the exception is thrown.
         base.CopyValuesFrom(source);
         PictureSettingProperties sourceModel = source as PictureSettingProperties;
         if (sourceModel == null)
            throw new BaseArgumentException("source must be a PictureSetting instance", "source");
         sourceModel.CopyLocalValuesTo(this);
      }

      /// <summary>
      /// Pushes this object's values into another instance. It throws on null or on a wrong type
      /// and does nothing when the target is this object.
      /// </summary>
      public override void CopyValuesTo(CyDialogData destination)
      {
         if (destination == null)
            throw new BaseArgumentNullException("destination");
         // Copying onto itself is skipped; re-applying the display mode to the same object would
         // change nothing.
         if (destination == this)
            return;
         // A destination of a different type yields null and is rejected by the null check.
         PictureSettingProperties destinationModel = destination as PictureSettingProperties;
         if (destinationModel == null)
            throw new BaseArgumentException("destination must be a PictureSetting instance", "destination");
         // The type check runs before any copying, so a rejected destination is left untouched.
         base.CopyValuesTo(destination);
         this.CopyLocalValuesTo(destinationModel);
      }

      #endregion

      #region private methods

      /// <summary>
      /// Sets every flag in the chain to the given value in one chained assignment. bText and
      /// guideLine are not in it, and neither is displayMode.
      /// </summary>
      private void SetVisibilities(bool visible)
      {
       this.superElementPoly = this.superCrossSecElement = this.superElementRect = this.baseLine = this.applyVisiFromCurrentView =
       this.heatSourceElement = this.uvValueSectionElement = this.psiColorElement = this.psiNetElement = this.psiDetailElement =
       this.temperatureLabel = this.colorBarElement = this.boundaryElement = this.psiIsoElement = this.psiPrintBoxElement =
       this.heatFlowColorElement = this.heatFlowIsoElement = this.heatFlowArrowElement = this.boundaryLegendElement = this.measure = this.materialLegendElement = visible;
      }

      /// <summary>
      /// Forces the corresponding visibility settings in accordance to DisplayMode
      /// </summary>
      private void SetDisplayMode()
      {
         // Mode 1 is the only one that turns psiDetailElement on. Mode 0 turns all three flags
         // off, and modes 2 and 3 give the same result.
         switch (this.displayMode)
         {
            case 0:
               this.psiDetailElement = false;
               this.superElementPoly = false;
               this.superElementRect = false;
               break;
            // Example: under PsiResults the presets set DisplayMode = 1, so all three flags end up
            // true.
            case 1:
               this.psiDetailElement = true;
               this.superElementPoly = true;
               this.superElementRect = true;
               break;
            // Modes 2 and 3 have the same effect on these three flags.
            case 2:
               this.psiDetailElement = false;
               this.superElementPoly = true;
               this.superElementRect = true;
               break;
            case 3:
               this.psiDetailElement = false;
               this.superElementPoly = true;
               this.superElementRect = true;
               break;
            // Values outside 0–3 can reach this point only through the direct field writes in
            // deserialization or ReadDefaults, and they leave the three flags as they are.
            default:
               break;
         }
      }

      // this sets the bitmap type as selected from the 'Bitmapart'-combobox in the printout dialog
      private void SetBitmapTypeFrom(int bitmapType)
      {
         // Maps a stored index back to the enum: 0 Layout, 1 Measure, 2 ThermalMesh, 3 PsiResults,
         // 4 Results, 5 None, 6 HeatFlow. GetBitmapTypeAsInt uses the same table in reverse.
         switch (bitmapType)
         {
            case 0:// PictureSetting.BitmapType.Layout
               this.bitmapType = PictureSetting.BitmapType.Layout;
               break;
            case 1:// PictureSetting.BitmapType.Measure
               this.bitmapType = PictureSetting.BitmapType.Measure;
               break;
            case 2:// PictureSetting.BitmapType.ThermalMesh
               this.bitmapType = PictureSetting.BitmapType.ThermalMesh;
               break;
            case 3:// PictureSetting.BitmapType.PsiResults
               this.bitmapType = PictureSetting.BitmapType.PsiResults;
               break;
            case 4:// PictureSetting.BitmapType.Results
               this.bitmapType = PictureSetting.BitmapType.Results;
               break;
            case 5:// PictureSetting.BitmapType.None
               this.bitmapType = PictureSetting.BitmapType.None;
               break;
            case 6:// PictureSetting.BitmapType.HeatFlow
               this.bitmapType = PictureSetting.BitmapType.HeatFlow;
               break;
            default:
               // Example: index 7 throws here. In the deserialization constructor the exception is
               // caught and logged, and all flags keep their initial values.
               throw new BaseArgumentOutOfRangeException("BitmapType", bitmapType, "unknown bitmap type");
         }
      }

      // this returns the bitmap type in the same manner as above method
      private int GetBitmapTypeAsInt()
      {
         // Starts at 1, so an enum value not listed below is written out as Measure's index.
         // Reading it back then gives Measure.
         int result = 1;
         switch (this.bitmapType)
         {
            case PictureSetting.BitmapType.Layout:
               result = 0;
               break;
            case PictureSetting.BitmapType.Measure:
               result = 1;
               break;
            case PictureSetting.BitmapType.ThermalMesh:
               result = 2;
               break;
            case PictureSetting.BitmapType.PsiResults:
               result = 3;
               break;
            case PictureSetting.BitmapType.Results:
               result = 4;
               break;
            case PictureSetting.BitmapType.None:
               result = 5;
               break;
            case PictureSetting.BitmapType.HeatFlow:
               result = 6;
               break;
         }
         return result;
      }

      internal String GetBitmapTypeAsString()
      {
         // Returns a localized resource string for five kinds. Results, None and any other value
         // fall through to the empty visiType.
         String visiType = "";
         switch (this.bitmapType)
         {
            case PictureSetting.BitmapType.Layout:
               return ResourceHelper.GetString("PictureSettingProperties.BitmapTypeLayout");
            case PictureSetting.BitmapType.Measure:
               return ResourceHelper.GetString("PictureSettingProperties.BitmapTypeMeasure");
            case PictureSetting.BitmapType.ThermalMesh:
               return ResourceHelper.GetString("PictureSettingProperties.BitmapTypeThermalMesh");
            case PictureSetting.BitmapType.PsiResults:
               return ResourceHelper.GetString("PictureSettingProperties.BitmapTypePsiResults");
            case PictureSetting.BitmapType.HeatFlow:
               return ResourceHelper.GetString("PictureSettingProperties.BitmapTypeHeatFlow");
            default:
               return visiType;
         }
      }

      #endregion private methods

   }
}
