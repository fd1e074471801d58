/*
 * Divides a rectangular beam field into parallel beam axes and turns them into 3D lines.
 * ParamFieldDivider keeps the field parameters as public fields, saves them through ISerializable
 * and a dialog-defaults category, and leaves axis positions to GetAxisDists in a subclass.
 * GetBeamAxisList reads those positions as local x values and lifts them to the support height. It
 * either draws full-length lines along local y or clips rays against surfaces, maps the result
 * through a matrix and tags each line with the beam size. ParamDivideVariable spaces axes evenly
 * and writes the spacing and counts back into the shared fields.
 */
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.BeamTools;
using Brivelin.AECPlus.GeoTools;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using System;
using System.Runtime.Serialization;

#region Class ParamFieldDivider

namespace Brivelin.AECPlus.Elements.Beams
{
    /// <summary>
    /// Subclasses must override GetAxisDists to return a list, since GetBeamAxisList reads Count on
    /// its result and the base version returns null.
    /// </summary>
    [Serializable()]
    public abstract class ParamFieldDivider : ICloneable, ISerializable, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Sets how the beam sits relative to mSuppHeight: GetBeamAxisList lifts the axis by half
        /// the beam height for center and by the full height for bottom. ReadDefaults falls back to
        /// center, not to this initializer's bottom.
        /// </summary>
        public ePlacePosHeightTyp  mBeamHeightOrientation = ePlacePosHeightTyp.bottom;
        /// <summary>
        /// When set, the first axis sits inside the field at mStartPos plus half of mBeamWidthLeft
        /// and carries that width. mFixEnd does the same at the far end with mBeamWidthRight.
        /// </summary>
        public bool   mFixStart = true;
        public bool   mFixEnd   = true;
        /// <summary>
        /// ParamDivideVariable treats a positive value as a one-off count: GetAxisDists uses it
        /// once and then resets it to 0.
        /// </summary>
        public double mCntSep       = 0;   // Anzahl Zwischenbalken.

