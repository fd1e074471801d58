/*
 * Property set for the super slab. It adds a single flag, IsDirectionVertical, to the slab base
 * properties and carries it through the copy constructor, cloning, serialization and dialog data
 * exchange. The flag is stored under the key "IsDirectionVertical". Dialog pages come only from
 * listeners of the adding and added events. GetExpandVector supplies the fixed direction that
 * SuperSlabElement uses when it builds its slab node.
 */
using System;
using System.Runtime.Serialization;
using DortaRo.Elements.SlabElements;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements
{
    [Serializable]
    public class SuperSlabProperties : SlabNcBaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// The flag is only copied and serialized; no member of either class reads it.
        /// </summary>
        private bool isDirectionVertical;

        #region Constructors

        public SuperSlabProperties(Type baseObjectType, int subType, bool createDefaultMaterials) :
             base(baseObjectType, subType, createDefaultMaterials)
        {
        }

        public SuperSlabProperties(SuperSlabProperties source) : base(source)
        {
            isDirectionVertical = source.isDirectionVertical;
        }

        /// <summary>
        /// This overload copies only what the base copies from source, so the flag keeps its
        /// default of false.
        /// </summary>
        public SuperSlabProperties(SuperSlabProperties source, NcNode ncNode) : base(source, ncNode)
        {
        }

        protected SuperSlabProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            try
            {
                // GetBoolean throws when the stream has no such key, and the catch turns that into
                // false, so older data loads with the flag off.
                isDirectionVertical = info.GetBoolean("IsDirectionVertical");
            }
            catch
            {
                isDirectionVertical = false;
            }
        }

        #endregion

        #region Properties

        
        public bool IsDirectionVertical
        {
            get { return isDirectionVertical; }
            set { isDirectionVertical = value; }
        }


        #endregion
       
        #region ISerializable Members

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("IsDirectionVertical", isDirectionVertical);
        }

        #endregion

        #region ICloneable Members

        public override object Clone()
        {
            return new SuperSlabProperties(this);
        }

        #endregion

        #region ICyCopyable Members

        private static void CopyValuesTo(SuperSlabProperties destination, SuperSlabProperties source, bool copyId)
        {
            destination.isDirectionVertical = source.isDirectionVertical;
        }

        /// <summary>
        /// Copies the only field of this class; the two dialog copy methods below both use it, with
        /// the arguments in opposite order.
        /// </summary>
        private static void CopyValuesFrom(SuperSlabProperties destination, SuperSlabProperties source)
        {
            destination.isDirectionVertical = source.isDirectionVertical;
        }

        #endregion

        #region ICyDialogData Members

        public override void CopyValuesTo(CyDialogData destination)
        {
            // Null throws, copying to itself does nothing, and a destination of another type
            // throws; then the base values are copied, followed by the flag.
            if (destination == null)
                throw new BaseArgumentNullException("destination");
            if (destination == this)
                return;
            SuperSlabProperties tmp = destination as SuperSlabProperties;
            if (tmp == null)
                throw new BaseArgumentException(ResourceHelper.ERR_IS_NOT_OF_TYPE,
                    "destination");

            base.CopyValuesTo(destination);
            CopyValuesFrom(tmp, this);
        }

        public override void CopyValuesFrom(CyDialogData source)
        {
            // Same guards as CopyValuesTo in the other direction: this object takes source's base
            // values first, then its flag.
            if (source == null)
                throw new BaseArgumentNullException("source");
            if (source == this)
                return;
            SuperSlabProperties tmp = source as SuperSlabProperties;
            if (tmp == null)
                throw new BaseArgumentException(ResourceHelper.ERR_IS_NOT_OF_TYPE, "source");

            base.CopyValuesFrom(source);
            CopyValuesFrom(this, tmp);
        }
        #endregion

        #region ICyDialogPageProvider Members

        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // No pages are added here; the adding and added events are raised back to back so that
            // listeners can insert pages, and the method returns true regardless.
            AddDialogPagesEventArgs addDialogArgs = new AddDialogPagesEventArgs(args);

            FireAddingDialogPages(addDialogArgs);

            FireAddedDialogPages(addDialogArgs);

            return true;
        }

        #endregion

        #region BaseProperties Specific

        /// <summary>
        /// Erweiterungsrichtung bei der Initialisierung aus einem Knoten heraus. Analog zu DortaRo.Elements.SlabElements.
        /// </summary>
        /// <returns></returns>
        public Vector3 GetExpandVector()
        {
            // Unit vector along Z; SuperSlabElement's geometry constructor passes it to
            // CreateSlabNode together with the thickness.
            return new Vector3(0d, 0d, 1d);
        }

        #endregion
    }
}
