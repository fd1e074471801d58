/*
 * Models a drilling as an NC joint whose geometry is one beam node swept along a straight axis,
 * with a profile built by SectionalGirder.CreateSectionalPoly from fixed keys. Its settings live
 * in a DrillingBaseElementProperties object reached through objectProps, and the profile's
 * bounding-box width and height are written back into those properties. ConstructSolidGeometry
 * rebuilds the displayed solids in a fixed order: it clears the old geometry, makes sure Bough
 * hangs in an NcTree, refreshes the profile through ChangeCrossSection, sets the material and size
 * parameters on the node, then has the tree create solids and collects them. Clone gives the copy
 * a new GUID, while CloneUndo does not.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyAEC;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Solids;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.CyAEC.Elements;
using System.Windows.Forms;
using Brivelin.Preview;
using Brivelin.PrilaZo.Configuration;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Brivelin.AECPlus.SteelWork;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyAEC.Materials;
using Brivelin.CySolid;

namespace Brivelin.AECPlus.Elements.Drilling
{
    /// <summary>
    /// Serializable; the serialization constructor and GetObjectData below only delegate to
    /// BaseNcJoint, so this class adds no persisted fields of its own.
    /// </summary>
    [Serializable]
    public class DrillingBaseElement : BaseNcJoint
    {

        public DrillingBaseElement(Document doc, DrillingBaseElementProperties properties)
            : base(doc, properties, true)
        {
        }

        public DrillingBaseElement(DrillingBaseElement src)
            : base(src)
        {
        }

        /// <summary>
        /// Builds the axis from local x = 0 to x = axisLen via MultPointX, creates a new NcTree and
        /// hangs a single beam node of that length in its root, which becomes Bough.
        /// </summary>
        public DrillingBaseElement(Document doc, Matrix34 globalMatrix, double axisLen, DrillingBaseElementProperties properties)
            : base(doc, properties, true)
        {
            Vector3List axis = new Vector3List();
            // The start point is taken at 0.0 and the end point at axisLen, so for axisLen 0.5 the
            // axis spans 0.5 along the matrix's X direction.
            int startKoord1Id = axis.Add(globalMatrix.MultPointX(0.0));
            int endKoord1Id = axis.Add(globalMatrix.MultPointX(axisLen));

            NcTree baseTree = new NcTree();

            // The profile comes from fixed keys, so every drilling built here starts with the same
            // section; a null result throws before Bough is assigned.
            Poly2List section = SectionalGirder.CreateSectionalPoly("RECHTECK", "DEFAULT", 6);
            if (section == null)
            {
                throw new BaseArgumentNullException("DrillingBaseElement_Exception_Section");
            }

            // Only the first polygon of the section list is used as the beam profile.
            Bough = baseTree.Root.CreateBeamNode(true, properties.Name, globalMatrix, axisLen, axis, section[0], 1);
        }
        #region SERIALIZATION
        public DrillingBaseElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {

        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

        }

        #endregion

        #region ICloneable Members
        /// <summary>
        /// Typed view on objectProps; the as-cast yields null when objectProps holds some other
        /// type, and TextureTransform and both cross-section properties read through this getter.
        /// </summary>
        public DrillingBaseElementProperties DrillingProperties
        {
            get
            {
                return objectProps.GetTypedObject(typeof(DrillingBaseElementProperties)) as DrillingBaseElementProperties;
            }
        }

        public override Transform3D TextureTransform
        {
            get
            {
                return this.DrillingProperties.TextureTransform;
            }
        }

        /// <summary>
        /// The copy gets a new objectGuid, so it does not share its identity with the source
        /// element.
        /// </summary>
        public override object Clone()
        {
            DrillingBaseElement o = new DrillingBaseElement(this);
            o.objectGuid = System.Guid.NewGuid();

            return o;
        }

        /// <summary>
        /// Unlike Clone, no new objectGuid is assigned here.
        /// </summary>
        public override object CloneUndo()
        {
            return new DrillingBaseElement(this);
        }

        #endregion

        #region UIMetaData-Attributes

        /// <summary>
        /// Standard, Undefined and LowerCase all return the DRILLING_NAME resource, as does any
        /// other enum value through the fallback after the switch; only UpperCase uses
        /// DRILLING_NAME_UPPER.
        /// </summary>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Standard:
                case TypeNameCase.Undefined:
                    {
                        return ResourceHelper.GetString("DRILLING_NAME");
                    }
                case TypeNameCase.UpperCase:
                    {
                        return ResourceHelper.GetString("DRILLING_NAME_UPPER");
                    }
                case TypeNameCase.LowerCase:
                    {
                        return ResourceHelper.GetString("DRILLING_NAME");
                    }
            }
            return ResourceHelper.GetString("DRILLING_NAME");
        }
        #endregion

        #region Solid construction

        /*----------------------------------------------------------------------
         * ConstructSolidGeometry
         *--------------------------------------------------------------------*/
        public override void ConstructSolidGeometry()
        {
            // Any exception during the rebuild is logged with its stack trace and not rethrown, so
            // a failure leaves only the solids added before it, possibly none, because
            // ClearSolidGeometry has already run.
            try
            {
                // --- dispose temporary visualization object that has been created because of rendering geometry
                if (visualizationObject != null)
                {
                    DisposeVisualizationObject(false);
                }
                this.ClearSolidGeometry();

                // Without AEC properties the method returns with the solids already cleared and
                // nothing rebuilt.
                AECProperties props = GetAECProperties;
                if (props == null)
                {
                    return;
                }
                // The material id stays -1 when the property list has no materials; otherwise the
                // first material's visualization index is used.
                int materialID = -1;
                if (props.Materials.Count > 0)
                {
                    materialID = props.Materials[0].VisuMaterialIndex;
                }

                // wenn das Solid in keinem Boden-Baum hängt,
                // dann Solid in einen neuen Boden-Baum einhängen
                NcTree tree = this.Bough.GetParentTree() as NcTree;
                if (tree == null)
                {
                    tree = new NcTree();
                    this.Bough = tree.Root.AddClient(this.Bough);
                }

                // Must run before the parameters below are set, because it writes the Width and
                // Height into the properties that CrossSectionWidth and CrossSectionHeight then
                // read.
                ChangeCrossSection();
                //Weitere Parameter festlegen

                NcBaseObj bObj = this.Bough;

                bObj.MaterialID = materialID;
                // The node receives the current cross-section width and height as the named NC
                // parameters "Breite" and "Höhe".
                bObj.Parameter.Set(
                        new NcPara("Breite", CrossSectionWidth, null)
                        );
                NcPara nPara = bObj.Parameter.Set(
                        new NcPara("Höhe", CrossSectionHeight, null)
                        );
                // Solids are created for the whole tree; a null collection simply adds no solids.
                SolidObjCollection pSolObjCollection = tree.CreateSolids(null);

                if (pSolObjCollection != null)
                {
                    foreach (SolidObj solobj in pSolObjCollection)
                    {
                        Solid solid = solobj.mCySolid;
                        // Each solid stores the inverse of its own placement matrix as its
                        // inverted texture matrix before it is added to the element's solids.
                        solid.TextureMatrixInverted = Matrix34.Invert(solobj.mMatrix);

                        int solidID = solids.Add(solid);

                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Querschnitt wird aktualisiert
        /// </summary>
        public void ChangeCrossSection()
        {
            try
            {
                // Only acts when the node's first solid is a SolidPolyAlongSpline; otherwise the
                // properties and the profile stay unchanged.
                SolidPolyAlongSpline pPoly = Bough.Solids[0] as SolidPolyAlongSpline;
                if (pPoly != null)
                {
                    // Rebuilds the same fixed profile as the constructor and copies its
                    // bounding-box size into the properties, so a profile spanning 0.01 by 0.02
                    // gives Width 0.01 and Height 0.02 before it is applied to the solid.
                    Poly2List section = Brivelin.AECPlus.SteelWork.SectionalGirder.CreateSectionalPoly("RECHTECK", "DEFAULT", 6);
                    BBox2 box = section[0].GetBBox();

                    DrillingProperties.Width = (box.Width);
                    DrillingProperties.Height = (box.Height);

                    pPoly.SetCrossPolyKoords(section[0]);
                }
            }
            catch (Exception e)
            {
                // Exceptions are logged and not rethrown, so ConstructSolidGeometry carries on
                // with whatever Width and Height are stored.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }


        /// <summary>
        /// Both values read straight through DrillingProperties, so they show the last size
        /// ChangeCrossSection wrote or the stored properties.
        /// </summary>
        public double CrossSectionHeight
        {
            get { return DrillingProperties.Height; }
        }

        public double CrossSectionWidth
        {
            get { return DrillingProperties.Width; }
        }
        #endregion
    }
}
