using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
    /// <summary>
    /// The planner logo of the protocol: whether the product version carries one and its picture
    /// once loaded.
    /// </summary>
    internal class ImageDataMembers
    {
        public bool HasPlannerLogo;
        public bool HasPlannerLogoImage;
        public Bitmap PlannerLogo;
    }
}
