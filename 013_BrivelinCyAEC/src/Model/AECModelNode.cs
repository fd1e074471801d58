/*
 * Base class for model hierarchy nodes that records a link to a parent node and keeps that link
 * across serialization. Saving writes the parent's ObjectGuid under "Parent". Loading reads that
 * Guid back but leaves the parent reference empty. OnReconstructReferences then looks the Guid up
 * in the document. Parent and IsRoot therefore reflect the saved hierarchy only after that
 * reconstruction step has run. Placing representations in views is left to subclasses, and each
 * subclass supplies its own Level.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCatalog;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Model
{
    [Serializable()]
    public abstract class AECModelNode : BaseObject, IAECModelNode, ISerializable
    {
        /// <summary>
        /// The string to determine AEC Internal Foildata.
        /// </summary>
        public static string InternalAECFoilName = "Foil_AEC_Temp";

        /// <summary>
        /// Live reference to the parent node, where null marks a root as IsRoot reports. After
        /// deserialization it stays null until OnReconstructReferences resolves parentGuid.
        /// </summary>
        protected IAECModelNode parent;
        /// <summary>
        /// Parent Guid read by the deserialization constructor and used only during reference
        /// reconstruction. Nodes created through the other constructors keep Guid.Empty here.
        /// </summary>
        private readonly Guid parentGuid;

        public AECModelNode(Document doc, IAECModelNode parentNode)
            : base(doc)
        {
            parent = parentNode;
        }

        public AECModelNode(AECModelNode source)
            : base(source)
        {
            // The copy points at the same parent object as the source, so it occupies the same
            // place in the hierarchy.
            parent = source.parent;
        }

        protected AECModelNode(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            parentGuid = (Guid)info.GetValue("Parent", typeof(Guid));
        }

        #region BaseObject Overrides
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            // Nothing to update!
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // Children are responsible for inserting their representations
        }

        public override void Insert3DRep(ViewMan3D viewMan)
        {
            // Children are responsible for inserting their representations
        }

        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();

            // Guid.Empty means the node was saved without a parent. Otherwise the document lookup
            // decides, and a found object that is not an IAECModelNode also leaves parent null
            // through the as cast.
            if (parentGuid != Guid.Empty)
                parent = objectDocument.FindBaseObjectByGuid(parentGuid) as IAECModelNode;
            else
                parent = null;
        }
        #endregion

        #region IAECModelNode Members

        public IAECModelNode Parent
        {
            get { return parent; }
        }

        public abstract double Level { get; }

        public bool IsRoot
        {
            get { return ( parent == null ); }
        }
        #endregion

        #region ISerializable Members

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            // Only an AECModelNode parent has an ObjectGuid to write. Any other IAECModelNode
            // parent is saved as Guid.Empty and reloads as a root.
            AECModelNode parentAECModelNode = parent as AECModelNode;
            if (parentAECModelNode != null)
                info.AddValue("Parent", parentAECModelNode.ObjectGuid);
            else
                info.AddValue("Parent", Guid.Empty);

        }
        #endregion

        public override string ToString()
        {
            string title = string.Empty;

            // The name from the first property set wins, with DialogTitle as the fallback when it
            // is missing or empty. For example, a subclass Foo whose first properties are named
            // Main prints Foo "Main".
            if ( objectProps.Count > 0 )
            {
                title = objectProps[ 0 ].ObjectName;
            }

            if ( string.IsNullOrEmpty( title ) )
            {
                title = DialogTitle;
            }

            return string.Format( "{0} \"{1}\"", GetType().Name, title );
        }
    }
}
