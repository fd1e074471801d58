/*
 * Holds the settings that split a roof surface into tile axes and turns them into a list of axis
 * positions. The copy constructor, CopyValuesTo/CopyValuesFrom and the serialization pair carry
 * all eleven fields under matching names; ReadDefaults and WriteDefaults carry the same fields
 * except AreaLength. InitLayerDistances measures a surface in its crease's local frame and stores
 * the result as RefPointLeft, AreaLength and RefPointRight. GetAxisDists reads those values, takes
 * off the fixed edge widths and an optional half tile, and splits the rest into equal parts whose
 * width is closest to the mean of WidthMin and WidthMax.
 */
using System;
using System.Runtime.Serialization;

using System.Diagnostics;
    
using Brivelin.CyAEC.Elements;

using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.MeltaBex;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyAEC.Elements.Roof;

using GarmeZo;

namespace Brivelin.AECPlus.Elements.Roof
{
	/// <summary>
	/// Eigenschaften für die Aufteilung der Dachziegel einer Dachfläche.
	/// </summary>
	[Serializable]
	public class RoofTileSeperateProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
        // default values
        double mFixWidthLeft = 0.26;
        double mFixWidthRight = 0.29;
        /// <summary>
        /// WidthMin and WidthMax reach GetAxisDists only through their mean, which is 0.30 with
        /// these defaults.
        /// </summary>
        double mWidthMin = 0.298;
        double mWidthMax = 0.302;
        double mWidthHalf = 0.15;

        /// <summary>
        /// Smallest local x of the surface, as set by InitLayerDistances; GetAxisDists uses it as
        /// the left end of the span.
        /// </summary>
        double mRefPointLeft;
        /// <summary>
        /// Offset of the largest local x beyond AreaLength, so AreaLength + RefPointRight gives
        /// back the right end of the span.
        /// </summary>
        double mRefPointRight;

        /// <summary>
        /// When set, GetAxisDists reserves WidthHalf at one end; mHTileSideLeft picks the left end,
        /// otherwise the right end.
        /// </summary>
        bool mHalfTile;
        bool mHTileSideLeft;

        /// <summary>
        /// Part width chosen by the last GetAxisDists call.
        /// </summary>
        double mWidthCurrend;

        /// <summary>
        /// Length of the section's reference edge; RefPointRight is measured relative to it.
        /// </summary>
        double mAreaLength;

        #region Konstruktion
		/// <summary>
		/// Konstruktor.
		/// </summary>
		public RoofTileSeperateProperties() : base(typeof(BaseRoofTileSeperate), 0) { }

		/// <summary>
		/// Kopierkonstruktor.
		/// </summary>
		/// <param name="source">Die Quelle.</param>
		public RoofTileSeperateProperties(RoofTileSeperateProperties source) : base(source)
		{
			// The base constructor copies the base data first; the tile fields are then copied
			// through their properties.
			CopyDataFrom(this, source);
		}
        #endregion Konstruktion

        #region AECProperties
        /// <summary>
		/// Deserialisierungskonstruktor. Implementiert nur den Top-Level-Code zur Deserialisierung und überlässt
		/// dem direkt abgeleiteten Typ das explizite Auslesen der für den direkt abgeleiteten Typ spezifischen
		/// Eigenschaften aus dem Serialisierungsinformationenobjekt.
		/// </summary>
		/// <param name="info">Das Serialisierungsinformationenobjekt.</param>
		/// <param name="context">Der Streamingkontext.</param>
        protected RoofTileSeperateProperties(SerializationInfo info, StreamingContext context) : base(info, context) 
        {
            // Field initializers have already run, so each value read here replaces a default;
            // every key must match a name written in GetObjectData, or GetValue throws.
            mAreaLength      = (double)info.GetValue("AreaLength", typeof(double));

            mFixWidthLeft    = (double)info.GetValue("FixWidthLeft", typeof(double));
            mFixWidthRight   = (double)info.GetValue("FixWidthRight", typeof(double));
            mWidthMin        = (double)info.GetValue("WidthMin", typeof(double));
            mWidthMax        = (double)info.GetValue("WidthMax", typeof(double));
            mWidthHalf       = (double)info.GetValue("WidthHalf", typeof(double));
            mRefPointLeft    = (double)info.GetValue("RefPointLeft", typeof(double));
            mRefPointRight   = (double)info.GetValue("RefPointRight", typeof(double));
            mHalfTile        = (bool)info.GetValue("HalfTile", typeof(bool));
            mHTileSideLeft   = (bool)info.GetValue("HTileSideLeft", typeof(bool));
            mWidthCurrend    = (double)info.GetValue("WidthCurrend", typeof(double));
        }

