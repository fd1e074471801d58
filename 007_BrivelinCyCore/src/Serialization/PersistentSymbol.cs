using System;
using System.Collections.Generic;
using System.Runtime;

using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Collections;

using Brivelin.CyMath;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

namespace Brivelin.CyCore.Serialization {
    /// <summary>
    /// A persistent copy of a symbol. Symbols are components to be used together with
    /// being placed in compositions.
    /// </summary>
    [Serializable]
    public class PersistentSymbol : ISerializable {
        /// <summary>
        /// Version of this class, for future needs
        /// </summary>
        readonly int version;
        /// <summary>
        /// The vector 2d objects 
        /// </summary>
        readonly V2DObjectList v2dObjects;
        /// <summary>
        /// A transformation for the symbol
        /// </summary>
        readonly Matrix4 transformation;

        /// <summary>
        /// Should the symbol's children be scaled to the symbol by default
        /// </summary>
        readonly Boolean scaleToObject;

        /// <summary>
        /// Basic constructor
        /// </summary>
        /// <param name="v2dObjects">The list of v2d objects in the symbol</param>
        public PersistentSymbol(V2DObjectList v2dObjects)
            : this(v2dObjects, null, true) {
        }

        /// <summary>
        /// Custom constructor
        /// </summary>
        /// <param name="v2dObjects">The list of v2d objects in the symbol</param>
        /// <param name="transformation">A transformation matrix for the symbol</param>
        /// <param name="scaleToObject">if true, then when the symbol is placed objects are scaled in the symbol to look like objects outside the symbol</param>
        public PersistentSymbol(V2DObjectList v2dObjects, Matrix4 transformation, Boolean scaleToObject) {
            // The list is required, but the transformation may be null and then becomes the
            // identity matrix.
            if (v2dObjects == null)
                throw new BaseArgumentNullException(A.UA.L(26939));
            version = 0;

            // The symbol keeps its own list, so adding or removing items in the caller's list
            // afterwards does not change the symbol.
            this.v2dObjects = new V2DObjectList();

            if (v2dObjects.Count > 0)
                this.v2dObjects.AddRange(v2dObjects);

            // Start from identity and copy values in, so the symbol never shares the caller's
            // matrix instance.
            this.transformation = new Matrix4(Matrix4.identityMatrix);

            if (transformation != null)
                this.transformation.CopyValuesFrom(transformation);

            this.scaleToObject = scaleToObject;
        }

        /// <summary>
        /// Copy constructor
        /// </summary>
        /// <param name="source">Source</param>
        public PersistentSymbol(PersistentSymbol source) {
            // The version is carried over unchanged rather than reset to 0.
            version = source.version;

            v2dObjects = new V2DObjectList();

            // Instances restored by the serialization constructor assign fields without null
            // checks, so the source list may be null here.
            if (source.v2dObjects != null)
                if (source.v2dObjects.Count > 0)
                    v2dObjects.AddRange(source.v2dObjects.Copy());

            transformation = new Matrix4(Matrix4.identityMatrix);

            // A null source transformation leaves this copy with the identity matrix.
            if (source.transformation != null)
                transformation.CopyValuesFrom(source.transformation);

            scaleToObject = source.scaleToObject;
        }

        #region ISerializable Members
        /// <summary>
        /// Constructor for serializing
        /// </summary>        
        /// <param name="info">Serialization info</param>
        /// <param name="context">streaming context</param>
        protected PersistentSymbol(SerializationInfo info, StreamingContext context)
            :base() {
            // These keys must match the ones written in GetObjectData; changing either side breaks
            // reading symbols already saved in documents.
            version =(Int32) info.GetValue(A.UA.L(26847), typeof(Int32));
            // Nothing here replaces a null list or matrix with defaults, unlike the other
            // constructors.
            v2dObjects =(V2DObjectList) info.GetValue(A.UA.L(26862), typeof(V2DObjectList));
            transformation =(Matrix4) info.GetValue(A.UA.L(26883), typeof(Matrix4));
            scaleToObject =(Boolean) info.GetValue(A.UA.L(26912), typeof(Boolean));
        }

        /// <summary>
        /// Implementation of ISerializable
        /// </summary>
        /// <param name="info">Serialization info</param>
        /// <param name="context">streaming context</param>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
            // The keys are looked up by name on reading, so the order of these calls does not
            // matter, but the key values do.
            info.AddValue(A.UA.L(26847), version);
            info.AddValue(A.UA.L(26862), v2dObjects);
            info.AddValue(A.UA.L(26883), transformation);
            info.AddValue(A.UA.L(26912), scaleToObject);
        }
        #endregion

        /// <summary>
        /// The v2d objects in the symbol
        /// </summary>
        public V2DObjectList V2DObjects {
            get {
                // The readonly field only fixes which list is held; callers receive the live list
                // and can change its contents.
                return v2dObjects;
            }
        }

        /// <summary>
        /// The transformation in the symbol
        /// </summary>
        public Matrix4 Transformation {
            get {
                // The live matrix is returned, so changes made through it alter the symbol itself.
                return transformation;
            }
        }

        /// <summary>
        /// Should the symbol's children be scaled to the symbol by default
        /// </summary>
        public Boolean ScaleToObject {
            get {
                return scaleToObject;
            }
        }
    }
}
