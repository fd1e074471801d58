/*
 * Turns picked points into a 3D section view of the active thermal detail. With no reference plane
 * yet, a point fixes that plane and switches the cursor to level mode. Once Count reaches 3,
 * Create flattens the polygon points onto the plane. CreatePerspectiveCut then builds a section
 * view manager, a new view, a SectionViewElement3D and, when a parent detail exists, a lettering
 * text. ResetTool clears points, plane and cursor, so the next section starts fresh; the
 * properties looked up in the constructor are reused by every creation.
 */
using System;
using DortaRo.Common.Tools;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Sections;

using Brivelin.AECPlus.GeoTools;

using Brivelin.PlugIns.PsiTherm3D.Views;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;

namespace Brivelin.PlugIns.PsiTherm3D.Views
{
    /// <summary>
    /// Tool for 3D view, based only on 3 points (2 on ground floor and 1 in height)
    /// 
    /// This tool is a copy of SectionView3D Tool
    /// as base for the perspective drawing
    /// </summary>
    public class SectionViewTool3D : CadTool3dUniversal
    {
        /// <summary>
        /// Both are looked up in CyCore.Application.BaseProps, or created and loaded from defaults
        /// if none are registered. Each creation overwrites sectionViewProperties in place.
        /// </summary>
        private readonly SectionProperties sectionProperties;
        private readonly SectionViewProperties3D sectionViewProperties;

        #region Constructor
        public SectionViewTool3D(Document doc, BFoil foil, String undoText, Cursor cursor, ExclusiveMode exclusiveMode,
         ToolPolygon.PolyType polyType)
			: base(doc, foil, undoText, cursor, exclusiveMode, polyType)
        {
            // get section view properties
            sectionProperties =
                (SectionProperties)CyCore.Application.BaseProps.FindBaseProperties(typeof(SectionViewElement3D), 0, typeof(SectionProperties));
            if (sectionProperties == null)
            {
                sectionProperties = new SectionProperties(typeof(SectionViewElement3D), 0);
                sectionProperties.ReadDefaults(new CyDialogDefaultsEventArgs(sectionProperties));
            }

            // get properties for the view section properties
            sectionViewProperties =
                (SectionViewProperties3D)CyCore.Application.BaseProps.FindBaseProperties(typeof(SectionViewElement3D), 0, typeof(SectionViewProperties3D));
            if (sectionViewProperties == null)
            {
                sectionViewProperties = new SectionViewProperties3D(typeof(SectionViewElement3D), 0);
                sectionViewProperties.ReadDefaults(new CyDialogDefaultsEventArgs(sectionViewProperties));
            }

            // Puts the tool into its start state, so the next point sets the reference plane.
            ResetTool();
        }
        #endregion Constructors

        #region CadTool implementation

        //----------

        public override void CreateCursor()
        {
            cursor = new SectionViewCursor3D(this);
        }

        /// <summary>
        /// Called at start and after each creation. CursorFlags is cleared and then set, leaving
        /// only ShowCoordinateSystem; the reference-plane branch of TransferPoint switches it to
        /// LevelCursor.
        /// </summary>
        private Result ResetTool()
        {
            P1 = null;
            P2 = null;
            P3 = null;

            TargetPoint = null;
            Poly.Points.Clear();

            UniversalCursor3D.CursorFlags = (Cursor3dUniversalFlags)0;
            UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.ShowCoordinateSystem;

            Referenceplane = null;
            RefEdge = null;

            return Result.Success;
        }

        public override void SetStatusbarText()
        {
            base.SetStatusbarText();

            // The prompt follows progress. Without a plane it asks for the first point; Count 0, 1
            // and 2 ask for the second point, third point and direction. Higher counts keep the
            // base text.
            if (Referenceplane == null)
            {
                CyCore.Application.StatusbarText = ResourceHelper.GetString("Section2D.EnterFirstPoint");
                return;
            }

            if (Count == 0)
            {
                CyCore.Application.StatusbarText = ResourceHelper.GetString("Section2D.EnterSecondPoint");
                return;
            }

            if (Count == 1)
            {
                CyCore.Application.StatusbarText = ResourceHelper.GetString("Section2D.EnterThirdPoint");
                return;
            }

            if (Count == 2)
            {
                CyCore.Application.StatusbarText = ResourceHelper.GetString("Section2D.EnterDirection");
                return;
            }
        }

