using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.Serialization;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using System.Text;
using Infragistics.Win.UltraWinTree;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using System.Windows.Forms;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Licensing;

namespace Brivelin.CyCore.Graphics2D
{
    /// <summary>Represents a line which has a starting point and an end point.</summary>
    [Serializable]
    public class BaseInsulationlineTrapez : BaseLine, IGrapics2DElement, IToggleOffsetProvider, IReshapeable
    {
        #region members

        /// <summary>The other end of the line.</summary>
        protected  Line3 secendLine;

        #endregion


        #region constructors

        /// <summary>Initializes a new instance of the <see cref="Line "/> class.</summary>
        /// <param name="doc">The document tree the line is appended to.</param>
        /// <param name="viewSpecific">The flag indicating the line's view-specificity.</param>
        /// <param name="line1">The first line that defines an insulation segment.</param>
        /// <param name="line2">The second line that defines an insulation segment.</param>
        /// <param name="properties">The default properties as applied.</param>
        public BaseInsulationlineTrapez(Document doc, bool viewSpecific, Line3 line1, Line3 line2, Line2DProperties properties)
            :
            base(doc, viewSpecific, line1.p1, line1.p2, properties) {
            // set type version to 1
            this.ObjectVersion = 1;
            // The second line is cloned, so later changes the caller makes to line2 do not move
            // this element. Move, Rotate and Transform each apply the same operation to this clone
            // so it stays with the first line. It is serialized under the key "EndPointB", which
            // the deserializing constructor must read back.
            this.secendLine = line2.Clone() as Line3;
        }

        /// <summary>Initializes a new instance of the <see cref="Line"/> class.</summary>
        /// <param name="source">The Document to clone.</param>
        public BaseInsulationlineTrapez(BaseInsulationlineTrapez source)
            :
            base(source) {
            // clone members
            this.secendLine = source.secendLine.Clone() as Line3;
        }

        /// <summary>Initializes a new instance of the <see cref="Line"/> class.</summary>
        /// <param name="info">SerializationInfo</param>
        /// <param name="context">StreamingContext</param>
        protected BaseInsulationlineTrapez(SerializationInfo info, StreamingContext context)
            :
            base(info, context) {
            // deserialize
            this.secendLine = (Line3)info.GetValue("EndPointB", typeof(Line3));
        }

        #endregion


        #region ISerializable

        /// <summary>Gets serialization information with all the data needed to recreate an instance of this <see cref="BaseLine"/>.</summary>
        /// <param name="info">An object that will hold the serialized object data.</param>
        /// <param name="context">The contextual information about the source or destination.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context) {
            // base
            base.GetObjectData(info, context);
            // serialize
            info.AddValue("EndPointB", this.secendLine);
        }

        #endregion


        #region methods

        /// <summary>Evaluates whether this document object can be mutated by a given <see cref="Modifications"/>.</summary>
        /// <param name="modification">A <see cref="Modifications"/>.</param>
        /// <returns>True if document object can be mutated; false otherwise.</returns>
        public override bool IsMutableBy(Modifications modification) {
            // rotations about any axis are not permitted
            if (FlagSet.AnyFlagsSet(modification, Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ))
                return false;
            // Only rotations about the X, Y or Z axis are refused. Every other modification is
            // allowed.
            return true;
        }

