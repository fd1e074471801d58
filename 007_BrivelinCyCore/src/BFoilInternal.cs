using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;

namespace Brivelin.CyCore
{
    /// <summary>
    /// Summary description for BFoilInternal. An object foil that is internal to this
    /// version of the software. It means that this object foil cannot be selected and 
    /// the typical selection framework does not detect it.
    /// </summary>
    [Serializable()]
    public class BFoilInternal : BFoil 
    {
        #region construction

        /// <summary>
        /// Construct a <see cref="BFoilInternal"/> object on the
        /// provided working plane (via <see cref="WorkingPlane"/>). 
        /// By default, <see cref="BFoilInternal"/> instances are unselectable.
        /// </summary>
        /// <param name="doc">The associated <see cref="Document"/>.</param>
        /// <param name="name">The object name.</param> 
        /// <param name="workingPlane">The <see cref="WorkingPlane"/>
        /// associated with this object foil.</param>     
        public BFoilInternal(Document doc, string name, WorkingPlane workingPlane)
            : base(doc, name, workingPlane, false) { }

        /// <summary>
        /// Copy constructor. The provided object must not
        /// be <see langword="null"/>.
        /// </summary>
        /// <param name="source">The object to be copied.</param>
        public BFoilInternal(BFoilInternal source)
            : base(source)
        {
            
        }

        /// <summary>
        /// Serialization constructor.
        /// </summary>
        /// <param name="info">The serialized object data.</param>
        /// <param name="context">The source and destination of the serialized data.</param>
        protected BFoilInternal(SerializationInfo info, StreamingContext context) 
            : base(info, context)
        {
            
        }
        #endregion 
        

		#region override methods

        /// <summary>
        /// Make an 'non-IUndoable' clone of this object. The created clone will
        /// overwrite its <see cref="BaseObject.Guid"/> with its own when
        /// done by the undo manager.
        /// </summary>
        /// <returns>The cloned <see cref="object"/>.</returns>
        public override object CloneUndo()
        {
            // Built through the copy constructor, the copy keeps this foil's Guid and remains
            // unselectable, since isSelectable is copied.
            return new BFoilInternal(this);
        }

        /// <summary>
        /// Make a clone of this instance.
        /// </summary>
        /// <returns>Ret a new instance of this object.</returns>
        public override object Clone()
        {
            // A plain clone gets a fresh Guid and remains unselectable like the source.
            return new BFoilInternal(this) { objectGuid = System.Guid.NewGuid() };
        }
        #endregion
    }
}
