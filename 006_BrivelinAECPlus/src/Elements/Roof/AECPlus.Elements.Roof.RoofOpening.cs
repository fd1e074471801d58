/*
 * Stores a roof opening's outline in a RoofOpeningProperties kept in objectProps, and builds the
 * opening's solids from that outline. ConstructSolidGeometry projects the outline vertically
 * through the parent BaseRoofCrease and sweeps each projected piece into a thin solid. Insert2DRep
 * and Insert3DRep both draw nothing until that step has produced at least one solid.
 * CreateAndInsert is the creation path: it copies the properties and polygon, attaches a new
 * opening under the surface's crease, initializes delegates and inserts it with undo.
 */
namespace Brivelin.AECPlus.Elements.Roof
{
    #region Using Directives

    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Runtime.Serialization;

    using Brivelin.MeltaBex;
    using Brivelin.MeltaBex.Public;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.CyMath.Collections;
    using Brivelin.CySolid;
    using Brivelin.CyGUI.Drawing;
    using Brivelin.CyCore;
    using Brivelin.CyCore.V2D;
    using Brivelin.CyCore.Text;
	using Brivelin.PrilaZo;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyAEC;
    using Brivelin.CyAEC.Elements;

    using Brivelin.AECPlus;
    using Brivelin.AECPlus.Elements.Common;
    using ResourceHelper = Brivelin.AECPlus.ResourceHelper;
    #endregion
    /// <summary>
    /// A roof part whose only own data is the outline polygon held in its RoofOpeningProperties.
    /// </summary>
    [Serializable]
    public class RoofOpening : AECRoofPartialElement, ISerializable, ICloneable
    {
        #region Constructors

        /// <summary>
        /// The properties object is registered in objectProps, where OpeningProps later finds it by
        /// type; this is how the outline becomes reachable from the element.
        /// </summary>
        public RoofOpening(Document doc,
                                  RoofOpeningProperties props)
            : base(doc)
        {
            int offset = objectProps.Add(props);
        }

        /// <summary>
        /// Clone and CloneUndo both build their copies through this constructor.
        /// </summary>
        public RoofOpening(RoofOpening src)
            : base(src)
        {
        }
#endregion

#region Serialization

        public RoofOpening(SerializationInfo info,
                                  StreamingContext context)
            : base(info, context)
        {
        }
        
        public override void GetObjectData( SerializationInfo info, 
                                            StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

#endregion

#region Methods
        /// <summary>
        /// this should create a deep copy of this object
        /// </summary>
        public override object Clone()
        {
            RoofOpening myClone = new RoofOpening(this);
            // Unlike CloneUndo, Clone gives the copy a new guid here.
            myClone.objectGuid = Guid.NewGuid();
            return myClone;
        }

        public override object CloneUndo()
        {
            return new RoofOpening(this);
        }

        /// <summary>
        /// Sets the dialog title and collects the pages from AddDialogPages. It then puts data,
        /// defaults and preview event handling into Dialog mode before returning the pages.
        /// </summary>
        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            args.PageDialog.Text = ResourceHelper.GetString(19164);

            IList result = AddDialogPages(args);

            args.PageDialog.DataEventHandling = PageEventHandlingType.Dialog;
            args.PageDialog.DefaultsEventHandling = PageEventHandlingType.Dialog;
            args.PageDialog.PreviewEventHandling = PageEventHandlingType.Dialog;

            return result;
        }

