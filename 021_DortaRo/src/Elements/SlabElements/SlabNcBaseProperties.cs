/*
 * Holds the dialog-editable settings of a slab: an offset (distance), a location, a sweep
 * direction, and a parametric NcNode whose Length, Width and Height parameters back the size
 * properties. The node comes from one of three places: a fresh NcTree built by the type
 * constructor, a clone made on the copy paths, or a caller's node attached by the third
 * constructor. CopyValuesTo and CopyValuesFrom both go through one static CopyValues helper, which
 * also clones the node and fires a box-creation event. A 3D preview can be rebuilt from a
 * SlabNcBaseElement, and GetSweepVector turns a thickness into the extrusion vector for the
 * current sweep mode.
 */
using System;
using Brivelin.CyCore;
using Brivelin.MeltaBex.Public;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Base;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.Preview;
using Brivelin.AECPlus;
using System.Windows.Forms;
using Brivelin.CyNcStruct;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
namespace DortaRo.Elements.SlabElements
{
    [Serializable]
    public abstract class SlabNcBaseProperties : ComponentBaseProperties, ICyDialogDefaultsProvider, ICloneable, ISerializable
    {
        /// <summary>
        /// Parametric node that every size property reads and writes through; it stays null until a
        /// constructor or Bough sets it.
        /// </summary>
        protected NcNode mNode = null;
        protected BrivelinPreview preview3D;
        protected SlabNcBaseElement previewObject;
        protected eSlabLocation location;
        /// <summary>
        /// Private, unlike its neighbours, so subclasses reach it only through SweepDirection.
        /// </summary>
        eSlabSweepDirection sweepDirection;

        /// <summary>
        /// Base offset that the slab tool's GetSlabMatrix lowers by Location and Thickness to place
        /// the slab.
        /// </summary>
        protected double distance;
        public abstract override object Clone();

        /// <summary>
        /// Creates a new NcTree and, under its root, a slab node named S_Contour with a default
        /// Matrix34, an empty Poly2, the vector 0,0,1 and minThickness 0.2, stored through Bough.
        /// Default materials are created only when the flag asks for them.
        /// </summary>
        public SlabNcBaseProperties(Type baseObjectType, int subType, bool createDefaultMaterials)
            : base(baseObjectType, subType)
        {
            NcTree tree = new NcTree();
            double minThickness = 0.2;
            Bough = tree.Root.CreateSlabNode(true, "S_Contour", new Matrix34(), new Poly2(), new Vector3(0, 0, 1), minThickness, 1);
            if (createDefaultMaterials) this.CreateDefaultMaterials();
        }

        /// <summary>
        /// CopyValuesFrom gives the new instance a Clone() of the source node instead of the same
        /// reference, and fires a box-creation event for it.
        /// </summary>
        public SlabNcBaseProperties(SlabNcBaseProperties source)
            : base(source)
        {
            this.CopyValuesFrom(source);
        }

        /// <summary>
        /// Copies only distance, location and sweep direction without cloning. It then adds the
        /// given ncNode to a new tree's root and keeps whatever AddClient returns.
        /// </summary>
        public SlabNcBaseProperties(SlabNcBaseProperties source, NcNode ncNode)
            : base(source)
        {
            SlabNcBaseProperties.CopyValues(this, source, false);
            NcTree tree = new NcTree();
            mNode = tree.Root.AddClient(ncNode);
        }

        /// <summary>
        /// Reads back the two values GetObjectData writes under the keys mNode and sweepDirection,
        /// so the key strings must match in both places. Location and distance are not read here.
        /// </summary>
        protected SlabNcBaseProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            mNode = (NcNode)info.GetValue("mNode", typeof(NcNode));
            sweepDirection = (eSlabSweepDirection)info.GetValue("sweepDirection", typeof(eSlabSweepDirection));
        }

        public eSlabLocation Location
        {
            get { return location; }
            set { location = value; }
        }

        public eSlabSweepDirection SweepDirection
        {
            get { return sweepDirection; }
            set { sweepDirection = value; }
        }

        public double Distance
        {
            get { return distance; }
            set { distance = value; }
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("mNode", mNode);
            info.AddValue("sweepDirection", sweepDirection);
        }

