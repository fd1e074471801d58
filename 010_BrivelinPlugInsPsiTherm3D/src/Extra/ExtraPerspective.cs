/*
 * Creates a perspective section view of the active thermal detail from a tilt angle and a
 * horizontal angle. BuildPerspectiveOLD picks the starting angles, which are fixed defaults or are
 * taken from the current 3D view direction if the user agrees. It lets the user edit them in
 * PerspectiveDialog and passes the confirmed values to CreatePerspectiveCut. That method disables
 * all view managers and builds a rotated section view manager with a fixed box. It gives the
 * manager the active view's visibility exclusions, hands it to the active detail element and opens
 * a new named view. The finally block re-enables the view managers even when creation fails.
 */
using System;
using System.Windows.Forms;



using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Views;
using Brivelin.CyCore.Sections;


using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Text;

namespace Brivelin.PlugIns.PsiTherm3D.Extra
{
    internal class ExtraPerspective
    {

        /// <summary>
        /// Returns true once the new view is created and shown. Returns false if any step throws;
        /// the exception is logged at Info level, not rethrown. Angles are in radians, and
        /// viewManKey becomes the key of the new section manager.
        /// </summary>
        private static bool CreatePerspectiveCut(
            IView activeView, 
            double slope, // in Radiants
            double azimuth, // in Radiants
            Guid viewManKey,
            String viewName)
        {

            // Holds the return value of DisableAllViewMans. It stays false if an exception comes
            // before that call, and then the finally block leaves the view managers alone.
            bool enableAllViewMans = false;

            try
            {
                // Disable and remember for enablement 
                enableAllViewMans = activeView.Document.DisableAllViewMans((ViewManEnableToggleFlags)
                    ((1 << 0) /* 1 - ViewManToggleFlag.Merged */ | (1 << 1) /* 2 - ViewManToggleFlag.Visible */));

                // --------------------

                Matrix4 transform3D = new Matrix4();

                // The frame sits at the origin with x and y unchanged and z reversed. It is then
                // rotated about X by the negated slope and afterwards about Z by the azimuth. The
                // order matters because matrix products do not commute. With the −30° default
                // slope, the X rotation is +30°.
                transform3D.SetCoordinateSystem(new Vector3(0.0, 0.0, 0.0),
                    new Vector3(1.0, 0.0, 0.0),
                    new Vector3(0.0, 1.0, 0.0),
                    new Vector3(0.0, 0.0, -1.0)
                    );

                transform3D *= Matrix4.RotationX(0.0, -1);

                transform3D *= Matrix4.RotationX(-slope);
                transform3D *= Matrix4.RotationZ(azimuth);


                // Section with an initial size of 1m x 1m

                SectionData sectionData = new SectionData(
                    new SectionBox(new Vector3(-500.0, -500.0, 500.0), new Vector3(1000.0, 0.0, 0.0), new Vector3(0.0, 0.0, -1000.0))
                    );


                // The box built above uses two 1000-long edges, along +x and −z from its corner,
                // which centres it on x = 0 and z = 0.
                ViewManSection viewManSection = new ViewManSection(activeView.Document, transform3D, sectionData);

                // The manager stays disabled while its scale, visibilities, key and view are set
                // up. It is enabled again only after the view exists and has its name.
                bool result = viewManSection.Disable(true);

                viewManSection.Scale = PsiTherm3D.scaleForPerspectiveDrawings;

                // avoid problems with detail view visibilities
                Visibility viewVisibilities = viewManSection.ViewVisibilities;
                // Visibility starts with everything shown and then takes over the active view's
                // excluded foils and object types, so the new view hides what the current view
                // hides.
                Visibility activeViewVisibilities = activeView.ViewMap.ViewMan.ViewVisibilities;
                viewVisibilities.SetAllFoilsVisible();
                viewVisibilities.SetAllTypesVisible();
                viewVisibilities.ExcludedFoils.AddRange(activeViewVisibilities.ExcludedFoils);
                viewVisibilities.ExcludedBaseObjectTypes.AddRange(activeViewVisibilities.ExcludedBaseObjectTypes);


                BFoil actFoil = activeView.ActiveFoil;

                // These explicit settings come after the copied exclusions, so they are the last
                // ones applied. Detail, superelement, colour, iso, net and temperature label types
                // are shown, while boundary slabs and BOrigin objects are hidden.
                Visibility viewVisibilities2 = viewManSection.ViewVisibilities;
                if (viewVisibilities2 != null)
                {
                    viewVisibilities2.SetBaseObjectTypeVisible(typeof(PsiDetail3DElement));
                    viewVisibilities2.SetBaseObjectTypeVisible(typeof(Elements3D.Superelements.SuperBarElement));
                    viewVisibilities2.SetBaseObjectTypeVisible(typeof(Elements3D.Superelements.SuperSlabElement)); 
                    viewVisibilities2.SetBaseObjectTypeVisible(typeof(PsiColorElement));
                    viewVisibilities2.SetBaseObjectTypeVisible(typeof(PsiIsoElement));
                    viewVisibilities2.SetBaseObjectTypeVisible(typeof(PsiNetElement));
                    viewVisibilities2.SetBaseObjectTypeVisible(typeof(TemperatureLabel));
                    viewVisibilities2.SetBaseObjectTypeInvisible(typeof(Elements3D.Boundarys.BoundarySlabElement));
                    viewVisibilities2.SetBaseObjectTypeInvisible(typeof(BOrigin));
                }


                // manager will now be a new section manager
                viewManSection.ViewManKey = viewManKey;

                // onlly visible in detail view
                // copy dimensionlines etc. to new view
                PsiDetail3DElement detail3DElement = PsiTherm3D.GetActivePsiDetail3DElement();
                // This runs before CreateView, so the detail element is already bound to this
                // manager when the view is built.
                detail3DElement.ViewManChanged(viewManSection);


                //--------------
                IView viewForm = CyCore.Application.CreateView(activeView.Document, viewManSection, actFoil, false);
                ViewMapGeo viewMap = viewForm.ViewMap as ViewMapGeo;

                // Create unique initial name for BView2D
                BView2D view2D = viewMap.ViewFoil as BView2D;
                if (view2D != null)
                {
                    view2D.ViewProps.ObjectName = viewName; // view name
                    view2D.FireAppliedData(null); // Update view lettering -> GetLetter() is called
                }

                viewManSection.Enable(false);

                // Called only after the manager has been enabled again.
                PsiTherm3D.ActualizeDetailView(viewForm, viewMap, detail3DElement);
                // --------------------

                viewManSection.HiddenLineRemoval = true;


                if (viewMap != null)
                {
                    viewMap.ShowAll();
                }
                PsiTherm3D.UpdateMainControl(viewMap.View);

                return true;
            }
            catch (Exception ex1)
            {
                // The failure is logged under the same key the section view tool uses and is
                // reported as false.
                CyUtil.Logging.Log(sender: null, method: "PsiTherm3D.SectionView.Error.NotCreateSectionView", exception: ex1, logType: CyUtil.LoggingType.Info);
                return false;
            }
            finally
            {
                //----------------
                if (enableAllViewMans)
                {
                    activeView.Document.EnableAllViewMans(true);
                }
            }
        }


