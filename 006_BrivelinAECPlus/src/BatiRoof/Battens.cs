/*
 * Holds the batten (lathing) settings for one rafter, the parent Crease, and turns them into 2D
 * cross-section polygons. Compute must run first: it sets mNumBricks and mLathingDistance from the
 * crease geometry. It does this either by stretching the spacing over a division length or by
 * searching for the batten count whose overhang comes closest to ProjectionAbout. Create then
 * calls CreateLocal to lay the sections out along a local x axis and transforms them onto the
 * slope, with optional mirroring. ReadDefaults/WriteDefaults exchange the settings with a
 * configuration category, and ISerializable stores them, but neither stores the parent crease or
 * the tag. Entry and LevelStructure are plain containers that point at each other.
 */
using System;
using System.Collections.Generic;
using Brivelin.AECPlus.BatiRoof.SectionPair;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

namespace Brivelin.AECPlus.BatiRoof
{
	/// <summary>
    /// Lattungsdaten
	/// </summary>
    [Serializable]
    public class Battens : ICloneable, ISerializable, ICyDialogDefaultsProvider
	{
        #region MEMBER VARIABLES

        /// <summary>
        /// Target spacing between battens. Compute divides by it, and in division mode a value near
        /// zero is replaced by 0.34.
        /// </summary>
        private double mFixLathingDistance;
        /// <summary>
        /// Spacing actually used by CreateLocal. Compute overwrites it: with mFixLathingDistance in
        /// projection mode, or with the evenly stretched spacing otherwise.
        /// </summary>
        private double mLathingDistance;
        /// <summary>
        /// Read only through GetRoofDistance. It feeds the batten level offset and the
        /// parallel-eaves shift (roof distance times tan of pitch).
        /// </summary>
        private double mRoofDistance;
        /// <summary>
        /// Subtracted from the slope length in ComputeDivisionLenght and added back in
        /// ComputeOverhang, so both treat it as part of the fixed, non-divided length.
        /// </summary>
        private double mRidgeLathingDistance;
        /// <summary>
        /// Step added after the loop in CreateLocal to place the final section.
        /// </summary>
        private double mLastLathingDistance;
        /// <summary>
        /// Local x of the right edge of the first batten in CreateLocal; every later position
        /// counts on from it.
        /// </summary>
        private double mFirstLathingDistance;
        /// <summary>
        /// Becomes the section extent along local y in CreateLocal. Offsets use it unless the first
        /// lath lies on edge.
        /// </summary>
        private double mLathWidth; //y
        /// <summary>
        /// Becomes the section extent along local x, the thickness, in CreateLocal. It replaces the
        /// width in the offsets when mFirstLathLocation is eOnEdge.
        /// </summary>
        private double mLathHeight; //z
        /// <summary>
        /// Requested overhang. In projection mode Compute searches for the count closest to it; in
        /// division mode it is copied straight to the crease's OverhangNotAbout.
        /// </summary>
        private double mProjectionAbout;
        /// <summary>
        /// Widens the division length in ComputeDivisionLenght, is subtracted in ComputeOverhang,
        /// and shifts every level offset back along the slope.
        /// </summary>
        private double mOffset;

        /// <summary>
        /// Number of intermediate battens between the first and the last one. The -1 default makes
        /// CreateLocal emit only the eaves, first and last sections until Compute runs.
        /// </summary>
        private int mNumBricks;  //anzahl lattung
        /// <summary>
        /// Only stored, cloned, serialized and exchanged with the defaults; no calculation here
        /// reads it.
        /// </summary>
        private int mTypVarValue;

        /// <summary>
        /// When false, Create returns false before touching Polys.
        /// </summary>
        private bool mCreate;
        /// <summary>
        /// Chooses the Compute branch: true searches the count for a requested overhang, false
        /// distributes the division length with a stretched spacing.
        /// </summary>
        private bool mIsProjectionAbout;

        /// <summary>
        /// eOnEdge swaps lath height for width in the offset calculations. In CreateLocal, eFlat
        /// versus any other value decides the orientation of the eaves-side section.
        /// </summary>
        private eLathLocation mFirstLathLocation;
        /// <summary>
        /// Selects the formula in GetLevelOffset and the shift term in ComputeDivisionLenght and
        /// ComputeOverhang; eVertikal adds no shift in the latter two.
        /// </summary>
        private eEavesType mEavesType;

        /// <summary>
        /// Source of pitch, widths, overhang and eaves board for every calculation. It is neither
        /// serialized nor restored, so it must be set through ParentCrease after deserialization.
        /// </summary>
        private Crease mParentCrease;

        /// <summary>
        /// Written onto point 1 of each batten section in Create so the sections can be told apart;
        /// not serialized.
        /// </summary>
        private object mTag;

        #endregion

        #region CONSTRUCTOR
		/// <summary>
		/// Lattung
		/// </summary>
		public Battens(Crease parentCrease)
		{
            // These start values match the fallbacks ReadDefaults uses when an option is missing,
            // so a fresh instance and one read from an empty category agree (ProjectionAbout
            // aside, which the defaults never touch).
            mOffset = 0.0;
            mFixLathingDistance = 0.34;
            mLathingDistance = 0.34;
            mRoofDistance = 0.028;
            mRidgeLathingDistance = 0.06;
            mLastLathingDistance = 0.32;
            mFirstLathingDistance = 0.32;
            mProjectionAbout = 0.0;
            mLathWidth = 0.03;
            mLathHeight = 0.05;
            // -1 keeps the CreateLocal loop from running until Compute has set a real count.
            mNumBricks = -1;
            mCreate = true;
            mTypVarValue = 0;
            mEavesType = eEavesType.eParallel;
            mFirstLathLocation = eLathLocation.eFlat;
            mParentCrease = parentCrease;
            mIsProjectionAbout = false;
            
        }

