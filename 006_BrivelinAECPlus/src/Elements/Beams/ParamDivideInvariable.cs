using System;
using System.Data;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CySolid;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.MeltaBex;
using Brivelin.AECPlus;
using System.Runtime.Serialization;

namespace Brivelin.AECPlus.Elements.Beams
{
	/// <summary>
    /// Parameter für "dazwischen festem abstand" Balkenberechnung
    /// </summary>
	[Serializable]
	public class ParamDivideInvariable : ParamFieldDivider, ISerializable
	{
        public double mAboutAxisMeasure = 0.75;
        public eParts mSetParts = eParts.Middle;

        #region CONSTRUCTORS

        public ParamDivideInvariable()
		{

		}

        /// <summary>
        /// Deserialize
        /// </summary>
        public ParamDivideInvariable(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // These keys must match the names written in GetObjectData, or loading fails.
            mAboutAxisMeasure   = (double)info.GetValue("AboutAxisMeasure", typeof(double));
            mSetParts           = (eParts)info.GetValue("SetParts", typeof(eParts));
        }

        /// <summary>
        /// Serialize
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("AboutAxisMeasure", mAboutAxisMeasure);
            info.AddValue("SetParts", mSetParts);
        }

        /// <summary>
        /// Clone dieser Klasse (objekt = new ParamDivideInvariable(..; objekt.Clone())
        /// </summary>
        public override object Clone()
        {
            // Copy handles the base fields. The two fields of this class have to be copied by
            // hand, and any new field must be added here too.
            ParamDivideInvariable para = new ParamDivideInvariable();
            Copy(para, this);
            para.mAboutAxisMeasure = this.mAboutAxisMeasure;
            para.mSetParts = this.mSetParts;
            
            return para;
        }
        #endregion

        #region PROPERTIES

        /// <summary>
        /// Aktuellen Division Type Ermitteln
        /// </summary>
        public override eDivideType DivideType
        {
            get
            {
                return eDivideType.between_invariable;
            }
        }
        #endregion

        #region METHODS

        /// <summary>
        /// Returns the beam axis positions between the limits at a fixed spacing. Spans shorter
        /// than 1.0 after the fixed-end correction return an empty list.
        /// </summary>
        public override DoubleCollection GetAxisDists()
        {
            DoubleCollection colPositions = new DoubleCollection();

            //Balken-Neigung berücksichtigen
            double cos = CyMath.Util.Cos(this.mBeamRotX);

            //Fixe endpunkte berücksichtigen
            double startPos = this.mStartPos;
            // Shifting the start by half the beam width keeps the fixed first beam's outer face on
            // the limit. Dividing by the cosine widens it for a tilted beam: width 0.12 at 0°
            // moves the start by 0.06.
            if(this.mFixStart)
                startPos += 0.5 * this.mBeamWidth / cos;

            // The end limit is pulled inward the same way, so a fixed last beam ends flush with
            // the limit.
            double endPos = this.mEndPos;
            if (this.mFixEnd)
                endPos -= 0.5 * this.mBeamWidth / cos;
          
           //Zu kurz? von vorne herein raus
            if (endPos - startPos < 1.0)
                return colPositions;

            //Platz ausrechnen
            int numBeams = (int)mCntBeams;
            // Worked example: a span of 4.0 with AxisMeasure 0.75 and no preset count gives 5 gaps
            // of 3.75 in total, leaving 0.25 spare. Middle alignment shifts the inner beams by 0.125.
            double space = endPos - startPos;
            // The count is written back to mCntBeams at the end, so after the first call this
            // branch is only taken again if the count is reset below 1.
            if (numBeams < 1)
                //Mindestabstand zwischen Balken aktiv -> Anzahl der Balken bestimmen
                numBeams = (int)(space / this.AxisMeasure);
            else
            {
                //Fixwerte berücksichtigen
                numBeams += 1; //immer mindestens ein balken dajzwischen
                // A fixed end already holds a beam, so it is taken out of the gaps to fill between
                // the limits.
                if (this.mFixStart)  //Anfang bereits belegt
                    numBeams -= 1;
                if (this.mFixEnd)    //Ende bereits belegt
                    numBeams -= 1;
            }

            //Platzberechnung und verteilen
            double allBeamsWidth = this.AxisMeasure * numBeams;
            // When the count is preset, the beams may need more room than the span holds. Then
            // empty is negative and the alignment shift moves the row backwards.
            double empty = space - allBeamsWidth;

            double found = 0.0;
            // Any eParts value other than these three leaves the row unshifted, the same as Start.
            switch (this.mSetParts)
            {
                case eParts.Start:
                    found = 0.0;
                    break;

                case eParts.Middle:
                    found = 0.5 * empty;
                    break;

                case eParts.End:
                    found = empty;
                    break;
            }
            double fixStartPos = startPos;
            startPos += found;

            //Balken reinschreiben
            if (this.mFixStart) //Startposition mit reinschreiben
                colPositions.Add(fixStartPos);

            // Only the inner positions 1 to numBeams-1 are written here. Position 0 and position
            // numBeams are added only when the matching end is fixed.
            if (numBeams > 1)
                //dazwischen
                for (int i = 1; i < numBeams; i++)
                {
                    double pos = startPos + i * this.AxisMeasure;
                    colPositions.Add(pos);
                }

            // The last position is the corrected end limit itself, so a fixed last beam stays
            // flush with the limit.
            if (this.mFixEnd)  //Endposition mit reinschreiben
                colPositions.Add(endPos);

            //aktuelle Balkenzahl festhalten
            mCntBeams = colPositions.Count;

            return colPositions;
        }

        #endregion
    }
}
