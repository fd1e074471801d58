using System;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyMath;


namespace Brivelin.CyCore
{
    /// <summary>
    /// Summary description for BFoilShell.
    /// BFoilShell represents the shell layout object foil.
    /// </summary>
    [Serializable()]
    public class BFoilShell : BFoil
    {

        #region construction
        /// <summary>
        /// Construct a <see cref="BFoilShell"/> instance with
        /// default properties.
        /// </summary>
        /// <param name="doc">The associated <see cref="Document"/>.</param>
        /// <param name="workingPlane">The <see cref="WorkingPlane"/>
        /// associated with this object foil.</param>
        public BFoilShell(Document doc, WorkingPlane workingPlane)
            :
            base(doc, ResourceHelper.GetString("hBFoilShell.name"),
            workingPlane, true, true)
        {

        }

        /// <summary>
        /// Create a <see cref="BFoilShell"/> instance that is an exact clone
        /// of the provided instance.
        /// </summary>
        /// <param name="source">The object to be copied.</param>
        public BFoilShell(BFoilShell source) : base(source) { }

        /// <summary>
        /// Serialization constructor.
        /// </summary>
        /// <param name="info">The serialized object data.</param>
        /// <param name="context">The source and destination of the serialized data.</param>
        protected BFoilShell(SerializationInfo info, StreamingContext context) 
            : base(info, context) { }

        #endregion


        #region other method overrides
        /// <summary>
        /// A change of level moves the plane and also every object on it by the same z distance, so
        /// the layout keeps its height above the plane.
        /// </summary>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            // The old z must be read before the base call, because that call sets the plane to the
            // new level.
            double zDiff = this.workingPlane.PlanePoint.z;

            // get foil properties            
            base.OnAppliedData(eventArgs); // also handles the level change of the working plane

            FoilProperties fProps = objectProps.GetTypedObject(typeof(FoilProperties)) as FoilProperties;
            if (fProps != null)
            {
                // For example, going from level 1.0 to 3.5 gives zDelta 2.5, so every object moves
                // up 2.5.
                double zDelta = fProps.Level - zDiff;

                // Changes that leave the level unchanged, such as a name-only edit, move no
                // objects.
                if(!Util.NearZero(zDelta))
                {
                    // apply to data points
                    Vector3 move = new Vector3(0, 0, zDelta);
                    
                    // Objects are moved through Move directly rather than the foil's transform
                    // methods, so no undo record is made for each object here.
                    foreach (BaseObject baseObj in baseObjectList)
                        baseObj.Move(move, false);
                }
            }
        }
        #endregion

        #region overrides
        /// <summary>
        /// Clone to/from undo manager.
        /// </summary>
        /// <returns>A <see cref="BFoilShell"/> instance.</returns>
        public override object CloneUndo()
        {
            return new BFoilShell(this);
        }

        /// <summary>
        /// Make a clone of this instance.
        /// </summary>
        /// <returns>Ret a new instance of this object.</returns>
        public override object Clone()
        {
            return new BFoilShell(this) { objectGuid = System.Guid.NewGuid() }; 
        }
        #endregion
    }
}