        public double mBeamWidth    = 0.1;  // Breite der Balken (x-Richtung)
        public double mBeamWidthLeft= 0.1;  // Breite des linken Balkens (x-Richtung).
        public double mBeamWidthRight= 0.1; // Breite des rechten Balkens (x-Richtung).
        public double mBeamHeight   = 0.2;  // Höhe der Balken (z-Richtung)
        /// <summary>
        /// ParamDivideVariable overwrites this with the spacing it actually used, so it reads back
        /// as the last computed value.
        /// </summary>
        protected double mAxisMeasure= 0.75; // Abstand der einzelnen Balkenachsen.
        /// <summary>
        /// Written by ParamDivideVariable.GetAxisDists with the number of axis positions it
        /// produced.
        /// </summary>
        public double mCntBeams     = 0;   // Anzahl Balken.
        public double mSuppHeight  = 0;           // Höhe der Auflage ( Balkenmitten ).
        public double mOverhang1    = 0;            // Überstand für die erste Achse.
        public double mOverhang2    = 0;            // Überstand für die letzte Achse.
        public double mStartPos     = 0;            // Startkoordinate.
        public double mEndPos       = 4;            // Endkoordinate.
        /// <summary>
        /// GetBeamAxisList treats a magnitude of 0.001 or less as unset and uses 3.0 instead.
        /// </summary>
        public double mAreaLen      = 3;            // Balkenlänge
        /// <summary>
        /// GetBeamAxisList builds the ray direction as (sin, cos, 0) of this angle, so 0 points
        /// along local y, the same direction as the unclipped lines.
        /// </summary>
        public double mAngleZ       = 0.0;          // Drehung um die z-Achse. Eigentlich ist das aber schon durch die Ausrichtung 
                                                    // des Koordinatensystems bestimmt. 
        public double mBeamRotX     = 0.0;       // Drehung derBalken "um ihre Standachse"
        public abstract object Clone();
        public abstract eDivideType DivideType{get;}
        public ParamFieldDivider()
        {
        }
        public ParamFieldDivider(ParamFieldDivider source)
        {
            Copy(this, source);
        }
        /// <summary>
        /// Every key except BeamRotX must be present, because SerializationInfo.GetValue throws on
        /// a missing key. For BeamRotX that exception is caught and the rotation is set to 0.0.
        /// </summary>
        public ParamFieldDivider(SerializationInfo info, StreamingContext context)
        {
            mBeamHeightOrientation  = (ePlacePosHeightTyp)info.GetValue("BeamHeightOrientation", typeof(ePlacePosHeightTyp));
            mFixStart       = (bool)info.GetValue("FixStart", typeof(bool));
            mFixEnd         = (bool)info.GetValue("FixEnd", typeof(bool));
            mCntSep         = (double)info.GetValue("CntSep", typeof(double));
            mCntBeams       = (double)info.GetValue("CntBeams", typeof(double));
            mBeamWidth      = (double)info.GetValue("BeamWidth", typeof(double));
            mBeamWidthLeft  = (double)info.GetValue("BeamWidthLeft", typeof(double));
            mBeamWidthRight = (double)info.GetValue("BeamWidthRight", typeof(double));
            mBeamHeight     = (double)info.GetValue("BeamHeight", typeof(double));
            mSuppHeight     = (double)info.GetValue("SuppHeight", typeof(double));
            mOverhang1      = (double)info.GetValue("Overhang1", typeof(double));
            mOverhang2      = (double)info.GetValue("Overhang2", typeof(double));
            mStartPos       = (double)info.GetValue("StartPos", typeof(double));
            mEndPos         = (double)info.GetValue("EndPos", typeof(double));
            mAreaLen        = (double)info.GetValue("AreaLen", typeof(double));
            mAxisMeasure    = (double)info.GetValue("AxisMeasure", typeof(double));
            mAngleZ         = (double)info.GetValue("AngleZ", typeof(double));
            try
            {
                mBeamRotX       = (double)info.GetValue("BeamRotX", typeof(double));
            }
            catch
            {
                mBeamRotX   = 0.0;
            }
        }
        /// <summary>
        /// Copies all eighteen base fields from pSrc to pDes. Subclass fields are left to the
        /// subclass, as ParamDivideVariable.Clone does with mAboutAxisMeasure.
        /// </summary>
        protected void Copy(ParamFieldDivider pDes, ParamFieldDivider pSrc)
        {
            pDes.mBeamHeightOrientation = pSrc.mBeamHeightOrientation;
            pDes.mFixStart = pSrc.mFixStart;
            pDes.mFixEnd = pSrc.mFixEnd;
            pDes.mCntSep = pSrc.mCntSep;
            pDes.mBeamWidth = pSrc.mBeamWidth;
            pDes.mBeamWidthLeft = pSrc.mBeamWidthLeft;
            pDes.mBeamWidthRight = pSrc.mBeamWidthRight;
            pDes.mBeamHeight = pSrc.mBeamHeight;
            pDes.mAxisMeasure = pSrc.mAxisMeasure; 
            pDes.mStartPos = pSrc.mStartPos;
            pDes.mEndPos = pSrc.mEndPos;
            pDes.mAreaLen = pSrc.mAreaLen;
            pDes.mCntBeams = pSrc.mCntBeams;
            pDes.mAngleZ = pSrc.mAngleZ;
            pDes.mSuppHeight = pSrc.mSuppHeight;
            pDes.mOverhang1 = pSrc.mOverhang1;
            pDes.mOverhang2 = pSrc.mOverhang2;
            pDes.mBeamRotX = pSrc.mBeamRotX;
        }
        /// <summary>
        /// The keys here must match those read by the serialization constructor. Subclasses call
        /// this first and then add their own keys.
        /// </summary>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("BeamHeightOrientation", mBeamHeightOrientation);
            info.AddValue("FixStart", mFixStart);
            info.AddValue("FixEnd", mFixEnd);
            info.AddValue("CntSep", mCntSep);
            info.AddValue("CntBeams", mCntBeams);
            info.AddValue("BeamWidth", mBeamWidth);
            info.AddValue("BeamWidthLeft", mBeamWidthLeft);
            info.AddValue("BeamWidthRight", mBeamWidthRight);
            info.AddValue("BeamHeight", mBeamHeight);
            info.AddValue("SuppHeight", mSuppHeight);
            info.AddValue("Overhang1", mOverhang1);
            info.AddValue("Overhang2", mOverhang2);
            info.AddValue("StartPos", mStartPos);
            info.AddValue("EndPos", mEndPos);
            info.AddValue("AreaLen", mAreaLen);
            info.AddValue("AxisMeasure", mAxisMeasure);
            info.AddValue("AngleZ", mAngleZ);
            info.AddValue("BeamRotX", mBeamRotX);
        }
        
        /// <summary>
        /// A missing or null option resets its field to a fixed fallback, which matches the field
        /// initializer except for BeamHeightOrientation. Values are cast directly, so an option
        /// holding another type throws InvalidCastException to the caller; nothing here catches it.
        /// Returns false only when there is no category, and then every field is left untouched.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory cgCategory = eventArgs.ConfigCategory;
            bool returnValue = true;

            if (cgCategory != null)
            {
                CyConfigOption cgOption = null;

                // BeamHeightOrientation-Defaults.
                cgOption = cgCategory.Options["BeamHeightOrientation"];

                if (cgOption != null && cgOption.Value != null)
                {
                    mBeamHeightOrientation = (ePlacePosHeightTyp)cgOption.Value;
                }
                else
                {
                    mBeamHeightOrientation = ePlacePosHeightTyp.center;
                }


                cgOption = cgCategory.Options["FixStart"];
                if (cgOption != null&& cgOption.Value != null)
                    mFixStart = (bool)cgOption.Value;
                else
                    mFixStart = true;

                cgOption = cgCategory.Options["FixEnd"];
                if (cgOption != null&& cgOption.Value != null)
                    mFixEnd = (bool)cgOption.Value;
                else
                    mFixEnd = true;

                cgOption = cgCategory.Options["CntSep"];
                if (cgOption != null&& cgOption.Value != null)
                    mCntSep = (double)cgOption.Value;
                else
                    mCntSep = 0.0;

                cgOption = cgCategory.Options["CntBeams"];
                if (cgOption != null&& cgOption.Value != null)
                    mCntBeams = (double)cgOption.Value;
                else
                    mCntBeams = 0.0;

                cgOption = cgCategory.Options["BeamWidth"];
                if (cgOption != null&& cgOption.Value != null)
                    mBeamWidth = (double)cgOption.Value;
                else
                    mBeamWidth = 0.1;

                cgOption = cgCategory.Options["BeamWidthLeft"];
                if (cgOption != null&& cgOption.Value != null)
                    mBeamWidthLeft = (double)cgOption.Value;
                else
                    mBeamWidthLeft = 0.1;

                cgOption = cgCategory.Options["BeamWidthRight"];
                if (cgOption != null&& cgOption.Value != null)
                    mBeamWidthRight = (double)cgOption.Value;
                else
                    mBeamWidthRight = 0.1;

                cgOption = cgCategory.Options["BeamHeight"];
                if (cgOption != null&& cgOption.Value != null)
                    mBeamHeight = (double)cgOption.Value;
                else
                    mBeamHeight = 0.2;

                // Suppheight-Defaults.
                cgOption = cgCategory.Options["SuppHeight"];

                if (cgOption != null && cgOption.Value != null)
                {
                    this.mSuppHeight = (double)cgOption.Value;
                }
                else
                {
                    this.mSuppHeight = 0;
                }

                 
                // Overhang1-Defaults.
                cgOption = cgCategory.Options["Overhang1"];

                if (cgOption != null && cgOption.Value != null)
                {
                    this.mOverhang1 = (double)cgOption.Value;
                }
                else
                {
                    this.mOverhang1 = 0;
                }

                 
                // Overhang2-Defaults.
                cgOption = cgCategory.Options["Overhang2"];

                if (cgOption != null && cgOption.Value != null)
                {
                    this.mOverhang2 = (double)cgOption.Value;
                }
                else
                {
                    this.mOverhang2 = 0;
                }

                 
                // StartPos-Defaults.
                cgOption = cgCategory.Options["StartPos"];

                if (cgOption != null && cgOption.Value != null)
                {
                    this.mStartPos = (double)cgOption.Value;
                }
                else
                {
                    this.mStartPos = 0;
                }

                 
                // EndPos-Defaults.
                cgOption = cgCategory.Options["EndPos"];

                if (cgOption != null && cgOption.Value != null)
                {
                    this.mEndPos = (double)cgOption.Value;
                }
                else
                {
                    this.mEndPos = 4;
                }

                 
                // AreaLen-Defaults.
                cgOption = cgCategory.Options["AreaLen"];

                if (cgOption != null && cgOption.Value != null)
                {
                    this.mAreaLen = (double)cgOption.Value;
                }
                else
                {
                    this.mAreaLen = 3;
                }

                 
                // AxisMeasure-Defaults.
                cgOption = cgCategory.Options["AxisMeasure"];

                if (cgOption != null && cgOption.Value != null)
                {
                    this.mAxisMeasure = (double)cgOption.Value;
                }
                else
                {
                    this.mAxisMeasure = 0.75;
                }

                 
                // AngleZ-Defaults.
                cgOption = cgCategory.Options["AngleZ"];

                if (cgOption != null && cgOption.Value != null)
                {
                    this.mAngleZ = (double)cgOption.Value;
                }
                else
                {
                    this.mAngleZ = 0.0;
                }

                 
            }
            else
            {
                returnValue = false;
            }

            return (returnValue);
        }
        
        /// <summary>
        /// A value is stored only when the option comes back non-null and already holds a non-null
        /// value, so an entry that exists without a value stays empty. Returns false only when
        /// there is no category.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool returnValue = true;
            
            CyConfigCategory cgCategory = eventArgs.ConfigCategory;

            if (cgCategory != null)
            {
                CyConfigOption cgOption = null;

                // BeamHeightOrientation-Default.
                cgOption = cgCategory.Options["BeamHeightOrientation", true];

                if (cgOption != null && cgOption.Value != null)
                {
                    cgOption.Value = this.mBeamHeightOrientation;
                }


                cgOption = cgCategory.Options["FixStart", true];
                if (cgOption != null && cgOption.Value != null)
                    cgOption.Value = mFixStart;

                cgOption = cgCategory.Options["FixEnd", true];
                if (cgOption != null&& cgOption.Value != null)
                    cgOption.Value = mFixEnd;

                cgOption = cgCategory.Options["CntSep", true];
                if (cgOption != null && cgOption.Value != null)
                    cgOption.Value = mCntSep;

                cgOption = cgCategory.Options["CntBeams", true];
                if (cgOption != null && cgOption.Value != null)
                    cgOption.Value = mCntBeams;

                cgOption = cgCategory.Options["BeamWidth", true];
                if (cgOption != null && cgOption.Value != null)
                    cgOption.Value = mBeamWidth;

                cgOption = cgCategory.Options["BeamWidthLeft", true];
                if (cgOption != null && cgOption.Value != null)
                    cgOption.Value = mBeamWidthLeft;

                cgOption = cgCategory.Options["BeamWidthRight", true];
                if (cgOption != null && cgOption.Value != null)
                    cgOption.Value = mBeamWidthRight;

                cgOption = cgCategory.Options["BeamHeight", true];
                if (cgOption != null && cgOption.Value != null)
                    cgOption.Value = mBeamHeight;


                // Suppheight-Default.
                cgOption = cgCategory.Options["SuppHeight", true];

                if (cgOption != null && cgOption.Value != null)
                {
                    cgOption.Value = this.mSuppHeight;
                }

                // Overhang1-Default.
                cgOption = cgCategory.Options["Overhang1", true];

                if (cgOption != null && cgOption.Value != null)
                {
                    cgOption.Value = this.mOverhang1;
                }

                // Overhang2-Default.
                cgOption = cgCategory.Options["Overhang2", true];

                if (cgOption != null && cgOption.Value != null)
                {
                    cgOption.Value = this.mOverhang2;
                }

                // StartPos-Default.
                cgOption = cgCategory.Options["StartPos", true];

                if (cgOption != null && cgOption.Value != null)
                {
                    cgOption.Value = this.mStartPos;
                }

                // EndPos-Default.
                cgOption = cgCategory.Options["EndPos", true];

                if (cgOption != null && cgOption.Value != null)
                {
                    cgOption.Value = this.mEndPos;
                }

                // AreaLen-Default.
                cgOption = cgCategory.Options["AreaLen", true];

                if (cgOption != null && cgOption.Value != null)
                {
                    cgOption.Value = this.mAreaLen;
                }

                // AxisMeasure-Default.
                cgOption = cgCategory.Options["AxisMeasure", true];

                if (cgOption != null && cgOption.Value != null)
                {
                    cgOption.Value = this.mAxisMeasure;
                }

                // AxisMeasure-Default.
                cgOption = cgCategory.Options["AxisMeasure", true];

                if (cgOption != null && cgOption.Value != null)
                {
                    cgOption.Value = this.mAxisMeasure;
                }

                // AngleZ-Default.
                cgOption = cgCategory.Options["AngleZ", true];

                if (cgOption != null && cgOption.Value != null)
                {
                    cgOption.Value = this.mAngleZ;
                }
            }
            else
            {
                returnValue = false;
            }

            return (returnValue);
        }
        public double AxisMeasure
        {
            get
            {
                return mAxisMeasure;
            }
            set
            {
                mAxisMeasure = value;
            }
        }        
        /// <summary>
        /// Returns the x positions of the beam axes in field coordinates. Subclasses override it to
        /// supply the list GetBeamAxisList needs.
        /// </summary>
        public virtual DoubleCollection GetAxisDists()
        {
            return null;
        }
        /// <summary>
        /// Gives the field width between start and end. Setting it keeps mStartPos and moves
        /// mEndPos; for example, start 1 and value 3 give end 4.
        /// </summary>
        public double Fieldbroad
        {
            get
            {
                return mEndPos-mStartPos;
            }
            set
            {
                mEndPos = mStartPos + value;
            }
        }
        /// <summary>
        /// Builds one line per axis position, or per clipped ray, and sets each line's p1.Tag to
        /// (0, beam width, beam height) for that axis.
        /// </summary>
        public Line3List GetBeamAxisList(Matrix34 mat, Poly3List surfacePolyList)
        {
            Line3List ll = new Line3List();
            double Len = 3.0;
            if (Util.Abs(mAreaLen) > 0.001)
                Len = mAreaLen;

            DoubleCollection cl = GetAxisDists();
            // Without surfaces the lines run along local y from -mOverhang1 to the length plus
            // mOverhang2. For example, mAreaLen 3 with overhangs 0.2 and 0.3 gives y from -0.2 to
            // 3.3.
            double StartPos = - mOverhang1;
            double EndPos = Len+mOverhang2;
            
            // This local copy shadows the field, so the lift below does not change the stored
            // support height. Example: mSuppHeight 2.5 and mBeamHeight 0.2 give 2.7 for bottom,
            // 2.6 for center and 2.5 for any other orientation.
            double mSuppHeight = this.mSuppHeight;
            switch (mBeamHeightOrientation)
            {
            case ePlacePosHeightTyp.center:
                mSuppHeight += 0.5*mBeamHeight;
                break;
            case ePlacePosHeightTyp.bottom:
                mSuppHeight += mBeamHeight;
                break;
            }
            
            // With a single axis, both ii == 0 and ii == iLast hold. The start check comes first,
            // so that axis gets the left width when mFixStart is set.
            int iLast = cl.Count-1;

            // In the surface branch, Len and the overhangs are not used; line lengths come from
            // clipping each ray against each surface.
            if (surfacePolyList != null && surfacePolyList.Count > 0)
            {
                Vector3 dir = new Vector3(Math.Sin(mAngleZ), Math.Cos(mAngleZ), 0.0);
                RayXYZArray arr = new RayXYZArray();

                for(int ii=0;ii < cl.Count;ii++)
                {
                    double org       = cl[ii].Value;
                    Vector3 tagVect  = null;

                    if (ii == 0 && mFixStart)
                    {
                        tagVect = new Vector3(0.0, mBeamWidthLeft, mBeamHeight);
                    }
                    else if (ii == iLast && mFixEnd)
                    {
                        tagVect = new Vector3(0.0, mBeamWidthRight, mBeamHeight);
                    }
                    else
                    {
                        tagVect = new Vector3(0.0, mBeamWidth, mBeamHeight);
                    }
                    // Each ray starts on the local x axis at its position, and its Tag carries the
                    // beam size for the line built after clipping.
                    RayXYZ ray = new RayXYZ(false, new Vector3(org, 0.0, 0.0), dir, tagVect);
                    arr.Add(ray);
                }

                foreach (Poly3 poly in surfacePolyList)
                {
                    // Every polygon in the list must be a GarmeZo.GarmeZoSurface, or this cast
                    // throws InvalidCastException.
                    GarmeZo.GarmeZoSurface surface = (GarmeZo.GarmeZoSurface)poly;
                    // Every surface is clipped against the full ray array, so several surfaces can
                    // each add lines for the same axis. A null result adds nothing.
                    RayXYZArray clippArr = AxisClipping.ClippAxisList(arr, surface);
                    if (clippArr != null)
                    {
                        // The lifted support height is applied as a translation combined with mat,
                        // and the result then maps each clipped ray's start and end points.
                        Matrix34 cmat = Matrix34.Translation(0, 0, mSuppHeight) * mat;
                        foreach (RayXYZ ray in clippArr.Rays)
                        {                                                            
                            Line3 l = new Line3(cmat.MultPoint(ray.Org), cmat.MultPoint(ray.End));
                            // A ray whose Tag is not a Vector3 gives a line with p1.Tag left
                            // unset.
                            Vector3 plateSize = ray.Tag as Vector3;
                            if (plateSize != null)
                            {
                                l.p1.Tag = plateSize;
                            }
                            ll.Add(l);
                        }
                    }
                }
            }
            else
            {
                // Draws one line per axis at x equal to its position, running from StartPos to
                // EndPos at the lifted height, then mapped by mat.
                for(int ii=0;ii < cl.Count;ii++)
                {
                    double d = cl[ii].Value;

                    Line3 l = new Line3(mat.MultPoint(new Vector3(d, StartPos, mSuppHeight)), mat.MultPoint(new Vector3(d, EndPos, mSuppHeight)));

                    if (ii == 0 && mFixStart)
                        l.p1.Tag = new Vector3(0.0, mBeamWidthLeft, mBeamHeight);
                    else if (ii == iLast && mFixEnd)
                        l.p1.Tag = new Vector3(0.0, mBeamWidthRight, mBeamHeight);
                    else
                        l.p1.Tag = new Vector3(0.0, mBeamWidth, mBeamHeight);
                    ll.Add(l);
                }
            }
            return ll;
        }
    }
}

