/*
 * Holds the settings of an eaves board: width, height, top measure, roof distance and a create
 * flag, plus a link to a parent crease and a free tag. The values come from the constructor
 * defaults, from a copy, from binary serialization, or from the "Eaves Board" config category
 * through ReadDefaults. WriteDefaults stores them back under the same option names. The serialized
 * form and the config form carry only the five settings, while copying also carries the parent
 * crease and the tag. GetCrossSectionPoly builds a board outline from coordinates and sizes that
 * the caller passes in, and reads none of the stored fields.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.AECPlus.BatiRoof {
    #region EavesBoard

    /// <summary>
    /// Serialization is custom: the key names in GetObjectData and in the serialization constructor
    /// must stay identical.
    /// </summary>
    [Serializable]
    public class EavesBoard : ICloneable, ISerializable, ICyDialogDefaultsProvider {
        #region Variables (only in genCode region)

        private double mWidth;
        private double mHeight;
        private double mTopMeasure;
        private double mRoofDistance;
        private bool mWithCreateEavesBoard;

        /// <summary>
        /// Neither serialization nor the config defaults include this link, so after
        /// deserialization it stays null until ParentCrease is set.
        /// </summary>
        private Crease mParentCrease;
        private object mTag;

        #endregion

        #region class lifecycle

        /// <summary>
        /// These values match the fallbacks in ReadDefaults, so a missing config option gives the
        /// same value as a new board.
        /// </summary>
        public EavesBoard() {
            mWidth = 0.08;
            mHeight = 0.2;
            mTopMeasure = 0.03;
            mRoofDistance = 0.0;
            mWithCreateEavesBoard = false;
        }

        /// <summary>
        /// Goes through CopyValues, so the copy shares the same parent crease and tag objects
        /// instead of getting its own.
        /// </summary>
        public EavesBoard(EavesBoard source) {
            CopyValues(source);
        }

        /// <summary>
        /// Reads back exactly the five keys written by GetObjectData; GetValue throws when a key is
        /// missing, so renaming a key breaks data written under the old name.
        /// </summary>
        protected EavesBoard(SerializationInfo info, StreamingContext context) {
            mWidth = (double) info.GetValue("mWidth", typeof(double));
            mHeight = (double) info.GetValue("mHeight", typeof(double));
            mTopMeasure = (double) info.GetValue("mTopMeasure", typeof(double));
            mRoofDistance = (double) info.GetValue("mRoofDistance", typeof(double));
            mWithCreateEavesBoard = (bool) info.GetValue("mWithCreateEavesBoard", typeof(bool));
        }

        public object Clone() {
            return (new EavesBoard(this));
        }

        /// <summary>
        /// Returns false only when the event carries no config category. A missing "Eaves Board"
        /// sub-category still returns true and leaves every field as it was. When the sub-category
        /// is present, each absent or null option is reset to its constructor default, so the board
        /// never keeps a value the config does not supply.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs) {
            var configCategory = eventArgs.ConfigCategory;
            var result = true;
            if (configCategory != null) {
                var subCategory = configCategory.FindCategory("Eaves Board");
                if (subCategory != null) {
                    var option = subCategory.Options["Width"];
                    if (option != null && option.Value != null) {
                        mWidth = (double) option.Value;
                    }
                    else {
                        mWidth = 0.08;
                    }
					option = subCategory.Options["Height"];
                    if (option != null && option.Value != null)
                    {
                        mHeight = (double) option.Value;
                    }
                    else
                    {
                        mHeight = 0.2;
                    }
					option = subCategory.Options["TopMeasure"];
                    if (option != null && option.Value != null) {
                        mTopMeasure = (double) option.Value;
                    }
                    else {
                        mTopMeasure = 0.03;
                    }
                    option = subCategory.Options["RoofDistance"];
                    if (option != null && option.Value != null)
                    {
                        mRoofDistance = (double) option.Value;
                    }
                    else
                    {
                        mRoofDistance = 0.0;
                    }
					option = subCategory.Options["WithCreateEavesBoard"];
                    if (option != null && option.Value != null) {
                        mWithCreateEavesBoard = (bool) option.Value;
                    }
                    else {
                        mWithCreateEavesBoard = false;
                    }
                }
            }
            else
                result = false;
            return result;
        }

        /// <summary>
        /// Creates the "Eaves Board" sub-category when it is missing, then writes all five values
        /// under the option names that ReadDefaults reads. Options that come back null are skipped,
        /// and the result is false only when there is no config category.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs) {
            var result = true;
            var configCategory = eventArgs.ConfigCategory;
            if (configCategory != null) {
                var subCategory = configCategory.FindCategory("Eaves Board");
                if (subCategory == null) {
                    subCategory = new CyConfigCategory("Eaves Board");
                    var index = configCategory.Categories.Add(subCategory);
                }
                var option = subCategory.Options["Width", true];
                if (option != null) option.Value = mWidth;
                option = subCategory.Options["Height", true];
                if (option != null) option.Value = mHeight;
                option = subCategory.Options["TopMeasure", true];
                if (option != null) option.Value = mTopMeasure;
                option = subCategory.Options["RoofDistance", true];
                if (option != null) option.Value = mRoofDistance;
                option = subCategory.Options["WithCreateEavesBoard", true];
                if (option != null) option.Value = mWithCreateEavesBoard;
            }
            else
                result = false;
            return result;
        }

        #endregion

        #region ISerializable overrides (normally filled per genCode)

        public void GetObjectData(SerializationInfo info, StreamingContext context) {
            info.AddValue("mWidth", mWidth);
            info.AddValue("mHeight", mHeight);
            info.AddValue("mTopMeasure", mTopMeasure);
            info.AddValue("mRoofDistance", mRoofDistance);
            info.AddValue("mWithCreateEavesBoard", mWithCreateEavesBoard);
        }

        #endregion

        #region Events (only in genCode region)

        #endregion

        #region General Methods (only in genCode region)

        /// <summary>
        /// copies all members of another EavesBoard into this EavesBoard
        /// </summary>
        /// <param name="source"></param>
        public void CopyValues(EavesBoard source) {
            mWidth = source.mWidth;
            mHeight = source.mHeight;
            mTopMeasure = source.mTopMeasure;
            mRoofDistance = source.mRoofDistance;
            mWithCreateEavesBoard = source.mWithCreateEavesBoard;

            mParentCrease = source.mParentCrease;
            mTag = source.mTag;
        }
        /// <summary>
        /// Points run bottom-left, bottom-right, top, and then a top-left corner, but only when
        /// topWidth exceeds 1e-5. Example: xPos 0, yPos 0, dWidth 0.08, dHeight 0.2 and topWidth
        /// 0.03 give (-0.08,0), (0,0), (-0.05,0.2), (-0.08,0.2). With topWidth 0 the third point is
        /// already (-0.08,0.2), so the fourth is left out and the outline is a triangle.
        /// </summary>
        public Poly2 GetCrossSectionPoly(double xPos, double yPos, double dWidth, double dHeight, double topWidth) {
            var A = new Poly2();
            A.Points.Add(new Vector2(xPos - dWidth, yPos));
            A.Points.Add(new Vector2(xPos, yPos));
            var p0 = A.Points.Add(new Vector2(xPos - dWidth + topWidth, yPos + dHeight));
            if (topWidth > 1e-5) { var p3 = A.Points.Add(new Vector2(xPos - dWidth, yPos + dHeight)); }
            return A;
        }
        #endregion

        #region Internally used Methods (only in genCode region)

        #endregion

        #region Main Properties (only in genCode region)

        public bool WithCreateEavesBoard { get => mWithCreateEavesBoard; set => mWithCreateEavesBoard = value; }
        public double RoofDistance { get => mRoofDistance; set => mRoofDistance = value; }
        public double Height { get => mHeight; set => mHeight = value; }
        public double Width { get => mWidth; set => mWidth = value; }
        public double TopMeasure { get => mTopMeasure; set => mTopMeasure = value; }

        public Crease ParentCrease { get => mParentCrease; set => mParentCrease = value; }
        public object Tag { get => mTag; set => mTag = value; }
        #endregion
    }

    #endregion
}