        protected override Result TransferPoint(Vector3 point)
        {
            // The base class handles the point first; the branches below then decide by the
            // reference plane and Count.
            base.TransferPoint(point);

            // With no plane yet, this point only defines the reference plane. Poly is emptied
            // afterwards, so the section points that follow start from an empty list.
            if (Referenceplane == null)
            {
                // first point
                // Set the reference plane.
                bool result = SetReferencePlane(point);

                UniversalCursor3D.CursorFlags = (Cursor3dUniversalFlags)0;
                UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.LevelCursor;

                Poly.Points.Clear();

                // Set the status text at the bottom edge of the window.
                SetStatusbarText();
                return Result.Success;
            }


            if (Count == 1)
            {
                // second point
                SetStatusbarText();
                return Result.Success;
            }

            if (Count == 2)
            {
                // direction
                SetStatusbarText();
                return Result.Success;
            }

            // Once Count is 3, the section is built from Poly's points in the start view, and the
            // tool resets for the next one.
            if (Count == 3)
            {
                Create(startViewMap.View, sectionProperties, undoText);
                return ResetTool();
            }

            return Result.Success;
        }

        #endregion CadTool implementation

        #region Create method

        /// <summary>
        /// Falls back to BSection properties, registered or loaded from defaults, when none are
        /// passed. Each Poly point is mapped into reference-plane coordinates, gets z = 0 and is
        /// mapped back. For example, plane-local (2, 3, 0.7) becomes (2, 3, 0), which flattens all
        /// points onto the plane. Exceptions are only logged.
        /// </summary>
        private void Create(IView activeView, SectionProperties properties, string undoText)
        {
            try
            {
                if (properties == null)
                {
                    properties = (SectionProperties)CyCore.Application.BaseProps.FindBaseProperties(typeof(BSection), 0, typeof(SectionProperties));
                    if (properties == null)
                    {
                        properties = new SectionProperties(typeof(BSection), 0);
                        properties.ReadDefaults(new CyDialogDefaultsEventArgs(properties));
                    }
                }


                Vector3List allPoints = new Vector3List();

                foreach (Vector3 v in Poly.Points)
                {
                    Vector3 p = v;
                    Vector3 p2 = this.ReferenceplaneMatrixInvers.MultPoint(p);
                    p2.z = 0.0;
                    allPoints.Add(ReferenceplaneMatrix.MultPoint(p2));
                }


                bool result = CreatePerspectiveCut(activeView, allPoints, PsiTherm3D.VIEMAN_SECTIONVIEW_GUID, undoText);
            }
            catch (Exception ex1)
            {
                CyUtil.Logging.Log(sender: null, method: "PsiTherm3D.SectionView.Error.NotCreateSectionView", exception: ex1, logType: LoggingType.Info);
            }
        }