        /// <summary>
        /// Clone ctor
        /// </summary>
        /// <param name="source"></param>
        public Battens(Battens source)
        {
            // Copies every field, including the parent crease and tag references, so the copy
            // shares the same Crease object as the source.
            this.CopyValues(source);
        }

       #endregion

        #region SERIALIZATION

        /// <summary>
        /// Deserialize
        /// </summary>
        protected Battens(SerializationInfo info, StreamingContext context)
        {
            // The key names must match those written in GetObjectData. mParentCrease and mTag are
            // not read here, so they stay null after deserialization.
            mFixLathingDistance = (double)info.GetValue("FixLathingDistance", typeof(double));
            mLathingDistance = (double)info.GetValue("LathingDistance", typeof(double));
            mRoofDistance = (double)info.GetValue("RoofDistance", typeof(double));
            mRidgeLathingDistance = (double)info.GetValue("RidgeLathingDistance", typeof(double));
            mLastLathingDistance = (double)info.GetValue("LastLathingDistance", typeof(double));
            mFirstLathingDistance = (double)info.GetValue("FirstLathingDistance", typeof(double));
            mLathWidth = (double)info.GetValue("LathWidth", typeof(double));
            mLathHeight = (double)info.GetValue("LathHeight", typeof(double));
            mProjectionAbout = (double)info.GetValue("ProjectionAbout", typeof(double));
            mOffset = (double)info.GetValue("Offset", typeof(double));

            mNumBricks = (int)info.GetValue("NumBricks", typeof(int));
            mTypVarValue = (int)info.GetValue("TypVarValue", typeof(int));

            mCreate = (bool)info.GetValue("Create", typeof(bool));
            mIsProjectionAbout = (bool)info.GetValue("IsProjectionAbout", typeof(bool));

            mFirstLathLocation = (eLathLocation)info.GetValue("FirstLathLocation", typeof(eLathLocation));
            mEavesType = (eEavesType)info.GetValue("EavesType", typeof(eEavesType));
        }
        #endregion

        #region ICloneable INTERFACE

        /// <summary>
        /// Delegates to the copy constructor; the parent crease and the tag object are shared, not
        /// duplicated.
        /// </summary>
        public object Clone()
        {
            return new Battens(this);
        }

        #endregion

        #region ICyDialogDefaultsProvider INTERFACE
        /// <summary>
        /// User-Default-Werte aus Verzeichnis holen
        /// </summary>
        /// <param name="eventArgs"></param>
        /// <returns></returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Returns false only when the event carries no root category. A missing ROOF_OPTIONS
            // subcategory leaves every field unchanged and still returns true.
            CyConfigCategory rootCategory = eventArgs.ConfigCategory;
            bool bOk = true;
            if (rootCategory != null)
            {
                CyConfigCategory batiCategory = rootCategory.FindCategory(Strings.ROOF_OPTIONS);

                if (batiCategory != null)
                {
                    // Each option falls back to the constructor default when it is missing or
                    // holds null. The stored value must be a boxed double, because unboxing to a
                    // different type throws.
                    CyConfigOption optionValue = batiCategory.Options[Strings.BATTENS.FIX_LATHING_DISTANCE];
                    if (optionValue != null && optionValue.Value != null)
                        this.mFixLathingDistance = (double)optionValue.Value;
                    else
                        this.mFixLathingDistance = 0.34;

                    optionValue = batiCategory.Options[Strings.BATTENS.LATHING_DISTANCE];
                    if (optionValue != null && optionValue.Value != null)
                        this.mLathingDistance = (double)optionValue.Value;
                    else
                        this.mLathingDistance = 0.34;

                    optionValue = batiCategory.Options[Strings.BATTENS.ROOF_DISTANCE];
                    if (optionValue != null && optionValue.Value != null)
                        this.mRoofDistance = (double)optionValue.Value;
                    else
                        this.mRoofDistance = 0.028;

                    optionValue = batiCategory.Options[Strings.BATTENS.RIDGELATHING_DISTANCE];
                    if (optionValue != null && optionValue.Value != null)
                        this.mRidgeLathingDistance = (double)optionValue.Value;
                    else
                        this.mRidgeLathingDistance = 0.06;

                    optionValue = batiCategory.Options[Strings.BATTENS.LASTLATHING_DISTANCE];
                    if (optionValue != null && optionValue.Value != null)
                        this.mLastLathingDistance = (double)optionValue.Value;
                    else
                        this.mLastLathingDistance = 0.32;

                    optionValue = batiCategory.Options[Strings.BATTENS.FIRSTLATHIN_DISTANCE];
                    if (optionValue != null && optionValue.Value != null)
                        this.mFirstLathingDistance = (double)optionValue.Value;
                    else
                        this.mFirstLathingDistance = 0.32;

                    optionValue = batiCategory.Options[Strings.BATTENS.LATH_WIDTH];
                    if (optionValue != null && optionValue.Value != null)
                        this.mLathWidth = (double)optionValue.Value;
                    else
                        this.mLathWidth = 0.03;

                    optionValue = batiCategory.Options[Strings.BATTENS.LATH_HEIGHT];
                    if (optionValue != null && optionValue.Value != null)
                        this.mLathHeight = (double)optionValue.Value;
                    else
                        this.mLathHeight = 0.05;

                    optionValue = batiCategory.Options[Strings.BATTENS.OFFSET];
                    if (optionValue != null && optionValue.Value != null)
                        this.mOffset = (double)optionValue.Value;
                    else
                        this.mOffset = 0;

                    // The -1 fallback restores the "not yet computed" count that CreateLocal
                    // treats as no intermediate battens.
                    optionValue = batiCategory.Options[Strings.BATTENS.NUM_BRICKS];
                    if (optionValue != null && optionValue.Value != null)
                        this.mNumBricks = (int)optionValue.Value;
                    else
                        this.mNumBricks = -1;

                    optionValue = batiCategory.Options[Strings.BATTENS.TYPE_SELECTION];
                    if (optionValue != null && optionValue.Value != null)
                        this.mTypVarValue = (int)optionValue.Value;
                    else
                        this.mTypVarValue = 0;

                    optionValue = batiCategory.Options[Strings.BATTENS.CREATE_BATTENS];
                    if (optionValue != null && optionValue.Value != null)
                        this.mCreate = (bool)optionValue.Value;
                    else
                        this.mCreate = true;

                    optionValue = batiCategory.Options[Strings.BATTENS.IS_PROJECTION_ABOUT];
                    if (optionValue != null && optionValue.Value != null)
                        this.mIsProjectionAbout = (bool)optionValue.Value;
                    else
                        this.mIsProjectionAbout = false;

                    // The stored object is unboxed straight to the enum, so it must have been
                    // written as that enum, as WriteDefaults does.
                    optionValue = batiCategory.Options[Strings.BATTENS.FIRST_LATH_LOCATION];
                    if (optionValue != null && optionValue.Value != null)
                        this.mFirstLathLocation = (eLathLocation)optionValue.Value;
                    else
                        this.mFirstLathLocation = eLathLocation.eFlat;

                    optionValue = batiCategory.Options[Strings.BATTENS.EAVES_TYPE];
                    if (optionValue != null && optionValue.Value != null)
                        this.mEavesType = (eEavesType)optionValue.Value;
                    else
                        this.mEavesType = eEavesType.eParallel;
                        
                }
            }
            else
            {
                bOk = false;		//Kategorie nicht gefunden
            }