        /// <summary>
        /// Shared copy step for every copy path. When cloneNode is false, or the source has no
        /// node, the destination keeps the node it already had.
        /// </summary>
        static void CopyValues(SlabNcBaseProperties destination, SlabNcBaseProperties source, bool cloneNode)
        {
            destination.distance = source.distance;
            destination.location = source.location;
            destination.sweepDirection = source.sweepDirection;

            if (cloneNode && source.mNode != null)
            {
                destination.mNode = source.mNode.Clone() as NcNode;
                // Announces the cloned properties as a new box element, passing the source node's
                // boxObject in the event arguments.
                AECEvents.FireOnCreateBoxElement(destination, new AECEventArgs(source.mNode.boxObject));
            }
        }

        static void CopyValues(SlabNcBaseProperties destination, SlabNcBaseProperties source)
        {
            CopyValues(destination, source, true);
        }

        /// <summary>
        /// The base class copies its part first, then CopyValues copies the slab fields and clones
        /// the node into the destination. Copying onto itself returns early, so a node is never
        /// cloned over itself.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException("destination");
            if (destination == this)
                return;
            // A destination of a different type yields null and is rejected by the null check.
            SlabNcBaseProperties destWallData = destination as SlabNcBaseProperties;
            if (destWallData == null)
                throw new BaseArgumentException("destination must be SlabNcBaseProperties", "destination");
            base.CopyValuesTo(destination);
            CopyValues(destWallData, this);
        }

        /// <summary>
        /// Mirror of CopyValuesTo with this instance as destination; a source of the wrong type
        /// throws BaseArgumentException naming the source parameter.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
                throw new BaseArgumentNullException("source");
            if (source == this)
                return;
            SlabNcBaseProperties sourceWallData = source as SlabNcBaseProperties;
            if (sourceWallData == null)
                throw new BaseArgumentException("destination must be SlabNcBaseProperties", "source");
            base.CopyValuesFrom(source);
            CopyValues(this, sourceWallData);
        }

        /// <summary>
        /// Base defaults are always read. The result is false only when the event carries no
        /// ConfigCategory, and no slab field is read here.
        /// </summary>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            base.ReadDefaults(eventArgs);
            bool flag = true;
            if (eventArgs.ConfigCategory == null)
                flag = false;
            return flag;
        }

        /// <summary>
        /// Same rule as ReadDefaults: base defaults are written, and false is returned only for a
        /// missing ConfigCategory.
        /// </summary>
        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            base.WriteDefaults(eventArgs);
            bool flag = true;
            if (eventArgs.ConfigCategory == null)
                flag = false;
            return flag;
        }

        public BrivelinPreview Preview3D
        {
            get { return preview3D; }
            set { preview3D = value; }
        }

        public object PreviewObject
        {
            get { return previewObject; }
        }

        /// <summary>
        /// Builds a new scene node from the preview element on every call; a null previewObject
        /// throws NullReferenceException.
        /// </summary>
        ISceneNode GetPreviewSceneNode()
        {
            return previewObject.CreateVisualizationObject();
        }

        /// <summary>
        /// Does nothing without a preview control. Otherwise it replaces the whole scene with one
        /// node for previewObject and calls ShowAll.
        /// </summary>
        public void CreatePreviewObject()
        {
            if (preview3D != null)
            {
                if (previewObject == null)
                    throw new Exception("SlabNcBaseElement is null");
                preview3D.Scene.ClearScene();
                preview3D.Scene.AddObject(GetPreviewSceneNode());
                preview3D.ShowAll();
            }
        }

        /// <summary>
        /// Pushes the current dialog values into the preview element with ApplyDataToObject, then
        /// rebuilds the scene and refreshes it. Any exception is caught and discarded, so callers
        /// never see an error from a failed update.
        /// </summary>
        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
            try
            {
                if (preview3D != null)
                {
                    if (previewObject == null)
                        preview3D.Tag = previewObject;
                    else
                        previewObject.ApplyDataToObject(this, eventArgs);
                    preview3D.Scene.ClearScene();
                    preview3D.Scene.AddObject(GetPreviewSceneNode());
                    preview3D.Refresh();
                }
            }
            catch (Exception ex)
            {
                ex.ToString();
            }
        }

        /// <summary>
        /// In the default mode the sweep is thickness along local Z, transformed by the plane
        /// matrix. For example, thickness 0.2 becomes 0,0,0.2 and then the plane's Z direction
        /// scaled by 0.2.
        /// </summary>
        public virtual Vector3 GetSweepVector(Matrix34 refPlaneMatrix, double thickness)
        {
            Vector3 sweepVec = new Vector3(0, 0, 1) * thickness;
            if (sweepDirection == eSlabSweepDirection.global_verticalmiddle)
            {
                // calculate sweep length taken into account the angle of the pitch of the roof. thickness is interpreted as a vertical distance from the current point
                Vector3 verticalVec = new Vector3(0, 0, 1);
                Vector3 z = refPlaneMatrix.MultNormalNotNormalize(new Vector3(0, 0, 1));
                // When the plane is nearly vertical (Z component up to 1e-4), the code falls
                // through to the 0,0,1 vector scaled by thickness and transformed by the plane.
                // In this mode a null matrix is not guarded.
                if (System.Math.Abs(z.z) > 0.0001)
                {
                    // Since verticalVec is 0,0,1 and z is not normalized, this product is just
                    // z.z, so a scaled matrix also scales the cosine.
                    double cosinus = Vector3.DotProduct(verticalVec, z);
                    // Always true once the outer test has passed, because both tests compare the
                    // same value and this bound is smaller.
                    if (System.Math.Abs(cosinus) > 0.00001)
                    {
                        // Example: z = 0,0.6,0.8 with thickness 0.2 gives cosinus 0.8 and the
                        // global vector 0,0,0.25, whose component along the plane normal is 0.2. A
                        // downward-facing plane gives a negative cosine and so a downward vector.
                        return verticalVec * (thickness / cosinus);

                    }
                }
            }
            else
            {
                // Only the default mode tolerates a missing plane, returning the untransformed
                // 0,0,thickness.
                if (refPlaneMatrix == null) return sweepVec;
            }
            return refPlaneMatrix.MultNormalNotNormalize(sweepVec);
        }
        /// <summary>
        /// Exposes the subType held by the base class.
        /// </summary>
        public int Typ
        {
            get { return subType; }
        }
        /// <summary>
        /// Setting this switches which node all the size properties read and write.
        /// </summary>
        public NcNode Bough
        {
            get { return mNode; }
            set { mNode = value; }
        }
        /// <summary>
        /// Every size property follows this pattern: a missing node or a parameter error is logged
        /// with its stack trace, after which the getter returns 0 and the setter drops the value.
        /// </summary>
        public double Length
        {
            get
            {
                try
                {
                    return (mNode as NcNode).GetParaDouble("Length");
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Error);
                    return 0.0;
                }
            }


            set
            {
                try
                {
                    (mNode as NcNode).SetParaDouble("Length", value);
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Error);

                }
            }

        }
        public double Width
        {
            get
            {
                try
                {
                    return (mNode as NcNode).GetParaDouble("Width");
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Error);
                    return 0.0;
                }
            }


            set
            {
                try
                {
                    (mNode as NcNode).SetParaDouble("Width", value);
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Error);

                }
            }

        }
        public double Height
        {
            get
            {
                try
                {
                    return (mNode as NcNode).GetParaDouble("Height");
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Error);
                    return 0.0;
                }
            }


            set
            {
                try
                {
                    (mNode as NcNode).SetParaDouble("Height", value);
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Error);

                }
            }

        }
        /// <summary>
        /// Thickness and Height share the node's Height parameter, so setting one changes the
        /// other.
        /// </summary>
        public double Thickness
        {
            get
            {
                try
                {
                    return (mNode as NcNode).GetParaDouble("Height");
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Error);
                    return 0.0;
                }
            }


            set
            {
                try
                {
                    double thickness = value;
                    // Clamps small or negative input, so -1 or 0.0001 is stored as 0.0005 and this
                    // setter never writes a zero or negative height.
                    if (thickness < 0.0005)
                        thickness = 0.0005;

                    (mNode as NcNode).SetParaDouble("Height", thickness);
                }
                catch (Exception e)
                {
                    Logging.Log(this, e.StackTrace, LoggingType.Error);

                }
            }

        }
    }



}
