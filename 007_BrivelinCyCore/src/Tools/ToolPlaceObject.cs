/*
 * Places copies of a given object at picked points. The cursor shows the object, and each click
 * inserts a clone into the document as one undo entry. The clone is moved so that its reference
 * point lands on the picked point, then rotated about Z by the current angle. The tool stays
 * active for more placements. The mouse wheel turns the angle by the angle step, and both values
 * start from the tool's configuration. For mesh objects with non-empty world bounds, the
 * constructor builds a list of candidate reference points, and ToggleInputMode cycles through
 * them.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;
using Locale = A.UA;

namespace Brivelin.CyCore.Tools
{
    public class ToolPlaceObject : ToolOnePoint
    {
        #region Constructors

        /// <summary>
        /// The base gets a null cursor, which is replaced below by a cursor that shows the object.
        /// </summary>
        public ToolPlaceObject(BaseObject obj, Document doc, BFoil foil, string undoText, Tool.ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, /* cursor = */ null, exclusiveMode)
        {
            // Turns on the flag for mouse-wheel processing, which OnMouseWheel uses to rotate the
            // object.
            flags |= ToolFlags.ProcessingMouseWheel;

            ReadConfigSettings();
            CreateOptionsControl();
            cursor = new CursorBaseObject(this, obj, obj.GetMutationOrigin(Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ));
            dragObject = obj;
            this.restrictToWorkingPlane = false;

            // The constraint the object gives for an X/Y/Z move goes onto the tool's stack, where
            // TransferPoint applies it to each picked point.
            ToolConstraint constraint = obj.GetMutationConstraint(this, Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ);
            if (constraint != null)
            {
                this.ToolConstraintStack.Push(constraint);
            }

            if (obj is BMeshObject)
            {
                ISceneNode sceneNode = ((obj as BConstructionalElement).GetVisualizationObject() as ISceneNode);
                if (sceneNode != null)
                {
                    IBounds bounds = sceneNode.WorldBounds;
                    if (bounds != null)
                    {
                        // When the bounds are missing or empty the candidate list stays empty.
                        // m_referencePoint then keeps its default value, and ToggleInputMode falls
                        // back to the base behaviour.
                        if (!bounds.Empty)
                        {
                            Vector3 boxMin = bounds.BoxMin;
                            Vector3 boxMax = bounds.BoxMax;
                            Vector3 sphereCenter = bounds.SphereCenter;

                            // Index 0 is the object's move origin, so input mode 0 and the initial
                            // reference point both stand for that origin. The scene node's snap
                            // points follow, then the box points.
                            int priority = points.Add(obj.GetMutationOrigin(Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ));
                            sceneNode.ExtractSnapPoints(points, true);
                            // The eight corners of the world bounding box, combining the min and
                            // max of each axis.
                            points.Add(new Vector3(boxMin.x, boxMin.y, boxMin.z));
                            int temp1 = points.Add(new Vector3(boxMax.x, boxMin.y, boxMin.z));
                            points.Add(new Vector3(boxMax.x, boxMax.y, boxMin.z));
                            int temp2 = points.Add(new Vector3(boxMin.x, boxMax.y, boxMin.z));
                            int temp3 = points.Add(new Vector3(boxMin.x, boxMin.y, boxMax.z));
                            int temp4 = points.Add(new Vector3(boxMax.x, boxMin.y, boxMax.z));
                            points.Add(new Vector3(boxMax.x, boxMax.y, boxMax.z));
                            int temp5 = points.Add(new Vector3(boxMin.x, boxMax.y, boxMax.z));
                            // The bounding-sphere centre projected onto each of the six box faces:
                            // the min and max z faces, then y, then x. Example: box
                            // (0,0,0)-(2,4,6) with centre (1,2,3) gives (1,2,0), (1,2,6), (1,0,3),
                            // (1,4,3), (0,2,3) and (2,2,3).
                            int temp8= points.Add(new Vector3(sphereCenter.x, sphereCenter.y, boxMin.z));
                            int temp9 = points.Add(new Vector3(sphereCenter.x, sphereCenter.y, boxMax.z));
                            int temp6 = points.Add(new Vector3(sphereCenter.x, boxMin.y, sphereCenter.z));
                            points.Add(new Vector3(sphereCenter.x, boxMax.y, sphereCenter.z));
                            int temp7 = points.Add(new Vector3(boxMin.x, sphereCenter.y, sphereCenter.z));
                            int temp10 = points.Add(new Vector3(boxMax.x, sphereCenter.y, sphereCenter.z));

                            inputmode = 0;
                            // Values are copied into the existing readonly instance so that the
                            // object handed out by ReferencePoint stays the same.
                            m_referencePoint.CopyValuesFrom(points[0]);
                        }
                    }
                }
            }
        }

        #endregion
        /// <summary>
        /// Static map shared by every instance, from file type category to a tool type. It is not
        /// read anywhere in this class.
        /// </summary>
        public static Dictionary<IFileTypeCategory, Type> SpecializedToolTypes = new Dictionary<IFileTypeCategory, Type>();

        protected override void CreateOptionsControl()
        {
            if (Application.Settings.Tool.ShowOptionsControl(this.GetType()))
                optionsControl = new ToolPlaceOptionsControl(this);
        }

        /// <summary>
        /// Returns the live instance, so a holder sees every change ToggleInputMode makes.
        /// </summary>
        public Vector3 ReferencePoint
        {
            get { return m_referencePoint; }
        }

        /// <summary>
        /// The setter normalizes the value, then passes the cursor the new angle and the change
        /// against the previous normalized angle.
        /// </summary>
        public double Angle
        {
            get { return angle; }
            set {
                double oldAngle = angle;
                angle = Util.NormalizeAngle(value);

                CursorBaseObject cursorBaseObject = this.cursor as CursorBaseObject;
                if (cursorBaseObject != null)
                    cursorBaseObject.OnAngleChanged(this.angle, this.angle - oldAngle);
            }
        }

        public double AngleStep
        {
            get { return angleStep; }
            set { angleStep = value; }
        }

        /// <summary>
        /// True only while an options control exists.
        /// </summary>
        internal virtual bool HandleError
        {
            get
            {
                return (optionsControl != null);
            }
        }

        /// <summary>
        /// Steps through the candidate points with wraparound: with 3 candidates, index 2 goes back
        /// to 0. The chosen point is rotated about Z by minus the angle before it becomes the
        /// reference point, and the cursor gets the same copy. Clearing the cursor before the
        /// change and drawing it after keeps the view from showing the old cursor. With fewer than
        /// two candidates the base behaviour applies.
        /// </summary>
        public override void ToggleInputMode()
        {
            if (points.Count > 1)
            {
                inputmode++;
                if (inputmode >= points.Count)
                    inputmode = 0;

                Vector3 tempRefPnt = new Vector3(points[inputmode]);
                if (!Util.NearZero(angle))
                    tempRefPnt.RotateZ(-angle);
                m_referencePoint.CopyValuesFrom(tempRefPnt);

                UpdateAllViews(ViewUpdateReason.ClearCursor);

                CursorBaseObject cursorBaseObject = this.cursor as CursorBaseObject;
                if ( cursorBaseObject != null )
                    cursorBaseObject.ReferencePoint.CopyValuesFrom(tempRefPnt);

                UpdateAllViews(ViewUpdateReason.DrawCursor);
                return;
            }

            base.ToggleInputMode();
        }

        /// <summary>
        /// Clones the template object on every click, so dragObject itself is never changed or
        /// inserted. View updates are held back while the clone is changed. They are turned back on
        /// in the finally block only if this call was the one that disabled them.
        /// </summary>
        protected override Result TransferPoint(Vector3 point)
        {
            Result result = base.TransferPoint(point);

            BaseObject obj = (BaseObject)dragObject.Clone();

            bool neededDisable = document.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
            try
            {
                // The reference point is copied before the constraint can change the picked point.
                Vector3 currenciationPoint = new Vector3 (this.m_referencePoint);

                if (this.ToolConstraintStack != null)
                {
                    this.ToolConstraintStack.ConstrainPoint(this, ref point);
                }

                // The square of the length is compared against the squared threshold, so a move
                // under 1e-5 is skipped without taking a square root.
                Vector3 movementVector = point - currenciationPoint;
                if (movementVector.LengthSquared > 1e-5 * 1e-5)
                    obj.Move(movementVector, /* incrementally = */ false);

                // The rotation runs after the move, about the clone's own transformation origin.
                if (!Util.NearZero(angle))
                    obj.Rotate(obj.Transformation.Matrix.Origin, Vector3.unitZ, angle, /* incrementally = */ false);

                // The insert sits between OpenEntry and CloseEntry, so undo removes the placed
                // clone in one step.
                bool res = document.DocUndoManager.OpenEntry(UndoRedo.UndoManager.UndoType.Inserted, ResourceHelper.GetString( Locale.L(13408) ) );
                document.Insert(obj, foil, Document.UndoMode.CreateItem);
                document.DocUndoManager.CloseEntry();
            }
            finally
            {
                if (neededDisable)
                {
                    document.EnableAllViewMans(true);
                }
            }

            // Always returns GoOn, so the tool stays active for further placements.
            return Result.GoOn;
        }

        /// <summary>
        /// Rotates the base toggle offset so that it follows the object's rotation. A null or
        /// all-zero offset, or a zero angle, is returned unchanged. Otherwise a new vector is built
        /// before rotating, so the base's vector is left as it is. Symbols turn by minus the angle,
        /// using the view's own Z axis in 2D views other than the top view. Any other object turns
        /// by plus the angle.
        /// </summary>
        public override Vector3 ToggleOffset
        {
            get
            {
                Vector3 retValue = base.ToggleOffset;
                if (retValue != null)
                {
                    if (!Util.NearZero(angle))
                    {
                        if (!(Util.NearZero(retValue.x) && Util.NearZero(retValue.y) && Util.NearZero(retValue.z)))
                        {
                            retValue = new Vector3(retValue);

                            if (dragObject is BSymbol)
                            {
                                if (CurrentViewMap.ViewMan is ViewManTopView)
                                {
                                    retValue.RotateZ(-angle);
                                }
                                else
                                {	
                                    ViewMan2D v2Dman = CurrentViewMap.ViewMan as ViewMan2D;
                                    if (v2Dman != null)
                                    {
                                        // Expresses the world Z axis in this view's coordinates.
                                        // The offset is rotated about that axis in view space and
                                        // then converted back to world coordinates.
                                        Vector3 axis = new Vector3(0, 0, 1);
                                        axis = v2Dman.WCtoViewManC(axis);
                                        retValue = v2Dman.WCtoViewManC(retValue);

                                        Matrix4 trans = new Matrix4();
                                        trans.InitAxisRotated(axis, -angle);
                                        retValue.Transform(trans);

                                        retValue = v2Dman.ViewManCtoWC(retValue);
                                    }
                                    else
                                        retValue.RotateZ(-angle);
                                }
                            }
                            else
                                retValue.RotateZ(angle);
                        }
                    }
                }
                return retValue;
            }
        }

        /// <summary>
        /// Any delta that is not positive, including 0, turns the angle down by one step. With the
        /// default 15° step, one notch up from 0 gives 15° (in radians). Without a
        /// ToolPlaceOptionsControl the angle still changes, but the method returns straight to the
        /// base, and the cursor is neither told nor redrawn.
        /// </summary>
        public override Result OnMouseWheel(object sender, System.Windows.Forms.MouseEventArgs e, IViewMapGeo viewMap)
        {
            if (e.Delta > 0)
            {
                angle += angleStep;
            }
            else
                angle -= angleStep;
            angle = Util.NormalizeAngle(angle);

            ToolPlaceOptionsControl optionsControl = this.optionsControl as ToolPlaceOptionsControl;
            if (optionsControl != null)
            {
                optionsControl.CurrentAngle = angle;
                optionsControl.CurrentAngleStep = angleStep;
            }
            else
            {
                return base.OnMouseWheel(sender, e, viewMap);
            }

            CursorBaseObject cursorBaseObj = this.cursor as CursorBaseObject;
            if (cursorBaseObj != null)
                cursorBaseObj.OnAngleChanged(this.angle, (e.Delta > 0) ? this.angleStep : -this.angleStep);

            // Redraws the cursor so it shows the new rotation.
            UpdateAllViews(ViewUpdateReason.ReplaceCursor);

            return base.OnMouseWheel(sender, e, viewMap);
        }

        private readonly Vector3 m_referencePoint = new Vector3();
        /// <summary>
        /// Reads the default-data category for this tool. A present, non-null "angle" or
        /// "angleStep" option replaces the field's default. The unboxing casts throw if an option
        /// holds anything other than a boxed double.
        /// </summary>
        private void ReadConfigSettings()
        {
            string fullCategoryName = GlobalConfig.GetCategoryName(CyConfigCategoryType.DefaultData, this);

            CyConfigCategory cat = GlobalConfig.Categories[fullCategoryName];
            if (cat != null)
            {
                CyConfigOption option = cat.Options["angle"];
                if (option != null)
                {
                    if (option.Value != null)
                    {
                        angle = (double)option.Value;
                    }
                }

                option = cat.Options["angleStep"];
                if (option != null)
                {
                    if (option.Value != null)
                    {
                        angleStep = (double)option.Value;
                    }
                }
            }
        }

        /// <summary>
        /// Candidate reference points; inputmode indexes this list.
        /// </summary>
        private readonly Vector3List points = new Vector3List();
        private int inputmode;
        protected BaseObject dragObject;
        protected double angle = 0.0;
        /// <summary>
        /// Angles are kept in radians, so the default step is 15 degrees converted.
        /// </summary>
        protected double angleStep = Util.DegreesToRadians (15.0);
    }  
}
