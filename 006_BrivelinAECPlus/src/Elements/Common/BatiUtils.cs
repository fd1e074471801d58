/*
 * Static helpers for roof elements and configuration. They read and write named configuration
 * options with typed defaults, detach an element from its parent element, switch off a document's
 * view managers, rebuild a roof to get its surface polygons, and ask event handlers whether
 * existing position numbers may change. The methods share no state and each works only on its
 * arguments. The methods wrapped in try/catch log the stack trace and return a fallback instead of
 * throwing.
 */
using System;
using Brivelin.PrilaZo; // for Logger and Error
using CyUtil = Brivelin.PrilaZo;

namespace Brivelin.AECPlus.Elements.Common
{
    public class BatiUtils
    {
        public BatiUtils()
        {
        }

        #region BatiRoof section properties
        /// <summary>
        /// string set to val
        /// </summary>
        /// <param name="configCategory"></param>
        /// <param name="name"></param>
        /// <param name="val"></param>
        public static void ReadDef(Brivelin.PrilaZo.Configuration.CyConfigCategory configCategory, string name, string defVal, ref string val)
        {
            // A missing option and an option whose value is null both yield defVal. Otherwise the
            // stored object is cast to string, and a non-string value throws InvalidCastException
            // to the caller.
            Brivelin.PrilaZo.Configuration.CyConfigOption item = configCategory.Options[name];
            if (item == null)
            { val = defVal; return; }
            if (item.Value == null)
            { val = defVal; return; }
            val = (string)item.Value;
        }
        public static void ReadDef(Brivelin.PrilaZo.Configuration.CyConfigCategory configCategory, string name, double defVal, ref double val)
        {
            Brivelin.PrilaZo.Configuration.CyConfigOption item = configCategory.Options[name];
            if (item == null)
            { val = defVal; return; }
            if (item.Value == null)
            { val = defVal; return; }
            // Unboxing needs a boxed double exactly. A stored boxed int such as 5 throws
            // InvalidCastException here rather than becoming 5.0, and the exception reaches the
            // caller.
            val = (double)item.Value;
        }
        public static void ReadDef(Brivelin.PrilaZo.Configuration.CyConfigCategory configCategory, string name, int defVal, ref int val)
        {
            Brivelin.PrilaZo.Configuration.CyConfigOption item = configCategory.Options[name];
            if (item == null)
            { val = defVal; return; }
            if (item.Value == null)
            { val = defVal; return; }
            // Same fallback rule as above. The stored value must be a boxed int, so a boxed double
            // or long throws on this cast.
            val = (int)item.Value;
        }
        public static void ReadDef(Brivelin.PrilaZo.Configuration.CyConfigCategory configCategory, string name, bool defVal, ref bool val)
        {
            Brivelin.PrilaZo.Configuration.CyConfigOption item = configCategory.Options[name];
            if (item == null)
            { val = defVal; return; }
            if (item.Value == null)
            { val = defVal; return; }
            // Same fallback rule as above. The stored value must be a boxed bool, so a string such
            // as "true" throws on this cast.
            val = (bool)item.Value;
        }

        #region write
        /// <summary>
        /// The option is looked up with the create flag. The value is written whether or not the
        /// option already holds a value.
        /// </summary>
        public static void WriteDef(Brivelin.PrilaZo.Configuration.CyConfigCategory configCategory, string name, string defVal)
        {
            Brivelin.PrilaZo.Configuration.CyConfigOption item = configCategory.Options[name, true];
            // A null lookup result makes the write a silent no-op, so the caller gets no sign of
            // whether the value was stored.
            if (item == null)
                return;
            item.Value = defVal;
        }
        public static void WriteDef(Brivelin.PrilaZo.Configuration.CyConfigCategory configCategory, string name, double defVal)
        {
            Brivelin.PrilaZo.Configuration.CyConfigOption item = configCategory.Options[name, true];
            if (item == null)
                return;
            // The value is stored as a boxed double, which is exactly the type the double ReadDef
            // overload unboxes, so a value written here reads back through it.
            item.Value = defVal;
        }
        public static void WriteDef(Brivelin.PrilaZo.Configuration.CyConfigCategory configCategory, string name, bool defVal)
        {
            Brivelin.PrilaZo.Configuration.CyConfigOption item = configCategory.Options[name, true];
            if (item == null)
                return;
            item.Value = defVal;
        }
        public static void WriteDef(Brivelin.PrilaZo.Configuration.CyConfigCategory configCategory, string name, int defVal)
        {
            Brivelin.PrilaZo.Configuration.CyConfigOption item = configCategory.Options[name, true];
            if (item == null)
                return;
            item.Value = defVal;
        }
        #endregion
        #endregion

        /// <summary>
        /// Detaches ele only when its parent is an AECElement that still lists ele among its
        /// Children; otherwise nothing changes. Any exception is logged with its stack trace and
        /// swallowed, so callers get no failure signal.
        /// </summary>
        public static void RomoveFromParentObject(CyAEC.Elements.AECElement ele)
        {
            try
            {
                CyAEC.Elements.AECElement parentElement = ele.Parent as CyAEC.Elements.AECElement;
                if(parentElement != null)
                {
                    // The IndexOf check keeps RemoveChildElement from being called for an element
                    // absent from the parent's Children.
                    if(parentElement.Children.IndexOf(ele) >= 0)
                        parentElement.RemoveChildElement(ele, false);
                }
            }
            catch(Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(null, exc.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// use it after import when creating a new document to
        /// suppress unwanted update calls from view man properties
        /// initialization when not needed these actions can slow down
        /// significantly
        /// </summary>
        /// <param name="doc"></param>
        /// <returns></returns>
        public static bool GetDisableAllViewMans(CyCore.Document doc)
        {// call for Document CyDocument
            // Passes ViewManEnableToggleFlags.None and returns the Document's result unchanged.
            return doc.DisableAllViewMans(CyCore.ViewManEnableToggleFlags.None);
        }

        /// <summary>
        /// Returns null for a null roof. It also returns null on any exception, after logging the
        /// stack trace.
        /// </summary>
        public static CyMath.Collections.Poly3List CreateSufacePolys(Elements.Roof.BaseRoofShape roof)
        {
            try
            {

                if (roof == null)
                    return null;

                // ShowSchematically is forced on only for the rebuild and then put back to its
                // previous value, so the roof's display setting is unchanged afterwards.
                bool backup = roof.RoofProps.ShowSchematically;
                roof.RoofProps.ShowSchematically = true;
                bool status = roof.RebuildSurfaces(false);
                roof.RoofProps.ShowSchematically = backup;
                return roof.Roof.GetRoofPolygons();

            }
            catch (Exception exc)
            {
                CyUtil.Logging.Log(null, exc.StackTrace, LoggingType.Error);
                return null;
            }
        }

        public static bool AskForChangeExistPosNumbers(CyCore.Document desDoc)
        {
            AECEventArgs e2 = new AECEventArgs(desDoc, eAECEventArgsDescription.eCheckObjectForPosNumbers);

            // Fires with a null sender; handlers answer by setting e2.returnedData.
            AECEvents.FireOnInsertBaseObject(null, e2);

            // No answer, where returnedData stays null, counts as consent and returns true. A
            // boxed true also returns true. A boxed false, or any non-bool answer such as a
            // string, returns false.
            if (e2.returnedData == null)
                return true;
            if (e2.returnedData != null && e2.returnedData is bool)
                if ((bool)e2.returnedData)
                    return true;
            return false;
        }
    }
}