#endregion


#region Class ParamDivideVariable

namespace Brivelin.AECPlus.Elements.Beams
{
    /// <summary>
    /// Spreads axes evenly between mStartPos and mEndPos, using either a target spacing or a
    /// one-off count of intermediate beams.
    /// </summary>
    [Serializable()]
    public class ParamDivideVariable : ParamFieldDivider, ISerializable
    {
        /// <summary>
        /// Target spacing. When the count is derived from it, the spacing actually used is the span
        /// divided by a whole number of gaps and stays below this value.
        /// </summary>
        public double mAboutAxisMeasure = 0.75;
        public ParamDivideVariable()
        {
        }
        /// <summary>
        /// The stream must hold AboutAxisMeasure in addition to the base keys; unlike BeamRotX,
        /// this key has no fallback.
        /// </summary>
        public ParamDivideVariable(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            mAboutAxisMeasure = (double)info.GetValue("AboutAxisMeasure", typeof(double));
        }
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("AboutAxisMeasure", mAboutAxisMeasure);
        }
        /// <summary>
        /// Copies the base fields with Copy and then the one field of this subclass.
        /// </summary>
        public override object Clone()
        {
            ParamDivideVariable p = new ParamDivideVariable();
            Copy(p, this);
            p.mAboutAxisMeasure = mAboutAxisMeasure;
            return p;
        }
        public override eDivideType DivideType {get{return eDivideType.between_variable;}}
        /// <summary>
        /// Changes shared fields as it runs: mAxisMeasure ends as the spacing used, mCntSep is
        /// cleared and mCntBeams becomes the number of positions returned.
        /// </summary>
        public override DoubleCollection GetAxisDists()
        {
            DoubleCollection ret = new DoubleCollection();

            mAxisMeasure = mAboutAxisMeasure;

            // Fixed edge axes move inward by half their beam width divided by cos(mBeamRotX). A
            // cosine of 0.5 doubles the offset, so width 0.1 moves the axis by 0.1 instead of
            // 0.05.
            double   btl =Util.Cos(mBeamRotX);
            double   width = mBeamWidth;
            double  axisMeasure = mAboutAxisMeasure;
            double  begin       = mStartPos;
            // A fixed start puts an axis at begin. An unfixed start only moves begin outward by
            // half of mBeamWidth, so the first interior axis falls one spacing past it.
            if (mFixStart)
            {
                // mFixStart ist gesetzt ...
                begin += (0.5 * mBeamWidthLeft) / btl;
                int ix = ret.Add(begin);
            }
            else
            {
                begin -= 0.5 * mBeamWidth;
            }
            double end = mEndPos;
            // A fixed end gets its axis added last, after the interior axes, which keeps the list
            // ascending. An unfixed end moves end outward by half a width.
            if (mFixEnd)
            {
                end -= (0.5 * mBeamWidthRight / btl);
            }
            else
            {
                end += 0.5 * width;
            }
            // If the span is narrower than one beam, only the fixed start axis, if there is one,
            // is returned, and mCntSep, mAxisMeasure and mCntBeams are not updated past this
            // point.
            double breite = end - begin;
            if (breite < width)
                return ret;
            // The count is used once; clearing mCntSep makes later calls fall back to the spacing
            // rule.
            int cnt = (int)mCntSep;
            mCntSep = 0;
            double mc = axisMeasure;
            // Without a count, cnt is floor(breite / target) + 1 gaps. Example: start 0, end 4,
            // both edges fixed with widths 0.1 and rotation 0 give begin 0.05, end 3.95 and breite
            // 3.9. Then 3.9 / 0.75 gives 5, plus 1 makes 6 gaps, with spacing 0.65. Interior axes
            // fall at 0.7, 1.35, 2.0, 2.65 and 3.3, and with the end axis 3.95 there are seven
            // positions.
            if (cnt > 0)
            {
                // Turns the requested number of intermediate beams into a number of gaps; the
                // fixed edges carry their own axes besides them. With mCntSep 3, cnt is 3+1 = 4.
                cnt++;
            }
            else
                cnt = (int)(breite / mAboutAxisMeasure) + 1;
            // Axes go at begin + i * spacing for i from 1 to cnt - 1, so the edges are added only
            // when fixed. With mCntSep 3 on the same field, cnt is 4 and the spacing 0.975, giving
            // interior axes at 1.025, 2.0 and 2.975.
            if (cnt >= 1)
            {
                mc = breite / cnt;
                mAxisMeasure = mc;
                for (int i = 1; i < cnt; i++)
                {
                    double d = begin + i * mc;
                    int ix = ret.Add(d);
                }
            }

            if (mFixEnd)
            {
                // mFixEnd ist gesetzt ...
                int ix = ret.Add(end);
            }
            mCntBeams = ret.Count;

            return ret;
        }
    }
}
#endregion
