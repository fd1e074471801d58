using System.Drawing;

using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm3D.Forms;

namespace Brivelin.PlugIns.PsiTherm3D.Utils
{
    /// <summary>
    /// The pictures of a printout: each picture kind is drawn by the protocol's view picture
    /// (ProtocolControl.CreateViewIsotherm) in the matching protocol case.
    /// </summary>
    internal static class PictureMgr
    {
        /// <summary>The text put before names and over swatches below licence level 1.</summary>
        internal const string DemoText = "DEMO";
        internal const string DemoPrefix = DemoText;

        internal enum ModeType
        {
            Boundary,
            Gradient,
            Hatched,
            Isotherm,
            Material,
            BoundaryCondition3D
        }

        internal static Bitmap CreatePicture(ModeType mode, IView view)
        {
            return CreatePicture(mode, view, null);
        }

        /// <summary>
        /// data: the super elements of a material (Material), else passed on unused.
        /// </summary>
        internal static Bitmap CreatePicture(ModeType mode, IView view, object data)
        {
            ProtocolCase protocolCase;
            switch (mode)
            {
                case ModeType.Boundary: protocolCase = ProtocolCase.MaterialsAndBorderTypes; break;
                case ModeType.Gradient: protocolCase = ProtocolCase.TemperatureField; break;
                case ModeType.Hatched: protocolCase = ProtocolCase.DesignScheme; break;
                case ModeType.Isotherm: protocolCase = ProtocolCase.Isotherms; break;
                case ModeType.Material: protocolCase = ProtocolCase.BuildingOverview; break;
                default: protocolCase = ProtocolCase.SingleSlab; break;
            }
            return ProtocolControl.CreateViewIsotherm(protocolCase, view, data);
        }
    }
}
