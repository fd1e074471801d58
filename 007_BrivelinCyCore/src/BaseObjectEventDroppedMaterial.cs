/*
 * Payload for a material or texture dropped at a point, holding both the old and the new state of
 * the change.
 */
namespace Brivelin.CyCore
{
    using Brivelin.CyCore.Graphics3D;
    using Brivelin.CyMath;
    using Brivelin.MeltaBex.Public;
    using System;

    public class BaseObjectEventDroppedMaterial
    {
        public Vector3 dropPoint;
        public Guid materialGuid = Guid.Empty;
        public bool materialDropped;
        public BaseMaterialData oldMatData = new BaseMaterialData();
        public BaseMaterialData newMatData = new BaseMaterialData();
        public ITexture oldTexture;
        public ITexture newTexture;
        public Transform3D oldTextureTransform;
        public Transform3D newTextureTransform;

        public BaseObjectEventDroppedMaterial(Vector3 point, IMaterial oldMat, IMaterial newMat, ITexture oldTex, ITexture newTex, Transform3D oldTexTrans, Transform3D newTexTrans, bool matDropped)
        {
            this.dropPoint = point;
            this.materialDropped = matDropped;
            this.oldTextureTransform = oldTexTrans;
            this.newTextureTransform = newTexTrans;
            // The GUID is always taken from oldMat, so oldMat must not be null even when only a
            // texture changed.
            this.materialGuid = oldMat.GUID;
            // A material drop fills the two BaseMaterialData instances through CopyValuesFrom and
            // leaves the textures null. A texture drop stores the textures and leaves the material
            // data as fresh default instances. The texture transforms are kept in both cases.
            if (this.materialDropped)
            {
                this.oldMatData.CopyValuesFrom(oldMat);
                this.newMatData.CopyValuesFrom(newMat);
            }
            else
            {
                this.oldTexture = oldTex;
                this.newTexture = newTex;
            }
        }
    }
}
