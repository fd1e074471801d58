/*
 * Payload pairing an object's geometry before and after a resize, as old and new IGeo3D.
 */
namespace Brivelin.CyCore
{
    using Brivelin.CyMath;

    public class BaseObjectEventDataResized
    {
        public IGeo3D oldGeo;
        public IGeo3D newGeo;

        public BaseObjectEventDataResized(IGeo3D geoDataOld, IGeo3D geoDataNew)
        {
            this.oldGeo = geoDataOld;
            this.newGeo = geoDataNew;
        }
    }
}
