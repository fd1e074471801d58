using System;
using System.Collections.Generic;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyAEC.Elements;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

namespace Brivelin.AECPlus.Elements.Common
{
    //Class TreeUndoEntry is designed to help save a current tree of AECElements so that it can be broken
    //down and restored later in case of an undo

    //Be sure to add any newly created objects to the undo entry before calling .CloseEntry()
    //Also be sure to call AddUndoElement on any parent objects first, since they can deleteAll
    //their children and thus deatch document.  DocUndo sometimes puts in null objects and cannot
    //deal, causing a crash
    //When restoreTreeObjects is not used, the first object added via AddUndoElement MUST be the
    //unique root object, else there will be an ExtentExhausted error.  AddUndoElementList will
    //adequately fix this list for you

    //Be sure to remove any deleted objects from the undo entry before calling .CloseEntry()
    //so that they do not become part of the restored roots

    //If you eliminate an object before restoring multiple root objects, you must restore objects
    //by type restoring the actual instance later, as the type restored may not even be possible
    //to change into the actual object.

    //The type must be complete for restoring AECElements - you cannot eliminate any components
    //Instances for other objects might be necessary to restore
    //See how crossSection is restored if you delete a beam (the FreeFormProfile is handled by
    //restoring the CrossSectionProperties instance as it cannot dynamically restore the
    //instance for the CrossSection type FreeFormProfile)
    //NOTE:  Unique structure within the FreeFormProfile may not be restorable, but FreeFormProfiles
    //are parametric

    public class TreeUndoEntry
    {
        private Brivelin.CyCore.Document docSave = null;
        private bool closed = false;
        private List<BaseObject> undoElementList = new List<BaseObject>();

        /// <summary>
        /// Opens the undo entry at construction. Every element must be added before CloseEntry,
        /// which is what records them.
        /// </summary>
        public TreeUndoEntry (Brivelin.CyCore.Document doc, Brivelin.CyCore.UndoRedo.UndoManager.UndoType undoType, string undoText)
        {
            docSave = doc;
            bool bOpened = docSave.DocUndoManager.OpenEntry (undoType, undoText);
        }

        /// <summary>
        /// The finalizer runs on the finalizer thread at an unknown time and does not close the
        /// entry, so CloseEntry must be called explicitly.
        /// </summary>
        ~TreeUndoEntry ()  //the undo manager must not be touched from the finalizer thread
        {
        }

        //borrowed from AECManager for use
        public void AddUndoElement (Brivelin.CyCore.BaseObject ele)     //must call this with root objects first!
        {
            // parent will automatically add this child when added
            AECElement aecEle = ele as AECElement;
            if (aecEle != null)
            {   // we got the parent, the children will automatically
                AECElement rootEle = aecEle.GetRoot();
                if (rootEle != null)
                {   // we got a root (if a root has been set)
                    if (!this.undoElementList.Contains(rootEle))
                        this.undoElementList.Add(rootEle);
                }
                else
                    this.undoElementList.Add(aecEle);
            }
            else
                this.undoElementList.Add(ele);
        }

        //another borrowed and revised function from AECManager for use
        public void AddUndoElementList (BaseObjectCollList objList)
        {
            // add all elements from list
            foreach (BaseObject bo in objList)
                this.AddUndoElement(bo); 
        }
        

        /// <summary>
        /// Safe to call more than once: elements are handed to the undo manager only on the first
        /// call, and later calls do nothing.
        /// </summary>
        public void CloseEntry()
        {
            if (!closed)
            {
                foreach (BaseObject ael in undoElementList)
                {
                    // The list order is the order the elements are added, so the root objects must
                    // come first.
                    bool bAdded = docSave.DocUndoManager.AddElement(ael);
                }
                docSave.DocUndoManager.CloseEntry();                    //actually closes the tree model manager
            }
            closed = true;
        }

    //Added because of pre-existing tree that cannot be deleted during part of a revit opertion
        public List<AECElement> AECElementList
        {
            get
            {
                List<AECElement> aecEleList = new List<AECElement>();

                foreach (BaseObject bo in undoElementList)
                {
                    AECElement aecEle = bo as AECElement;
                    if (aecEle != null)
                        aecEleList.Add(aecEle);
                }

                return aecEleList;
            }
        }
    }
}
