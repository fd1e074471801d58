/*
 * Models a trim cut on beams that owns one BeamTrimCutProperties object and has no solids of its
 * own, so every rebuild only clears old visuals and geometry. Clone and CloneUndo both copy
 * through the copy constructor. A static check tells a tool whether it may run. It accepts a
 * selection holding an object whose type is exactly BaseBeamArea. With nothing selected, it waits
 * for input when the show-elements tool is set to that type or a working document holds a beam
 * area that CanProcessWallElement accepts; otherwise it cancels the tool.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyAEC.Elements;
using Brivelin.CyMath;

using Brivelin.AECPlus.Elements;
using Brivelin.AECPlus.Elements.Common;

namespace Brivelin.AECPlus.Elements.Beams
{
    public class BaseBeamTrimCut : AECElement
    {
        #region Construction / Destruction
        /// <summary>
        /// Passes no document to the base; the properties join objectProps before the geometry is
        /// cleared.
        /// </summary>
        public BaseBeamTrimCut(BeamTrimCutProperties props)
            : base((Document)null)
        {
            int propIndex = objectProps.Add(props);
            ConstructSolidGeometry();
        }

        public BaseBeamTrimCut(Document doc, BeamTrimCutProperties props)
            : base(doc)
        {
            int propIndex = objectProps.Add(props);
            ConstructSolidGeometry();
        }
        #endregion

        #region Copy / Clone

        public BaseBeamTrimCut(BaseBeamTrimCut source)
            : base(source)
        {
        }

        public override object Clone()
        {
            // Clone and CloneUndo both go through the copy constructor; this class adds no fields
            // of its own to copy.
            return new BaseBeamTrimCut(this);
        }
        #endregion

        #region Serialization
        #endregion
        /// <summary>
        /// OnAppliedData
        /// </summary>
        /// <param name="eventArgs"></param>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);

            // The geometry is rebuilt only when no inner event args came along; applied data that
            // carries EventArgs leaves the geometry as it is.
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                ConstructSolidGeometry();
            }
        }

        /// <summary>
        /// CloneUndo
        /// </summary>
        /// <returns></returns>
        public override object CloneUndo()
        {
            return new BaseBeamTrimCut(this);
        }

        /// <summary>
        /// GetTypeName
        /// </summary>
        /// <param name="nameCase"></param>
        /// <returns></returns>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                // Any case other than Long falls through to Short, and both read the same resource
                // key, so every name case yields the same text.
                default:
                case TypeNameCase.Short:
                    return ResourceHelper.GetString("Beam.BeamTrimCut");

                case TypeNameCase.Long:
                    return ResourceHelper.GetString("Beam.BeamTrimCut");
            }
        }

        /// <summary>
        /// ConstructSolidGeometry
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            // Trim cut has no solids of its own; this only clears old visuals and geometry.
            if (visualizationObject != null)
                DisposeVisualizationObject(false);

            ClearSolidGeometry();
        }

        #region checking wall element 
        /// <summary>
        /// checks if the selected objects can be processed.
        /// </summary>
        /// <param name="toolObj">tool object</param>
        /// <returns>whether the selected objects can be processed or not</returns>
        public static ToolCheckSelectionResult CheckProcessElements(Tool toolObj)
        {
            if (toolObj == null)
            {
                throw new BaseArgumentNullException("toolObj");
            }
            else
            {
                // Matching compares exact types, so an object of a class derived from BaseBeamArea
                // does not count.
                Type typ = typeof(BaseBeamArea);
                if (toolObj.SelectedObjects.Count > 0)
                {
                    foreach (BaseObject item in toolObj.SelectedObjects)
                    {
                        // Null entries are skipped and the first match accepts. A non-empty
                        // selection without a match goes straight to CancelTool: for example, two
                        // selected walls cancel the tool without any document being scanned.
                        if (item != null && typ.Equals(item.GetType()))
                            return ToolCheckSelectionResult.SelectionAccepted;
                    }
                }
                else
                {
                    // Only reached on an empty selection; a show-elements tool already set to
                    // BaseBeamArea means the selection will be accepted.
                    CyAEC.Tools.ShowElementsTool hideTool = toolObj.Environment.GetTool(typeof(CyAEC.Tools.ShowElementsTool)) as CyAEC.Tools.ShowElementsTool;
                    if (hideTool != null && hideTool.BaseObjectType != null && typ.Equals(hideTool.BaseObjectType))
                    {
                        return ToolCheckSelectionResult.SelectionWillBeAccepted;
                    }
                    // Otherwise each working document is scanned, and the first one with a beam
                    // area to process is enough.
                    List<Document> documentList = toolObj.GetAllWorkingDocuments();

                    foreach (Document doc in documentList)
                    {
                        if (HasElementsToProcess(doc))
                        {
                            return ToolCheckSelectionResult.SelectionWillBeAccepted;
                        }
                    }
                }

                // Reached when a non-empty selection holds no beam area, or when nothing is
                // selected and no document holds a beam area to process.
                return ToolCheckSelectionResult.CancelTool;
            }
        }

        /// <summary>
        /// HasElementsToProcess
        /// </summary>
        /// <param name="document"></param>
        /// <returns></returns>
        public static bool HasElementsToProcess(Document document)
        {
            if (document == null)
            {
                throw new BaseArgumentNullException("document");
            }
            else
            {
                // Scans every beam area in the document and stops at the first one that can be
                // processed.
                using (BaseObjectInformation info = document.GetKinds(typeof(BaseBeamArea)))
                {
                    foreach (BaseObject item in info.BaseObjects)
                    {
                        // The as-cast hands null to the check for any object that is not a
                        // BaseBeamArea.
                        if (CanProcessWallElement(item as BaseBeamArea))
                            return true;
                    }
                }

                return false;
            }
        }

        /// <summary>
        /// Checks whether an element data can be processed or not
        /// </summary>
        /// <param name="element">Element to check</param>
        /// <returns>Wether the Element can be processed or not</returns>
        public static bool CanProcessWallElement(BaseBeamArea element)
        {
            return true;
        }
        #endregion
    }
}
