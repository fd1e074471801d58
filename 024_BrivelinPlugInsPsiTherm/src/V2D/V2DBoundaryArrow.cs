using System;
using System.Drawing;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;

using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;

namespace Brivelin.PlugIns.PsiTherm.V2D
{
    /// <summary>
    /// Arrow polygon of a boundary marking; it is only drawn in the 2D view and creates no model
    /// object.
    /// </summary>
    [Serializable]
    public class V2DBoundaryArrow : V2DPolygon, IV2DPsiThermElement
    {

        /// <summary>
        /// Constructor for V2DBoundaryArrow
        /// </summary>
        public V2DBoundaryArrow(Poly2 poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(poly, fillProperties, lineProperties, behaviorFlags)
        {
            // Stores the given properties on this object as in V2DBoundaryElement.
            this.fillProperties = fillProperties;
            this.lineProperties = lineProperties;
        }

        /// <summary>
        /// Copy-Constructor als clone Alternative. auch nicht deep.
        /// </summary>
        /// <param name="source"></param>
        public V2DBoundaryArrow(V2DBoundaryArrow source)
            : base(source)
        {
        }

        /// <summary>
        /// Serialization Constructor for V2DBoundaryArrow
        /// </summary>
        protected V2DBoundaryArrow(SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        
        }

        /// <summary>
        /// Adds no fields of its own, so serialized data matches the base polygon.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            // add infos from base
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Clone the object. NOTE: no deep copy
        /// </summary>
        public override object Clone()
        {
            return new V2DBoundaryArrow(this);
        }

        /// <summary>
        /// Create the CyCoreGraphic2D Object
        /// </summary>
        /// <param name="viewMan2D">View into which to use as owner</param>
        /// <returns></returns>
        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
        {
            // Always null: the arrow has no counterpart in the document.
            return null;
        }

        /// <summary>
        /// Draw the V2DBoundaryArrow.
        /// </summary>
        /// <param name="viewMap">Target map</param>
        /// <param name="graphics">Graphics context</param>
        /// <param name="drawingFlags">Drawing flags</param>
        public override void Draw(ViewMap2D viewMap,
                                  Graphics graphics,
                                  V2DObjectDrawingFlags drawingFlags)
        {
            base.Draw(viewMap, graphics, drawingFlags);
        }




        #region "IV2DPsiThermElement"
        public bool IsPartOfPsiTherm { get { return true; } }

        /// <summary>
        /// Editing an arrow never triggers a new calculation.
        /// </summary>
        public bool NewCalculationIsNecessary
        {
            get { return false;}
        }
        #endregion


    }
}
