using System;
using System.Reflection;

using Brivelin.CyCore.PlugIn;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Forms;

namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>
    /// The plug-in's state under the names its other parts read. The licence, handler and panel parts
    /// (PsiTherm.LicensingAndDocuments, .DetailViews, .Calculation, .Tools, PsiThermV3M) and Initialize (PsiTherm.Initialize) name the fields PsiTherm.cs
    /// declares under other names; each name here is that field. What no file declares is declared
    /// here: the licence data, the tool picture indexes (their pictures are not in the sources, so
    /// each shows the plug-in picture, index 0) and the registry id of the module file type.
    /// </summary>
    public partial class PsiTherm
    {
        private static ulong bj { get { return maxCount; } }
        /// <summary>The licence data string was read once this session.</summary>
        private static bool br { get { return isLoaded; } set { isLoaded = value; } }
        private string r { get { return typCode; } }
        internal static Guid VIEMAN_PSIDETAIL_GUID { get { return ELDERO_PSIDETAIL_GUID; } }
        private static PsiTherm m_plugInInstance { get { return psiTherm; } set { psiTherm = value; } }
        private static string m_strProfessionalization { get { return ai; } set { ai = value; } }
        private static ulong m_nMaxElementsInModel { get { return maxCount; } set { maxCount = value; } }
        private static Boundary4108Table m_U4108Table { get { return boundary4108Table; } set { boundary4108Table = value; } }
        private static System.Windows.Forms.ImageList m_plugInDetailsCategoryImageList { get { return plugInImages; } }
        /// <summary>The legend tools (colour bar, material, boundary).</summary>
        private static ToolsData m_toolDrawColorbar { get { return firstToolsData; } set { firstToolsData = value; } }
        private static ToolsData m_toolMaterialLegend { get { return secondToolsData; } set { secondToolsData = value; } }
        private static ToolsData m_toolBoundaryLegend { get { return thirdToolsData; } set { thirdToolsData = value; } }

        /// <summary>The edition and the module level as Initialize reads and sets them (ag, ah).</summary>
        private long m_nProfessionalization { get { return ag; } set { ag = (int)value; } }
        private long m_nProfessionalizationLevel { get { return ah; } set { ah = (int)value; } }

        /// <summary>Trial days given to the licence check (the licence stand-ins refuse).</summary>
        private const int MB = 0, m_PW = MB;

        /// <summary>The host's plug-in data string.</summary>
        internal static string ai;
        /// <summary>The licence seller (or the data key of the plug-in data string).</summary>
        private static string aj;
        /// <summary>Results are exported next to a saved drawing.</summary>
        private static bool exportResultsOnSave;
        /// <summary>The plug-in tools were added to the toolbar for the active detail view.</summary>
        private static bool toolbarToolsAdded;
        /// <summary>The plug-in data string names the ISO edition.</summary>
        private bool m_bIsISO;
        /// <summary>Registry id of the module file type (IOManager).</summary>
        private int m_iOIdModuleSymbol;

        /// <summary>The module kinds, one bit each (AllModes).</summary>
        internal const ulong PsiThermModulList = 1;
        internal const ulong PsiThermModulStartDualWlg = 2;
        internal const ulong PsiThermSRVSchnellwsSnitfullung = 4;
        internal const ulong PsiThermDIV32157 = 8;
        internal const ulong PsiThermPsiPhysikalisch = 16;

        private static int imgIndexProjectionTB;
        private static int imgIndexBuildNewDetail;
        private static int imgIndexBuildNewDetailedModel;
        private static int imgIndexBuildNewDetailedModelMirrored;
        private static int imgIndexBuildNewDetailedModelModel;
        private static int imgIndexDrawSectionToolbar;
        private static int imgIndexDrawSectionToolbarPoly;
        private static int imgIndexDrawSectionCrossToolbar;
        private static int imgIndexDraw2DRect;
        private static int imgIndexDraw2DPoly;
        private static int imgIndexDrawHeatSourceToolbar;
        private static int imgIndexDrawHeatSourceToolbarRect;
        private static int imgIndexDrawBoundaryToolbar;
        private static int imgIndexDrawBoundaryExternalToolbar;
        private static int imgIndexDrawBoundaryFreeToolbar;
        private static int imgIndexDrawPolylineInsideToolbar;
        private static int imgIndexDrawSplineInsideToolbar;
        private static int imgIndexDrawUValueSectionToolbar;
        private static int imgIndexDrawUValueSectionToolbarRect;
        private static int imgIndexGetTemperature;
        private static int imgIndexTemperatureTB;
        private static int imgIndexPrintTemplateSelect;
        private static int imgIndexColorbarTB;
        private static int imgIndexMaterialLegend;
        private static int imgIndexBoundaryLegend;
        private static int imgIndexMeshTemperaturePlot;
        private static int imgIndexTemperaturePlot;
        private static int imgIndexHeatflowColorbar;
        private static int imgIndexRenderTool;
        private static int imgIndexRenderWordIconTool;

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
    }
}