        /// <summary>
        /// Returns silently when there is no view or no document. Otherwise it finds the starting
        /// angles, shows PerspectiveDialog and builds the cut from the values the user confirms.
        /// Any exception is logged rather than propagated.
        /// </summary>
        public static void BuildPerspectiveOLD(IView activeView)
        {
            if (activeView == null || activeView.Document == null)
            {
                return;
            }

            try
            {
                double slope;
                double azimuth;

                // Schrägansicht (3D): Neigung (Erhebungswinkel) = 30.00 Grad,
                // Horizontalwinkel = -30.00 Grad
                slope = Util.DegreesToRadians(-30.0);
                // These defaults are used when the active view manager is not 3D or the user
                // answers No.
                azimuth = Util.DegreesToRadians(-30.0);


                PerspectiveDialog formPerspective;

                // In a 3D view, Yes takes the angles from the current viewing ray, No keeps the
                // defaults, and Cancel leaves without creating anything.
                if (CyCore.Application.ActiveViewMan is ViewMan3D)
                {
                    string caption = CyCore.ResourceHelper.GetString("Message.PerspectiveDialog1");
                    System.Windows.Forms.DialogResult dlgRslt =
                        MessageBox.Show(CyCore.ResourceHelper.GetString("配置.PerspectiveDialog2"),
                                        caption, MessageBoxButtons.YesNoCancel,
                                        MessageBoxIcon.Question,
                                        MessageBoxDefaultButton.Button1);

                    if (dlgRslt == System.Windows.Forms.DialogResult.Yes)
                    {
                        // The ray goes through the centre of the client area, e.g. (400, 300) for
                        // an 800×600 window.
                        System.Drawing.Point pnt = new System.Drawing.Point((activeView.ViewMap.ViewForm.ClientSize.Width / 2),
                                    (activeView.ViewMap.ViewForm.ClientSize.Height / 2));

                        Ray ray = (activeView.ViewMap as ViewMapGeo).GetViewRay(pnt);
                        Vector2 rayDir = new Vector2(ray.direction.x, ray.direction.y);
                        // A ray whose x/y part is shorter than 1e-5 has no usable horizontal
                        // direction. In that case the azimuth is set to 0 and the slope comes from
                        // z alone. Otherwise the azimuth uses x and y, and the slope uses z
                        // against the horizontal length; e.g. direction (1, 1, −1) gives Atan2(1,
                        // 1) and Atan2(−1, 1.414).
                        if (rayDir.Length < 1E-05)
                        {
                            azimuth = 0.0;
                            slope = Util.Atan2(ray.direction.z, 0.0);
                        }
                        else
                        {
                            azimuth = Util.Atan2(ray.direction.x, ray.direction.y);
                            slope = Util.Atan2(ray.direction.z, rayDir.Length - 0.0);
                        }
                    }
                    if (dlgRslt == System.Windows.Forms.DialogResult.Cancel)
                    {
                        return;
                    }
                }

                // The dialog is pre-filled with the chosen angles. The values read back from it,
                // not these locals, go to CreatePerspectiveCut.
                formPerspective = new PerspectiveDialog();
                formPerspective.ViewAngle = azimuth;
                formPerspective.Slope = slope;
                formPerspective.RefreshValues();

                if (formPerspective.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                {
                    return;
                }

                ExtraPerspective.CreatePerspectiveCut(activeView,
                    slope: formPerspective.Slope, azimuth: formPerspective.ViewAngle,
                    viewManKey: PsiTherm3D.VIEMAN_PERSPECTIVE_GUID,
                    viewName: ResourceHelper.GetString("PsiTherm3D.PerspectiveView.Title"));
            }
            catch (Exception ex1)
            {
                CyUtil.Logging.Log(sender: null, method: "PsiTherm3D.SectionView.Error.NotCreateSectionView", exception: ex1, logType: CyUtil.LoggingType.Info);
            }
        }


    
    }
}
