using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.Wall
{
    /// <summary>
    /// A polygon on a face of a wall.
    /// </summary>
    [Serializable]
    public class WallFacePoly : Poly3Ex, System.ICloneable
    {
        #region Fields

        /// <summary>
        /// Indicates whether this is an original face polygon.
        /// </summary>
        private bool original;

        /// <summary>
        /// The location of the face.
        /// </summary>
        private WallFaceLocation location;

        /// <summary>
        /// Indicates whether the face is visible.
        /// </summary>
        private bool visible;

        #endregion

        #region Construction

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="loc"></param>
        public WallFacePoly(WallFaceLocation loc)
        {
            this.location = loc;
            this.visible = true;
            this.original = false;
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="poly"></param>
        /// <param name="loc"></param>
        public WallFacePoly(Poly3 poly, WallFaceLocation loc)
            : base(poly)
        {
            this.location = loc;
            this.visible = true;
            this.original = false;
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="poly"></param>
        /// <param name="loc"></param>
        public WallFacePoly(Poly3 poly, WallFaceLocation loc, bool vis)
            : this(poly, loc)
        {
            this.visible = vis;
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="poly"></param>
        /// <param name="loc"></param>
        public WallFacePoly(Poly3 poly, WallFaceLocation loc, bool vis, bool org)
            : this(poly, loc, vis)
        {
            this.original = org;
        }

        /// <summary>
        /// Copy constructor.
        /// </summary>
        /// <param name="poly"></param>
        public WallFacePoly(WallFacePoly poly)
            : base((Poly3Ex)poly)
        {
            // The location is copied from the field. The other two values are read through
            // properties with the same values.
            this.location = poly.location;
            this.visible = poly.Visible;
            this.original = poly.Original;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Creates a copy of this polygon.
        /// </summary>
        /// <returns></returns>
        public object Clone()
        {
            return new WallFacePoly(this);
        }

        #endregion

        #region Properties

        /// <summary>
        /// The location of the face.
        /// </summary>
        public WallFaceLocation Location
        {
            get { return this.location; }
            set { this.location = value; }
        }

        /// <summary>
        /// Indicates whether this is an original face polygon.
        /// </summary>
        public bool Original
        {
            get { return this.original; }
        }

        /// <summary>
        /// v6.3.5a - 9-Sep-2008 - new property.
        /// </summary>
        public bool Visible
        {
            get { return this.visible; }
            set { this.visible = value; }
        }

        #endregion
    }

    /// <summary>
    /// Compares wall face polygons by their location.
    /// </summary>
    /// <remarks>
    /// <para>Modified.</para>
    /// <para>v2.1.0 - 30-Apr-2008 - ENHANCEMENT - Removed CyCore.Maths interdependency.</para>
    /// </remarks>
    public class WallFacePolyComparer : System.Collections.IComparer
    {
        #region Construction

        /// <summary>
        /// Constructor.
        /// </summary>
        public WallFacePolyComparer()
        {
        }

        #endregion

        #region Methods

        /// <summary>
        /// Compares two wall face polygons by their location.
        /// </summary>
        /// <param name="p1"></param>
        /// <param name="p2"></param>
        /// <returns></returns>
        public int Compare(object p1, object p2)
        {
            WallFacePoly wall1;
            WallFacePoly wall2;

            // Nulls or other types are logged and then rejected, so a mixed list makes sorting
            // throw.
            if (!(p1 is WallFacePoly) || !(p2 is WallFacePoly))
            {
                Logging.Log(this, A.PP.L(45584),
                    A.PP.L(45599), LoggingType.Error);

                throw new System.ArgumentException(A.PP.L(45599));
            } // End if...

            wall1 = (WallFacePoly)p1;
            wall2 = (WallFacePoly)p2;

            // The order follows the WallFaceLocation values. Equal locations compare as 0, so
            // their relative order after sorting is not fixed.
            if (wall1.Location < wall2.Location)
            {
                return -1;
            } // End if...

            if (wall1.Location > wall2.Location)
            {
                return 1;
            } // End if...

            // Else must be equal...
            return 0;
        } // End of method...

        #endregion
    }
}
