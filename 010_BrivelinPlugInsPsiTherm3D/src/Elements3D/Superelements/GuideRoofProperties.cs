/*
 * Holds the roof style settings for GuideRoofElement. The polygon constructor copies settings from
 * a template, then turns the given polygon into roof sections: one per closed edge longer than
 * 1e-4, followed by JustifyRoofSections. Clone goes through the copy constructor, and that clone
 * is what the element stores. The dialog and defaults overrides defer to the base, and
 * AddDialogPages only fires the adding and added events.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Serialization;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.Wall;
using System.Diagnostics;
using GarmeZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo.IO;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements
{
    [Serializable]
    public class GuideRoofProperties : RoofStyleBaseProperties, ICloneable, ISerializable, ICyDialogPageProvider,ICyDialogDefaultsProvider
    {
        #region Member Variables

        /// <summary>
        /// Set only by CreateBasePolygon; GetObjectData writes nothing for it.
        /// </summary>
        Poly3              basePolygon    = null;

        #endregion

        #region Constructors

        public GuideRoofProperties(Type baseObjectType,int subType) :
            base(baseObjectType, subType)
        {
        }

        /// <summary>
        /// The order matters: the template values are copied first, and CreateBasePolygon then
        /// clears RoofSections and replaces them with sections from the new polygon.
        /// </summary>
        public GuideRoofProperties(Poly3 newPolygon,GuideRoofProperties source) : base(typeof(GuideRoofElement), 0)
        {
            CopyValuesFrom(source);
            CreateBasePolygon(newPolygon);
            preferedPageDialog = PageDialogType.Singular;
        }

        public GuideRoofProperties(GuideRoofProperties source) : base(source)
        {
        }

        public GuideRoofProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        #endregion

        protected void CreateBasePolygon(Poly3 newPolygon)
        {
            // Clearing ensures the sections come only from the new polygon.
            RoofSections.Clear();
            C1Poly3W poly3W = new C1Poly3W(newPolygon);
            basePolygon = new Poly3(poly3W.DeleteAligningPoints());
            // Appending the first point closes the ring, so the loop to Count-1 also visits the
            // closing edge; for example, a 4-point square becomes 5 points and yields edges 0 to
            // 3, giving 4 sections.
            basePolygon.Points.Add(poly3W.Points[0]);
            for(int pI=0;pI<basePolygon.Points.Count-1;pI++)
            {
                Line3 line = basePolygon.GetEdge(pI);
                // Edges of length 1e-4 or less are skipped with a trace warning, so there can be
                // fewer sections than edges.
                if (line.Length > 1e-4)
                {
                    RoofSections.Add(new RoofSection(line));
                }
                else
                {
                    Trace.WriteLine(Language.Language.WarningLinelengthIsToShort);
                }
            }
            JustifyRoofSections();
        }

        #region overrides

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        public override object Clone()
        {
            GuideRoofProperties result = new GuideRoofProperties(this);
            return result;
        }

        public override void CopyValuesTo(CyDialogData destination)
        {
            base.CopyValuesTo(destination);
        }
        
        public override void CopyValuesFrom(CyDialogData source)
        {
            base.CopyValuesFrom(source);
        }
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool result = base.ReadDefaults(eventArgs);
            CyConfigCategory category = eventArgs.ConfigCategory;
            return result;
        }

        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool result = base.WriteDefaults(eventArgs);
            CyConfigCategory category = eventArgs.ConfigCategory;
            return result;
        }

        public bool AddDialogPages(CyDialogPageArgs args)
        {
            bool result;
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
            // Both events fire back to back on the same arguments, and the method always returns
            // true.
            FireAddingDialogPages(eventArgs);
            FireAddedDialogPages(eventArgs);
            result = true;
            return result;
        }

        #endregion
    }
}