            return bOk;
        }

        /// <summary>
        /// User-Default-Werte in Verzeichnis setzen
        /// </summary>
        /// <param name="eventArgs"></param>
        /// <returns></returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Mirrors ReadDefaults: it writes the same set of options, again leaving out
            // ProjectionAbout, the parent crease and the tag.
            bool bOk = true;
            CyConfigCategory defaultsCategory = eventArgs.ConfigCategory;
            if (defaultsCategory != null)
            {
                CyConfigCategory batiCategory = defaultsCategory.FindCategory(Strings.ROOF_OPTIONS);

                if (batiCategory == null)
                {
                    // The new category is added under the root so that a later ReadDefaults finds
                    // it through FindCategory.
                    batiCategory = new CyConfigCategory(Strings.ROOF_OPTIONS);
                    defaultsCategory.Categories.Add(batiCategory);
                }

                // Here the two-argument indexer is used, unlike the read path; any option it still
                // yields as null is skipped silently.
                CyConfigOption optionValue = batiCategory.Options[Strings.BATTENS.FIX_LATHING_DISTANCE, true];
                if (optionValue != null)
                    optionValue.Value = this.mFixLathingDistance;

                optionValue = batiCategory.Options[Strings.BATTENS.OFFSET, true];
                if (optionValue != null)
                    optionValue.Value = this.mOffset;

                optionValue = batiCategory.Options[Strings.BATTENS.LATHING_DISTANCE, true];
                if (optionValue != null)
                    optionValue.Value = this.mLathingDistance;

                optionValue = batiCategory.Options[Strings.BATTENS.ROOF_DISTANCE, true];
                if (optionValue != null)
                    optionValue.Value = this.mRoofDistance;

                optionValue = batiCategory.Options[Strings.BATTENS.RIDGELATHING_DISTANCE, true];
                if (optionValue != null)
                    optionValue.Value = this.mRidgeLathingDistance;

                optionValue = batiCategory.Options[Strings.BATTENS.LASTLATHING_DISTANCE, true];
                if (optionValue != null)
                    optionValue.Value = this.mLastLathingDistance;

                optionValue = batiCategory.Options[Strings.BATTENS.FIRSTLATHIN_DISTANCE, true];
                if (optionValue != null)
                    optionValue.Value = this.mFirstLathingDistance;

                optionValue = batiCategory.Options[Strings.BATTENS.LATH_WIDTH, true];
                if (optionValue != null)
                    optionValue.Value = this.mLathWidth;

                optionValue = batiCategory.Options[Strings.BATTENS.LATH_HEIGHT, true];
                if (optionValue != null)
                    optionValue.Value = this.mLathHeight;

                optionValue = batiCategory.Options[Strings.BATTENS.NUM_BRICKS, true];
                if (optionValue != null)
                    optionValue.Value = this.mNumBricks;

                optionValue = batiCategory.Options[Strings.BATTENS.CREATE_BATTENS, true];
                if (optionValue != null)
                    optionValue.Value = this.mCreate;

                optionValue = batiCategory.Options[Strings.BATTENS.TYPE_SELECTION, true];
                if (optionValue != null)
                    optionValue.Value = this.mTypVarValue;

                optionValue = batiCategory.Options[Strings.BATTENS.EAVES_TYPE, true];
                if (optionValue != null)
                    optionValue.Value = this.mEavesType;

                optionValue = batiCategory.Options[Strings.BATTENS.IS_PROJECTION_ABOUT, true];
                if (optionValue != null)
                    optionValue.Value = this.mIsProjectionAbout;

                optionValue = batiCategory.Options[Strings.BATTENS.FIRST_LATH_LOCATION, true];
                if (optionValue != null)
                    optionValue.Value = this.mFirstLathLocation;
            }
            else
            {
                // Only a missing root category reports failure; individual option writes never
                // change the result.
                bOk = false;
            }

