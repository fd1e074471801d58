/*
 * Holds optional callbacks that are bound to the methods of an AECElement and offers wrapper
 * methods that call them. Each wrapper does nothing, or returns null, when its callback is
 * unbound. The write-only Set properties bind a group of callbacks from a given element, or clear
 * that group when given null. Each setter writes its own fields, so they can be applied in any
 * order. RebuildTree and GetRebuildElement always pass the constructor's parent element as their
 * first argument, which need not be the element the callbacks were bound from.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.UndoRedo;
using Brivelin.MeltaBex;

namespace Brivelin.CyAEC.Elements
{
    /// <summary>
    /// This class encapsulates all the tree transformation delegates to be used by the elements during transformation.
    /// These should be set relative to the element life-cycle stage.
    /// </summary>
    public class TreeMutationDelegates
    {
        /// <summary>
        /// These four callbacks are private and are assigned only through SetRebuildDelegates.
        /// </summary>
        DelegateRemoveTreeFromDocument delegateRemoveTreeFromDocument;
        DelegateInsertTreeToDocument delegateInsertTreeToDocument;
        DelegateRebuildTree delegateRebuildTree;
        DelegateGetRebuildElement delegateGetRebuildElement;
        /// <summary>
        /// These public callbacks can also be assigned directly, but the matching Set property
        /// overwrites any such assignment.
        /// </summary>
        public DelegateAddUndoEntry delegateAddUndoEntry;
        public DelegateUpdateTree delegateUpdateTree;
        public DelegateTransformedTree delegateTransformedTree;
        public DelegateGetUpdateData delegateGetUpdateData;
        /// <summary>
        /// Fixed at construction and passed to the rebuild callbacks, so those callbacks get this
        /// parent rather than the element they were bound from.
        /// </summary>
        AECElement parentElement;

        public TreeMutationDelegates(AECElement parent)
        {
            parentElement = parent;
        }

        /// <summary>
        /// When no callback is bound, no undo entry is recorded and no error is raised.
        /// </summary>
        public void AddUndoEntry(UndoMode undoMode, CyCore.UndoRedo.UndoManager.UndoType undoType)
        {
            if (delegateAddUndoEntry != null)
            {
                delegateAddUndoEntry(undoMode, undoType);
            }
        }

        public void RemoveTreeFromDocument(TreeArgs args)
        {
            if (delegateRemoveTreeFromDocument != null)
            {
                delegateRemoveTreeFromDocument(args);
            }
        }

        public void InsertTreeToDocument(TreeArgs args, BFoil insertFoil)
        {
            if (delegateInsertTreeToDocument != null)
            {
                delegateInsertTreeToDocument(args, insertFoil);
            }
        }

        public void UpdateTree(UndoMode undoMode, object updateData, bool reactive, bool replace, bool sendEvents)
        {
            if (delegateUpdateTree != null)
            {
                delegateUpdateTree(undoMode, updateData, reactive, replace, sendEvents);
            }
        }

        /// <summary>
        /// The parent element is prepended to the data before the call.
        /// </summary>
        public void RebuildTree(object data)
        {
            if (delegateRebuildTree != null)
            {
                delegateRebuildTree(parentElement, data);
            }
        }
        
        public void TransformedTree()
        {
            if (delegateTransformedTree != null)
            {
                delegateTransformedTree();
            }
        }

        /// <summary>
        /// Null is returned both when nothing is bound and when the callback itself returns null,
        /// so a caller cannot tell these cases apart.
        /// </summary>
        public object GetUpdateData(TreeMutationReason reason)
        {
            if (delegateGetUpdateData != null)
            {
                return delegateGetUpdateData(reason);
            }

            return null;
        }

        public object GetRebuildElement(TreeMutationReason reason)
        {
            if (delegateGetRebuildElement != null)
            {
                return delegateGetRebuildElement(parentElement, reason);
            }

            return null;
        }

        /// <summary>
        /// Binds the UpdateTree method of the given element; assigning null unbinds it.
        /// </summary>
        public AECElement SetUpdateDelegates
        {
            set {
                if (value != null)
                {
                    delegateUpdateTree = value.UpdateTree;
                }
                else
                {
                    delegateUpdateTree = null;
                }
            }
        }
        
        /// <summary>
        /// Binds the rebuild, remove and insert callbacks from one element, so a rebuild can look
        /// up, detach and reinsert trees through the same element.
        /// </summary>
        public AECElement SetRebuildDelegates
        {
            set {
                if (value != null)
                {
                    delegateGetRebuildElement = value.GetRebuildElement;
                    delegateRemoveTreeFromDocument = value.RemoveTreeFromDocument;
                    delegateInsertTreeToDocument = value.InsertTreeToDocument;

                    // For an element whose IsTreeElement is false, RebuildTree becomes a no-op,
                    // while the other three callbacks stay bound.
                    if (value.IsTreeElement)
                    {
                        delegateRebuildTree = (value as IAECTreeElement).RebuildTree;
                    }
                    else
                    {
                        delegateRebuildTree = null;
                    }
                }
                else
                {
                    // Null clears all four callbacks together, so none of them stays bound to an
                    // earlier element.
                    delegateGetRebuildElement = null;
                    delegateRemoveTreeFromDocument = null;
                    delegateInsertTreeToDocument = null;
                    delegateRebuildTree = null;
                }
                
            }
        }

        public AECElement SetUndoEntryDelegate
        {
            set {
                if (value != null)
                {
                    delegateAddUndoEntry = value.AddUndoEntry;
                }
                else
                {
                    delegateAddUndoEntry = null;
                }

            }
        }

        public AECElement SetGetUpdateDataDelegate
        {
            set {
                if (value != null)
                {
                    delegateGetUpdateData = value.GetUpdateData;
                }
                else
                {
                    delegateGetUpdateData = null;
                }
            }
        }

        public AECElement SetTransformedTreeDelegate
        {
            set {
                if (value != null)
                {
                    delegateTransformedTree = value.TransformedTree;
                }
                else
                {
                    delegateTransformedTree = null;
                }
            }
        }
    }
}
