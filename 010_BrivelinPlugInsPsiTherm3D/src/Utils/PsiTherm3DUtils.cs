/*
 * Static helpers for the plug-in: reading and writing numeric options of a configuration category,
 * building and placing scaled text labels in a 2D view, shortening names, and ordering material
 * items by name. The config getters and setters change nothing when the option or its current
 * value is null, so a getter's caller supplies the default through the ref argument.
 */
using System;
using System.Globalization;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyAEC;

using DraraLio.Fem2DHeat.Plot;
using Brivelin.PlugIns.PsiTherm3D.V2D;
using Brivelin.PlugIns.PsiTherm3D.Printout;
using A;

namespace Brivelin.PlugIns.PsiTherm3D.Utils
{
  public class PsiTherm3DUtils
  {
    /// <summary>
    /// The private constructor keeps the class from being instantiated; every member is static.
    /// </summary>
    private PsiTherm3DUtils(){}
    
    public static void SetConfigValueDouble(CyConfigCategory configCategory, string option, double val)
    {
      CyConfigOption configOption = configCategory.Options[option, true];
      // The new value is written only over an existing non-null value, so an option whose value is
      // null stays null.
      if (configOption != null)
      {
        if (configOption.Value != null)
        {
          configOption.Value = val;
        }
      }
    }

    public static void SetConfigValueInt(CyConfigCategory configCategory, string option, int val)
    {
      CyConfigOption configOption = configCategory.Options[option, true];
      if (configOption != null)
      {
        if (configOption.Value != null)
        {
          configOption.Value = val;
        }
      }
    }

    public static void GetConfigValueDouble(CyConfigCategory configCategory, string option, ref double val)
    {
      CyConfigOption configOption = configCategory.Options[option, false];
      // When the option or its value is null, val keeps whatever the caller passed in.
      if (configOption != null)
      {
        if (configOption.Value != null)
        {
          // Unboxing needs an exact type match, so a stored boxed int here throws
          // InvalidCastException instead of converting.
          val = (double)configOption.Value;
        }
      }
    }

    public static void GetConfigValueInt(CyConfigCategory configCategory, string option, ref int val)
    {
      CyConfigOption configOption = configCategory.Options[option, false];
      if (configOption != null)
      {
        if (configOption.Value != null)
        {
          val = (int)configOption.Value;
        }
      }
    }

    public static void InsertTextObj(BaseObject baseObject, ViewMan2D viewMan, TextProperties textProperty, Vector3 position, double textHight, double textWidth)
    {
      // The position is converted by the view manager's transform before insertion; the flags make
      // the text visible, orphaned and excluded from saving.
      position.Transform(viewMan.Transform);
      viewMan.InsertText(baseObject, position, textProperty, textHight, textWidth, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.OrphanObj | V2DObjectBehaviorFlags.NoSave);
    }

    public static TextProperties CreateTextProperty<T>(double textHight, string text, HAlignment horizontalAlignment)
    {
      // The text is scaled, uses the given height as a float and is top-aligned; T only supplies
      // the type handed to TextProperties.
      TextProperties textProperty = new TextProperties(typeof(T), 0);
      textProperty.TextData.Scaled = true;
      textProperty.TextData.Height = (float)textHight;
      textProperty.Text = text;
      textProperty.TextData.HAlign = horizontalAlignment;
      textProperty.TextData.VAlign = VAlignment.Top;
      return textProperty;
    }

    public static string CutNameAfterHyphon(string name, int maxCharacters)
    {
      string result = name;

      // If the name contains the CLL.L(19210) string, only the part before its first occurrence is
      // kept and run through the CLL.L(19213) format; a null name throws here.
      if (name.Contains(CLL.L(19210)))
      {
        result = string.Format(CLL.L(19213), name.Substring(0, name.IndexOf(CLL.L(19210))));
      }

      // The length cap applies after the cut, e.g. a 12-character result with maxCharacters 8
      // keeps its first 8 characters; a negative maxCharacters makes Substring throw.
      if (result.Length > maxCharacters)
      {
        result = result.Substring(0, maxCharacters);
      }

      return result;
    }

    /// <summary>
    /// Usable as a Comparison for List.Sort: negative, zero or positive as matA's name sorts
    /// before, equal to or after matB's, ignoring case under the current culture.
    /// </summary>
    public static int CompareMaterialItemByNameIgnoreCase(MaterialItem matA, MaterialItem matB)
    {
      return Compare(matA.Name, matB.Name);
    }
    #region Private Helper
    private static int Compare(string a, string b)
    {
      CompareOptions cmpOpt = CompareOptions.IgnoreCase;

      return String.Compare(a, b, CultureInfo.CurrentCulture, cmpOpt);

    }
    #endregion
  }
}
