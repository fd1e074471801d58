/*
 * Turns the points entered with a rectangle tool into a rectangle guide instead of a drawn shape.
 * OnMouseDown and TransferPoint remember the view map that was active at the first point. Once
 * enough points are collected, CreateGuide inserts a BGuide either into that view map or into the
 * foil. The point list is then reset so the tool keeps running.
 */
using System;
using Brivelin.CyMath;
using System.Windows.Forms;
using Brivelin.DalraVel;
using Brivelin.CyCore.Tools;


namespace Brivelin.CyCore.Guides
{
	/// <summary>
	///  Eine Klasse zur Verwaltung des Eingabewerkzeug Rechtschneiders für Hilfslinien und des Werkzeugs Rechteck auf einer Zeichnungsebene.
	/// </summary>
    public class GuideRectTool : ToolRectangle
    {
        /// <summary>
        /// Guide settings applied to every guide this tool creates, taken from the application's
        /// base properties registered for BGuide, or a default set when none is registered.
        /// </summary>
        private readonly GuideProperties guideProperties;

        public GuideRectTool(Document doc, BFoil foil, string undoText, int nPoints, ToolRectangle.RectType rectType)
            : base(doc, foil, undoText, null, Tool.ExclusiveMode.Exclusive, nPoints, rectType)
        {
            this.restrictToWorkingPlane = false;
            // The direct cast throws if the registered entry has another type; a missing entry
            // gives null and is replaced just below.
            this.guideProperties = (GuideProperties)Application.BaseProps.FindBaseProperties(typeof(BGuide), 0);
            if (this.guideProperties == null)
            {
                this.guideProperties = new GuideProperties();
            }
            Tool.EnsureVisibiliy(Application.ActiveView, typeof(BGuide));
            this.CreateDefaultCursor(false);
        }

        // Erzeugt eine Hilfslinie.
        private void CreateGuide()
        {
            this.UpdateAllViews(ViewUpdateReason.ClearCursor);
            // Only TwoPoints produces a guide; any other rectangle type just clears the cursor and
            // inserts nothing.
            switch (this.Type)
            {
                case ToolRectangle.RectType.TwoPoints:
                    {
                        ViewMan2D viewMan2D = this.startViewMap.ViewMan as ViewMan2D;
                        // A view-specific preference is only read from a 2D view manager; any
                        // other manager yields false.
                        bool prefersViewSpecific = (viewMan2D != null) ? viewMan2D.PrefersViewSpecific : false;
                        BGuide bGuide = new BGuide(this.document, prefersViewSpecific, GuideType.Rectangle, this.guideProperties, StartPoint, Points[1]);
                        // A view-specific guide goes only into the view map of the first click;
                        // otherwise it is inserted on the foil.
                        if (bGuide.IsViewSpecific)
                        {
                            this.document.InsertExclusively(bGuide, this.startViewMap, this.undoText);
                        }
                        else
                        {
                            this.document.Insert(bGuide, this.foil, undoText);
                        }
                    }
                    break;
            }
        }

        public override ToolRectangle.Result OnMouseDown(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            // On the first point the active view map is stored and passed on instead of the
            // caller's viewMap; later clicks use the given one.
            if (Count == 0)
            {
                this.startViewMap = Application.ActiveViewMap;
                return base.OnMouseDown(sender, e, this.startViewMap as IViewMapGeo);
            }
            return base.OnMouseDown(sender, e, viewMap);
        }

        protected override ToolRectangle.Result TransferPoint(Vector3 point)
        {
            if (Count == 0)
                this.startViewMap = Application.ActiveViewMap;
            ToolRectangle.Result result = base.TransferPoint(point);
            if (Count >= NumberOfPoints)
            {
                this.CreateGuide(); 
                // Resetting Count and Points keeps the tool active, so with NumberOfPoints of 2
                // the third click starts a new rectangle; GoOn is returned for the same reason,
                // whatever the base result was.
                Count = 0;
                Points.Clear();
            }
            return ToolRectangle.Result.GoOn;
        }
    }
}