        /// <summary>
        /// Needs at least three points. The first two give the section line and width; the third
        /// point's perpendicular offset from that line gives depth and direction. Returns false for
        /// a too-short line, a third point on the line, no active detail element or any exception.
        /// It returns true once view, element and text exist, and the finally block restores the
        /// view managers either way.
        /// </summary>
        private bool CreatePerspectiveCut(IView activeView, Vector3List polygonPoints, Guid viewManKey, String 
            typeName) // typeName is not used here in 3D - but typeName must depend on active language
        {

            bool enableAllViewMans = false;

            try
            {
                // Disable and remember for enablement 
                enableAllViewMans = activeView.Document.DisableAllViewMans((ViewManEnableToggleFlags)
                    ((1 << 0) /* 1 - ViewManToggleFlag.Merged */ | (1 << 1) /* 2 - ViewManToggleFlag.Visible */));

                //-------- new version ------------
                Vector3 v0 = polygonPoints[0];
                Vector3 v1 = polygonPoints[1];
                Vector3 v2 = polygonPoints[2];

                double t = 0; // t is not used

                // Worked example: p0 = (0,0,0), p1 = (4,0,0), p2 = (1,3,0). Then ax = (1,0,0), the
                // plumb point of p2 is (1,0,0), direction = (0,1,0) and az = ax × direction =
                // (0,0,1).
                Vector3 ax = Vector3.Normalize(polygonPoints[1] - polygonPoints[0]); 

                Vector3 planePoint_v2 = Vector3.PlumbPoint(polygonPoints[2], polygonPoints[0], polygonPoints[1], ref t);
                Vector3 direction = Vector3.Normalize(polygonPoints[2] - planePoint_v2);

                Vector3 az = Vector3.CrossProduct(ax, direction);
                Vector3 width = new Vector3(polygonPoints[1] - polygonPoints[0]);
                // Two points whose squared distance is below EPSILONX100 give no usable width.
                if (width.LengthSquared < PsiTherm3D.EPSILONX100)
                {
                    return false;
                }
                // defv2 is the perpendicular offset of the third point, (0,3,0) in the example.
                // The edge from p1 along it is rejected below 1e-5, which happens when the third
                // point lies on the line.
                Vector3 defv2 = polygonPoints[2] - planePoint_v2;

                Line3 planeedge = new Line3(polygonPoints[1], polygonPoints[1] + defv2);
                if (planeedge.Length < 1E-05)
                {
                    return false;
                }
                // Projecting p2 onto that edge gives the depth vector: (4,3,0) − (4,0,0) = (0,3,0)
                // in the example.
                Vector3 variablewidth = new Vector3(planeedge.Project(polygonPoints[2]) - polygonPoints[1]);

                if (variablewidth.LengthSquared < PsiTherm3D.EPSILONX100)
                {
                    return false;
                }

                

                // If depth points against az × width, the origin moves to p1 and width is
                // reversed, so the box covers the same segment with its axis turned. In the
                // example yDir = (0,4,0) and the dot product is 12, so nothing changes.
                Vector3 yDir = Vector3.CrossProduct(az, width);
                if (Vector3.DotProduct(variablewidth, yDir) < 0.0)
                {
                    polygonPoints[0] = polygonPoints[0] + width;
                    width *= -1;
                }

                // The angles come from v0, v1 and v2, which were read before any swap, so a flip
                // does not affect them.
                Vector3 SBrotations = GeoMath.CalcRotations(v0, v1, v2, false);

                Matrix4 transform3D = new Matrix4();
                
                // The frame with reversed z is rotated about X, then −Y, then Z by those angles.
                // It is then moved to the midpoint of the first two points, (2,0,0) in the
                // example.
                transform3D.SetCoordinateSystem(
                  new Vector3(0.0, 0.0, 0.0),
                    new Vector3(1.0, 0.0, 0.0),
                    new Vector3(0.0, 1.0, 0.0),
                    new Vector3(0.0, 0.0, -1.0)
                    );

                transform3D *= Matrix4.RotationX(0.0, -1); // Important

                transform3D *= Matrix4.RotationX(SBrotations.x);
                transform3D *= Matrix4.RotationY(-SBrotations.y);
                transform3D *= Matrix4.RotationZ(SBrotations.z);
                transform3D *= Matrix4.Translation((v0 + v1) * 0.5);
                               
                // The box starts at the possibly swapped first point and spans width and depth, 4
                // by 3 in the example.
                SectionData sectionData = new SectionData(new SectionBox(polygonPoints[0], width, variablewidth));

                ViewManSection viewManSection = new ViewManSection(activeView.Document, transform3D, sectionData);
                bool result = viewManSection.Disable(true);

                viewManSection.Scale = PsiTherm3D.scaleForPerspectiveDrawings;

                // avoid problems with detail view visibilities
                Visibility viewVisibilities = viewManSection.ViewVisibilities;
                // As in the perspective cut, the view starts fully visible and then inherits the
                // active view's excluded foils and types.
                Visibility activeViewVisibilities = activeView.ViewMap.ViewMan.ViewVisibilities;
                viewVisibilities.SetAllFoilsVisible();
                viewVisibilities.SetAllTypesVisible();
                viewVisibilities.ExcludedFoils.AddRange(activeViewVisibilities.ExcludedFoils);
                viewVisibilities.ExcludedBaseObjectTypes.AddRange(activeViewVisibilities.ExcludedBaseObjectTypes);

                
                BFoil actFoil = activeView.ActiveFoil;
                Visibility viewVisibilities2 = viewManSection.ViewVisibilities;

                viewManSection.ViewManKey = viewManKey;

                PsiDetail3DElement detail3DElement = PsiTherm3D.GetActivePsiDetail3DElement();
                // Without an active detail element, nothing is attached and false is returned.
                if (detail3DElement == null)
                {
                    return false;
                }
                detail3DElement.ViewManChanged(viewManSection, firstcreate: true);

                IView viewForm = Application.CreateView(activeView.Document, viewManSection, actFoil, false);
                ViewMapGeo viewMap = viewForm.ViewMap as ViewMapGeo;

                PsiTherm3D.ActualizeDetailView(viewForm, viewMap, detail3DElement);

                viewManSection.HiddenLineRemoval = true;


                // copy from Copy values from new section to section viewProperties

                sectionViewProperties.Transform.CopyValuesFrom(transform3D);
                // The shared properties take this section's transform, line length (4 in the
                // example) and depth (3) before the element below is built from them.
                sectionViewProperties.LineLenght = v0.GetDistanceTo(v1);
                // Calculate depth as length of variablewidth but security against zero depth
                sectionViewProperties.Depth = Math.Max(0.005, variablewidth.Length);

                //--------------

                SectionViewElement3D sectionView3DElement = new SectionViewElement3D(document, Foil, sectionProperties, sectionViewProperties);
                // The geometry is built before the element is attached to the detail and inserted
                // on the tool's foil under undoText.
                sectionView3DElement.ConstructSolidGeometry();

                int viewFoilIndex = detail3DElement.AddChildElement(sectionView3DElement, false);

                // Topmost element for insert: seems not supported - element is inserted on bottonmost level
                detail3DElement.Document.Insert(sectionView3DElement, Foil, undoText);

                // Create unique initial name and lettering for BView2D
                BView2D view2D = viewMap.ViewFoil as BView2D;
                if (view2D != null)
                {
                    string lettering2D;
                    lettering2D = sectionView3DElement.GetSectionViewLettering(); // Make before disposing ActiveForm

                    view2D.ViewProps.ObjectName = lettering2D; // view name
                    view2D.FireAppliedData(null); // Update view lettering -> GetLetter() is called
                }

                //-------------------
                
                // Set child section view on parent
                object parentlDetailElement = Plot2DElement.GetParentDetailElement(viewMap.ViewFoil);
                // The lettering text is added only when the view foil has a parent detail element
                // and the view manager is a ViewManSection.
                if (parentlDetailElement != null)
                {
                    ViewManSection viewMan = viewForm.ViewMap.ViewMan as ViewManSection;
                    if (viewMan != null)
                    {
                        Matrix4 m = new Matrix4(viewMan.Transform);
                        Matrix4 inverseMatrix = m.Inverse();
                        // The border is taken in section-local coordinates through the inverse
                        // transform, so the bounding box below is measured in the section's own
                        // axes.
                        Poly3 sectionborder = sectionView3DElement.GetSectionBorder(inverseMatrix);

                        // Create TextProperties
                        TextProperties properties = new TextProperties(typeof(BSectionText), 0);
                        bool result2 = properties.ReadDefaults(new CyDialogDefaultsEventArgs(properties));
                      
                        // Create Text
                        properties.TextData.HAlign = HAlignment.Center;
                        properties.TextData.VAlign = VAlignment.Bottom;

                        
                        // calculate text insert point
                       

                        BBox3 bb = sectionborder.GetBBox();

                        // The insert point is centred in x and placed at the top in y and z,
                        // lifted by three text heights. For example, x from −2 to 2, top y 1.5 and
                        // height 0.25 give (0, 2.25, top z). With centre and bottom alignment the
                        // text sits above the border, and the transform then maps the point back
                        // to world coordinates.
                        Vector3 ip = new Vector3((bb.min.x + bb.max.x) * 0.5, bb.max.y, bb.max.z);
                        ip.y += 3 * properties.TextData.WorldHeight;

                        // transform text insert point
                        ip.Transform(viewMan.Transform);

                        properties.Text = sectionView3DElement.GetSectionViewLettering();

                        BText sectionViewText = new BText(viewForm.Document, viewForm, true, ip, properties);
                        // Inserted exclusively into the new view map under the same undo text.
                        viewForm.Document.InsertExclusively(sectionViewText, viewMap, undoText);
                    }
                }
                

                //--------------
                if (viewMap != null)
                {
                    viewMap.ShowAll();
                }
                // The new section foil is handed to the plug-in (the hydroph setup builds its
                // detail there).
                FireOnAddGuides(undoText, activeView, activeView.ViewMap as ViewMap3D, viewMap.ViewFoil as BFoil);
                PsiTherm3D.UpdateMainControl(viewMap.View);
                return true;
            }
            catch (Exception ex1)
            {
                CyUtil.Logging.Log(sender: null, method: "PsiTherm3D.SectionView.Error.NotCreateSectionView", exception: ex1, logType: LoggingType.Info);
                return false;
            }
            finally
            {
                if (enableAllViewMans)
                {
                    activeView.Document.EnableAllViewMans(true);
                }
            }
        }


        #endregion Create method


    }
}
