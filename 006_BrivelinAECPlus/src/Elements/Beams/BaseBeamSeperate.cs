/*
 * Defines a document element that carries BeamSeperateProperties and shows the separated beam
 * pieces as its solids. It also holds the static routine that performs an interactive beam
 * separation. CutObjects opens the element's dialog, has the properties cut the beams if no pieces
 * are buffered yet, and groups the pieces by the element they came from. It then records undo
 * entries, takes the affected trees out of the document, rewires the pieces into them and inserts
 * the trees again. ConstructSolidGeometry and SeperateProps both read the properties object stored
 * in objectProps.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;

using Brivelin.CyCore;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Tools;

using Brivelin.CyAEC.Elements;


using Brivelin.AECPlus.Elements.Common;

namespace Brivelin.AECPlus.Elements.Beams
{
	/// <summary>
	/// 
	/// </summary>
	public class BaseBeamSeperate : AECElement
	{
		#region Construction / Destruction

		/// <summary>
		/// Without a document the element builds its solids at once, so the properties'
		/// ObjectsBuffer is read during construction; the document constructor below doesn't build
		/// them.
		/// </summary>
		public BaseBeamSeperate(BeamSeperateProperties props)
			: base((Document)null)
		{
			// SeperateProps finds the properties again in objectProps by their type; the returned
			// index isn't used.
			int propIndex = objectProps.Add(props);

			ConstructSolidGeometry();

		}

		public BaseBeamSeperate(Document doc, BeamSeperateProperties props)
			: base(doc)
		{
			int propIndex = objectProps.Add(props);
		}
        #endregion

        #region Copy / Clone

        public BaseBeamSeperate(BaseBeamSeperate source)
            :base(source)
        {
        }

        /// <summary>
        /// Clone and CloneUndo both go through the copy constructor, which hands everything to the
        /// base class.
        /// </summary>
        public override object Clone()
        {
            return new BaseBeamSeperate(this);
        }

        #endregion

        #region Serialization

        #endregion

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			// Solids are rebuilt only when no event or no inner event arguments came with the
			// apply; otherwise only the base handling runs.
			if (eventArgs == null || eventArgs.EventArgs == null)
			{
                                ConstructSolidGeometry();
			}
		}

		public override object CloneUndo()
		{
			return new BaseBeamSeperate(this);
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
			// Every name case, including any unlisted one through default, gives the same resource
			// string.
			default:
			case TypeNameCase.Short:
			case TypeNameCase.Long:
				return ResourceHelper.GetString("BeamSeperate");
			}
		}		

		/// <summary>
		/// The current visualization is disposed before the solids change. The solid list is then
		/// refilled: each buffered piece's new element builds its own geometry and its Solids are
		/// appended, so an empty buffer leaves the element with no solids.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			if (visualizationObject != null)
				DisposeVisualizationObject(false);

			ClearSolidGeometry();
			
			foreach (SeperatedNcBeam beam in this.SeperateProps.ObjectsBuffer)
			{
			    beam.theNewElement.ConstructSolidGeometry();
			    this.Solids.AddRange(beam.theNewElement.Solids);
			}
		}

        public static void CutObjects(Tool theTool, BeamSeperateProperties properties)
        {
            Document d = theTool.Document;
            // The flag returned here decides in the finally block whether the view managers are
            // enabled again.
            bool viewManEnabled = d.DisableAllViewMans(ViewManEnableToggleFlags.None);
            try
            {
                BaseBeamSeperate objeven = new BaseBeamSeperate(d, properties);
                if (DialogResult.OK == objeven.ShowDialog(Brivelin.CyCore.Application.MDIParent as IWin32Window))
                {
                    BeamSeperateProperties ownProps = objeven.SeperateProps;
                    // Work starts only after an OK dialog with at least one object chosen; pieces
                    // already in the buffer are used as they are instead of cutting again.
                    if (ownProps.Objects.Count > 0)
                    {
                        if (ownProps.ObjectsBuffer.Count < 1)
                        {
                            ownProps.CutBeams();
                        }
                        if (ownProps.ObjectsBuffer.Count > 0)
                        {
                            // Groups pieces by source element, matched against the first piece of
                            // each group. Example: pieces A1 and A2 from X and B1 from Y give two
                            // groups, [A1, A2] and [B1], in ObjectsBuffer order.
                            List<TempPlateArrangement> listNewBarsArrangement = new List<TempPlateArrangement>();
                            foreach (SeperatedNcBeam newBeamsItem in ownProps.ObjectsBuffer)
                            {
                                TempPlateArrangement sameBarArr = null;
                                foreach (TempPlateArrangement tempPlateArrangement in listNewBarsArrangement)
                                {
                                    if (tempPlateArrangement.theBarArr[0].theSeperatedElement.Equals(newBeamsItem.theSeperatedElement))
                                    {
                                        tempPlateArrangement.theBarArr.Add(newBeamsItem);
                                        sameBarArr = tempPlateArrangement;
                                    }
                                }
                                if (sameBarArr == null)
                                {
                                    sameBarArr = new TempPlateArrangement();
                                    sameBarArr.theBarArr.Add(newBeamsItem);
                                    listNewBarsArrangement.Add(sameBarArr);
                                }
                            }

                            string undoroot = ResourceHelper.GetString("BeamSeperate") + "tempremoved";
                            // The first entry records each source element once, as Changed, before
                            // anything is modified; its AECElementList then drives removing the
                            // root trees of those elements from the document.
                            TreeUndoEntry tuSeperatedElements = new TreeUndoEntry(d, UndoManager.UndoType.Changed, undoroot);
                            foreach (TempPlateArrangement barArrangement in listNewBarsArrangement)
                            {
                                if (barArrangement.theBarArr.Count > 0)
                                {
                                    tuSeperatedElements.AddUndoElement(barArrangement.theBarArr[0].theSeperatedElement);
                                }
                            }
                            tuSeperatedElements.CloseEntry();
                            foreach (AECElement aecTree in tuSeperatedElements.AECElementList)
                            {
                                AECElement aecRootEle = aecTree.GetRoot();
                                if (aecRootEle != null)
                                {
                                    aecRootEle.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
                                }
                            }

                            //add undo
                            undoroot = ResourceHelper.GetString("BeamSeperate") + "tempremovedplus";
                            // Only groups with more than one piece whose source is a tree root are
                            // recorded here; their pieces after the first are later inserted as
                            // trees through this entry's list.
                            TreeUndoEntry tuAddedElements = new TreeUndoEntry(d, UndoManager.UndoType.Deleted, undoroot);
                            foreach (TempPlateArrangement plateArrangement in listNewBarsArrangement)
                            {
                                if (plateArrangement.theBarArr.Count > 1)
                                {
                                    if (plateArrangement.theBarArr[0].theSeperatedElement.IsRootOfTree)
                                    {
                                        for (int rIdx = 1; rIdx < plateArrangement.theBarArr.Count; rIdx++)
                                        {
                                            tuAddedElements.AddUndoElement(plateArrangement.theBarArr[rIdx].theNewElement);
                                        }
                                    }
                                }
                            }
                            tuAddedElements.CloseEntry();

                            foreach (TempPlateArrangement plateArr in listNewBarsArrangement)
                            {
                                for (int tplateIdx = 0; tplateIdx < plateArr.theBarArr.Count; tplateIdx++)
                                {
                                    SeperatedNcBeam spc = plateArr.theBarArr[tplateIdx];
                                    AECNcNodeElement newNcItem = spc.theSeperatedElement as AECNcNodeElement;
                                    // The first piece of a group doesn't enter the document
                                    // itself: its bough goes into a fresh NcTree and is given to
                                    // the source element, which rebuilds its solids, so the source
                                    // keeps its place with the cut geometry.
                                    if (tplateIdx == 0)
                                    {
									    NcTree nctree = new NcTree();
                                        newNcItem.Bough = nctree.Root.InsertBough(spc.theNewElement.Bough);
                                        newNcItem.ConstructSolidGeometry();
                                    }
                                    else
                                    {
                                        // Later pieces become children of the source's parent when
                                        // there is one; newNcItem then points at the piece so the
                                        // flags below land on it.
                                        if (newNcItem.Parent != null)
                                        {
                                            int childIdx = newNcItem.Parent.AddChildElement(spc.theNewElement, false);
                                        }
                                        newNcItem = spc.theNewElement;
                                    }
                                    // Each resulting element, and the BaseBeamArea enclosing it if
                                    // any, is marked geometrically manual.
                                    newNcItem.SetManuel(ComponentManuelFlags.geometrical);
                                    BaseBeamArea wall1 = newNcItem.FindParent(typeof(BaseBeamArea)) as BaseBeamArea;
                                    if (wall1 != null)
                                    {
                                        wall1.SetManuel(ComponentManuelFlags.geometrical);
                                    }
                                }
                            }

                            // Trees go back only after all rewiring, from the roots recorded in
                            // both undo entries, onto the tool's foil.
                            foreach (AECElement aecTree in tuSeperatedElements.AECElementList)
                            {
                                AECElement aecRootEle = aecTree.GetRoot();
                                if (aecRootEle != null)
                                {
                                    aecRootEle.InsertTreeToDocument(TreeArgs.defaultTreeArgs, theTool.Foil, true);
                                }
                            }
                            foreach (AECElement aecTree in tuAddedElements.AECElementList)
                            {
                                AECElement aecRootEle = aecTree.GetRoot();
                                if (aecRootEle != null)
                                {
                                    aecRootEle.InsertTreeToDocument(TreeArgs.defaultTreeArgs, theTool.Foil, true);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // A failure is logged with its stack trace and not rethrown; the finally block
                // still runs.
                Logging.Log(null, e.StackTrace, LoggingType.Error);
            }
            finally
            {
                if (viewManEnabled)
                    d.EnableAllViewMans(true);
            }
        }

        public BeamSeperateProperties SeperateProps
        {
            // The as cast gives null when the stored entry isn't a BeamSeperateProperties.
            get { return this.objectProps.GetTypedObject(typeof(BeamSeperateProperties)) as BeamSeperateProperties; }
        }
    }

    /// <summary>
    /// Pieces cut from one source element; the first entry identifies the group and takes over the
    /// source's geometry.
    /// </summary>
    internal class TempPlateArrangement
    {
        public List<SeperatedNcBeam> theBarArr = new List<SeperatedNcBeam>();
    }

    /// <summary>
    /// Pairs a cut piece (theNewElement) with the element it was cut from (theSeperatedElement).
    /// </summary>
    public class SeperatedNcBeam
    {
        public AECNcNodeElement theNewElement;
        public AECElement theSeperatedElement;

        public SeperatedNcBeam(AECNcNodeElement theNewElement, AECElement theSeperatedElement)
        {
            this.theNewElement = theNewElement;
            this.theSeperatedElement = theSeperatedElement;
        }
    }
}
