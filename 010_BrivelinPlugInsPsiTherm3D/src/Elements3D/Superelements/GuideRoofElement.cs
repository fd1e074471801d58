/*
 * Defines a roof guide element that holds a private copy of its GuideRoofProperties and derives
 * all of its geometry from them. On a rebuild, the properties are copied into a GarmeZoStyle roof,
 * which computes the roof polygons. Each polygon becomes a solid built from the polygon and a
 * reversed copy, and its edges are collected as grid lines tagged with that polygon's plane. The
 * 3D view shows the cached group node of blue, mostly transparent solids plus the grid lines,
 * while the top view gets only the grid line segments. A rebuild disposes the cached node, so the
 * next GetVisualizationObject call recreates it from the new solids.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Serialization;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyGUI.Base;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.Serialization;
using GarmeZo;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements
{
    [Serializable]
    public class GuideRoofElement : AECElement, ISerializable
    {
        #region Member Variables

        /// <summary>
        /// Filled only by ConstructSolidGeometry with every edge of every roof polygon, each edge's
        /// Tag set to its polygon's plane; both the 3D and the top-view output read it.
        /// </summary>
        private Line3List              gridLines = new Line3List();
        /// <summary>
        /// Opaque dark blue used for every grid line drawn in 3D.
        /// </summary>
        private Color                  colGrid = Color.FromArgb(255, Color.DarkBlue);

        #endregion
        #region Constructors

        public GuideRoofElement(Document doc, GuideRoofProperties props) : base(doc)
        {
            // The stored object comes from GuideRoofProperties.Clone, which builds a new instance,
            // so later edits to the caller's props object do not reach this element.
            int propsHandle = base.Properties.Add(props.Clone() as GuideRoofProperties);
        }

        /// <summary>
        /// The grid line list is not copied here, so the new element starts with no grid lines
        /// until ConstructSolidGeometry runs on it.
        /// </summary>
        public GuideRoofElement(GuideRoofElement source) : base(source)
        {
        }

        /// <summary>
        /// GetObjectData writes nothing beyond the base data, so grid lines are empty after
        /// deserialization until the geometry is rebuilt.
        /// </summary>
        public GuideRoofElement(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        #endregion

        public Line3List GridLines => gridLines;

        /// <summary>
        /// Returns the first GuideRoofProperties found in the property list, or null if there is
        /// none; with null, ConstructSolidGeometry leaves the element empty.
        /// </summary>
        public GuideRoofProperties RoofProps
        {
            get
            {
                IBasePropertiesEnumerator props = objectProps.GetEnumerator();
                    while (props.MoveNext())
                        if (props.Current is GuideRoofProperties props1)
                            return props1;

                return null;
            }
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        public override object Clone()
        {
            // A plain copy gets a fresh GUID so it counts as a separate object, whereas CloneUndo
            // assigns none.
            GuideRoofElement result = new GuideRoofElement(this) { objectGuid = Guid.NewGuid() };
            return result;
        }

        public override object CloneUndo()
        {
            GuideRoofElement result = new GuideRoofElement(this);
            return result;
        }

        // Master decision about which subparts of the object are mutable by means of a specified modification operation
        public override bool IsMutableBy(Modifications modification)
        {
            // Returns true whenever Move is among the requested modifications; every request
            // without Move is refused.
            if (FlagSet.AnyFlagsSet(modification, Modifications.Move))
                return true;
            return false;
        }

        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
            // Rebuilds the solids and grid lines after the base reconstruction step.
            ConstructSolidGeometry();
        }

        public override ISceneNode GetVisualizationObject()
        {
            // The group node is built only when none is cached; ConstructSolidGeometry clears the
            // cache so the node is rebuilt from the current solids.
            if (visualizationObject == null)
            {
                IGroupNode node = SceneManager.CreateGroupNode();
                node.GUID = ObjectGuid;
                ISolidEnumerator solidEnum = Solids.GetEnumerator();
                    while (solidEnum.MoveNext())
                    {
                        ISceneNode solidNode = solidEnum.Current.VisualizationObject(VisualizationMaterials);
                        // The colour and transparency override is applied only to solid nodes that
                        // carry a material.
                        if (solidNode.Material != null)
                        {
                            solidNode.Material.BaseColor = new Color4(Color.FromArgb(255, Color.Blue));
                            solidNode.Material.BaseTexture = null;
                            solidNode.Material.Transparency = 0.9;
                        }

                        int children = node.AddChild(solidNode);
                    }

                visualizationObject = node;
                node.Selectable = true;
                node.LockDispose = true;
            }

            if (visualizationObject != null)
            {
                // Lines are rebuilt on every call, even for a cached node, so they follow the
                // current grid lines and selection; clearing first keeps repeated calls from
                // adding duplicates.
                visualizationObject.Lines3D.Clear();
                Color4 color = new Color4(colGrid);
                using (System.Collections.Generic.IEnumerator<Line3> ln3Enum = gridLines.GetEnumerator())
                    while (ln3Enum.MoveNext())
                    {
                        Line3 ln3 = ln3Enum.Current;
                        ColoredLine3 cln3 = new ColoredLine3();
                        cln3.Line.p1.CopyValuesFrom(ln3.p1);
                        cln3.Line.p2.CopyValuesFrom(ln3.p2);
                        cln3.Endless = false;
                        cln3.Selected = IsSelected;
                        // The Tag holds the polygon plane set during construction; a tag that is
                        // not a Plane yields null.
                        cln3.ReferencePlane = ln3.Tag as Plane;
                        cln3.Color = color;
                        cln3.ParentNode = visualizationObject;
                        int lines3D = visualizationObject.Lines3D.Add(cln3);
                    }
            }

            return visualizationObject;
        }

        public override void ConstructSolidGeometry()
        {
            try
            {
                // Everything is cleared first, so missing properties or a failed roof computation
                // leave no stale geometry behind.
                gridLines.Clear();
                ClearSolidGeometry();
                // Dropping the cached node forces GetVisualizationObject to build a new one from
                // the solids created below.
                if(visualizationObject!=null)
                    DisposeVisualizationObject(false);
                
                GuideRoofProperties roofProps = RoofProps;
                if (roofProps != null)
                {
                    GarmeZoStyle roof = new GarmeZoStyle();
                    roofProps.CopyValuesTo(roof);
                    // When ComputeRoof returns false, the element keeps no solids and no grid
                    // lines.
                    if (roof.ComputeRoof())
                    {
                        IPoly3Enumerator roofEnum = roof.GetRoofPolygons().GetEnumerator();
                            while (roofEnum.MoveNext())
                            {
                                Poly3 roofPoly3 = roofEnum.Current;
                                Plane pln = roofPoly3.GetPolygonPlane();
                                Line3List edges = roofPoly3.GetEdges();
                                // Tagging each edge with its polygon's plane lets the 3D lines
                                // carry it as their reference plane.
                                using (System.Collections.Generic.IEnumerator<Line3> ln3Enum = edges.GetEnumerator())
                                    while (ln3Enum.MoveNext())
                                        ln3Enum.Current.Tag = pln;
                                gridLines.AddRange(edges);
                                Poly3List pol3Lst = new Poly3List();
                                Poly3 outer = roofPoly3;
                                Poly3 inner = outer.Clone() as Poly3; // outer and inner normals have same direction, inner must be reversed
                                inner.Points.Reverse();
                                int polyIdx = pol3Lst.Add(outer);
                                pol3Lst.Add(inner);
                                Solid sld = new Solid();
                                // Both faces share the same points, so each solid is a
                                // zero-thickness sheet with opposite-facing sides.
                                sld.Construct(pol3Lst);
                                int slIdx = Solids.Add(sld);
                            }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any partial results from the failed rebuild are discarded before the error is
                // logged.
                gridLines.Clear();
                ClearSolidGeometry();
                Logging.Log(this, ex.Message, ex, LoggingType.Error);
            }
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);
            // Geometry and visualization are rebuilt only when the event carries no inner event
            // data.
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                ConstructSolidGeometry();
                visualizationObject = CreateVisualizationObject();
            }
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                // The top view draws only the grid line segments and returns without calling the
                // base; all other views fall through to the base implementation.
                if (viewMan is ViewManTopView topView)
                {
                    using (System.Collections.Generic.IEnumerator<Line3> ln3Enum = gridLines.GetEnumerator())
                        while (ln3Enum.MoveNext())
                        {
                            Line3 ln3 = ln3Enum.Current;
                            topView.InsertLineSegment(this, ln3.p1, ln3.p2, new LineProperties(), V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Parent);
                        }

                    return;
                }
      
                base.Insert2DRep(viewMan);
            }
            catch (Exception 
                ex)
            {
                Logging.Log(this, Language.Language.CreationOfNewObjectsNotYetImplemented, ex, LoggingType.Error);
            }
        }

        public override void Insert3DRep(ViewMan3D viewMan)
        {
            try
            {
                base.Insert3DRep(viewMan);
                ISceneNode vis = GetVisualizationObject();
                if (vis != null)
                {
                    // Copies the element's current selection and highlight state onto the shared
                    // node before it is inserted.
                    vis.Selected = objectSelected;
                    vis.Highlighted = objectHighlighted;
                    viewMan.InsertVisualizationObject(this, vis);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, Language.Language.CreationOfNewObjectsFailed, ex, LoggingType.Error);
            }
        }
    }
}
