using System;

namespace Brivelin.CyAEC.Elements.Roof
{
    /// <summary>
    /// The wall under a roof section (a dormer's front, left or right wall): whether it is
    /// created, the wall object it was created as, and what it stands on.
    /// </summary>
    [Serializable]
    public class RoofSectionWallInfo
    {
        #region Variables Definition

        bool mCreate;
        Guid mWallGuid = Guid.Empty;
        eSupportingPoint mSupportingPointType = eSupportingPoint.OnCeiling;

        #endregion

        #region Constructor Methods

        public RoofSectionWallInfo()
        {
        }

        public RoofSectionWallInfo(RoofSectionWallInfo source)
        {
            mCreate = source.mCreate;
            mWallGuid = source.mWallGuid;
            mSupportingPointType = source.mSupportingPointType;
        }

        #endregion

        #region Fields Description

        /// <summary>
        /// True if a wall is created under the section.
        /// </summary>
        public bool Create
        {
            get { return mCreate; }
            set { mCreate = value; }
        }

        /// <summary>
        /// The ObjectGuid of the wall created for the section; Guid.Empty while there is none.
        /// </summary>
        public Guid WallGuid
        {
            get { return mWallGuid; }
            set { mWallGuid = value; }
        }

        /// <summary>
        /// Where the wall stands: on the ceiling or on the rafters.
        /// </summary>
        public eSupportingPoint SupportingPointType
        {
            get { return mSupportingPointType; }
            set { mSupportingPointType = value; }
        }

        #endregion
    }
}
