/*
 * Shows a BarArrangement in a 2D view and passes the view document's selection events on.
 * UpdateParameters rebuilds the whole view from the arrangement. It first computes the
 * arrangement's geometry if needed, then adds the area contour, the bar contours, the bar edges
 * and one container per bar, shifting the drawn geometry so the area contour's center lies at the
 * origin. It runs when the control loads and each time BarArrangement is assigned. The select and
 * deselect handlers are attached in OnLoad and detached in Dispose, and both raise
 * SelectionChanged with the view document as sender.
 */
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.OpeningConstruction;
using Brivelin.CyAEC.Controls;

namespace Brivelin.CyAEC.Controls.OpeningConstruction
{
    public class BarEditorControl : View2DControl
    {
        #region Data

        /// <summary>
        /// The arrangement being displayed; while it is null, UpdateParameters leaves the view
        /// untouched.
        /// </summary>
        BarArrangement      arrangement = null;

        private IContainer components = null;

        /// <summary>
        /// These styles are static, so every instance of the control shares them. The area is drawn
        /// hatched in white over a PowderBlue back colour, with a thin black outline.
        /// </summary>
        static readonly LineProperties areaLineProps =
                new LineProperties(LineStyle.Solid, 0.01f, Color.Black)
                        {PenStyle = PenStyle.Solid };
        static readonly FillProperties areaPolyProps =
                new FillProperties(FillStyle.Hatch, Color.White)
                        {
                                LinearGradientMode = LinearGradientMode.ForwardDiagonal,
                                BackColor = Color.PowderBlue
                        };
        /// <summary>
        /// Bar edges get a wider black line than the area outline. Bar contours are filled solid
        /// brown and drawn without an outline, because UpdateParameters passes LineProperties.Empty
        /// for them.
        /// </summary>
        static readonly LineProperties barLineProps =
                new LineProperties(0.18f, Color.Black);
        static readonly FillProperties barPolyProps =
                new FillProperties(FillStyle.Solid, Color.Brown);

        #endregion

        public BarEditorControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Raised for both selection and deselection, with the view document as sender and the
        /// original SelectObjectEventArgs. Handlers must inspect those arguments to tell the two
        /// cases apart.
        /// </summary>
        public event EventHandler SelectionChanged;

        #region Overrides

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);

            // The handlers are attached only if the view document exists at load time; Dispose
            // detaches the same two handlers.
            if (viewDocument != null)
            {
                viewDocument.SelectingBaseObject +=
                    this.ElementSelected;
                viewDocument.DeselectingBaseObject +=
                    this.ElementDeselected;
            }

            // Builds the view for an arrangement that was assigned before the control loaded.
            this.UpdateParameters();
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing)
                {
                    if (components != null)
                    {
                        components.Dispose();
                    }

                    // Detaching stops the view document's event lists from keeping references to
                    // the disposed control.
                    if (viewDocument != null)
                    {
                        viewDocument.SelectingBaseObject -=
                            this.ElementSelected;
                        viewDocument.DeselectingBaseObject -=
                            this.ElementDeselected;
                    }
                }
            }
            finally
            {
                // Runs in finally so the base control is disposed even if detaching throws.
                base.Dispose(disposing);
            }
        }

        #endregion // overrides

        #region Properties

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public BarArrangement BarArrangement
        {
            get
            {
                return arrangement;
            }
            set
            {
                // Any assignment, even of the same instance again, rebuilds the whole view.
                arrangement = value;

                this.UpdateParameters();
            }
        }

        #endregion properties

        #region Member Functions

        void ElementDeselected(object sender, SelectObjectEventArgs e)
        {
            if (SelectionChanged != null)
            {
                SelectionChanged(viewDocument, e);
            }
        }

        void ElementSelected(object sender, SelectObjectEventArgs e)
        {
            if (SelectionChanged != null)
            {
                SelectionChanged(viewDocument, e);
            }
        }

        /// <summary>
        /// Clears the view and refills it from the arrangement, and does nothing when no
        /// arrangement is set. Errors are logged, not rethrown, and the view keeps whatever was
        /// added before the failure.
        /// </summary>
        void UpdateParameters()
        {
            if (arrangement == null)
            {
                return;
            }

            if (!arrangement.IsComputed)
            {
                arrangement.ComputeGeometry();
            }

            // Updates are suspended while objects are added. The finally block re-enables them, so
            // the view refreshes once at the end, even if building fails.
            base.DisableUpdate();
            try
            {
                base.ClearView();

                var center = arrangement.AreaContour.GetCenter();
                // Every drawn shape is shifted by the negated center. For example, a contour
                // centered at (2, 1.5) gives trans (-2, -1.5), so its center is drawn at (0, 0).
                var trans = -center;

                Poly2 poly;

                #region Area representation
                // Contours are cloned before translating so the arrangement's own polygons keep
                // their coordinates.
                poly = (Poly2)arrangement.AreaContour.Clone();
                poly.Translate(trans);

                var areaPoly = new V2DPolygon(poly, areaPolyProps, areaLineProps,
                                              V2DObjectBehaviorFlags.Selectable |
                                              V2DObjectBehaviorFlags.Snappable);
                base.Add(areaPoly, false);
                #endregion // Area representation
                #region Bar contours representation
                foreach (Poly2 poly2 in arrangement.BarContours)
                {
                    var poly3 = (Poly2)poly2.Clone();
                    poly3.Translate(trans);

                    var barContourPoly = new V2DPolygon(poly3, barPolyProps, LineProperties.Empty, 
                                                        V2DObjectBehaviorFlags.Selectable);
                    base.Add(barContourPoly, false);
                }
                #endregion // Bar contours representation
                #region Bar edges representation
                foreach (Line2 l in arrangement.BarEdges)
                {
                    // The edge is translated in place, wrapped in a V2DLine, then translated back
                    // by center, so the arrangement's stored edge ends with a net shift of zero.
                    l.Translate(trans);
                    var edge = new V2DLine(l, barLineProps,
                                           V2DObjectBehaviorFlags.Selectable);
                    l.Translate(center);

                    base.Add(edge, false);
                }
                #endregion // Bar edges representation
                #region Bar representation
                foreach (BarBase bb in arrangement.Bars)
                {
                    // Each bar gets a container that refers back to this editor, rather than
                    // translated geometry.
                    var container = new BarViewContainer(viewDocument, bb);
                    container.BarEditor = this;

                    base.Insert(container);
                }
                #endregion // Bar representation

                // Fits the view to the new content when a view map is attached.
                if (viewMap != null)
                {
                    ((ViewMapGeo)viewMap).ZoomAll();
                }
            }
            catch (Exception exc)
            {
                Logging.Log(this, "BarEditorControl::UpdateParameters - Failed", exc,
                            LoggingType.Error);
            }
            finally
            {
                base.EnableUpdate(true);
            }
        }

        #endregion // Member Functions

        #region Component Designer generated code

        private void InitializeComponent()
        {
            ((ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // BarEditorControl
            // 
            this.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Name = "BarEditorControl";
            this.Size = new System.Drawing.Size(148, 148);
            this.UserInteraction = true;
            ((ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