		/// <summary>
		/// Shared by the copy constructor and both CopyValues methods, so a new field added here
		/// reaches all three.
		/// </summary>
		private static void CopyDataFrom(RoofTileSeperateProperties dest, RoofTileSeperateProperties source)
		{
            dest.AreaLength     = source.AreaLength; 

            dest.FixWidthLeft   = source.FixWidthLeft;
            dest.FixWidthRight  = source.FixWidthRight;
            dest.WidthMin       = source.WidthMin;
            dest.WidthMax       = source.WidthMax;
            dest.WidthHalf      = source.WidthHalf;
            dest.RefPointLeft   = source.RefPointLeft;
            dest.RefPointRight  = source.RefPointRight;
            dest.HalfTile       = source.HalfTile;
            dest.HTileSideLeft  = source.HTileSideLeft; 
            dest.WidthCurrend   = source.WidthCurrend;

        }

		/// <summary>
		/// Kopiert die Eigenschaften dieses Eigenschaftsobjektes in ein Zieldatenobjekt.
		/// </summary>
		/// <param name="destination">Das Zieldatenobjekt.</param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			// A null destination throws, copying onto itself does nothing, and a destination of
			// another type throws before any value is written.
			if (destination == null) { throw new BaseArgumentNullException("destination"); }
			if (destination == this) { return; }
			RoofTileSeperateProperties dest = destination as RoofTileSeperateProperties;
			if (dest == null) { throw new BaseArgumentException(AECCoreMessages.ArgumentNoTypeOf, "destination"); }