        /// <summary>
        /// Drops the cached visualization and all existing solids before rebuilding. A rebuild that
        /// stops early or throws therefore leaves the element with no solids. Outlines with fewer
        /// than three points also end with no solids. Any exception is logged with its stack trace
        /// and not rethrown.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            try
            {
                // remove old cached visualization
                if (visualizationObject != null)
                {
                    DisposeVisualizationObject(false);
                }

                // remove all previously created solids and polygons
                ClearSolidGeometry();
                // get outline polygon and calculate projection on floor plane

                Poly3 thisOutline = OpeningProps.InputPolygon;

                if (thisOutline.Points.Count > 2)
                {
                    BaseRoofCrease crease = FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                    // Without a global matrix the method returns here, with solids already cleared
                    // and the element's transformation unchanged.
                    Matrix34 creaseMatrix = crease.GetGlobalMatrix();
                    if (creaseMatrix == null)
                    {
                        return;
                    }
                    // The element's transformation takes the crease's global matrix, widened to a
                    // Matrix4.
                    Transformation.Matrix.CopyValuesFrom(new Matrix4(creaseMatrix));

                    // The projection can yield several polygons. Each one becomes its own solid,
                    // so two projected pieces give two solids.
                    Poly3List outlines = crease.CalcVertialProjectionPolygon(thisOutline, false);

                    foreach (Poly3 projectedOutline in outlines)
                    {
                        // Every projected outline is swept along 0.01 in z, which makes a thin
                        // slab.
                        Vector3 lowPoint = new Vector3(0, 0, 0.01);

                        Solid solid = new Solid();
                        solid.Sweep(projectedOutline, lowPoint);

                        solids.Add(solid);
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// initialize the recovery/observer bag of delegates and IDs for all event binding:
        /// fireHasMutated/IdHasMutated
        /// </summary>
        /// <param name="reason">reason the observer is set</param>
        public override void InitDelegates(TreeMutationReason reason)
        {
            // Falls back to the base initialization only when the roof-rooted initialization
            // returns false.
            if (!BaseRoofShape.InitDelegatesWithRoofAsRoot(true, this, reason))
            {
                base.InitDelegates(reason);
            }
        }

        /// <summary>
        /// Returns without drawing when there are no solids or the polygon has no points. Only a
        /// ViewManTopView gets the input polygon, drawn with clear-area and editable flags.
        /// Exceptions are logged and not rethrown.
        /// </summary>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                if (solids == null || solids.Count < 1)
                {
                    return;
                }
                if (OpeningProps.InputPolygon.PointCount < 1)
                {
                    return;
                }
                if (viewMan != null && viewMan is ViewManTopView)
                {
                    viewMan.InsertPoly3(this, OpeningProps.InputPolygon, new LineProperties(), new FillProperties(), V2DObjectBehaviorFlags.ClearArea | V2DObjectBehaviorFlags.Editable);
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// An opening with no solids, for example one whose outline had under three points, adds
        /// nothing to 3D views.
        /// </summary>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
            if (solids == null || solids.Count < 1)
            {
                return;
            }
            base.Insert3DRep(viewMan);
        }

        /// <summary>
        /// The root scene node built by the base is marked transparent before it is returned.
        /// </summary>
        public override ISceneNode GetVisualizationObject()
        {
            ISceneNode root = base.GetVisualizationObject();
            root.Transparent = true;
            return root;
        }

        /// <summary>
        /// Returns true only if the modification includes an ObjectAltering flag. Every other
        /// modification returns false.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.ObjectAltering))
            {
                return true;
            }
            return false;
        }

        #region prepare interactive creation
        /// <summary>
        /// Returns false when the surface has no BaseRoofCrease ancestor or when any step throws.
        /// The properties and the outline are cloned, so the new element holds its own copies
        /// rather than the caller's objects. The order is: set Parent to the crease, initialize
        /// delegates on the part and then the crease, and finally InsertBough in CreateItem undo
        /// mode.
        /// </summary>
        public static bool CreateAndInsert(Brivelin.AECPlus.Tools.ToolMulti3D theTool,
            BaseRoofSurface surface,
            RoofOpeningProperties properties,
            Poly3 outherPoly)
        {

            Document doc = theTool.Document;

            // Read before the try block; the finally block re-enables all view managers whenever
            // this flag is true, whether insertion succeeded, failed or threw.
            bool disableViewMans = BatiUtils.GetDisableAllViewMans(doc);

            try
            {

                BaseRoofCrease crease = surface.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                if (crease == null)
                {
                    return false;
                }

                BFoil undoFoil = theTool.FoilRef;
                string undoText = theTool.UndoTextRef;

                RoofOpeningProperties tmpProps = properties.Clone() as RoofOpeningProperties;
                tmpProps.InputPolygon = outherPoly.Clone() as Poly3;

                RoofOpening newPart = new RoofOpening(doc, tmpProps);

                newPart.Parent = crease;

                newPart.InitDelegates(TreeMutationReason.Inserted);
                crease.InitDelegates(TreeMutationReason.Inserted);

                crease.InsertBough(newPart, Document.UndoMode.CreateItem);
                return true;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
                return false;
            }
            finally
            {
                if (disableViewMans)
                {
                    doc.EnableAllViewMans(true);
                }
            }
        }

        #endregion prepare interactive creation
        #endregion

        #region Properties
        public RoofOpeningProperties OpeningProps
        {
            get
            {
                return objectProps.GetTypedObject(typeof(RoofOpeningProperties)) as RoofOpeningProperties;
            }
        }

        #endregion

    }
}
