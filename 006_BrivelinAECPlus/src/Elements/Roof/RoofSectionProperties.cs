using System;
using System.Runtime.Serialization;

using Brivelin;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using System.Windows.Forms;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Renderer;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;
using System.Runtime.Serialization.Formatters.Binary;
using Brivelin.AECPlus.BatiRoof;

namespace Brivelin.AECPlus.Elements.Roof
{
    /// <summary>
    /// stores all data of Sections of a roof.
    /// </summary>
    [Serializable]
    public class RoofSectionProperties : AECProperties
    {

        /// <summary>
        /// Holds the section geometry and creases. Serialized under the key "data".
        /// </summary>
        private Section data;
        /// <summary>
        /// initialize a infinite Section
        /// </summary>
        /// <param name="baseObjectType">the kype of this object</param>
        /// <param name="line">the given reference edge.</param>
        /// <param name="subType">the subType of the object.</param>
        public RoofSectionProperties(Type baseObjectType, Line3 line, int subType)
            : base(baseObjectType, subType)
        {
            // Creates a new section on the given edge. The false flag is passed unchanged to the
            // Section constructor.
            data = new Section(line, false);
        }
        /// <summary>
        /// initialize a infinite Section
        /// </summary>
        /// <param name="baseObjectType">the kype of this object</param>
        /// <param name="line">the given reference edge.</param>
        /// <param name="subType">the subType of the object.</param>
        /// <param name="defaultSection">the default section to be used</param>
        public RoofSectionProperties(Type baseObjectType, Line3 line, int subType, Section defaultSection)
            : base(baseObjectType, subType)
        {
            // Starts from a copy of the default section. Its creases are then replaced with a
            // single new crease, which takes its values from the default's first crease when there
            // is one.
            data = new Section(defaultSection);

            //remove all existing Creases

            data.RoofCreases.Clear();

            //create default Crease


            Crease newCrease = data.NewCrease() as Crease;
            // A null or empty crease list in the default leaves the new crease at its own initial
            // values. The default section itself must not be null, because it was already copied
            // above.
            if (null != defaultSection.RoofCreases)
            {
                if (defaultSection.RoofCreases.Count > 0) newCrease.CopyValuesFrom(defaultSection.RoofCreases[0] as Crease);
            }
            int index = data.RoofCreases.Add(newCrease);
                
            // The edge is cloned so that later edits to the caller's line do not move this
            // section's reference edge.
            data.ReferenceEdge = line.Clone() as Line3;


        }

        /// <summary>
        /// initialize a discrete Section
        /// </summary>
        /// <param name="baseObjectType">the kype of this object</param>
        /// <param name="secData">the given section data.</param>
        /// <param name="subType">the subType of the object.</param>
        public RoofSectionProperties(Type baseObjectType, Section secData, int subType)
            : base(baseObjectType, subType)
        {
            // This stores the caller's section itself without copying it, so changes made through
            // Data are visible to the caller.
            data = secData;
        }

        public RoofSectionProperties(RoofSectionProperties source)
            : base(source)
        {
            CopyFields(this, source);
        }
        protected RoofSectionProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            data = (Brivelin.AECPlus.BatiRoof.Section)info.GetValue("data", typeof(Brivelin.AECPlus.BatiRoof.Section));

        }

        #region ISerializable Members

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("data", data);

        }
        #endregion

        private static void CopyFields(RoofSectionProperties target, RoofSectionProperties source)
        {
            // The section is cloned so that a copy never shares section state with its source. The
            // source data must not be null.
            target.data = source.data.Clone() as Brivelin.AECPlus.BatiRoof.Section;
        }

        #region ICloneable Members

        public override object Clone()
        {
            return new RoofSectionProperties(this);
        }


        #endregion
        public BatiRoof.Section Data { get { return data; } }
    }
}
