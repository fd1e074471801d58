using System;
using System.Collections.Generic;
using System.Reflection;

using Brivelin.CyCore;
using Brivelin.CyCore.Guides;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyNcStruct.Lib3D;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Mesh;

namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// The drawing mode the hydroph (section) setup gives its detail: the mesh representation.
    /// PsiDetail3DProperties.SetDrawingElementsModus takes the modes 0 to 4 only, so the detail
    /// keeps the mode of its properties.
    /// </summary>
    internal static class PsiDetail3DElement3DModus
    {
        internal const int HYDROPH = (int)Elements3D.eDrawingElementRepresentationMode.mesh;
    }

    /// <summary>
    /// The plug-in's members its tools and forms call: the guides of the detail for the 3D tools, the licence level
    /// and the plug-in's texts.
    /// </summary>
    public partial class PsiTherm3D
    {
        /// <summary>Squared length below which a cut line of the section tool counts as none.</summary>
        internal const double EPSILONX100 = MeshGenerator3D.MESH3D_EPS * 100;

        private static string productSerialNumber;

        /// <summary>The serial number the host keeps for the plug-in ("DEMO" without one).</summary>
        internal static string ProductSerialNumber
        {
            get { return productSerialNumber; }
        }

        /// <summary>1 when the licence check passes outside the demo, else 0.</summary>
        internal static long LicenseLevel
        {
            get { return !Application.Version.IsDemo && L(false) ? 1L : 0L; }
        }

        internal static int LicenceState
        {
            get { return (int)LicenseLevel; }
        }

        /// <summary>The licence data: the host's data string of the plug-in, read once a session.</summary>
        private void P()
        {
            if (cc)
                return;
            cc = true;
            v = Application.PlugInHost.GetPluginDataString(this) as string;
        }

        #region Texts
        private string AssemblyVersion
        {
            get { return GetType().Assembly.GetName().Version.ToString(); }
        }

        private string AssemblyCompany
        {
            get
            {
                AssemblyCompanyAttribute attr = Attribute.GetCustomAttribute(GetType().Assembly, typeof(AssemblyCompanyAttribute)) as AssemblyCompanyAttribute;
                return attr == null ? string.Empty : attr.Company;
            }
        }

        private string AssemblyDescription
        {
            get
            {
                AssemblyDescriptionAttribute attr = Attribute.GetCustomAttribute(GetType().Assembly, typeof(AssemblyDescriptionAttribute)) as AssemblyDescriptionAttribute;
                return attr == null ? string.Empty : attr.Description;
            }
        }

        private string AssemblyProduct
        {
            get
            {
                AssemblyProductAttribute attr = Attribute.GetCustomAttribute(GetType().Assembly, typeof(AssemblyProductAttribute)) as AssemblyProductAttribute;
                return attr == null ? GetType().Assembly.GetName().Name : attr.Product;
            }
        }
        #endregion

        #region Panel
        /// <summary>The active detail is shown again in its views (a new legend or plot element).</summary>
        internal static void InvalidatePostprocessing()
        {
            PsiDetail3DElement detail = GetActivePsiDetail3DElement();
            if (detail != null)
                detail.UpdateInSolidManager();
        }

        /// <summary>Selects the element inserted last on the active foil.</summary>
        internal static void SelectLastInserted()
        {
            Document doc = Application.ActiveDocument;
            BFoil foil = Application.ActiveFoil;
            if (doc == null || foil == null || foil.BaseObjectList.Count < 1)
                return;
            doc.SelectObject(foil.BaseObjectList[foil.BaseObjectList.Count - 1] as BaseObject, true);
        }

        /// <summary>
        /// A new view of the detail gets the detail's plot elements and shows what the detail's
        /// settings say.
        /// </summary>
        internal static void ActualizeDetailView(IView view, ViewMapGeo viewMap, PsiDetail3DElement detail)
        {
            if (view == null || detail == null)
                return;
            CreatePlot2DElements(view, viewMap, detail, true);
            PsiDetail3DElement.UpdateDrawing(view, detail.DetailProps);
        }
        #endregion

        /// <summary>
        /// A new project's thermal foil gets its detail (with the detail's collision element) when
        /// it has none yet.
        /// </summary>
        private static void IncludeMandatoryElementsOfPsiDetailFoil(string name, IView view, ViewMap3D viewMap, BFoil foil)
        {
            if (foil == null || PsiDetail3DElement.Find(foil) != null)
                return;
            PsiDetail3DProperties props = Application.BaseProps.FindBaseProperties(typeof(PsiDetail3DElement), 0,
                typeof(PsiDetail3DProperties)) as PsiDetail3DProperties;
            if (props == null)
                props = new PsiDetail3DProperties();
            PsiDetail3DElement detail = new PsiDetail3DElement(view.Document, props);
            detail.ConstructSolidGeometry();
            view.Document.Insert(detail, foil);
            PsiCollisionProperties prc = Application.BaseProps.FindBaseProperties(typeof(PsiCollisionElement), 0,
                typeof(PsiCollisionProperties)) as PsiCollisionProperties;
            if (prc == null)
                prc = new PsiCollisionProperties(typeof(PsiCollisionElement), 0);
            PsiCollisionElement collision = new PsiCollisionElement(view.Document, prc);
            detail.AddChildElement(collision, false);
            view.Document.Insert(collision, foil);
        }

        #region Guides
        /// <summary>
        /// A 3D tool builds its snap buffers: the detail's grid and axis lines and the roof
        /// guides' lines go into its foil as guides (each once).
        /// </summary>
        private void OnToolAddGuides(string properties, IView activeView, ViewMap3D viewMap, BFoil foil)
        {
            if (activeView == null || foil == null)
                return;
            List<RayXYZ> lines = new List<RayXYZ>();
            OnNcStructStructureCreated(activeView.Document, lines);
            foreach (RayXYZ line in lines)
            {
                Vector3 p2 = line.Org + line.Dir;
                if (!HasGuide(foil, line.Org, p2))
                    activeView.Document.Insert(new BGuide3D(activeView.Document, viewMap, line.Org, p2, false, null), foil, properties);
            }
        }

        private void OnAddBarGuides(string properties, IView activeView, ViewMap3D viewMap, BFoil foil)
        {
            OnToolAddGuides(properties, activeView, viewMap, foil);
        }

        private static bool HasGuide(BFoil foil, Vector3 p1, Vector3 p2)
        {
            foreach (BaseObject obj in foil.BaseObjectList)
            {
                BGuide3D guide = obj as BGuide3D;
                if (guide != null && guide.P1.GetDistanceTo(p1) < 0.0001 && guide.P2.GetDistanceTo(p2) < 0.0001)
                    return true;
            }
            return false;
        }
        #endregion

        /// <summary>The tools' pictures go back to the category after a context menu.</summary>
        private void RestoreCurrentCategorieImageList(object sender, CompleteContextMenuEventArgs e)
        {
            if (CategorieData != null)
                CategorieData.CategoryAndToolsImageList = CategorieImageList;
        }

        /// <summary>
        /// Called first in Initialize ("generate our Category"). The category itself, CategorieData
        /// with its groups and tools, is built further down in Initialize after the licence check and
        /// the registrations its tools attach to (024 calls Init() in the same place and builds its
        /// category inline too). Here the category starts anew: no category yet, and the detail and
        /// print tool lists the view-dependent pass reads start empty.
        /// </summary>
        private void CreationCategorie()
        {
            CategorieData = null;
            DetailToolsList.Clear();
            PrintToolsList.Clear();
        }

        /// <summary>
        /// Called in Initialize before the boundary table is loaded ("during start of application
        /// open a table file"; 024's twin in the same place is CheckDirectoriesAndPath). Checks the
        /// path of the table file Boundary4108Table3D.LoadFromXML opens, by the same rule (data\PsiVal.xml
        /// beside the program, in the culture folder for cultures other than de-DE), and logs it;
        /// the message for a missing file stays with LoadFromXML.
        /// </summary>
        private void CallOpeningOFBoundaryProject()
        {
            string dir = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            string cn = System.Windows.Forms.Application.CurrentCulture.Name;
            if (cn != "de-DE")
                dir = System.IO.Path.Combine(dir, cn);
            string fn = System.IO.Path.Combine(dir, @"data\PsiVal.xml");
            if (System.IO.File.Exists(fn))
                Logging.Log(this, fn, LoggingType.Information);
            else
                Logging.Log(this, fn, LoggingType.Warning);
        }
    }
}
