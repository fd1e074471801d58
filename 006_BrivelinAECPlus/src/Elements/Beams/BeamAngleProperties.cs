/*
 * Supplies the angle variant of the shared beam angle/valley properties: every stored value and
 * behaviour comes from BeamAngleValleyProperties, and the only thing decided here is that IsValley
 * is false. Clone produces a BeamAngleProperties, so a copy keeps this variant.
 */
using System;

using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Brivelin.AECPlus.Elements.Common;
using System.Runtime.Serialization;

namespace Brivelin.AECPlus.Elements.Beams
{
    #region BeamAngleProperties Class

    /// <summary>
    /// Properties of BeamAngle class.
    /// </summary>
    [Serializable()]
    public class BeamAngleProperties : BeamAngleValleyProperties
    {
        #region constructors

        // Constructor
        public BeamAngleProperties(Type baseObjectType, bool createDefaultMaterials)
            : base(baseObjectType, createDefaultMaterials)
        {
        }

        // Copy constructor
        public BeamAngleProperties(BeamAngleProperties source)
            : base(source)
        {
        }

        // Copy constructor
        public BeamAngleProperties(BeamAngleProperties source, NcNode ncNode)
            : base(source, ncNode)
        {
        }

        // protected deserialization constructor
        protected BeamAngleProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        #endregion constructors

        #region serialization

        /// <summary>
        /// Serializes the object.
        /// </summary>
        /// <param name="info">Serialization information.</param>
        /// <param name="context">Streaming context.</param>
        public override void GetObjectData(SerializationInfo info,
                StreamingContext context)
        {
            // Nothing is added to the serialized data, so the base decides what is written and
            // what the deserialization constructor reads back.
            base.GetObjectData(info, context);
        }

        #endregion

        #region methods

        /// <summary>
        /// Deep Clone.
        /// </summary>
        /// <returns></returns>
        public override object Clone()
        {
            // The copy constructor runs the base copy, which also calls CopyValuesFrom, so the
            // clone gets the full value copy and stays an angle.
            return new BeamAngleProperties(this);
        }
        #endregion

        #region properties

        public override bool IsValley
        {
            get
            {
                // Fixed false; BeamValleyProperties returns true, and this flag is the only
                // difference between the two classes.
                return false;
            }
        }

        #endregion

    }

    #endregion
}