			// Base values are copied before this class's fields.
			base.CopyValuesTo(destination);
			CopyDataFrom(dest, this);
		}

		/// <summary>
		/// Kopiert die Eigenschaften aus einem Quelldatenobjekt in dieses Eigenschaftsobjekt.
		/// </summary>
		/// <param name="source">Das QuellEigenschaftsobjekt.</param>
		public override void CopyValuesFrom(CyDialogData source)
		{
			// Same checks as CopyValuesTo, with this object as the target.
			if (source == null) { throw new BaseArgumentNullException("source"); }
			if (source == this) { return; }
			RoofTileSeperateProperties src = source as RoofTileSeperateProperties;
			if (src == null) { throw new BaseArgumentException(AECCoreMessages.ArgumentNoTypeOf, "source"); }

			base.CopyValuesFrom(source);
			CopyDataFrom(this, src);
		}
        #endregion AECProperties

		#region ICyDialogPageProvider Interfaceimplementierung
		/// <summary>
		/// Fügt Dialogseiten zu einem Dialog hinzu.
		/// </summary>
		/// <param name="args">Das Eigenschaftsobjekt des Elementes.</param>
		/// <returns><c>true</c>, wenn die Dialogseiten hinzugefügt worden sind, andernfalls <c>false</c>.</returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			try
			{
				// Adds no pages itself; it raises the adding event and then the added event with
				// the same argument object, so listeners supply the pages.
				AddDialogPagesEventArgs dpArgs = new AddDialogPagesEventArgs(args);
				FireAddingDialogPages(dpArgs);
				FireAddedDialogPages(dpArgs);
				return true;
			}
			catch (Exception ex)
			{
				// Any exception from a listener is logged with its stack trace and reported as
				// false.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
		}
		#endregion

		#region ICyDialogDefaultsProvider Interfaceimplementierung
		/// <summary>
		/// Liest die Standardwerte.
		/// </summary>
		/// <param name="eventArgs">Das Ereignis.</param>
		/// <returns><c>true</c>, wenn die Standardwerte gelesen worden sind, andernfalls <c>false</c>.</returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// With no category, every field keeps its value and the method returns false, although
			// the material check below still runs.
			CyConfigCategory root = eventArgs.ConfigCategory;
			bool ret = true;
            if (root != null)
            {
                // A missing option or null value sets a fallback (0.0 here, 1.0 for the other
                // widths, false for the flags), not the field initializer. A stored value must be
                // a boxed double, or the unboxing cast throws.
                CyConfigOption co = root.Options["FixWidthLeft"];
                if (co != null && co.Value != null)
                    mFixWidthLeft = (double)co.Value;
                else
                    mFixWidthLeft = 0.0;

                co = root.Options["FixWidthRight"];
                if (co != null && co.Value != null)
                    mFixWidthRight = (double)co.Value;
                else
                    mFixWidthRight = 1.0;

                co = root.Options["WidthMin"];
                if (co != null && co.Value != null)
                    mWidthMin = (double)co.Value;
                else
                    mWidthMin = 1.0;

                co = root.Options["WidthMax"];
                if (co != null && co.Value != null)
                    mWidthMax = (double)co.Value;
                else
                    mWidthMax = 1.0;

                co = root.Options["WidthHalf"];
                if (co != null && co.Value != null)
                    mWidthHalf = (double)co.Value;
                else
                    mWidthHalf = 1.0;

                co = root.Options["RefPointLeft"];
                if (co != null && co.Value != null)
                    mRefPointLeft = (double)co.Value;
                else
                    mRefPointLeft = 1.0;

                co = root.Options["RefPointRight"];
                if (co != null && co.Value != null)
                    mRefPointRight = (double)co.Value;
                else
                    mRefPointRight = 1.0;

                co = root.Options["HalfTile"];
                if (co != null && co.Value != null)
                    mHalfTile = (bool)co.Value;
                else
                    mHalfTile = false;

                co = root.Options["HTileSideLeft"];
                if (co != null && co.Value != null)
                    mHTileSideLeft = (bool)co.Value;
                else
                    mHTileSideLeft = false;

                co = root.Options["WidthCurrend"];
                if (co != null && co.Value != null)
                    mWidthCurrend = (double)co.Value;
                else
                    mWidthCurrend = 1.0;
            }
			else
				ret = false;

            // Whether or not the category exists, default materials are created when the material
            // list is empty.
            if (materials.Count == 0)
                CreateDefaultMaterials();

			return ret;
		}

		/// <summary>
		/// Schreibt die Standardwerte.
		/// </summary>
		/// <param name="eventArgs">Das Ereignis.</param>
		/// <returns><c>true</c>, wenn die Standardwerte geschrieben worden sind, andernfalls <c>false</c>.</returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool ret = true;
			CyConfigCategory root = eventArgs.ConfigCategory;
			if (root != null)
			{
				// Each option is looked up with the second indexer argument set to true; a null
				// result skips that value. AreaLength is not written.
				CyConfigOption co = root.Options["FixWidthLeft", true];
				if (co != null)
					co.Value = mFixWidthLeft;

                co = root.Options["FixWidthRight", true];
				if (co != null)
					co.Value = mFixWidthRight;

                co = root.Options["WidthMin", true];
				if (co != null)
					co.Value = mWidthMin;

                co = root.Options["WidthMax", true];
				if (co != null)
					co.Value = mWidthMax;

                co = root.Options["WidthHalf", true];
                if (co != null)
                    co.Value = mWidthHalf;

                co = root.Options["RefPointLeft", true];
                if (co != null)
                    co.Value = mRefPointLeft;

                co = root.Options["RefPointRight", true];
                if (co != null)
                    co.Value = mRefPointRight;

                co = root.Options["HalfTile", true];
                if (co != null)
                    co.Value = mHalfTile;

                co = root.Options["HTileSideLeft", true];
                if (co != null)
                    co.Value = mHTileSideLeft;

                co = root.Options["WidthCurrend", true];
                if (co != null)
                    co.Value = mWidthCurrend;

            }
			else
				ret = false;
			return ret;
		}
		#endregion
		#region Overrides
		/// <summary>
		/// Erzeugt und liefert eine tiefe Kopie des Eigenschaftsobjektes.
		/// </summary>
		/// <returns>Die Kopie.</returns>
		public override object Clone()
		{
			// Goes through the copy constructor, so the clone gets the base data and all eleven
			// fields.
			return new RoofTileSeperateProperties(this);
		}
		#endregion

		#region ISerializable Members
		/// <summary>
		/// Implementiert den Top-Level-Code für die Serialisierung und überlässt dem direkt abgeleiteten
		/// Typ das explizite Setzen der für den direkt abgeleiteten Typ spezifischen Eigenschaften im
		/// Serialisierungsinformationenobjekt.
		/// </summary>
		/// <param name="info">Das Serialisierungsinformationenobjekt.</param>
		/// <param name="context">Der Streamingkontext der zur Serialisierung verwendet wird.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Base data is written first, then the keys that the deserialization constructor reads
			// back.
			base.GetObjectData(info, context);
            info.AddValue("AreaLength", mAreaLength);

            info.AddValue("FixWidthLeft",  mFixWidthLeft);
            info.AddValue("FixWidthRight", mFixWidthRight);
            info.AddValue("WidthMin",      mWidthMin);
            info.AddValue("WidthMax",      mWidthMax);
            info.AddValue("WidthHalf", mWidthHalf);
            info.AddValue("RefPointLeft", mRefPointLeft);
            info.AddValue("RefPointRight", mRefPointRight);
            info.AddValue("HalfTile", mHalfTile);
            info.AddValue("HTileSideLeft", mHTileSideLeft);
            info.AddValue("WidthCurrend", mWidthCurrend);

		}
		#endregion


        /// <summary>
        /// Returns false and leaves the fields unchanged when the surface has no roof surface or a
        /// lookup or transform throws, for example when no parent crease is found.
        /// </summary>
        public bool InitLayerDistances(BaseRoofSurface surfaceElement)
        {
            try
            {
                BaseRoofCrease cr =      surfaceElement.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                BaseRoofSection sec =    cr.FindParent(typeof(BaseRoofSection)) as BaseRoofSection;
                // The inverted crease matrix maps each surface point into the crease's local
                // frame, where only the x coordinate is used.
                Matrix34 revertMatrix =  Matrix34.Invert(cr.CreaseProperties.Data.GetMatrix());
                
                GarmeZoSurface rs =       surfaceElement.RoofSurface;
                if (rs == null) return false;

                // Sentinel start values; with no points, minX stays at +1.0E99 and maxX at
                // -1.0E99, and those values are stored.
                double minX = +1.0E99;
                double maxX = -1.0E99;
                foreach (GarmeZo.GarmeZoEdge ed in rs.Points)
                {
                    Vector3 point = revertMatrix.MultPoint(ed);
                    minX = Util.Min(point.x, minX);
                    maxX = Util.Max(point.x, maxX);
                }

                // AreaLength has to be set before RefPointRight, which is computed from it.
                AreaLength    = sec.SectionProperties.Data.ReferenceEdge.Length;

                RefPointLeft = minX;
                // Example: minX 0.1, maxX 5.2, reference edge 5.0 gives RefPointLeft 0.1 and
                // RefPointRight 0.2, and GetAxisDists finds the right end at 5.0 + 0.2 = 5.2.
                RefPointRight = maxX - AreaLength;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Returns the ascending x positions of the tile axes, an empty list when the fixed widths
        /// overlap, or null after logging an exception.
        /// </summary>
        public DoubleCollection GetAxisDists()
        {
            try
            {
                DoubleCollection dists = new DoubleCollection();

                double minXPos = RefPointLeft;
                // Gives back the surface's largest local x measured by InitLayerDistances.
                double maxXPos = AreaLength + RefPointRight;

                double startPoint = minXPos + FixWidthLeft;
                double endPoint = maxXPos - FixWidthRight;

                // When the left and right fixed widths together exceed the span, no axes are
                // returned.
                if (endPoint < startPoint)
                    return dists;

                // The half tile's width is taken off the chosen end before the rest is divided; it
                // is added back as a separate entry below.
                if (HalfTile)
                {
                    if (HTileSideLeft) startPoint += mWidthHalf;
                    else endPoint -= mWidthHalf;
                }

                double workLength = endPoint - startPoint;
                // Example with defaults, span 0 to 5.0 and no half tile: startPoint 0.26, endPoint
                // 4.71, workLength 4.45, median 0.30.
                double median = 0.5 * (mWidthMin + mWidthMax);

                // Truncation: 4.45 / 0.30 = 14.83 gives 14 parts of 0.3179; trying 15 parts gives
                // 0.2967.
                int partsCounta = (int)(workLength / median);
                double partsWidth = workLength / partsCounta;
                double partsWidthNew = workLength / (partsCounta + 1);

                // 0.2967 is 0.0033 from the median and 0.3179 is 0.0179, so 15 parts are used.
                // When workLength is below the median, the count is 0, the width is infinite and
                // this branch always picks one part; when workLength is exactly 0, both widths are
                // NaN, the test is false and the count stays 0.
                if (Math.Abs(partsWidthNew - median) < Math.Abs(partsWidth - median))
                {
                    partsWidth = partsWidthNew;
                    partsCounta++;
                }

                // With the half tile on the left, its outer edge (startPoint before the shift) is
                // the first entry.
                if (HalfTile)
                {
                    if (HTileSideLeft)
                        dists.Add(startPoint - mWidthHalf);
                }

                // The loop adds the count minus one inner axes, so the example gives 0.26,
                // fourteen steps of 0.2967, then 4.71: sixteen entries.
                dists.Add(startPoint);
                mWidthCurrend = partsWidth;
                for (int i = 1; i < partsCounta; i++)
                    dists.Add(startPoint + i * partsWidth);

                // endPoint is added on its own rather than as startPoint + count × width, so the
                // last position is exact and not affected by rounding.
                dists.Add(endPoint);

                // With the half tile on the right, its outer edge is the original end point, so
                // the list ends at the fixed edge.
                if (HalfTile)
                {
                    if (!HTileSideLeft)
                        dists.Add(endPoint + mWidthHalf);
                }

                return dists;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }


  

    }







        /// <summary>
        /// Plain accessors over the fields; none of them check ranges or update other fields.
        /// </summary>
        public double AreaLength
        {
            get { return mAreaLength; }
            set { mAreaLength = value; }
        }

        public double FixWidthLeft
        {
            get { return mFixWidthLeft ; }
            set { mFixWidthLeft = value; }
        }
        public double FixWidthRight
        {
            get { return mFixWidthRight; }
            set { mFixWidthRight = value; }
        }
        public double WidthMin
        {
            get { return mWidthMin; }
            set { mWidthMin = value; }
        }
        public double WidthMax
        {
            get { return mWidthMax; }
            set { mWidthMax = value; }
        }

        public double WidthHalf
        {
            get { return mWidthHalf; }
            set { mWidthHalf = value; }
        }

        public double RefPointLeft
        {
            get { return mRefPointLeft; }
            set { mRefPointLeft = value; }
        }

        /// <summary>
        /// Holds an offset from AreaLength, not an absolute x; see InitLayerDistances.
        /// </summary>
        public double RefPointRight
        {
            get { return mRefPointRight; }
            set { mRefPointRight = value; }
        }


        public bool HalfTile
        {
            get { return mHalfTile; }
            set { mHalfTile = value; }
        }

        public bool HTileSideLeft
        {
            get { return mHTileSideLeft; }
            set { mHTileSideLeft = value; }
        }


        /// <summary>
        /// Written as a side effect of GetAxisDists; a value set here is replaced on the next call.
        /// </summary>
        public double WidthCurrend
        {
            get { return mWidthCurrend; }
            set { mWidthCurrend = value; }
        }





    }
}