        /// <summary>Updates this Container.</summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs) {
        }

        /// <summary>Displaces this <see cref="BaseLine "/> by the specified translation vector.</summary>
        /// <param name="translation">The offset in 3D space.</param>
        /// <param name="createUndoEntry">Flag whether to append an <see cref="UndoItem"/> to the <see cref="Document.undoList"/>.</param>
        public override void Move(Vector3 translation, bool createUndoEntry) {
            // base
            base.Move(translation, createUndoEntry);
            // displace line
            this.secendLine.Translate(translation);
        }

        /// <summary>Rotate a document object  about a specific axis and centerpoint.</summary>
        /// <param name="center">The rotation center.</param>
        /// <param name="axis">The axis of rotation.</param>
        /// <param name="angle">The angle in radians.</param>
        /// <param name="createUndoEntry">Flag whether to append an <see cref="UndoItem"/> to the <see cref="Document.undoList"/>.</param>
        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry) {
            // base
            base.Rotate(center, axis, angle, createUndoEntry);
            // rotate line
            this.secendLine.Rotate(center, axis, angle);
        }

        /// <summary>Transforms this <see cref="BaseLine "/> with the specified transformation matrix.</summary>
        /// <param name="matrix">Transformation matrix.</param>
        /// <param name="createUndoEntry">Flag whether to append an <see cref="UndoItem"/> to the <see cref="Document.undoList"/>.</param>
        public override void Transform(Matrix4 matrix, bool createUndoEntry) {
            // base
            base.Transform(matrix, createUndoEntry);
            // transform line
            this.secendLine.Transform(matrix);
        }

        ///<summary>Inserts a 2D representation of this <see cref="BaseInsulationline"/> into a specified view at the specified Z-order offset.</summary>
        ///<param name="viewMan">The view the <see cref="BaseInsulationline"/> will be inserted into.</param>
        public override void Insert2DRep(ViewMan2D viewMan) {
            // check whether this container is not view-specific and the view is not a top view
            if (!this.IsViewSpecific && !(viewMan is ViewManTopView))
                // nothing to do here
                return;
            // Section views get their own insertion call. In both cases the first line is rebuilt
            // from the current start and end points, so it reflects any stretching done there.
            if (viewMan is ViewManSection)
            {
                ((ViewManSection)viewMan).InsertInsulationSegment(
                        this,
                        new Line3(this.startPoint, this.endPoint),
                        secendLine,
                        LineProps.LineProps,
                        this.deviationStyle,
                        V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable,
                        this.drawingPriority);
            }
            else
            {
                // insert InsulationSegment into ViewManager
                viewMan.InsertInsulationSegment(
                        this,
                        new Line3(this.startPoint, this.endPoint),
                        secendLine,
                        LineProps.LineProps,
                        this.deviationStyle,
                        V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable,
                        this.drawingPriority);
            }
            
        }

        /// <summary>Inserts a 3D representation of this <see cref="BaseInsulationline"/> into a specified view.</summary>
        /// <param name="viewMan">The view the <see cref="BaseInsulationline"/> will be inserted into.</param>
        public override void Insert3DRep(ViewMan3D viewMan) {
        }

        /// <summary>Get a 2D polygon representing this <see cref="BaseInsulationline"/> in a specified view set to view coordinates.</summary>
        /// <param name="viewMan">The view the polygon will be set into.</param>
        /// <returns>A 2D polygon or null if this <see cref="BaseInsulationline"/> is not viewable within the specified view.</returns>
        public override Poly2 GetPoly2D(ViewMan2D viewMan) {
            // check whether the view is a top view
            if (viewMan != null && viewMan is ViewManTopView) {
                // create poly2
                Poly2 poly = new Poly2();
                // append points
                int i1 = poly.Points.Add(new Vector2(this.startPoint));
                // The top-view polygon holds only the first line's two points. The second line
                // does not take part in it.
                int i2 = poly.Points.Add(new Vector2(this.endPoint));
                // return the polygon
                return poly;
            }
            // get base representation
            return base.GetPoly2D(viewMan);
        }

        /// <summary>Creates a copy of this <see cref="BaseInsulationline"/>.</summary>
        /// <returns>A new instance of this <see cref="BaseInsulationline"/> object.</returns>
        public override object Clone() {
            // clone this object
            return new BaseInsulationlineTrapez(this) { objectGuid = Guid.NewGuid() };
        }

        /// <summary>Used for undo buffer to save all instance variables except the location vectors.</summary>
        /// <returns>A new instance of this <see cref="BaseInsulationline"/> object.</returns>
        public override object CloneUndo() {
            // return new object
            return new BaseInsulationlineTrapez(this);
        }

        /// <summary>Gets a string representative to display</summary>
        /// <param name="nameCase">The requested type name case.</param>
        /// <returns>The typename for display panel.</returns>
        public override string GetTypeName(TypeNameCase nameCase) {
            // All three cases return the same resource text. Other cases fall back to the base
            // name. Unlike CloneUndo, which keeps the object GUID, Clone assigns a new one.
            switch (nameCase) {
                // display Line start with caps
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString(A.UA.L(1721));
                case TypeNameCase.Plural:
                    return ResourceHelper.GetString(A.UA.L(1721));
                case TypeNameCase.Genitive:
                    return ResourceHelper.GetString(A.UA.L(1721));
                default:
                    return base.GetTypeName(nameCase);
            }
        }

        /// <summary>Gets a list of data objects for the mouse-move tip/status bar display and/or the properties browser control.</summary>
        /// <param name="deepCopyDataObjects">A flag indicating whether or not to make an undo copy of the data objects.</param>
        /// <returns>A list of data objects.</returns>
        public override IList GetDataFromObject(bool deepCopyDataObjects) {
            // get basic data from object
            IList result = base.GetDataFromObject(deepCopyDataObjects);
            // check property type
            if (result is BasePropertiesCollList) {
                // get line data object
                Line2DProperties dat = ((BasePropertiesCollList)result).GetTypedObject(typeof(Line2DProperties)) as Line2DProperties;
                // check for a valid Line2DLocationData
                if (dat != null) {
                    // update length
                    dat.Length = Length;
                
                }
            }
            // return data result
            return result; 
        }

        /// <summary>Gets triggered after data was applied to this object.</summary>
        /// <param name="eventArgs">The <see cref="AppliedDataEventArgs"/> instance containing the event data.</param>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs) {
            // base
            base.OnAppliedData(eventArgs);

            // evaluate length modification
            double oldLen = this.Length;
            // get property
            Line2DProperties props = this.LineProps;
            // check length and evaluate stretching of end points
            if (props != null && !Util.NearZero(props.Length) && !Util.NearEqual(oldLen, props.Length)) {
                // get difference
                double lenDiff = props.Length - oldLen;
                // create line
                Line3 line = new Line3(this.startPoint, this.endPoint);
                // extend line
                line.Extend(lenDiff * .5, lenDiff * .5);   
                // set values
                this.startPoint.CopyValuesFrom(line.p1);
                // A new length is split evenly between both ends, so the midpoint stays fixed. For
                // example, length 10 set to 14 gives lenDiff 4, and each end moves out by 2. A
                // length near zero or equal to the current one is ignored, and the second line is
                // never stretched.
                this.endPoint.CopyValuesFrom(line.p2);
            }

            // The deviation style is rebuilt only for the Deviation line style. The scale factor
            // below is recomputed in every case.
            if (this.LineProps.LineProps.LineStyle == LineStyle.CustomTemplateExcursion)
            {
                // try to create new line style
                this.deviationStyle = DrawUtil.GdiDeviationLineStyleList.GetGDIDeviationStyle(this.LineProps.LineProps.PenStyle).Clone() as GDIDeviationLineStyle;
            }
            //adjust scale factor deviation style
            ComputeScaleDeviation();
        }

        #endregion

    }
}
