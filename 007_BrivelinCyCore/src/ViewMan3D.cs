using System;
using System.Runtime.Serialization;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore
{
    /// <summary>
    /// The view manager of the 3D views. Each base object inserts its scene node through
    /// InsertVisualizationObject (from its Insert3DRep); the manager keeps one node per object and
    /// puts it into the scene of every 3D view map it manages.
    /// </summary>
    [Serializable()]
    public class ViewMan3D : ViewManGeo
    {
        /// <summary>
        /// The scene node of each represented base object.
        /// </summary>
        [NonSerialized]
        protected BaseObjectISceneNodeDictionary baseObjSceneNodeDict = new BaseObjectISceneNodeDictionary();

        public ViewMan3D(Document doc) : base(doc)
        {
        }

        public ViewMan3D(ViewMan3D source) : base(source)
        {
        }

        protected ViewMan3D(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            baseObjSceneNodeDict = new BaseObjectISceneNodeDictionary();
        }

        /// <summary>
        /// Inserts the 3D representation of a visible object.
        /// </summary>
        public override void InsertRepresentation(BaseObject baseObject)
        {
            if (IsObjectVisible(baseObject))
                baseObject.Insert3DRep(this);
        }

        /// <summary>
        /// Takes the scene node of a base object and shows it in all 3D view maps. A node the
        /// object had before is replaced.
        /// </summary>
        public virtual void InsertVisualizationObject(BaseObject baseObject, ISceneNode visuObject)
        {
            if (baseObject == null || visuObject == null)
                return;
            ISceneNode old = baseObjSceneNodeDict[baseObject];
            if (old != null && old != visuObject)
                RemoveBaseObject(baseObject, false);
            baseObjSceneNodeDict[baseObject] = visuObject;
            foreach (object item in this)
            {
                ViewMap3D viewMap = item as ViewMap3D;
                if (viewMap != null)
                    viewMap.AddVisuObject(visuObject);
            }
        }

        /// <summary>
        /// Removes the scene node of a base object from all 3D view maps.
        /// </summary>
        public override void RemoveBaseObject(BaseObject baseObject, bool updateOnly)
        {
            ISceneNode node = baseObjSceneNodeDict[baseObject];
            if (node == null)
                return;
            baseObjSceneNodeDict.Remove(baseObject);
            foreach (object item in this)
            {
                ViewMap3D viewMap = item as ViewMap3D;
                if (viewMap != null)
                    viewMap.RemoveVisuObject(node, updateOnly);
            }
        }

        /// <summary>
        /// A copy of the object's scene node for a cursor to draw; null when the object has no
        /// representation here.
        /// </summary>
        public virtual ISceneNode GetCursoringObject(BaseObject baseObject)
        {
            ISceneNode node = baseObjSceneNodeDict[baseObject];
            return node == null ? null : node.Clone(false, false);
        }

        public override void SelectObject(BaseObject baseObject)
        {
            ISceneNode node = baseObjSceneNodeDict[baseObject];
            if (node != null)
                node.Selected = true;
            UpdateAllViews(ViewUpdateReason.InvalidateView, null);
        }

        public override void DeselectObject(BaseObject baseObject)
        {
            ISceneNode node = baseObjSceneNodeDict[baseObject];
            if (node != null)
                node.Selected = false;
            UpdateAllViews(ViewUpdateReason.InvalidateView, null);
        }

        /// <summary>
        /// Disables the graphic updates; true only when the state changed.
        /// </summary>
        public override bool Disable(bool accumulateUpdates)
        {
            if (viewManagerEnabled)
            {
                viewManagerEnabled = false;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Enables the graphic updates again; the views are redrawn on request.
        /// </summary>
        public override void Enable(bool immediateUpdate)
        {
            if (!viewManagerEnabled)
            {
                viewManagerEnabled = true;
                if (immediateUpdate)
                    UpdateAllViews(ViewUpdateReason.InvalidateView, null);
            }
        }

        /// <summary>
        /// Creates a 3D view map on the view; it shows the nodes already represented.
        /// </summary>
        public override IViewMap CreateViewMap(IView view)
        {
            if (view == null)
                throw new BaseArgumentNullException("view");
            ViewMap3D viewMap = new ViewMap3D(view, this);
            foreach (BaseObjectISceneNodePair pair in baseObjSceneNodeDict)
                viewMap.AddVisuObject(pair.Value);
            return viewMap;
        }

        public override object Clone()
        {
            ViewMan3D vm = new ViewMan3D(this);
            // As in ViewMan2D: a clone gets its own id.
            vm.viewManGuid = Guid.NewGuid();
            return vm;
        }
    }
}
