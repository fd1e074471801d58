/*
 * Builds a window opening element from the window-construction and sill property sets it copies
 * out of a dialog property list, and keeps a scene node with the resulting solid plus a
 * visualization-material list. Creation, dialog updates and story changes all end in
 * UpdateWindowConstruction, which adjusts the height and may reload the construction file and
 * rebuild the solids. ConstructSolidGeometry turns the construction into frame solids offset
 * within the parent depth, adds sill solids and stores the result in solidObject.
 * GetVisualizationObject later wraps that node in a group node and pushes material and texture
 * settings into every child. The sill material indices link material rebuilding, sill solid
 * creation and texture assignment.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;

using C = Brivelin.CyCore;
using CAE = Brivelin.CyAEC.Elements;
using CAO= Brivelin.CyAEC.Elements.Openings;
using CAOC = Brivelin.CyAEC.Elements.OpeningConstruction;
using CAW = Brivelin.CyAEC.Elements.Wall;
using CCol = Brivelin.CyCore.Collections;
using CCV2D = Brivelin.CyCore.V2D;
using CG = Brivelin.CyGUI;
using CGB = Brivelin.CyGUI.Base;
using CM = Brivelin.CyMath;
using CMCol = Brivelin.CyMath.Collections;
using CMG2D = Brivelin.CyMath.Geo2D;
using CMG3D = Brivelin.CyMath.Geo3D;
using CS = Brivelin.CySolid;
using CSCol = Brivelin.CySolid.Collections;
using CU = Brivelin.PrilaZo;
using CUAttr = Brivelin.PrilaZo.Attributes;
using CV = Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Elements{ using A = Brivelin.CyAEC;
   /// <summary>
   /// A window opening element that is built from its window construction,
   /// sill and representation properties.
   /// <seealso cref="A.Model.AECConstructionElement"/>
   /// </summary>
   [Serializable]
   public class BaseWindowConstruction : BaseOpeningConstruction
   {
      /// <summary>
      /// Scene node built by the last ConstructSolidGeometry from the solid list;
      /// GetVisualizationObject places it inside a separate group node, and it is unlocked before
      /// the old visualization is disposed.
      /// </summary>
      private CV.ISceneNode solidObject;
      /// <summary>
      /// Positions of the sill inside and outside materials in visualizationMaterials, or -1 while
      /// no sill property set has assigned them; they route sill texture transforms and are passed
      /// to the sill solid builder.
      /// </summary>
      private int sillInsideMatID = -1, sillOutsideMatID = -1;

      #region Initialisierung, Konstruktor 
      /// <summary>
      /// Constructor.
      /// </summary>
      /// <param name="insertionParent">Places the aec element at the front of the parent.</param>
      /// <param name="doc"> the document, the AECElement is constructed in</param>
      /// <param name="transformation"></param>
      /// <param name="referenceNormal"></param>
      /// <param name="propsList">List of dialog data</param>
      /// <param name="previewObject"></param>
      public BaseWindowConstruction(C.Document doc,
                                    AECElement insertionParent,
                                    CM.Transform3D transformation,
                                    CM.Vector3 referenceNormal,
                                    IList propsList,
                                    Boolean previewObject):
         base(doc, (BaseOpeningElementContour)null, transformation, referenceNormal)
      {
         // The type test is an exact match, so property sets tagged with a derived or other
         // element type are ignored, as are list entries that are not BaseProperties.
         Type baseWindowConstructionType = typeof(BaseWindowConstruction);

         foreach (Object propObject in propsList)
         {
            C.BaseProperties prop = propObject as C.BaseProperties;
            if (prop != null)
            {
               if (prop.BaseObjectType == baseWindowConstructionType)
               {
                  switch (prop.BaseObjectSubType)
                  {
                     // Only subtype 0 is taken; every other subtype falls through to default and
                     // is dropped.
                     case 0:
                        // A preview element shares the dialog's own property instances, while a
                        // real element stores clones so later dialog edits do not reach it.
                        objectProps.Add(previewObject ? prop : prop.Clone() as C.BaseProperties);
                        break;
                     default:
                        break;
                  }
               }
            }
         }

         CAOC.WindowConstructionProperties winProps = WindowProps;
         if (winProps != null)
         {
            // Preview elements instantiate fresh visualization materials, and real elements clone
            // or instantiate them; either way the materials are then appended to
            // visualizationMaterials.
            if (previewObject)
               winProps.Materials.InstantiateVisuMaterials(true);
            else
               winProps.Materials.CloneOrInstantiateVisuMaterials();
            winProps.Materials.UpdateVisuMaterials(visualizationMaterials);
         }

         CAO.SillProperties sillProps = SillProps;
         if (sillProps != null)
         {
            if (previewObject)
               sillProps.Materials.InstantiateVisuMaterials(true);
            else
               sillProps.Materials.CloneOrInstantiateVisuMaterials();
            sillProps.Materials.UpdateVisuMaterials(visualizationMaterials);

            // The sill indices are read only after the sill materials have gone through
            // UpdateVisuMaterials.
            this.sillInsideMatID = sillProps.InsideMaterial.VisuMaterialIndex;
            this.sillOutsideMatID = sillProps.OutsideMaterial.VisuMaterialIndex;
         }
         
         // The insertion parent is attached only for the initial build, so that OnParentChanged
         // and the geometry construction can use it, and is cleared again once the solids exist.
         SetInsertionParent(insertionParent);
         OnParentChanged();
         // Initial build: no construction file load, full solid rebuild.
         UpdateWindowConstruction(false, true);
         SetInsertionParent(null);
      }

      ///<summary>
      ///Clone constructor.
      ///Clones AECElement; post processes what is needed.
      ///Makes a deep copy.
      ///</summary>
      public BaseWindowConstruction(BaseWindowConstruction source): base(source)
      {
         // The solid node is cloned and retagged with this element's GUID, so the copy does not
         // share the source's scene node.
         if (source.solidObject != null)
         {
            solidObject = source.solidObject.Clone(true, false);
            solidObject.GUID = ObjectGuid;
            solidObject.Selectable = true;
            solidObject.LockDispose = true;
         }
         else
         {
            solidObject = null;
         }

         // Rebuilds visualizationMaterials and the sill indices from this copy's own property
         // sets.
         SynchronizeMaterialReferences();
      }

      // Constructor for Serialization

      /// <include file='doc\AECElement.uex' path='docs/doc[@for="AECElement.AECElement1"]/*' />
      protected BaseWindowConstruction(SerializationInfo info, StreamingContext context) 
         : base(info, context)
      {}

      #endregion

      
      #region Dialog Data Access
      /// <summary>
      /// Getter for save readonly access to all window specific c props.
      /// </summary>
      [CUAttr.AssignablePropertyAttribute(typeof(ResourceHelper), "strCommonProps")]
      public CAOC.WindowConstructionProperties WindowProps
      {
         // Property sets are looked up by type in objectProps and are null when absent; Width,
         // Height and Level use this result without a null check.
         get { return objectProps.GetTypedObject(typeof(CAOC.WindowConstructionProperties)) as A.Elements.OpeningConstruction.WindowConstructionProperties; }
      }

      public override CAO.OpeningRepresentationProperties RepresentationProps
      {
         // Looked up by the window-specific representation type, but returned as the general
         // opening type the base class expects.
         get { return objectProps.GetTypedObject(typeof(CAO.WindowRepresentationProperties)) as A.Elements.Openings.OpeningRepresentationProperties; }
      }

      /// <summary>
      /// Getter for save readonly access to all window specific c props.
      /// </summary>
      [CUAttr.AssignablePropertyAttribute(typeof(ResourceHelper), "strRepresentationProps", CUAttr.AssignablePropertyType.CreatesChild)]
      public CAO.WindowRepresentationProperties WindowRepresentationProps
      {
         get { return objectProps.GetTypedObject(typeof(CAO.WindowRepresentationProperties)) as A.Elements.Openings.WindowRepresentationProperties; }
      }

      /// <summary>
      /// Getter for save readonly access to all sill specific c props.
      /// </summary>
      [CUAttr.AssignablePropertyAttribute(typeof(ResourceHelper), "strSillProps")]
      public CAO.SillProperties SillProps
      {
         get { return objectProps.GetTypedObject(typeof(CAO.SillProperties)) as A.Elements.Openings.SillProperties; }
      }

      #endregion

      /// <summary>
      /// When new dialog data has been applied to the aec element, this function gives the element 
      /// the chance to make an undoable copy of itself. Spected the prop-update-level in the 
      /// eventArgs, the AECElement can decide, what it makes undoable.
      /// </summary>
      /// <param name="eventArgs"></param>
      protected override void OnAppliedData(C.AppliedDataEventArgs eventArgs)
      {
         // Material references are rebuilt before any geometry update, so newly built solids and
         // nodes see current material indices.
         base.OnAppliedData (eventArgs);
         SynchronizeMaterialReferences();
         // Without dialog event data the solids are fully rebuilt, but the construction file is
         // not reloaded.
         if (eventArgs == null || eventArgs.EventArgs == null)
            UpdateWindowConstruction(false, true);
         else
         {
            switch (eventArgs.EventArgs.Reason)
            {
               case CG.Base.DialogChangeReason.Subtype_Changed:
                  // A subtype change never reloads the file and rebuilds solids only at medium
                  // update level or above; below that only the height correction in
                  // UpdateWindowConstruction runs.
                  UpdateWindowConstruction(false, eventArgs.EventArgs.UpdateLevel >= Brivelin.CyGUI.Base.CyDialogChangeEventArgs.UpdateLevelMedium);
                  break;
               case CG.Base.DialogChangeReason.File_Changed:
                  // A file change always rebuilds the solids and reloads the construction file
                  // from low update level upward.
                  UpdateWindowConstruction(eventArgs.EventArgs.UpdateLevel >= Brivelin.CyGUI.Base.CyDialogChangeEventArgs.UpdateLevelLow, true);
                  break;
               case CG.Base.DialogChangeReason.Representation_Changed:
                  // Representation and property changes only push materials into an existing
                  // visualization node without rebuilding geometry; any other reason does nothing
                  // beyond the base call and material sync above.
                  SynchronizeVisualizationMaterials();
                  break;
               case CG.Base.DialogChangeReason.Properties_Changed:
                  SynchronizeVisualizationMaterials();
                  break;
            }
         }
      }

      #region Mutation
      /// <summary>
      /// Returns false for node, segment and face modifications, otherwise true.
      /// </summary>
      /// <param name="modification">The modifing tool locked for this mutable object. (Normally the arrowMutationTool)</param>
      /// <returns>False for node, segment and face modifications, otherwise true.</returns>
      public override bool IsMutableBy(C.Modifications modification)
      {
         // A modification mask containing any one of these four flags is refused, even if it also
         // contains allowed flags.
         if (CU.FlagSet.AnyFlagsSet(modification,
            C.Modifications.NodeMoveMod |
            C.Modifications.SegmentMoveMod |
            C.Modifications.SegmentRotMod |
            C.Modifications.FaceMoveMod))
               return false;

         return true;
      }

      /// <summary>
      /// GetMutationConstraint forwards request to the ConstructionalElement contruction,
      /// and request tool to create MutationArgs for transformation flags
      /// </summary>
      /// <param name="tool">Sending tool</param>
      /// <param name="modification">Current mode of the tool for the request.</param>
      /// <returns>A wall element constraint when the parent is a wall, otherwise the base constraint.</returns>
      public override C.Tools.ToolConstraint GetMutationConstraint(C.Tools.Tool tool, C.Modifications modification)
      {
         if (Parent != null)
         {
            if (Parent is BaseWall)
            {
               // A wall parent gets a wall-specific constraint; no parent or any other parent type
               // falls back to the base constraint.
               return new CAW.WallElementToolConstraint(tool, this, Parent as BaseWall);
            }
         }

         return base.GetMutationConstraint(tool, modification);
      }
      #endregion

      #region BaseAECElement Methods
      /// <summary>
      /// Creates a copy of the BaseWindowConstruction object with a new guid.
      /// </summary>
      /// <returns>the copy as BaseWindowConstruction object</returns>
      public override object Clone()
      {
         // Unlike CloneUndo, Clone gives the copy a new GUID and retags its solid node with it, so
         // the copy is a separate object.
         BaseWindowConstruction aewindow = new BaseWindowConstruction(this);
         
         aewindow.objectGuid = Guid.NewGuid();

         if (aewindow.solidObject != null)
            aewindow.solidObject.GUID = aewindow.objectGuid;

         return aewindow;
      }
     
      /// <summary>
      /// Creates a copy of the BaseWindowConstruction object for undo operations.
      /// </summary>
      /// <returns></returns>
      public override object CloneUndo()
      {
         // Keeps the source GUID, since the clone constructor copies it and nothing here replaces
         // it.
         return new BaseWindowConstruction(this);
      }
      #endregion

      #region IBaseObject
      /// <summary>
      /// Returns the type name in the asked UI corresponding language.
      /// </summary>
      /// <param name="nameCase">Asks for UI corresponding short or long type name.</param>
      /// <returns>The type name in the UI corresponding language if supported.</returns>
      public override String GetTypeName(CGB.TypeNameCase nameCase)
      {
         // Lower, capitalized and upper cases use this class's resource strings; any other case is
         // left to the base class.
         switch (nameCase)
         {
            case CGB.TypeNameCase.Lower:
               return ResourceHelper.GetString("strWindow");
            case CGB.TypeNameCase.Capitalized:
               return ResourceHelper.GetString("strBaseWindow");
            case CGB.TypeNameCase.Upper:
               return ResourceHelper.GetString("strBASEWindow");
            default:
               return base.GetTypeName(nameCase);
         }
      }
      #endregion

      #region ICyDialogProperties
      ///<summary>
      ///Add the subpages of the common dialog in the list.
      ///This function also sends the current dialog data to the DialogPage objects.
      ///</summary>
      /// <param name="args">CyDialogBaseArgs with page dialog and page section names</param>
      public override IList PreparePageDialog(CG.Base.CyDialogPageArgs args)
      {
         // With null arguments no pages are prepared and null is returned.
         if (args == null)
            return null;

         IList temporaryPages = AddDialogPages(args);
         // Set after the pages are added, so the page dialog's preview handling applies to the
         // pages just created.
         args.PageDialog.PreviewEventHandling = CG.Base.PageEventHandlingType.InputData;
         return temporaryPages;
      }
      #endregion

      public override CV.ISceneNode CreateVisualizationObject()
      {
         // A fresh visualization always starts from a full solid rebuild without reloading the
         // construction file.
         UpdateWindowConstruction(false,true);
         return GetVisualizationObject();
      }

      /// <summary>
      /// Getter for the visualization object. If none exists, a group node holding the solid object is created.
      /// <seealso cref="C.Displayable.GetVisualizationObject"/>
      /// </summary>
      /// <returns></returns>
      public override CV.ISceneNode GetVisualizationObject()
      {
         // The group node is created lazily; while no solid exists the method returns null.
         if (visualizationObject == null)
         {
            if (solidObject == null)
               return visualizationObject;

            visualizationObject = CV.SceneManager.CreateGroupNode();
            visualizationObject.GUID = ObjectGuid;
            if (solidObject != null)
               visualizationObject.AddChild(solidObject);

            visualizationObject.Selectable = true;
            visualizationObject.LockDispose = true;

            // for display properties
            SynchronizeVisualizationMaterials();
            // Sets the solid node's transform to the element transformation.
            UpdateSillMaterial();

         }
         return visualizationObject;
      }

      #region Mesh Methods

      public override void ConstructSolidGeometry()
      {
         mirrorOpeningSolid = false;

         CAOC.WindowConstructionProperties winProps = WindowProps;
         if (winProps != null)
         {
            // The construction computes its geometry only when not yet computed; width and height
            // are copied in first, and UpdateWindowConstruction invalidates it beforehand to force
            // a recompute.
            if (!winProps.Construction.IsComputed)
            {
               winProps.Construction.Width = winProps.Width;
               winProps.Construction.Height = winProps.Height;
               winProps.Construction.ComputeGeometry();
            }
            // The contour is created on demand and refilled from the construction each time.
            if (elementContour == null)
               elementContour = new BaseOpeningElementContour();
            winProps.Construction.UpdateElementContour(elementContour);         
         }

         // The base build runs with the refreshed contour before the solid list is cleared and
         // refilled below.
         base.ConstructSolidGeometry();
            
         // Unlocked so the old solid node can be released along with the visualization.
         if (solidObject != null)
            solidObject.LockDispose = false;
         DisposeVisualizationObject(false);
         
         base.ClearSolidGeometry();
                  
         double frameCenterToWallCenterZDist = 0.0;
         CAO.BaseOpeningProperties openingProps = OpeningProps;
         if (openingProps != null && elementContour != null)
         {
            // Example with parent depth 0.30, contour thickness 0.08 and rabbet depth 0.05: start
            // 0.15-0.08 = 0.07; inside or middle gives 0.07-0.05 = 0.02; outside gives
            // 0.07-(0.05-0.08) = 0.10, i.e. half depth minus rabbet depth. Without opening props
            // or contour the offset stays 0.
            frameCenterToWallCenterZDist = 0.5 * parentDepth - elementContour.ElementThickness;
            switch (openingProps.RabbetType)
            {
               case CAO.RabbetType.Inside:
               case CAO.RabbetType.Middle:
               default:
                  frameCenterToWallCenterZDist -= openingProps.RabbetDepth;
                  break;
               case CAO.RabbetType.Outside:
                  frameCenterToWallCenterZDist -= openingProps.RabbetDepth - elementContour.ElementThickness;
                  break;
            }
         }

         if (winProps != null)
            winProps.Construction.CreateSolids(solids, frameCenterToWallCenterZDist);
         CreateApertureSolid();

         // The base builds a node from the frame and sill solids, which becomes solidObject;
         // visualizationObject is cleared so the next GetVisualizationObject wraps the new node in
         // a new group.
         solidObject = base.GetVisualizationObject();
         visualizationObject = null;

         UpdateSillMaterial();
      }

      #endregion

      #region Properties

      public override double Width
      {
         // Width, Height and Level read and write the window property set directly and assume it
         // exists.
         get { return WindowProps.Width; }
         set { WindowProps.Width = value; }
      }

      public override double Height
      {
         get { return WindowProps.Height; }
         set { WindowProps.Height = value; }
      }

      [CUAttr.AssignablePropertyAttribute(typeof(ResourceHelper), "strOpeningProps")]
      public override CAO.BaseOpeningProperties OpeningProps
      {
         get { return base.OpeningProps; }
      }

      public override CAO.OpeningObjectProperties OpeningObjectProps
      {
         get { return objectProps.GetTypedObject(typeof(CAO.BaseWindowProperties)) as CAO.OpeningObjectProperties; }
      }

      public override void OnReconstructSolidGeometry()
      {
         // Skipped once the reconstruction flag is set; otherwise parent data and material
         // references are refreshed before the base reconstruction.
         if (reconstructedSolidGeometry)
            return;

         OnParentChanged();
         SynchronizeMaterialReferences();

         base.OnReconstructSolidGeometry();
      }

      public override void OnNewStoryInserted(A.Model.BStory story, double offset)
      {
         // Makes sure the visualization node exists before the base handles the inserted story.
         visualizationObject = GetVisualizationObject();
         base.OnNewStoryInserted(story, offset);
      }

      public override double Level
      {
         // The element level is the window's parapet height.
         get { return WindowProps.ParapetHeight; }
         set { WindowProps.ParapetHeight = value; }
      }
      #endregion

      /// <summary>
      /// Triggered when a window specific prop knob is changed.
      /// </summary>
      public void UpdateWindowConstruction(Boolean loadConstructionFile,
                                           Boolean constructSolidGeometry)
      {
         CAOC.WindowConstructionProperties winProps = WindowProps;
         if (winProps == null)
            return;

         if (this.Foil != null)
         {
            // Computes the window bottom above the foil's working plane. Example: translation z
            // 3.5, height 1.2, plane z 2.5 gives 3.5-0.6-2.5 = 0.4; with Level 0.9 the window
            // moves up 0.5, so its bottom sits 0.9 above the plane.
            double levelCorrection = transformation.ExtractTranslate().z - 0.5 * Height - this.Foil.WorkingPlane.PlanePoint.z;
            if (!CM.Util.NearEqual(levelCorrection, Level))
               transformation.Move(0.0, 0.0, Level - levelCorrection);
         }

         // The file is loaded before geometry is built, so the rebuild uses the newly loaded
         // construction.
         if(loadConstructionFile)
            winProps.LoadConstructionFile(false);

         if (constructSolidGeometry)
         {
            // Invalidating makes ConstructSolidGeometry recompute the construction geometry
            // instead of reusing it.
            winProps.Construction.Invalidate();
            ConstructSolidGeometry();
         }
      }

      public override CCV2D.V2DObjectList CreateDefaultTopViewRepresentation(CM.Geo3D.Poly3 topViewPoly)
      {
         CCV2D.V2DObjectList result = new CCV2D.V2DObjectList();

         CAO.BaseOpeningProperties openingProps = OpeningProps;

         CAO.WindowRepresentationProperties winRepProps = WindowRepresentationProps;
         // A missing representation set or the None type yields an empty list.
         if (winRepProps == null || winRepProps.DefaultRepresentationType == CAO.WindowRepresentationProperties.WindowRepresentationType.None)
            return result;

         CMG2D.Poly2 cutPoly = null;
         // Clipping against the top-view polygon is needed only with mitres on either side or a
         // rabbet other than inside; otherwise lines span the full width unclipped.
         if (openingProps != null && 
            (openingProps.MitreInfoLeft != null || 
            openingProps.MitreInfoRight != null || 
            openingProps.RabbetType != CAO.RabbetType.Inside))
            cutPoly = new CMG2D.Poly2(topViewPoly);

         if (winRepProps.DefaultRepresentationType == CAO.WindowRepresentationProperties.WindowRepresentationType.SingleLine)
         {
            // Single line along the x axis centred on the origin; width 1.0 gives (-0.5,0) to
            // (0.5,0).
            CMG2D.Line2 line2d = new CMG2D.Line2(-0.5 * Width, 0.0, 0.5 * Width, 0.0);

            // do we have to cut it with topViewPoly ?
            if (cutPoly != null)
            {
               // The line is lengthened at both ends before clipping so the kept piece can reach
               // the polygon edges; only the first clipped piece is used, and if clipping returns
               // none the lengthened line stays.
               line2d.Extend(1.0, 1.0);
               
               CMCol.Line2List clippedLines = cutPoly.CreateClippedLines(line2d, true);
               if (clippedLines.Count > 0)
                  line2d.CopyValuesFrom(clippedLines[0]);
            }

            // create visualization line object
            CCV2D.V2DLine line = CCV2D.V2DLine.CreateFromLine(line2d, winRepProps.TopViewLineProps, 
               C.V2D.V2DObjectBehaviorFlags.Highlightable | C.V2D.V2DObjectBehaviorFlags.Selectable);
            result.Add(line);
         }
         else // DoubleLine and DoubleLineWithJambs
         {
            // Two parallel lines at half the line distance on either side; line distance 0.1 puts
            // them at y = -0.05 and y = 0.05.
            CMG2D.Line2 line1 = new CMG2D.Line2(-0.5 * Width, -0.5 * winRepProps.LineDistance, 0.5 * Width, -0.5 * winRepProps.LineDistance);
            CMG2D.Line2 line2 = new CMG2D.Line2(-0.5 * Width, 0.5 * winRepProps.LineDistance, 0.5 * Width, 0.5 * winRepProps.LineDistance);

            // do we have to cut it with topViewPoly ?
            if (cutPoly != null)
            {
               line1.Extend(1.0, 1.0);
               line2.Extend(1.0, 1.0);
               
               // Each line is clipped separately and keeps only its first clipped piece.
               CMCol.Line2List clippedLines1 = cutPoly.CreateClippedLines(line1, true);
               if (clippedLines1.Count > 0)
                  line1.CopyValuesFrom(clippedLines1[0]);

               CMCol.Line2List clippedLines2 = cutPoly.CreateClippedLines(line2, true);
               if (clippedLines2.Count > 0)
                  line2.CopyValuesFrom(clippedLines2[0]);
            }

            // create visualizationobject 2d Lines
            CCV2D.V2DLine cvLine1 = CCV2D.V2DLine.CreateFromLine(line2,
               winRepProps.TopViewLineProps, C.V2D.V2DObjectBehaviorFlags.Highlightable | C.V2D.V2DObjectBehaviorFlags.Selectable);
            // The second line is added before the first, so the list holds the positive-y line
            // first.
            result.Add(cvLine1);

            CCV2D.V2DLine cvLine2 = CCV2D.V2DLine.CreateFromLine(line1,  
               winRepProps.TopViewLineProps, C.V2D.V2DObjectBehaviorFlags.Highlightable | C.V2D.V2DObjectBehaviorFlags.Selectable);
            result.Add(cvLine2);
         }

         // Jambs are cross lines set in by the jamb width from each window end, spanning between
         // the two lines; width 1.0 and jamb width 0.06 place them at x = -0.44 and 0.44. They use
         // the full width, not the clipped lines.
         if (winRepProps.DefaultRepresentationType == CAO.WindowRepresentationProperties.WindowRepresentationType.DoubleLineWithJambs)
         {
            CCV2D.V2DLine jamb1 = CCV2D.V2DLine.CreateFromLine(
               new CMG2D.Line2(-0.5 * Width + winRepProps.JambWidth, -0.5 * winRepProps.LineDistance, -0.5 * Width + winRepProps.JambWidth, 0.5 * winRepProps.LineDistance),
               winRepProps.TopViewLineProps, C.V2D.V2DObjectBehaviorFlags.Highlightable | C.V2D.V2DObjectBehaviorFlags.Selectable);
            result.Add(jamb1);

            CCV2D.V2DLine jamb2 = CCV2D.V2DLine.CreateFromLine(
               new CMG2D.Line2(0.5 * Width - winRepProps.JambWidth, -0.5 * winRepProps.LineDistance, 0.5 * Width - winRepProps.JambWidth, 0.5 * winRepProps.LineDistance),
               winRepProps.TopViewLineProps, C.V2D.V2DObjectBehaviorFlags.Highlightable | C.V2D.V2DObjectBehaviorFlags.Selectable);
            result.Add(jamb2);
         }

         return result;
      }

      #region internal construction methods

      void UpdateSillMaterial()
      {
         // Applies the element transformation to the solid node, if one exists.
         if(solidObject != null)
            solidObject.TransformControl.SetTransform(transformation);
      }

      ///<summary>
      ///Update visualizationMaterials list.
      ///</summary>
      void SynchronizeMaterialReferences()
      {
         CAOC.WindowConstructionProperties winProps = WindowProps;
         CAO.SillProperties sillProps = SillProps;
         // The list is rebuilt from scratch, window materials first and sill materials after, so
         // sill indices come after the window ones.
         visualizationMaterials.Clear();

         if (winProps != null)
         {
            winProps.Materials.ResetVisuMaterialIndices();
            winProps.Materials.UpdateVisuMaterials(visualizationMaterials);
         }

         // Sill indices are refreshed only when both sill materials exist; otherwise the previous
         // values stay.
         if (sillProps != null && sillProps.InsideMaterial != null && sillProps.OutsideMaterial != null)
         {
            sillProps.InsideMaterial.ResetVisuMaterialIndex();
            sillProps.OutsideMaterial.ResetVisuMaterialIndex();
            sillProps.Materials.UpdateVisuMaterials(visualizationMaterials);

            this.sillInsideMatID = sillProps.InsideMaterial.VisuMaterialIndex;
            this.sillOutsideMatID = sillProps.OutsideMaterial.VisuMaterialIndex;
         }
      }

      ///<summary>
      ///Update material references of the visualization object, if there is one.
      ///</summary>
      void SynchronizeVisualizationMaterials()
      {
         if (visualizationObject == null)
            return;

         SynchronizeMaterialReferences(visualizationObject);
      }

      ///<summary>
      ///Update visualization material reference inside given nodes and their children.
      ///</summary>
      ///<param name="node">Root scene node</param>
      void SynchronizeMaterialReferences(CV.ISceneNode node)
      {
         if (node == null)
            return;

         CAOC.WindowConstructionProperties winProps = WindowProps;
         CAO.SillProperties sillProps = SillProps;
         // The node's solid material index selects the material; negative or out-of-range indices
         // leave the node unchanged.
         int mind = node.SolidMaterialIndex;
         if (mind >= 0)
         {
            if (mind < visualizationMaterials.Count)
            {
               node.Material.CopyFrom(visualizationMaterials[mind], false);

               // Sill indices are checked first, so a sill material gets the sill texture
               // transform instead of a window one.
               if (mind == this.sillInsideMatID)
               {
                  if (sillProps != null)
                     node.TextureTransform.CopyValuesFrom(SillProps.Inside.TextureTransform);
               }
               else if (mind == this.sillOutsideMatID)
               {
                  if (sillProps != null)
                     node.TextureTransform.CopyValuesFrom(SillProps.Outside.TextureTransform);
               }
               else if (winProps != null)
               {
                  // Window texture transforms are indexed by the same material index; beyond their
                  // count the node keeps its texture transform.
                  if (mind < winProps.TexTransformations.Count)
                     node.TextureTransform.CopyValuesFrom(winProps.TexTransformations[mind]);
               }
            }
         }
         
         // Recurses depth-first so every descendant of the root node gets the same treatment.
         for (int i = 0; i < node.ChildCount; ++i)
            SynchronizeMaterialReferences(node.GetChild(i));
      }

      private void CreateApertureSolid()
      {
         CAO.BaseOpeningProperties openingProps = OpeningProps;
         CAO.SillProperties sillProps = SillProps;
         // No sill solids are made unless opening properties, sill properties and a contour all
         // exist.
         if (openingProps == null || sillProps == null || elementContour == null)
            return;

         sillProps.CreateSolids(solids, this, openingProps, elementContour, this.sillInsideMatID, this.sillOutsideMatID);
      }
      #endregion
   }
}
