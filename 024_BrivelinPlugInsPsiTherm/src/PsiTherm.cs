/*
 * Sets up this plug-in's licensing identity and its shared menu icons. The constructor fills
 * per-instance fields (product ID, type code, version, contact path and a date stamp), then clears
 * the static image list and reloads every embedded bitmap into it. The index that each add returns
 * goes into a static MenuImage field. All images and run-time state (ids, names, flags, tool data,
 * main control) are static, so every instance of the class sees the same values, and the most
 * recently built instance decides what the image list holds.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Licensing;
using Brivelin.CyCore.PlugIn;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Forms;
using Application = System.Windows.Forms.Application;

namespace Brivelin.PlugIns.PsiTherm
{
    public partial class PsiTherm : Brivelin.DalraVel.IPlugIn, ILicenseComponent, ILicenseComponentDialog, IPsiTherm
    {
        /// <summary>
        /// Each new instance rebuilds the static image list from scratch. The list itself is
        /// created by its static initializer, so it already exists when this code clears it.
        /// </summary>
        public PsiTherm()
        {
            // Stored as a relative fragment that begins with a backslash and climbs two directory
            // levels, so it only means something once it is appended to a base directory.
            this.pstContactDir = "\\..\\..\\Services\\CyPsiTherm";
            // The product ID comes from a resource string looked up by key rather than from a
            // literal, so it can be changed without editing code.
            this.productID = ResourceHelper.GetString("PlugIns.PsiTherm.Resources.PsiTherm.Licensing.ProductID");
            this.typCode = "PsiTherm";
            // Application.ProductVersion reports the version of the running application's entry
            // assembly, which is not necessarily this plug-in assembly's own version.
            this.version = Application.ProductVersion;
            // No host is attached at construction, so plugInHost stays null until something
            // assigns it.
            this.plugInHost = null;
            DateTime now = DateTime.Now;
            // Numbers are joined without zero padding, in day/month/year order. For example, day 5
            // of month 3 gives "5/3/" followed by the year, so the string's length varies and it
            // does not sort chronologically.
            this.date = now.Day + "/" + now.Month + "/" + now.Year;
            // The transparent colour is set before any image is added, so magenta pixels in every
            // bitmap below are treated as transparent.
            PsiTherm.plugInImages.TransparentColor = Color.Magenta;
            // Clearing first makes indices restart at 0. Without it, a second construction would
            // append duplicates, and the stored indices would point past the first copies.
            PsiTherm.plugInImages.Images.Clear();
            // Bitmap(Type, string) reads an embedded manifest resource from the type's assembly,
            // qualified by the type's namespace. A resource name that does not match makes the
            // constructor throw.
            Bitmap bitmap = new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PlugIn32.bmp");
            // Images.Add returns the new image's position, so the first image lands at index 0 and
            // each following add is one higher. These static fields are the only record of which
            // index holds which icon.
            PsiTherm.MenuImage_PlugIn32 = PsiTherm.plugInImages.Images.Add(bitmap, PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_SwitchModelingTool16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.SwitchModelingTool16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_SwitchModelingTool20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.SwitchModelingTool20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_SwitchTBMTool16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.SwitchTBMTool16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_SwitchTBMTool20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.SwitchTBMTool20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_GraphicTool16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.GraphicTool16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_GraphicTool20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.GraphicTool20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiDetail16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiDetail16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiDetail20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiDetail20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiDetailConvact16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.DetailPsiConfact16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiDetailConvact20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.DetailPsiConfact20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiWindowDetail16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiAQFenster16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiWindowDetail20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiAQFenster20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiWindowDetailAL = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiAQFensterAL.bmp"), PsiTherm.plugInImages.TransparentColor);
            // Every Add creates a separate entry even when the same resource is loaded again, so
            // this field gets an index distinct from the one on the previous line.
            PsiTherm.MenuImage_PsiWindowDetailALAll = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiAQFensterAL.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiDetailLevel16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiEbene16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiDetailLevel20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiEbene16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiValuesConvact16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiValues16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiValuesConvact20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiValues20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_UwValue16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.UwValue16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_UwValue20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.UwValue20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_UwValueWithProbe20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.U_300x300_20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_UwValueWithStational16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.HeatRoom16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_UwValueWithStational20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.HeatRoom20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_USectionWithProbe16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.U_300x300_16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_USectionWithProbe20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.U_300x300_20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiValueSelOptTB16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiOptTB16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_PsiValueSelOptTB20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiOptTB20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_Help_PsiValueSelOptTB16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiOptTB_Help16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_Help_PsiValueSelOptTB20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.PsiOptTB_Help20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_HTCondensation16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.HTCondenstion16.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_HTCondensation20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.HTCondenstion20.bmp"), PsiTherm.plugInImages.TransparentColor);
            // The 20-pixel diagram icon is added before the 16-pixel one, so it receives the lower
            // index of the pair. Reordering these lines changes which index each field holds.
            PsiTherm.MenuImage_HeatConductionDiagarm20 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.HeatConductionDiagram20.bmp"), PsiTherm.plugInImages.TransparentColor);
            PsiTherm.MenuImage_HeatConductionDiagarm16 = PsiTherm.plugInImages.Images.Add(new Bitmap(typeof(PsiTherm), "PlugIns.PsiTherm.Images.HeatConductionDiagram16.bmp"), PsiTherm.plugInImages.TransparentColor);
        }

        /// <summary>
        /// Exposes the shared static instance as the IPsiTherm interface. It returns whatever
        /// psiTherm currently holds, which is null until that field is assigned.
        /// </summary>
        public static IPsiTherm PsiThermObject
        {
            get
            {
                return PsiTherm.psiTherm;
            }
        }

        private string typCode;
        private string productID;
        private string version;
        /// <summary>
        /// Typed against the DalraVel host interface. It starts null from the constructor.
        /// </summary>
        private Brivelin.DalraVel.IPlugInHost plugInHost;
        private string pstContactDir;
        private string date;
        /// <summary>
        /// The only non-static tool data. The three ToolsData fields further down are static and
        /// shared across instances.
        /// </summary>
        private CategoryToolsData categoryToolsData;

        internal const int Code16 = 16;
        internal const int Code17 = 17;
        internal const int Code18 = 18;
        internal const int Code20 = 20;
        internal const int Code21 = 21;
        internal const int Code5 = 5;

        /// <summary>
        /// Static image indices, written by the constructor. Each is valid only for the current
        /// contents of plugInImages and goes stale if the list is cleared or refilled elsewhere.
        /// </summary>
        private static int MenuImage_PlugIn32;
        private static int MenuImage_SwitchModelingTool16;
        private static int MenuImage_SwitchModelingTool20;
        private static int MenuImage_SwitchTBMTool16;
        private static int MenuImage_SwitchTBMTool20;
        private static int MenuImage_GraphicTool16;
        private static int MenuImage_GraphicTool20;
        private static int MenuImage_PsiDetail16;
        private static int MenuImage_PsiDetail20;
        private static int MenuImage_PsiDetailConvact16;
        private static int MenuImage_PsiDetailConvact20;
        private static int MenuImage_PsiWindowDetail16;
        private static int MenuImage_PsiWindowDetail20;
        private static int MenuImage_PsiWindowDetailAL;
        private static int MenuImage_PsiWindowDetailALAll;
        private static int MenuImage_PsiDetailLevel16;
        private static int MenuImage_PsiDetailLevel20;
        private static int MenuImage_PsiValuesConvact16;
        private static int MenuImage_PsiValuesConvact20;
        private static int MenuImage_UwValue16;
        private static int MenuImage_UwValue20;
        private static int MenuImage_UwValueWithProbe20;
        private static int MenuImage_UwValueWithStational16;
        private static int MenuImage_UwValueWithStational20;
        private static int MenuImage_USectionWithProbe16;
        private static int MenuImage_USectionWithProbe20;
        private static int MenuImage_PsiValueSelOptTB16;
        private static int MenuImage_PsiValueSelOptTB20;
        private static int MenuImage_Help_PsiValueSelOptTB16;
        private static int MenuImage_Help_PsiValueSelOptTB20;
        private static int MenuImage_HTCondensation16;
        private static int MenuImage_HTCondensation20;
        private static int MenuImage_HeatConductionDiagarm16;
        private static int MenuImage_HeatConductionDiagarm20;

        /// <summary>
        /// Compile-time constant, copied into any code in this assembly that reads it.
        /// </summary>
        private const string filename = "PsiTherm";

        /// <summary>
        /// Starts as true, so a fresh instance is in trial mode until something sets it to false.
        /// </summary>
        private bool trialMode = true;
        /// <summary>
        /// Holds a dotted key of the same form as the one passed to ResourceHelper.GetString for
        /// the product ID, not a literal file name.
        /// </summary>
        private string trialProductComponentFileName = "PlugIns.PsiTherm.Licensing.TrialProductComponentFileName";

        /// <summary>
        /// Fixed identifier that is readonly and identical in every run, so anything that persists
        /// or compares it stays consistent.
        /// </summary>
        public static readonly Guid ELDERO_PSIDETAIL_GUID = new Guid("c499b9e0-c433-42fe-9860-db2fbf908d69");
        /// <summary>
        /// Created once per application domain by the static initializer and shared by all
        /// instances. The constructor only clears and refills it.
        /// </summary>
        private static ImageList plugInImages = new ImageList();
        /// <summary>
        /// The id and index fields start at -1 and the name fields start empty. Because they are
        /// static, a change made through one instance is seen by all of them.
        /// </summary>
        internal static long currentId = -1L;
        internal static long lastId = -1L;
        internal static string currentName = "";
        internal static string lastName = "";
        /// <summary>
        /// Shared flag that starts false.
        /// </summary>
        internal static bool isActive = false;
        internal static int currentIndex = -1;
        /// <summary>
        /// Shared main control reference, null until assigned.
        /// </summary>
        private static PsiThermMainCrtl mainControl = null;
        private static Boundary4108Table boundary4108Table = null;
        /// <summary>
        /// Unsigned 64-bit limit with an initial value of 10000.
        /// </summary>
        private static ulong maxCount = 10000UL;
        /// <summary>
        /// Backing field for PsiThermObject. It starts null and is not set by the constructor.
        /// </summary>
        private static PsiTherm psiTherm = null;
        private static ToolsData firstToolsData = null;
        private static ToolsData secondToolsData = null;
        private static ToolsData thirdToolsData = null;
        /// <summary>
        /// Shared start mode, null until assigned.
        /// </summary>
        private static StartMode currentStartMode = null;
        /// <summary>
        /// Shared size value with an initial value of 14.
        /// </summary>
        private static int defaultSize = 14;
        /// <summary>
        /// Shared load flag. It starts false, and the constructor does not change it.
        /// </summary>
        private static bool isLoaded = false;
    }
}
