using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Windows.Forms.Design;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.DalraVel;

using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Controls;

namespace Brivelin.PlugIns.PsiTherm.Elements.ColorBar
{

	[Serializable]
	public class ColorBarElement : AECElement,//
		IToggleOffsetProvider, ICloneable, ISerializable, IPsiThermElement
	{

		//----  Private field definitions


		//----  Object Creation ----
		public ColorBarElement(Document doc, ColorBarProperties properties): base(doc)
		{
			// The legend is drawn at this fixed priority relative to the other elements on the
			// foil.
			DrawingPriority = 16;

			// The element keeps its own copy of the properties, so later edits to the passed-in
			// object do not reach this legend.
			int tIndex = Properties.Add(properties.Clone() as ColorBarProperties);
		}

		public ColorBarElement(ColorBarElement source): base(source)
		{
		}

		protected ColorBarElement(SerializationInfo info, StreamingContext context)
			:
			base(info, context)
		{
		}


        //Properties
        private BaseObject parentObj;
        public PsiDetailElement ParentObj
        {
            get { return parentObj as PsiDetailElement; }
            set { parentObj = value; }
        }

        public DraraLio.Fem2DHeat.Plot.PlotElementList OwnPlot
        {
            get { return ownPlot; }
            set { ownPlot = value; }
        }
        private DraraLio.Fem2DHeat.Plot.PlotElementList ownPlot;

        //Methods

        #region IToggleOffsetProvider Members

        public CyMath.Vector3 Position
        {
            get
            {
                return this.transformation.Matrix.Origin;
            }
        }

        private Vector3 Pos
        {
            get { return this.transformation.Matrix.Origin; }
        }

        /// <summary>
		/// Returns a clone of this element
		/// </summary>
		public override object Clone()
		{
			ColorBarElement cln = new ColorBarElement(this);

			// A clone gets a fresh identity so it is not confused with its source. The copy
			// constructor alone would keep the old Guid.
			cln.objectGuid = Guid.NewGuid();

			return cln;
		}

		/// <summary>
		/// Adds toggle offsets based on the provided modification type
		/// </summary>
		/// <param name="toggleOffsets"> 
		/// Vector3List to add toggle offsets
		/// </param>
		/// <param name="modification"></param>
		/// <returns>True if toggle offsets are to be used for this element</returns>
        public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            // The box is empty when ColorBarProperties is missing, so no offsets are added in that
            // case.
            Poly3 box = this.GetBoxPoly3();
            if (box != null)
            {
                if (box.Points.Count == 4)
                {
                    Vector3 p0 = box.Points[0];
                    Vector3 p1 = box.Points[1];
                    Vector3 p2 = box.Points[2];
                    Vector3 p3 = box.Points[3];

                    // The center is the midpoint of the diagonal p0–p2. Each offset below runs
                    // from a corner to that center.
                    Vector3 c = 0.5 * (p0 + p2);

                    int idx0 = toggleOffsets.Add(c - p0);
                    int idx1 = toggleOffsets.Add(c - p1);
                    int idx2 = toggleOffsets.Add(c - p2);
                    int idx3 = toggleOffsets.Add(c - p3);


                }
            }
            // This returns true even when no offsets were added, for example when the properties
            // are missing.
            return true;
        }

        #endregion

        /// <summary>
        /// Builds the legend rectangle centered on the origin in this order: top-left, bottom-left,
        /// bottom-right, top-right. For example, with origin (10,20), Width 4 and Height 100, p0 is
        /// (8,70) and p2 is (12,-30).
        /// </summary>
        public Poly3 GetBoxPoly3()
        {
            Poly3 poly = new Poly3();

            ColorBarProperties prop = this.ColorBarProps;
            if (prop != null)
            {
                double w2 = 0.5 * prop.Width;
                double h2 = 0.5 * prop.Height;

                Vector3 p0 = new Vector3(Pos.x - w2, Pos.y + h2, 0);
                Vector3 p1 = new Vector3(Pos.x - w2, Pos.y - h2, 0);
                Vector3 p2 = new Vector3(Pos.x + w2, Pos.y - h2, 0);
                Vector3 p3 = new Vector3(Pos.x + w2, Pos.y + h2, 0);

                int idx0 = poly.Points.Add(p0);
                int idx1 = poly.Points.Add(p1);
                int idx2 = poly.Points.Add(p2);
                int idx3 = poly.Points.Add(p3);
            }
            return poly;
        }



