using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.PlugIn;
using Brivelin.DalraVel;

using Brivelin.PlugIns.PsiTherm3D.Forms;

namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// The plug-in's state that no other part of the class declares: the host, the category and
    /// its tool lists, the image indexes of the category and its tools (their pictures are not in
    /// the sources: blank placeholders), the keys of the plug-in's view managers and the scale of
    /// the project template.
    /// </summary>
    public partial class PsiTherm3D
    {
        /// <summary>Keys of the view managers the plug-in makes (detail, perspective, section).</summary>
        public static readonly Guid VIEMAN_PSIDETAIL3D_GUID = new Guid("ac31ba89-f5d7-4481-8d76-74aab7fb66da");
        public static readonly Guid VIEMAN_PERSPECTIVE_GUID = new Guid("2a446812-e926-48f9-9ab3-856b64edf5a4");
        public static readonly Guid VIEMAN_SECTIONVIEW_GUID = new Guid("d3503288-e5f2-45d3-82b4-256aabf58008");

        /// <summary>Scale of the project template, for the perspective and section drawings.</summary>
        internal static double scaleForPerspectiveDrawings = 50;

        /// <summary>Trial days given to the licence check (the licence stand-ins refuse).</summary>
        private const int LR = 0;

        private IPlugInHost _plugInHost;
        /// <summary>The host's serial number of the plug-in, kept for ProductSerialNumber.</summary>
        private string _sernum { get { return productSerialNumber; } set { productSerialNumber = value; } }
        /// <summary>The tool group was activated for the current document.</summary>
        private bool toolGroupActivated;
        /// <summary>Read only by FechUIdlg_It_onComplete, which nothing calls; no step fills it.</summary>
        private readonly List<object> bx = new List<object>();
        /// <summary>Demo time.</summary>
        private int tm;
        /// <summary>The licence data string was found and read once this session (LicensingCheck).</summary>
        private bool cc;
        /// <summary>The host's plug-in data string (LicensingCheck).</summary>
        private string v;
        /// <summary>The marker composed by LicensingCheck when the data string holds it.</summary>
        private string w;
        /// <summary>1 for a student or special licence, else 0 (the licence check).</summary>
        private static long t;
        /// <summary>The printout type chosen last, offered as the preselection.</summary>
        private int lastPrintoutType;
        /// <summary>The plug-in's main control (calculation options panel).</summary>
        private static PsiTherm3DMainCrtl mainControl;

        /// <summary>The boundary table (data\PsiVal.xml), loaded at the start.</summary>
        private static Elements3D.Boundarys.Boundary4108Table3D boundary4108Table;

        private CategoryToolsData CategorieData;
        private readonly List<ToolsData> DetailToolsList = new List<ToolsData>();
        private readonly List<ToolsData> PrintToolsList = new List<ToolsData>();

        private const int CategorieImageIndex = 0;
        private const int SeparatorImageIndex = 1;
        private const int SuperSlabImageIndex = 2;
        private const int SuperSlabTool1ImageIndex = 3;
        private const int SuperSlabTool2ImageIndex = 4;
        private const int SuperSlabTool3ImageIndex = 5;
        private const int SuperSlabTool4ImageIndex = 6;
        private const int SuperBarImageIndex = 7;
        private const int SuperBarTool1ImageIndex = 8;
        private const int SuperBarTool2ImageIndex = 9;
        private const int GuideRoofImageIndex = 10;
        private const int GuideRoofTool1ImageIndex = 11;
        private const int GuideRoofTool2ImageIndex = 12;
        private const int GuideRoofTool3ImageIndex = 13;
        private const int BoundaryInsideImageIndex = 14;
        private const int BoundaryOutsideImageIndex = 15;
        private const int BoundaryFreeImageIndex = 16;
        private const int BoundaryTool1ImageIndex = 17;
        private const int BoundaryTool2ImageIndex = 18;
        private const int BoundaryTool3ImageIndex = 19;
        private const int BoundaryTool4ImageIndex = 20;
        private const int UValueAreaImageIndex = 21;
        private const int UValueAreaTool1ImageIndex = 22;
        private const int UValueAreaTool2ImageIndex = 23;
        private const int DetailTool1ImageIndex = 24;
        private const int DetailTool2ImageIndex = 25;
        private const int DetailTool3ImageIndex = 26;
        private const int DetailTool4ImageIndex = 27;
        private const int ExtraToolsImageIndex = 28;
        private const int ExtraToolImageIndex = 29;
        private const int TemperatureLabelImageIndex = 30;
        private const int TemperatureLabelToolImageIndex = 31;
        private const int PrintBoxImageIndex = 32;
        private const int PrintBoxToolImageIndex = 33;
        private const int ColorBarImageIndex = 34;
        private const int MaterialLegendImageIndex = 35;
        private const int BoundaryLegendImageIndex = 36;
        private const int ToolGroup1ImageIndex = 37;
        private const int ToolGroup1Tool1ImageIndex = 38;
        private const int ToolGroup1Tool2ImageIndex = 39;
        private const int ToolGroup1Tool3ImageIndex = 40;
        private const int ToolGroup1Tool4ImageIndex = 41;
        private const int ToolGroup1Tool5ImageIndex = 42;
        private const int ToolGroup2ImageIndex = 43;
        private const int ToolGroup2Tool1ImageIndex = 44;
        private const int ToolGroup2Tool2ImageIndex = 45;
        private const int ToolGroup2Tool3ImageIndex = 46;
        private const int ToolGroup3ImageIndex = 47;
        private const int ToolGroup3Tool1ImageIndex = 48;
        private const int ImageCount = 49;

        private ImageList categorieImageList;

        /// <summary>The pictures of the category and its tools: blank placeholders.</summary>
        private ImageList CategorieImageList
        {
            get
            {
                if (categorieImageList == null)
                {
                    categorieImageList = new ImageList();
                    for (int i = 0; i < ImageCount; i++)
                        categorieImageList.Images.Add(new Bitmap(16, 16));
                }
                return categorieImageList;
            }
        }
    }
}
