/*
 * Extends FoilUpdateResult with a single enableClipping flag. The flag travels through every route
 * the base type offers: construction from a base result, copy construction, Clone, ISerializable
 * under the key "enableClipping", and CopyValuesFrom.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC
{
	[Serializable]
	public class FoilAECUpdateResult : FoilUpdateResult
	{
        private bool enableClipping;

		public FoilAECUpdateResult( FoilUpdateResult baseResult, bool enableClipping):
            base( baseResult)
		{
            this.enableClipping = enableClipping;
		}

        /// <summary>
        /// Copy constructor used by Clone, so a clone keeps both the base values and the clipping
        /// flag.
        /// </summary>
        public FoilAECUpdateResult( FoilAECUpdateResult source):
            base( (FoilUpdateResult)source)
        {
            if( source == null)
                throw new BaseArgumentNullException( "source");

            this.enableClipping = source.enableClipping;
        }

        protected FoilAECUpdateResult(
            SerializationInfo info,
            StreamingContext context):
            base( info, context)
        {
            // Reads the key written by GetObjectData, and SerializationInfo throws if a stream
            // lacks "enableClipping".
            this.enableClipping = info.GetBoolean( "enableClipping");
        }

        public override object Clone()
        {
            return new FoilAECUpdateResult( this);
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Basisklasse serialisieren
            base.GetObjectData(info, context);

            // Eigene Members serialisieren
            info.AddValue("enableClipping", this.enableClipping);
        }

        #region FoilAECUpdateResult - read only properties

        public bool EnableClipping
        {
            get{ return this.enableClipping;}
        }

        #endregion

        #region FoilAECUpdateResult - methods

        /// <summary>
        /// Copy all values of source to this object
        /// </summary>
        /// <param name="source"></param>
        public override void CopyValuesFrom( FoilUpdateResult source)
        {
            if( source == null)
                throw new BaseArgumentNullException( "source");

            // Copying from itself would change nothing, so the method returns before touching the
            // base.
            if( source == this) return;

            base.CopyValuesFrom( source);

            FoilAECUpdateResult aecUpdRes = source as FoilAECUpdateResult;
            // For a source that is only a FoilUpdateResult, the base values are copied but
            // enableClipping keeps its current value.
            if( aecUpdRes == null) return;

            this.enableClipping = aecUpdRes.enableClipping;
        }

        #endregion
	}
}