        #region NotYet
		/// <summary>
		/// Transforms any data in the element that contains by the passed toggle offset.
		/// The passed toggle offset is equal to the one created by AddToggleOffset
		/// in OriginalCoord and can be transformed back by TransformByToggleOffset
		/// </summary>
		/// <param name="toggleOffset">
		/// Toggle offset in OriginalCoord containing the transformation
		/// to change the ClickPoint of the element
		/// </param>
        public override void TransformToggleOffset(Vector3 toggleOffset)
        {
            base.TransformToggleOffset(toggleOffset);
        }

		/// <summary>
		/// Returns true if the element (or any of its data/contents) is mutable
		/// by the passed modification
		/// </summary>
		/// <param name="modification">Modification</param>
		public override bool IsMutableBy(Modifications modification)
		{
			// Changes that come only from dependencies never alter this legend.
			if ((FlagSet.AnyFlagsSet(modification, Modifications.All_Dependencies)))
				return false;
			
			return true;
		}

		/// <summary>
		/// Updates the element if the modification is mutable by the current properties
		/// This is necessary since the element may link to global data sources (like the
		/// Spreadsheet) directly - so the modified event of the element itself is not fired
		/// by the properties.
		/// Must only be overriden by elements needing to perform such an update
		/// </summary>
		/// <param name="eventArgs">Modified arguments</param>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{

		}

		/// <summary>
		/// Moves the object by the passed translation vector
		/// </summary>
		/// <param name="translation">Translation vector</param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			base.Move(translation, createUndoEntry);

			Pos.x += translation.x;
			Pos.y += translation.y;
		}

		/// <summary>
		/// Transforms the object by the passed coordinate system matrix
		/// </summary>
		/// <param name="matrix">Coordinate system matrix</param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {

		}

        #endregion

        #region draw color bar
        /// <summary>
        /// Draws the color bar as 50 horizontal bands from the plot maximum at the top down to the
        /// minimum. Without a usable plot or value range, only an empty outline is drawn.
        /// </summary>
        private void YL(ViewMan2D L)
        {
            ColorBarProperties xx = this.ColorBarProps;
            // p0 is the top-left corner of the bar. Bands grow downward from it.
            Vector2 p0 = new Vector2(Pos.x - xx.Width * 0.5, Pos.y + xx.Height * 0.5);

            // if element is child of PsiDetailElement
            PsiDetailElement psiDetailEl = PsiDetailElement.Find(Foil);
            if (null == psiDetailEl && null == ownPlot)
            {
                YL(L, xx, p0);
                return;
            }

            if (psiDetailEl.PsiProps.DrawHeatFlow) //is flow display active => change plotelement
            {
                DraraLio.Fem2DHeat.Plot.PlotHeatFlow pltHF = psiDetailEl.GetFlowPlot();
                if (null == pltHF)
                {
                    YL(L, xx, p0);
                    return;
                }

                // calc min, and max values
                double def = pltHF.maxT - pltHF.minT;
                // A near-zero range cannot be split into color bands, so only the outline is
                // shown.
                if (Math.Abs(def) < 0.0001)
                {
                    YL(L, xx, p0);
                    return;
                }

                // on calc results: calc height of single color rectangle
                long cntStep = 50; // so much colors (Brivelin uses Color25 = 25 colors => interpolated to 71, so 50 is enough 
                // Band value step and band height. For example, with maxT 20, minT 0 and Height
                // 100, each band covers 0.4 and is 2 units tall.
                double step = def / cntStep;
                double valStep = xx.Height / cntStep;
                // Each band is colored by the value at its middle. The first value is maxT minus
                // half a step, 19.8 in the example above.
                float val = pltHF.maxT - (float)(0.5 * step);

                V2DObjectList colList = new V2DObjectList();

                // add polygons to v2dlist
                for (int i = 1; i <= cntStep; ++i)
                {
                    Poly2 poly = new Poly2();
                    int idx0 = poly.Points.Add(new Vector2(p0.x, p0.y - valStep * (i - 1)));
                    int idx = poly.Points.Add(new Vector2(p0.x + xx.Width, p0.y - valStep * (i - 1)));
                    idx = poly.Points.Add(new Vector2(p0.x + xx.Width, p0.y - valStep * i));
                    idx = poly.Points.Add(new Vector2(p0.x, p0.y - valStep * i));
                    poly.Closed = true;

                    // calc color for v2dpolygon
                    Color c = pltHF.CalcColor(val);
                    val -= (float)step;

                    // create and fill lineproperties
                    LineProperties lineProp = new LineProperties();
                    lineProp.LineColor = Color.Empty;
                    // Bands have no border, so adjacent fills join into one continuous gradient.
                    lineProp.LineStyle = LineStyle.Invisible;
                    lineProp.FillProperties = new FillProperties();
                    lineProp.FillProperties.FillColor = c;
                    lineProp.FillProperties.FillStyle = FillStyle.Solid;

                    // create v2dpolygon and add it to list
                    V2DPolygon v2dPoly = new V2DPolygon(poly, lineProp.FillProperties, lineProp, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.ElementSpecific | V2DObjectBehaviorFlags.BlockSelection);
                    colList.Add(v2dPoly);
                }

                // draw objects
                L.InsertV2DObjectList(this, colList);
            } // end draw FlowPlot
            else // draw StatePlot
            {
                // A plot assigned directly to this element takes precedence over the plot of the
                // detail element.
                DraraLio.Fem2DHeat.Plot.PlotElementList pltElList = ownPlot;
                if (null == pltElList)
                {
                    if (null != psiDetailEl)
                        pltElList = psiDetailEl.GetFemPlot();
                }

                if (null == pltElList)
                {
                    YL(L, xx, p0);
                    return;
                }

                //calc viewstep
                double viewStep = Math.Max(0.001, xx.TextStepKelvin);


                // calc min, and max values
                double def = pltElList.maxT - pltElList.minT;
                // As in the flow branch, a near-zero temperature range falls back to the outline.
                if (Math.Abs(def) < 0.0001)
                {
                    YL(L, xx, p0);
                    return;
                }

                // on calc results: calc height of single color rectangle
                long cntStep = 50; // so much colors (Brivelin uses Color25 = 25 colors => interpolated to 71, so 50 is enough 
                // Band spacing here depends only on the range split into 50 parts, so
                // TextStepKelvin does not affect the bands.
                viewStep = def / cntStep;
                double valStep = xx.Height / cntStep;
                // The same half-step centering as in the flow branch: the first band samples maxT
                // minus half a band.
                float val = pltElList.maxT - (float)(0.5 * viewStep);

                V2DObjectList colList = new V2DObjectList();

                // add polygons to v2dlist
                for (int i = 1; i <= cntStep; ++i)
                {
                    Poly2 poly = new Poly2();
                    int idx0 = poly.Points.Add(new Vector2(p0.x, p0.y - valStep * (i - 1)));
                    int idx = poly.Points.Add(new Vector2(p0.x + xx.Width, p0.y - valStep * (i - 1)));
                    idx = poly.Points.Add(new Vector2(p0.x + xx.Width, p0.y - valStep * i));
                    idx = poly.Points.Add(new Vector2(p0.x, p0.y - valStep * i));
                    poly.Closed = true;

                    // calc color for v2dpolygon
                    Color c = pltElList.CalcColor(val);
                    val -= (float)viewStep;

                    // create and fill lineproperties
                    LineProperties lineProp = new LineProperties();
                    lineProp.LineColor = Color.Empty;
                    lineProp.LineStyle = LineStyle.Invisible;
                    lineProp.FillProperties = new FillProperties();
                    lineProp.FillProperties.FillColor = c;
                    lineProp.FillProperties.FillStyle = FillStyle.Solid;

                    // create v2dpolygon and add it to list
                    V2DPolygon v2dPoly = new V2DPolygon(poly, lineProp.FillProperties, lineProp, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.ElementSpecific | V2DObjectBehaviorFlags.BlockSelection);
                    colList.Add(v2dPoly);
                }

                // draw objects
                L.InsertV2DObjectList(this, colList);
            } // end draw StatePlot
        }

        /// <summary>
        /// Draws only the unfilled frame of the bar at the full Width and Height. This is the
        /// fallback when no colors can be computed.
        /// </summary>
        private void YL(ViewMan2D L, ColorBarProperties leg, Vector2 p0)
        {
            Poly2 poly = new Poly2();
            int idx0 = poly.Points.Add(new Vector2(p0.x, p0.y));
            int idx = poly.Points.Add(new Vector2(p0.x + leg.Width, p0.y));
            idx = poly.Points.Add(new Vector2(p0.x + leg.Width, p0.y - leg.Height));
            idx = poly.Points.Add(new Vector2(p0.x, p0.y - leg.Height));
            poly.Closed = true;

            LineProperties lineProp = new LineProperties();
            lineProp.FillProperties = new FillProperties();
            lineProp.FillProperties.FillStyle = FillStyle.NoFill;
            V2DPolygon v2dPoly = new V2DPolygon(poly, lineProp.FillProperties, lineProp, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.ElementSpecific | V2DObjectBehaviorFlags.BlockSelection);
            L.InsertV2DObject(this, v2dPoly);
        }
        #endregion

        #region draw color numbers
        /// <summary>
        /// Writes the scale values next to the bar. In heat-flow mode the count comes from
        /// TextCntStepFlow; otherwise it comes from the range divided by TextStepKelvin.
        /// </summary>
        private void OL(ViewMan2D L)
        {
            PsiDetailElement psiDetailEl = PsiDetailElement.Find(Foil);
            if (null == psiDetailEl && null == ownPlot)
            {
                return;
            }

            PsiDetailProperties pr = psiDetailEl.PsiProps;
            ColorBarProperties xx = this.ColorBarProps;

            if (psiDetailEl.PsiProps.DrawHeatFlow)
            {
                DraraLio.Fem2DHeat.Plot.PlotHeatFlow pltElList = psiDetailEl.GetFlowPlot();
                if (null == pltElList)
                {
                    return;
                }

                //calc viewstep
                double def = pltElList.maxT - pltElList.minT;
                double min = pltElList.maxT;

                // At least one interval is used, so the division below and the label spacing never
                // divide by zero.
                long cntStep = Math.Max(1, xx.TextCntStepFlow);
                double viewStep = def / cntStep;


                string txt = ResourceHelper.GetString("STR_CBTEXTFLOW");
                YL(L, xx, viewStep, cntStep, min, txt);
            }
            else // draw StatePlot
            {
                DraraLio.Fem2DHeat.Plot.PlotElementList pltElList = ownPlot;
                if (null == pltElList)
                {
                    if (null != psiDetailEl)
                        pltElList = psiDetailEl.GetFemPlot();
                }

                if (null == pltElList)
                {
                    return;
                }

                //calc viewstep
                // calc min, and max values
                double viewStep = Math.Max(0.001, xx.TextStepKelvin);
                double def = pltElList.maxT - pltElList.minT;

                // The label count is clamped to 5..35 and the step is then re-derived to fill the
                // bar exactly. For example, with range 20: a step of 1 gives 20 labels, a step of
                // 0.5 gives 40 and is cut to 35 (step about 0.571), and a step of 10 gives 2 and
                // is raised to 5 (step 4).
                long cnt = (long)(def / viewStep);
                if (cnt > 35) // if there are to many color numbers
                    cnt = 35;

                if (cnt < 5) // if there are to few color numbers
                    cnt = 5;

                // Labels run from the maximum at the top downward, matching the band order of the
                // bar.
                double min = pltElList.maxT;

                viewStep = def / cnt;

                string txt = ResourceHelper.GetString("STR_CBTEXTPLOT");
                YL(L, xx, viewStep, cnt, min, txt);
            }
        }

        /// <summary>
        /// Places cnt+1 labels evenly from the top edge to the bottom edge of the bar at its right
        /// side. Each value is rounded to one decimal and decreases by step. Returns the value
        /// after the last label.
        /// </summary>
        private double YL(ViewMan2D L, ColorBarProperties leg, double step, long cnt, double min, string fmt)
        {
            double valStep = leg.Height / cnt;
            // This is the top-right corner of the bar, so the labels sit beside it rather than on
            // the colors.
            Vector2 p0 = new Vector2(Pos.x + 0.5 * leg.Width, Pos.y + leg.Height * 0.5);

            V2DObjectList textList = new V2DObjectList();

            // add text to v2dlist
            for (int i = 0; i <= cnt; ++i)
            {
                double valY = p0.y - valStep * i;

                // create textproperties
                TextProperties textProp = new TextProperties(typeof(ColorBarElement), 0);
                // The rounded value is inserted into fmt through string.Format.
                textProp.Text = string.Format(fmt, Math.Round(min, 1).ToString());
				int leftAlign = 1;
                if (leftAlign != 0)
                {
                    textProp.TextData.HAlign = HAlignment.Left;
                    textProp.TextData.VAlign = VAlignment.Middle;
                }
                else
                {
                    textProp.TextData.HAlign = HAlignment.Right;
                    textProp.TextData.VAlign = VAlignment.Middle;
                }

                textProp.TextData.Scaled = true;

                double sizeFactor = leg.TextHeight;
                // The box passed for each label is three times the text height. For example, a
                // TextHeight of 2.5 gives 7.5.
                double sizeFactor_2 = sizeFactor * 3.0;
                // A 10% offset of the text height, negated for left alignment. It is computed but
                // not passed to InsertText.
                double sizeFactor_10 = 0.10 * sizeFactor;
                if (leftAlign != 0)
                    sizeFactor_10 *= -1.0;

                // create tesxt and add it to list
                Vector3 topleft = new Vector3(p0.x, valY, 0);
                L.InsertText(this, topleft, textProp, sizeFactor, sizeFactor_2, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.ElementSpecific | V2DObjectBehaviorFlags.BlockSelection);
                min -= step;
            }

            // draw objects
            L.InsertV2DObjectList(this, textList);
            return min;
        }
        #endregion




		#region ViewMan2D Representation
		/// <summary>
		/// Inserts the 2D representation of this object
		/// </summary>
		/// <param name="viewMan">ViewMan2D</param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				base.Insert2DRep(viewMan);
				// If no View specific contents should be inserted and the object is
				//   View specific, no representation is inserted
				if (viewMan.PrefersViewSpecific ^ IsViewSpecific)
					return;

                PsiDetailElement psiDetailEl = PsiDetailElement.Find(Foil);
                // Nothing is drawn unless the owning detail element exists and explicitly enables
                // its color bar.
                if (null == psiDetailEl || null == psiDetailEl.PsiProps || true != psiDetailEl.PsiProps.DrawColorBar)
                    return;

                // The bar is inserted before the labels.
                YL(viewMan);
                OL(viewMan);
                return;

            }
			catch (Exception ex)
			{
				// Drawing errors are logged and swallowed, so a failing legend does not interrupt
				// rendering of the rest of the view.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}
		#endregion


		#region ViewMan3D Representation
		/// <summary>
		/// Inserts the 3D representation of this object
		/// </summary>
		/// <param name="viewMan">ViewMan3D</param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}
		#endregion


		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			try
			{
				// Section views get an empty outline, so the legend has no pickable shape there.
				if (viewMan is ViewManSection)
				{
                    return new Poly2();
                }

				// The outline follows the same rectangle used for toggle offsets. It is empty when
				// the properties are missing.
				Poly2 poly2D = new Poly2(GetBoxPoly3());
				poly2D.Closed = true;
				
				return poly2D;
			}
			catch (Exception)
			{
				// Any failure yields an empty outline instead of an exception.
				return new Poly2();
			}
		}
		
		
		/// <summary>
		/// Returns a clone of this object for UNDO operation purposes.
		/// The clone returned need not be a deep copy
		/// </summary>
		/// <returns>Clone of this object</returns>
		public override object CloneUndo()
		{
			// The undo copy goes through the copy constructor and keeps the original Guid, unlike
			// Clone.
			return new ColorBarElement(this);
		}


		#region GUI Items
		/// <summary>
        /// according to Brivelin
		/// </summary>
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if (args.PageDialog == null)
				return null;

			
			args.PageDialog.Text = ResourceHelper.GetString( "STR_COLORBAR");

			IList pages = AddDialogPages(args);
    		args.PageDialog.DataEventHandling = PageEventHandlingType.EventHandlerPropertySet;
			return pages;
		}
		#endregion GUI Items

		/// <summary>
		/// Populates a SerializationInfo with the data needed to serialize the target object.
		/// </summary>
		/// <param name="info">The SerializationInfo to populate with data.</param>
		/// <param name="context">The destination (see StreamingContext) for this serialization.</param>
		/// <remarks>
		/// This member is called automatically by serialization services and is not intended
		/// to be called by users.
		/// </remarks>
		/// <exception cref="System.Security.Permissions.SecurityAction.LinkDemand">
		/// Requires serialization permission.
		/// </exception>
		public override void GetObjectData(SerializationInfo info,
										   StreamingContext context)
		{
            // The version is set before the base class writes the data, so it is stored with the
            // element.
            ObjectVersion = 1;
			base.GetObjectData(info, context);
		}

        #region IPsiThermElement implementation
        /// <summary>
        /// Indicates whether this element belongs to C-PsiTherm or another plugin (e.g. C-Instrumentation)
        /// </summary>
        public bool IsPartOfPsiTherm
        {
            get 
            { 
                return true;
            }
        }

        /// <summary>
        /// Indicates whether a new calculation is neccessary because of changes to this element
        /// </summary>
        public bool NewCalculationIsNecessary
        {
            get 
            { 
                // Changes to the legend never require a new thermal calculation.
                return false;
            }
        }
#endregion

        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();

            // The parent link is looked up again from the foil after references are rebuilt, for
            // example after loading.
            ParentObj = PsiDetailElement.Find(this.Foil);
        }




        /// <summary>
        /// Returns the first ColorBarElement in the list. Returns null for a null list, an empty
        /// list, or a list without one.
        /// </summary>
        public static ColorBarElement Find(BaseObjectCollList list)
        {
            if (list == null)
                return null;

            ColorBarElement obj = null;
            foreach (BaseObject tempObj in list)
            {
                obj = tempObj as ColorBarElement;
                if (obj != null)
                    break;
            }

            return obj;
        }

        public static ColorBarElement Find(BFoil foil)
        {
            try
            {
                // Any exception, such as a null foil, results in null.
                return Find(foil.BaseObjectList);
            }
            catch
            {
                return null;
            }
        }



        /// <summary>
        /// Returns the first ColorBarProperties in Properties, or null. Callers that build geometry
        /// check for null.
        /// </summary>
        public ColorBarProperties ColorBarProps
        {
            get
            {
                foreach (object obj in Properties)
                {
                    if (obj is ColorBarProperties) 
                        return (obj as ColorBarProperties);
                }
                return null;
            }
        }
    }
}
