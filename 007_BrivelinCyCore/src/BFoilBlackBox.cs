using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;

namespace Brivelin.CyCore
{
    /// <summary>
    /// A black box container able to read native v7 files into CyCAD and written out again unchanged, 
    /// but now embedded in a CCagg file. This allows users to take their 
    /// v7 file and wrap it in a CCagg file (maybe with some CCagg objects) 
    /// and have the combination work in both CyCAD and CADRA products. 
    /// </summary>
    [Serializable()]
    internal class BFoilBlackBox : BFoil
    {
        /// <summary>
        /// All data is assumed to be contained within a 
        /// this <see cref="FileChunk"/> instance.
        /// </summary>
        FileChunk foilChunk;

        #region ctor
        /// <summary>
        /// Initialize the black box instance.
        /// </summary>
        /// <param name="doc">The provided non-<see langword="null"/>
        /// document instance.</param>
        /// <param name="data">The provided non-<see langword="null"/>
        /// foil data instance.</param>
        public BFoilBlackBox(Document doc, FileChunk data) :
            base(doc, string.Empty, null, false, false)
        {
            // The chunk is cloned so that later changes to the reader's chunk do not reach this
            // foil; data must not be null. The base call passes a null plane with no properties,
            // so the drop level is 0.0.
            foilChunk = (FileChunk)data.Clone();
        }

        /// <summary>
        /// Copy constructor.
        /// </summary>
        /// <param name="source">The source instance to be copied.</param>
        public BFoilBlackBox(BFoilBlackBox source) :
            base(source)
        {
            // Copies share one chunk instance, while objectBlackBox is copied by the base class. A
            // change to the chunk therefore shows in every copy.
            foilChunk = source.foilChunk;
        }

        /// <summary>
        /// Serialization constructor.
        /// </summary>
        /// <param name="info">The serialized object data.</param>
        /// <param name="context">The source and destination of the serialized data.</param>
        protected BFoilBlackBox(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        #endregion

        #region overrides
        /// <summary>
        /// Clone to and from the undo manager.
        /// </summary>
        /// <returns>A clone of this instance.</returns>
        public override object CloneUndo()
        {
            // The undo copy keeps this Guid and shares the chunk, so restoring it brings back the
            // same legacy data.
            return new BFoilBlackBox(this);
        }

        /// <summary>
        /// Make a clone of this instance.
        /// </summary>
        /// <returns>Ret a new instance of this object.</returns>
        public override object Clone()
        {
            // The clone gets a fresh Guid but still shares the source's chunk.
            return new BFoilBlackBox(this) { objectGuid = System.Guid.NewGuid() };
        }
        #endregion 

        #region public members
        /// <summary>
        /// Get the data chunk containing data needed for
        /// extracting items from this black box foil.
        /// </summary>
        public FileChunk FoilChunk
        {
            get { return foilChunk; }
        }
        #endregion
    }
}