            return bOk;
        }
        #endregion

        #region METHODS

       /// <summary>
       /// GetObjectData
       /// </summary>
       /// <param name="info"></param>
       /// <param name="context"></param>
       public void GetObjectData(SerializationInfo info, StreamingContext context)
       {
           // Writes every plain value under the keys the deserialization constructor reads back.
           // The parent crease and tag are left out, so a restored instance has no parent.
           info.AddValue("FixLathingDistance", this.mFixLathingDistance);
           info.AddValue("LathingDistance", this.mLathingDistance);
           info.AddValue("RoofDistance", this.mRoofDistance);
           info.AddValue("RidgeLathingDistance", this.mRidgeLathingDistance);
           info.AddValue("LastLathingDistance", this.mLastLathingDistance);
           info.AddValue("FirstLathingDistance", this.mFirstLathingDistance);
           info.AddValue("LathWidth", this.mLathWidth);
           info.AddValue("LathHeight", this.mLathHeight);
           info.AddValue("ProjectionAbout", this.mProjectionAbout);
           info.AddValue("Offset", this.mOffset);
           info.AddValue("NumBricks", this.mNumBricks);
           info.AddValue("TypVarValue", this.mTypVarValue);
           info.AddValue("Create", this.mCreate);
           info.AddValue("IsProjectionAbout", this.mIsProjectionAbout);
           info.AddValue("FirstLathLocation", this.mFirstLathLocation);
           info.AddValue("EavesType", this.mEavesType);
       }
        /// <summary>
        /// alle werte (nur direkt gespeicherte) von einer instanz in die andere kopieren
        /// => Lattung aus der Lattungslösung übernehmen in das übrige BatenStructure
        /// </summary>
        /// <param name="source"></param>
        public void CopyValues(Battens source)
        {
            // Copies all stored fields, including the parent crease and tag references. Computed
            // results such as mNumBricks and mLathingDistance come across as they are, with no
            // recomputation.
            this.mTypVarValue = source.mTypVarValue;
            this.mParentCrease = source.mParentCrease;
            this.mCreate = source.mCreate;
            this.mEavesType = source.mEavesType;
            this.mFirstLathingDistance = source.mFirstLathingDistance;
            this.mFirstLathLocation = source.mFirstLathLocation;
            this.mFixLathingDistance = source.mFixLathingDistance;
            this.mIsProjectionAbout = source.mIsProjectionAbout;
            this.mLastLathingDistance = source.mLastLathingDistance;
            this.mLathHeight = source.mLathHeight;
            this.mLathingDistance = source.mLathingDistance;
            this.mLathWidth = source.mLathWidth;
            this.mNumBricks = source.mNumBricks;
            this.mOffset = source.mOffset;
            this.mProjectionAbout = source.mProjectionAbout;
            this.mRidgeLathingDistance = source.mRidgeLathingDistance;
            this.mRoofDistance = source.mRoofDistance;
            this.mTag = source.mTag;
        }

        /// <summary>
        /// Abstand vorderste(!) Lattung zur zweiten Lattung errechnen
        /// </summary>
        /// <returns></returns>
        public double GetDistanceEavespointToSecendBatten()
        {
            // The pitch drives both the rotation and the offsets computed from the parent crease
            // and its eaves board.
            double pitch = this.mParentCrease.Pitch;
            Vector2 startPoint = this.GetEavesBoardOffset();
            Vector2 firstLathPoint = this.GetLathOffset();

            Matrix34 rot = Matrix34.RotationZ(CyMath.Util.Cos(pitch), CyMath.Util.Sin(pitch));

            Matrix34 mat = Matrix34.RotationZ(CyMath.Util.Cos(-pitch), CyMath.Util.Sin(-pitch));
                   mat *= Matrix34.Translation(startPoint.x, startPoint.y, 0.0);

            // The batten level offset from GetLathOffset is rotated with the cosine and sine of
            // the pitch. Its x component, a distance along the slope, then has the first lathing
            // distance added to give the result.
            Vector3 result = rot.MultPoint(firstLathPoint.x, firstLathPoint.y, 0.0);
            double dist = result.x + this.FirstLathingDistance;
            return dist;

        }

		/// <summary>
		/// Lattungsquerschnitte lokal erzeugen
		/// </summary>
        public bool CreateLocal(double width, double thickness, Poly2List Polys)
		{
			// Builds the sections in the local frame, where x runs along the rafter and y is
			// perpendicular to it. Polys gets, in order, the eaves-side section, the first batten,
			// Min(200, mNumBricks) intermediate battens and the last batten. Create relies on
			// index 0 being the eaves element, so Polys should arrive empty.
			try
			{
                //Nullpunkt
                EavesBoard eavesBoard = this.mParentCrease.EavesBoard;
                // Without an eaves board the eaves element is a batten-sized rectangle starting at
                // x = 0; with one, the board supplies its own cross-section.
                if (!eavesBoard.WithCreateEavesBoard)
                {
                    switch (this.mFirstLathLocation)
                    {
                        case eLathLocation.eFlat:
                            // Flat: x from 0 to thickness and y from 0 to width. The default case
                            // swaps the two extents, so the section stands on edge.
                            Polys.Add(CreateLathPoly(thickness, 0.0, thickness, width));
                            break;

                        default:
                            Polys.Add(CreateLathPoly(width, 0.0, width, thickness));
                            break;
                    }
                }
                else
                    Polys.Add(eavesBoard.GetCrossSectionPoly(eavesBoard.Height, 0.0, eavesBoard.Height, eavesBoard.Width, eavesBoard.TopMeasure));
                    
                double x = mFirstLathingDistance;

                // Right edge at x = mFirstLathingDistance, e.g. 0.32 with the defaults.
                Polys.Add(CreateLathPoly(x, 0.0, thickness, width)); //erste Lattung

                //Positionen
                x = mFirstLathingDistance;
                // With first 0.32, spacing 0.34, mNumBricks 2 and last 0.32, the right edges land
                // at 0.32, 0.66, 1.00 and finally 1.32. A count of -1 skips the loop, and the 200
                // cap bounds the loop.
                int num = Util.Min(200, mNumBricks);
                for (long i = 0; i < num; i++)
                {
                    x += mLathingDistance;
                    Polys.Add(CreateLathPoly(x, 0.0, thickness, width));
                }

                // x now holds the last intermediate position, or the first batten when the loop
                // did not run, so the last spacing is measured from there.
                x += mLastLathingDistance;
               Polys.Add(CreateLathPoly(x, 0.0, thickness, width)); //letzte Lattung

                return true;
			}
            catch (Exception e)
            {
                // Only the stack trace is logged. Polys may already hold some sections when false
                // is returned.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return false;
            }
		}

        /// <summary>
        /// Lattung erzeugen (nach compute für überstand) - muss neu gemacht werden, wenn sich das dach ändert!
        /// </summary>
        /// <returns></returns>
        public bool Create(double dPos, bool bMirrow, Poly2List Polys)
        {
            // Needs Compute to have run, since the local layout uses mNumBricks and
            // mLathingDistance. Positions change whenever pitch, overhang or layer values of the
            // crease change, so it must be called again after such changes.
            try
            {
                if (!mCreate)
                    return false;

                //Parent da?
                if (mParentCrease == null)
                    return false;

                //Balken lokal erzeugen
                double width = this.mLathWidth ;
                double thickness = this.mLathHeight;
                
                bool isOk = this.CreateLocal(width, thickness, Polys);
  
                //zu beschreibend Polygone transformieren
                double angle = mParentCrease.Pitch;
                // The vertical line at this x, from y = 100 down to 0, is cut with the start line
                // along the slope. The intersection written into straightPt is the origin of the
                // batten frame.
                double x = mParentCrease.LayerDistance - mParentCrease.Overhang;
                double cos = Util.Cos(angle);

                // A pitch near 90° has no usable slope. The same 1e-5 cosine guard appears in
                // every method that divides by or rotates with the pitch.
                if (Util.Abs(cos) < 1e-5)
                    return false;

                double sin = Util.Sin(angle);
                double tan = Util.Tan(angle);

                Vector2 straightPt = new Vector2();
                Vector2 slopedPt = new Vector2();

                Line2.IntersectLineResult res =
                    this.GetStartLine().IntersectLine(new Line2(x, 100.0, x, 0.0), straightPt);

                // Both origins start at the same intersection: the sloped one gets the eaves board
                // offset, the straight one the batten offset. The eaves board and the battens can
                // therefore sit at different levels.
                slopedPt = new Vector2(straightPt);
                slopedPt += this.GetEavesBoardOffset();

                straightPt += this.GetLathOffset();

                //Drehmatrix-Anzeige (normalisiert)
                Matrix34 matrix =
                    Matrix34.RotationZ(Util.Cos(-angle), Util.Sin(-angle));

                matrix *=
                    Matrix34.Translation(straightPt.x, straightPt.y, 0.0);

                // RotationY with cosine -1 and sine 0 is a half turn about Y, which flips x. The
                // following translation by dPos places the mirrored copy.
                if (bMirrow)
                {
                    //Mirrow
                    matrix *= Matrix34.RotationY(-1.0, 0.0);

                    //translate
                    matrix *= Matrix34.Translation(dPos, 0.0, 0.0);
                }

                // Same construction as matrix but anchored at the eaves board origin. Only the
                // eaves board section at index 0 uses it.
                Matrix34 matrixSloped =
                    Matrix34.RotationZ(Util.Cos(-angle), Util.Sin(-angle));

                matrixSloped *=
                    Matrix34.Translation(slopedPt.x, slopedPt.y, 0.0);

                if (bMirrow)
                {
                    //mirrow
                    matrixSloped *= Matrix34.RotationY(-1.0, 0.0);

                    //translate
                    matrixSloped *= Matrix34.Translation(dPos, 0.0, 0.0);
                }

                EavesBoard eavesBoard = mParentCrease.EavesBoard;

                // Index 0 uses matrixSloped and the eaves board tag only when an eaves board is
                // created. Otherwise it falls through and is treated like every batten, with
                // this.Tag on point 1 and the straight matrix.
                for(int i = 0; i < Polys.Count; i++)
                {
                    if (i == 0)
                    {
                        if (eavesBoard.WithCreateEavesBoard)
                        {
                            PairMath.TransformPoly3(matrixSloped, Polys[i]);
                            // Point 1 of a CreateLathPoly rectangle is its (x, y) corner; the
                            // eaves board section is tagged at the same index.
                            Polys[i].Points[1].Tag = eavesBoard.Tag;
                            continue;
                        }
                    }
                    Polys[i].Points[1].Tag = this.Tag;
                    PairMath.TransformPoly3(matrix, Polys[i]);
                }

                // The horizontal mirror at the section's mirror position is applied when the
                // section's Mirroring flag is false.
                Section parent = this.mParentCrease.ParentSection as Section;
                if (!parent.Mirroring)
                    PairMath.MirroringHor(false, parent.MirrorPosition, Polys);

                //Zeiger setzen (zum später hervorholen) - unten bei Section wird das original wieder gesetz => hash muss drin bleiben
                Polys[0].Points[0].Tag = (Object)this;

                return true;
            }
            catch (Exception e)
            {
                Globals.ShowError(e);
                return false;
            }
        }

        /// <summary>
        /// Lattung berechnen
        /// </summary>
        /// <returns></returns>
        public bool Compute()
        {
            // A verge crease gets no batten computation; false is returned with all values
            // unchanged.
            try
            {
                //Ortgang?
                if (this.mParentCrease.IsVerge)
                    return false;

                //Division in "wieviel über Lattung"
                if (this.mIsProjectionAbout)
                {
                    
                    // Search state: the best difference so far starts at 1e99, so the first
                    // candidate always wins. numFound stays -1 if the loop never runs.
                    double found = 0.0;
                    double currDist = 1e99;
                    int numFound = -1;

                    double cocspa = Util.Cos(mParentCrease.Pitch);

                    if (Util.Abs(cocspa) < 1e-5)
                        return false;

                    if (Util.Abs(this.mFixLathingDistance) < 1e-5)
                        return false;

                    //Überstand ist ohne Traufbrett
                    double about = mParentCrease.SectionWidth + this.mProjectionAbout;

                    if (mParentCrease.CreaseIndex == 0)
                        if (((Section)mParentCrease.ParentSection).EavesCapCrease.CreateEavesCap)
                        {
                            double result = ((Section)mParentCrease.ParentSection).EavesCapCrease.IntersectOnCrease().x;
                            about -= result;
                        }

                    // Upper bound on candidates. For example, about 2.0 at a pitch of 30° (cos
                    // 0.866) with spacing 0.34 gives 2.0 / 0.2944 = 6.79, truncated to 6, plus 1,
                    // so n = 0 to 6 is tried. A negative reach can give zero candidates.
                    int numBricks = (int)((about / (cocspa * this.mFixLathingDistance))) +1;
                    //alle Lattungen bis zum ende durchgehen um die angeforderte Überstand zu finden (Wenn ein anderer Abstand eingegeben wird als errechnet
                    for (int n = 0; n < numBricks; n++)
                    {
                        // Strict less-than keeps the lowest n when two counts are equally close to
                        // the requested overhang.
                        found = Util.Abs(this.ComputeOverhang((long)n) - this.ProjectionAbout);
                        if (found < currDist)
                        {
                            numFound = n;
                            currDist = found;
                        }
                    }

                    // In this mode the spacing stays exactly fixed, and the overhang actually
                    // reached is stored on the crease instead of the requested one.
                    this.mNumBricks = numFound;
                    this.mLathingDistance = this.mFixLathingDistance;
                    mParentCrease.OverhangNotAbout = this.ComputeOverhang((long)numFound);
                }
                else  //Division in Mindestabstand (Überstand wird angefordert)
                {
                    // Division mode needs a non-zero divisor, so a near-zero fixed spacing falls
                    // back to the 0.34 default, and that change is kept in the field.
                    if (Util.Abs(this.mFixLathingDistance) < 1e-5)
                        this.mFixLathingDistance = 0.34;

                    this.mParentCrease.OverhangNotAbout = this.mProjectionAbout;
                    double divLenght = this.ComputeDivisionLenght();
                    // Adding 0.51 rounds up from a fraction of 0.49. A division length of 3.0 with
                    // spacing 0.34 gives 8.82 + 0.51 = 9.33, so 9 gaps of 0.3333 each. At least
                    // one gap is kept even for a tiny or negative length.
                    int numBricks = (int)((divLenght / this.mFixLathingDistance) + 0.51);
                    if (numBricks < 1)
                        numBricks = 1;
                    // The spacing is stretched, so the mNumBricks intermediate battens end exactly
                    // at the first lathing distance plus divLenght.
                    this.mLathingDistance = divLenght / (double)numBricks;
                    this.mNumBricks = numBricks;
                }

               return true;
            }
            catch (Exception e)
            {
                Globals.ShowError(e);
                return false;
            }

        }

        /// <summary>
        /// Berechnet die Strecke, die auf die Lattungsabstände verteilt wird
        /// (ohne erste, letzte und Firstlattungsabstände).
        /// </summary>
        /// <returns></returns>
        public double ComputeDivisionLenght()
        {
            // Returns 0 on a vertical pitch, so Compute then rounds to a single gap of zero
            // length.
            double cos = Util.Cos(mParentCrease.Pitch);

            if (Util.Abs(cos) < 1e-5)
                return 0.0;

            // Horizontal run (section width + overhang + offset) converted to length along the
            // slope. For example, 4.5 at 30° gives 4.5 / 0.866 = 5.196.
            double w = (mParentCrease.SectionWidth + this.mParentCrease.Overhang + this.mOffset) / cos;

            // Parallel eaves lengthen the run by roof distance times tan of pitch (0.028 × 0.577 =
            // 0.016 at 30°). Vertikal-top shortens it by the lath width, or height on edge, times
            // tan. eVertikal adds nothing.
            double move = 0.0;
            if (this.mEavesType == eEavesType.eParallel)
                    move = GetParallelMove();
            else
                if (this.mEavesType == eEavesType.eVertikalTop)
                {
                    double helpCosDist = this.mLathWidth;
                    if (this.mFirstLathLocation == eLathLocation.eOnEdge)
                        helpCosDist = this.mLathHeight;

                    move = -helpCosDist * Util.Tan(mParentCrease.Pitch);
                }

            // Continuing the example: 5.196 + 0.016 − 0.32 − 0.32 − 0.06 = 4.512, which is the
            // length shared out among the regular spacings.
            return w + move- mFirstLathingDistance - mLastLathingDistance - this.mRidgeLathingDistance;
        }

        /// <summary>
        /// Y-Position bestimmen
        /// </summary>
        /// <param name="index">Index</param>
        private double ComputeOverhang(long index)
        {
            // Inverse of ComputeDivisionLenght with the fixed spacing: the horizontal reach of
            // index battens minus the section width, i.e. how far the battens stick out past the
            // section.
            double cos = Util.Cos(mParentCrease.Pitch);

            if (Util.Abs(cos) < 1e-5)
                return 0.0;

            // The shift has the same two cases as ComputeDivisionLenght but is subtracted inside
            // the slope length here, where the other method adds it.
            double move = 0.0;
            if (this.mEavesType == eEavesType.eParallel)
                move = this.GetRoofDistance() * Util.Tan(mParentCrease.Pitch); //wenn mit Traufenbrett
            else
                if (this.mEavesType == eEavesType.eVertikalTop)
                {
                    double helperHeight = this.mLathWidth;
                    if (this.mFirstLathLocation == eLathLocation.eOnEdge)
                        helperHeight = this.mLathHeight;

                    move = -helperHeight * Util.Tan(this.mParentCrease.Pitch);
                }

            // At 30° with index 13, first/last 0.32, ridge 0.06, spacing 0.34, move 0.016, offset
            // 0 and width 4.0: (0.7 + 4.42 − 0.016) × 0.866 − 4.0 ≈ 0.420.
            return (cos * (this.mRidgeLathingDistance + this.mLastLathingDistance + this.mFirstLathingDistance + index * this.mFixLathingDistance -move)
                - this.mOffset - this.mParentCrease.SectionWidth); //Ausdehnung nach rechts
        }

        private double GetParallelMove()
        {
            // Without a parent crease there is no pitch, so the shift is zero.
            if (this.mParentCrease == null)
                return 0.0;

            return this.GetRoofDistance() * Util.Tan(this.mParentCrease.Pitch);
        }
        /// <summary>
        /// Lattung headless - In Columne schreiben
        /// </summary>
        /// <param name="x">Länge</param>
        private Poly2 CreateLathPoly(double x, double y, double thickness, double width)
        {
            // Rectangle whose right edge sits at x, running from x − thickness to x and from y to
            // y + width. Point 1 is the (x, y) corner that Create tags.
            Poly2 poly = new Poly2();
            poly.Points.Add(new Vector2(x - thickness, y));
            poly.Points.Add(new Vector2(x, y));
            poly.Points.Add(new Vector2(x, y + width));
            poly.Points.Add(new Vector2(x - thickness, y + width));

            return poly;
        }

        /// <summary>
        /// Offsetpunkte getLevelOffset - nach unten
        /// </summary>
        private Vector2 GetLevelOffset(double distance, double height)
        {
           // Translation from the rafter line up to a level lying distance above it, depending on
           // the eaves type. Without a parent, or on a vertical pitch, it returns the zero vector.
           // It returns null if an exception was caught.
           try
            {
                Vector2 pos = new Vector2();

                if (this.mParentCrease == null)
                    return pos;

                double angle = this.mParentCrease.Pitch;
                double cos = Util.Cos(angle);
                if (Util.Abs(cos) < 1e-5)
                    return pos;

                double sin = Util.Sin(angle);

                double tan = Util.Tan(angle);

                switch (this.mEavesType)
                {
                    // Vertical eaves: the distance is measured plumb, so it becomes distance / cos
                    // in y. The offset moves back along the slope by (−offset, −offset·tan).
                    case eEavesType.eVertikal:
                        pos.x -= this.mOffset;
                        pos.y += distance / cos - this.mOffset * tan;
                        break;

                    // Vertikal-top adds the part that height adds when rotated with the slope:
                    // height·sin across and height·sin·tan up, on top of the plumb distance and
                    // the offset shift.
                    case eEavesType.eVertikalTop:
                            pos.x += height * sin - this.mOffset;
                            pos.y += distance / cos + height * sin * tan - this.mOffset * tan; 
                        break;

                    // Parallel is also the fallback: the distance runs along the slope normal
                    // (−sin, cos). For example, 0.028 at 30° gives (−0.014, 0.0242) before the
                    // offset shift.
                    case eEavesType.eParallel:
                    default:
                        pos.x -= distance * sin + this.mOffset; 
                        pos.y += distance * cos - this.mOffset * tan;
                        break;
                }

                return pos;
            }
            catch (Exception e)
            {
                Globals.ShowError(e);
                return null;
            }
        }

        /// <summary>
        /// Batten level: roof distance plus the lath width, or the height when the first lath
        /// stands on edge, the same choice used in the move terms.
        /// </summary>
        private Vector2 GetLathOffset()
        {
            double t = this.mLathWidth;
            if (this.mFirstLathLocation == eLathLocation.eOnEdge)
                t = this.mLathHeight;

            return GetLevelOffset(this.GetRoofDistance(), t);
        }

        /// <summary>
        /// Translate Startpoint
        /// </summary>
        private Vector2 GetEavesBoardOffset()
        {
            // Eaves board level uses the board's own roof distance and width instead of the batten
            // values.
            EavesBoard eavesBoard = this.mParentCrease.EavesBoard;
            Vector2 result = GetLevelOffset(eavesBoard.RoofDistance, eavesBoard.Width);
            return result;
        }

        private double GetRoofDistance()
        {
            return this.mRoofDistance;
        }

        /// <summary>
        /// Linke Linienschneider errechen
        /// </summary>
        /// <returns></returns>
       private Line2 GetStartLine()
        {
            // A vertical pitch yields a default Line2, so the intersection in Create has no sloped
            // line to work with.
            double cos = Util.Cos(this.mParentCrease.Pitch);
            if (Util.Abs(cos) < 1e-5)
                return new Line2();

            double sin = Util.Sin(this.mParentCrease.Pitch);

            // With a double roof the start line is raised by the value GetVertWood returns for
            // DoubleRoofDistance plus DoubleRoofHeight.
            double RadiusDoubleBrick = 0;
            if (this.mParentCrease.WithDoubleRoof)
                RadiusDoubleBrick = ParentCrease.GetVertWood(this.ParentCrease.DoubleRoofDistance + this.ParentCrease.DoubleRoofHeight);

            // Line through (0, LayerHeight plus the raise) with unit direction (cos, sin), i.e. a
            // line along the rafter slope.
            Line2 ll = new Line2();
            ll.p1.x = 0.0;
            ll.p1.y = this.mParentCrease.LayerHeight + RadiusDoubleBrick;

            ll.p2.x = ll.p1.x + 1.0 * cos;
            ll.p2.y = ll.p1.y + 1.0 * sin;

            return ll;
        }
        #endregion

        #region PROPERTIES
        /// <summary>
        /// Fixer Lattungabstand voneinander
        /// </summary>
        public double FixLathingDistance
        {
            // Setting it changes nothing until Compute runs again.
            get
            {
                return this.mFixLathingDistance;
            }
            set
            {
                this.mFixLathingDistance = value;
            }
        }
        /// <summary>
        /// Ermittelter Lattungsabstand voneinander
        /// </summary>
        public double LathingDistance
        {
            get
            {
                return this.mLathingDistance;
            }
            // Overwritten by every successful Compute, so a value set here only survives until the
            // next computation.
            set
            {
                this.mLathingDistance = value;
            }
        }
        /// <summary>
        /// Welchen Abstand die Lattung vom Schnittpunkt bis zur Frontkante hat
        /// </summary>
        public double RoofDistance
        {
            get
            {
                return this.mRoofDistance;
            }
            set
            {
                this.mRoofDistance = value;
            }
        }
        /// <summary>
        /// Abstand letzte Lattung zu .._innen_ ! First
        /// </summary>
        public double RidgeLathingDistance
        {
            get
            {
                return this.mRidgeLathingDistance;
            }
            set
            {
                this.mRidgeLathingDistance = value;
            }
        }
        /// <summary>
        /// Letzter Lattungsabstand
        /// </summary>
        public double LastLathingDistance
        {
            get
            {
                return this.mLastLathingDistance;
            }
            set
            {
                this.mLastLathingDistance = value;
            }
        }
        /// <summary>
        /// Erste Lattungsabstand
        /// </summary>
        public double FirstLathingDistance
        {
            get
            {
                return this.mFirstLathingDistance;
            }
            set
            {
                this.mFirstLathingDistance = value;
            }
        }
        /// <summary>
        /// Lattungsbreite
        /// </summary>
        public double LathWidth
        {
            get
            {
                return this.mLathWidth;
            }
            set
            {
                this.mLathWidth = value;
            }
        }
       
        /// <summary>
        /// Lattungshoehe (Abmessung senkrecht zur Dachflaeche)
        /// </summary>
        public double LathHeight
        {
            get 
            { 
                return this.mLathHeight; 
            }
            set 
            { 
                this.mLathHeight = value;
            }
        }     

        /// <summary>
        /// Überstand (über-/unter-Lattung)
        /// </summary>
        public double ProjectionAbout
        {
            get
            {
                return this.mProjectionAbout;
            }
            set
            {
                this.mProjectionAbout = value;
            }
        }
        /// <summary>
        /// Offset der Lattung
        /// </summary>
        public double Offset
        {
            get
            { 
                return this.mOffset; 
            }
            set
            {
                this.mOffset = value; 
            }
        }
        /// <summary>
        /// Lattungsanzahl
        /// </summary>
        public int NumBricks
        {
            get
            {
                return this.mNumBricks;
            }
            // Compute overwrites this, and CreateLocal uses at most 200 of it. -1 means no
            // intermediate battens.
            set
            {
                this.mNumBricks = value;
            }
        }
        /// <summary>
        /// Carried through copy, defaults and serialization only; no calculation here reads it.
        /// </summary>
        public int TypVarValue
        {
            get
            {
                return this.mTypVarValue;
            }
            set
            {
                this.mTypVarValue = value;
            }
        }
        /// <summary>
        /// Bestimmt ob diese Lattung gerechnet werden soll (true) oder nicht
        /// </summary>
        public bool CreateBattens
        {
            get
            {
                return this.mCreate;
            }
            set
            {
                this.mCreate = value;
            }
        }
        /// <summary>
        /// Soll über- oder unterlattung gerechnet werden
        /// </summary>
        public bool IsProjectionAbout
        {
            get
            {
                return this.mIsProjectionAbout;
            }
            set
            {
                this.mIsProjectionAbout = value;
            }
        }
        /// <summary>
        /// Changes both the eaves-side section orientation in CreateLocal and which lath dimension
        /// goes into the offsets.
        /// </summary>
        public eLathLocation FirstLathLocation
        {
            get
            {
                return this.mFirstLathLocation;
            }
            set
            {
                this.mFirstLathLocation = value;
            }
        }
        /// <summary>
        /// Selects the offset formula in GetLevelOffset and the shift term in the division length
        /// and overhang calculations.
        /// </summary>
        public eEavesType EavesType
        {
            get
            {
                return this.mEavesType;
            }
            set
            {
                this.mEavesType = value;
            }
        }
        /// <summary>
        /// Pointer auf Sparren, hier dran hängend
        /// </summary>
        public Crease ParentCrease
        {
            get
            {
                return this.mParentCrease;
            }
            // Must be set after deserialization, since the parent crease is not stored; Create
            // returns false while it is null.
            set
            {
                this.mParentCrease = value;
            }
        }

        /// <summary>
        /// Tag zum untschieden
        /// </summary>
        public object Tag
        {
            get
            {
                return this.mTag;
            }
            set
            {
                this.mTag = value;
            }
        }
        #endregion
    }

    #region CLASS Entry

    /// <summary>
    /// Links a roof edge, its edge info and a ray to the LevelStructure it belongs to. mRay2 and
    /// mFlag are not set by the constructor and keep their defaults.
    /// </summary>
    internal class Entry
    {
        public LevelStructure mlevelStructure = null;
        public GarmeZo.GarmeZoEdge mRoofEdge = null;
        public GarmeZo.GarmeZoEdgeInfo mRoofEdgeInfo = null;
        public Brivelin.CyNcStruct.Lib3D.RayXYZ mRay = null;
        public Brivelin.CyNcStruct.Lib3D.RayXYZ mRay2 = null;
        public bool mFlag;

        public Entry(GarmeZo.GarmeZoEdge roofEdge, GarmeZo.GarmeZoEdgeInfo roofEdgeInfo, Brivelin.CyNcStruct.Lib3D.RayXYZ ray,
                     LevelStructure levelStructure)
        {
            this.mRoofEdge = roofEdge;
            this.mRoofEdgeInfo = roofEdgeInfo;
            this.mRay = ray;
            this.mlevelStructure = levelStructure;
        }
    }
    #endregion

    /// <summary>
    /// Groups entries for one side of a roof surface, identified by mLeft, together with the
    /// surface and a normal vector. mEntrys starts as an empty list.
    /// </summary>
    internal class LevelStructure
    {
        public bool mLeft;
        public GarmeZo.GarmeZoSurface mRoofSurface;
        public Vector3 mMapNormal;
        public List<Entry> mEntrys = new List<Entry>();

        public LevelStructure(bool left, GarmeZo.GarmeZoSurface roofSurface, Vector3 mapNormal)
        {
            this.mLeft = left;
            this.mRoofSurface = roofSurface;
            this.mMapNormal = mapNormal;
        }
    }

}
