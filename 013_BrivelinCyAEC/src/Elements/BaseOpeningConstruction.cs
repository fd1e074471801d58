/*
 * Abstract base for opening constructions that adds a 3D insertion step on top of BaseOpening.
 * Subclasses must supply representation properties and a default top-view drawing. Every
 * constructor, including the serialization one, only forwards to the matching BaseOpening
 * constructor.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Elements
{
    [Serializable()]
	public abstract class BaseOpeningConstruction : BaseOpening
	{
		public abstract OpeningRepresentationProperties RepresentationProps { get; }
        /// <summary>
        /// Fetches the scene node and skips it when it is null or its world bounds are empty.
        /// Otherwise it copies the current selection and highlight state onto the node before
        /// handing it to the view manager.
        /// </summary>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
            ISceneNode sceneNode = GetVisualizationObject();
            if (sceneNode == null || sceneNode.WorldBounds.Empty) return; // wholly outside of zone?
            sceneNode.Selected = objectSelected;
            sceneNode.Highlighted = objectHighlighted;
            viewMan.InsertVisualizationObject(this, sceneNode);
        }
        public abstract V2DObjectList CreateDefaultTopViewRepresentation(Poly3 topViewPoly);

        public BaseOpeningConstruction(Document doc, BaseOpeningElementContour contour, Transform3D transformation, Vector3 referenceNormal)
			: base(doc, contour, transformation, referenceNormal)
		{
		}

        public BaseOpeningConstruction(Document doc, Collections.BaseOpeningContourList contours, Transform3D transformation, Vector3 referenceNormal)
            : base(doc, contours, transformation, referenceNormal)
        {
        }
        public BaseOpeningConstruction(BaseOpeningConstruction source): base(source)
        {
        }

        protected BaseOpeningConstruction(SerializationInfo info, StreamingContext context): base(info, context)
        {
        }
    }
	
}
