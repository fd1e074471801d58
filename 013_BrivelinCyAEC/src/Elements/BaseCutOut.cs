/*
 * Models a cut-out opening in a parent element, sized and placed from its BaseCutOutProperties. It
 * draws only in the top view, as a rectangle plus one edge line, and has no 3D representation. The
 * constructor picks its properties from a list and attaches the parent only long enough to compute
 * its geometry. UpdateCutOut aligns the vertical position with the parent's height or the level,
 * builds the contour once and calls ConstructSolidGeometry. That method applies auto height again
 * before delegating to the base. Dialog changes and solid reconstruction both lead back into
 * UpdateCutOut.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Elements.Wall;

namespace Brivelin.CyAEC.Elements
{
	[Serializable]
	public class BaseCutOut : BaseOpening
	{
		#region Constructors

		/// <summary>
		/// Keeps only BaseProperties whose BaseObjectType is exactly BaseCutOut with subtype 0.
		/// Preview objects share the list's instances; all other objects store clones.
		/// </summary>
		public BaseCutOut(Document doc, AECElement insertionParent, Transform3D transformation, Vector3 referenceNormal,
			IList propsList, bool previewObject) :
			base(doc, (BaseOpeningElementContour)null, transformation, referenceNormal)
		{
			Type baseObjectType = typeof(BaseCutOut);

			foreach(object o in propsList)
			{
				BaseProperties objectProps = o as BaseProperties;
				if(objectProps != null)
				{
					if(objectProps.BaseObjectType == baseObjectType && objectProps.BaseObjectSubType == 0)
					{
						this.objectProps.Add(previewObject ? objectProps : (BaseProperties)objectProps.Clone());
					}
				}
			}

			// The parent is attached only while OnParentChanged and UpdateCutOut run, then cleared
			// again, so the constructed cut-out ends with no insertion parent.
			SetInsertionParent(insertionParent);
				OnParentChanged();
				UpdateCutOut(true);
			SetInsertionParent(null);
		}

		public BaseCutOut(BaseCutOut source) : base(source)
		{
		}

		protected BaseCutOut(SerializationInfo info, StreamingContext context) :
			base(info, context)
		{
		}

		#endregion

		#region Overwritten members

		public override bool IsMutableBy(Modifications modification)
		{
			// A modification is rejected when it contains any of these flags, even if it is
			// combined with others.
			if(FlagSet.AnyFlagsSet(modification, Modifications.Scale | Modifications.Rotate | Modifications.Move | Modifications.ChangeParent))
			{
				return false;
			}
			return true;
		}

		public override ToolConstraint GetMutationConstraint(Tool tool, Modifications modification)
		{
			// The wall-specific constraint is used only when the parent is a BaseWall; any other
			// parent falls back to the base constraint.
			if(Parent != null && (Parent as BaseWall) != null)
			{
				return new WallElementToolConstraint(tool, this, Parent as BaseWall);
			}
			return base.GetMutationConstraint(tool, modification);
		}

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			// With no event data, the update runs as if the cut-out properties had changed.
			if(eventArgs == null || eventArgs.EventArgs == null)
			{
				UpdateCutOut(true);
				return;
			}

			switch(eventArgs.EventArgs.Reason)
			{
				case DialogChangeReason.UserInput:
				case DialogChangeReason.Preview:
					// Only BaseCutOutProperties data triggers the position and height
					// recomputation; other data only rebuilds the solid geometry.
					UpdateCutOut(eventArgs.Data is BaseCutOutProperties);
					break;
				case DialogChangeReason.InitialState:
				default:
					break;
			}
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			OpeningRepresentationProperties representationProperties = RepresentationProps;

			ViewManTopView topView = viewMan as ViewManTopView;
			// Views other than the top view get no 2D representation.
			if(topView != null)
			{
				Poly3 topViewPoly = GetTopViewPoly();

				InsertOpeningFilling2DRep(viewMan, representationProperties, topViewPoly);
				InsertOpeningEdges2DRep(viewMan, representationProperties, topViewPoly);
				return;
			}
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		public override object Clone()
		{
			BaseCutOut clone = new BaseCutOut(this);
			// A fresh Guid makes the clone a separate object, whereas CloneUndo keeps the source's
			// identity.
			clone.objectGuid = Guid.NewGuid();
			return clone;
		}

		public override object CloneUndo()
		{
			return new BaseCutOut(this);
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch(nameCase)
			{
				case TypeNameCase.Long:
					return ResourceHelper.GetString("strPropsSectionProps");

				case TypeNameCase.Short:
					return ResourceHelper.GetString("strCutOut");

				case TypeNameCase.Plural:
					return ResourceHelper.GetString("strCutOuts");
				default:
					return base.GetTypeName(nameCase);
			}
		}

		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if(args == null)
			{
				return null;
			}

			IList dialogData = AddDialogPages(args);

			// Subscribing makes preview changes reach OnAppliedData with the Preview reason.
			args.PageDialog.PreviewEventHandling = PageEventHandlingType.Subscribe;
			return dialogData;
		}

		public override double Width
		{
			get
			{
				return CutOutProps.Width;
			}

			set
			{
				CutOutProps.Width = value;
			}
		}

		public override double Depth
		{
			get
			{
				return CutOutProps.Depth;
			}
		}

		public override double Height
		{
			get
			{
				return CutOutProps.Height;
			}
			set
			{
				CutOutProps.Height = value;
			}
		}

		public override OpeningObjectProperties OpeningObjectProps
		{
			get
			{
				return null;
			}
		}

		public override Poly3 GetTopViewPoly()
		{
			Poly3 poly = new Poly3();
			// The rectangle is centred on x and starts at the parent's face, y = -0.5*parentDepth,
			// running Depth inward. For example, with parentDepth 0.3 and Depth 0.1, y spans -0.15
			// to -0.05.
			int outlineBegin = poly.Points.Add(new Vector3(-0.5*Width, -0.5*parentDepth, 0));
			poly.Points.Add(new Vector3(0.5*Width, -0.5*parentDepth, 0));
			poly.Points.Add(new Vector3(0.5*Width, -0.5*parentDepth+Depth, 0));
			 int outlineEnd = poly.Points.Add(new Vector3(-0.5*Width, -0.5*parentDepth+Depth, 0));
			 poly.Closed = true;
			return poly;
		}

		protected override void InsertOpeningEdges2DRep(ViewMan2D viewMan, OpeningRepresentationProperties representationProps, Poly3 topViewPoly)
		{
			if(!(viewMan is ViewManTopView))
			{
				return;
			}
			// Only the edge on the parent's face is drawn. It is built in local coordinates and
			// moved into place by the element's transformation.
			V2DLine innerEdge = V2DLine.CreateFromLine(new Line2 {p1 = {x = -0.5 * Width, y = -0.5 * parentDepth},
				p2 = {x = 0.5 * Width, y = -0.5 * parentDepth}},
				representationProps.InnerEdgeLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snappable);
			innerEdge.Transform(transformation.Matrix);
			viewMan.InsertV2DObject(this, innerEdge);
		}

		public override void OnReconstructSolidGeometry()
		{
			// The flag stops a repeated reconstruction from re-running the update.
			if(reconstructedSolidGeometry)
			{
				return;
			}

			OnParentChanged();
			UpdateCutOut(true);

			base.OnReconstructSolidGeometry();
		}

		public override void ConstructSolidGeometry()
		{
			BaseCutOutProperties cutOutProps = CutOutProps;
			if(cutOutProps != null)
			{
				if(cutOutProps.AutoHeight)
				{
					// The transformation holds the centre, so moving by half the difference keeps
					// the bottom fixed. For example, parentHeight 2.8 and Height 2.4 give d = 0.4;
					// the centre rises by 0.2 and the bottom stays where it was.
					double d = parentHeight - cutOutProps.Height;
					if(!Util.NearZero(d))
					{
						cutOutProps.Height = parentHeight;
						transformation.Move(0, 0, 0.5 * d);
					}
				}
			}
			base.ConstructSolidGeometry();
		}

		public override double Level
		{
			get
			{
				// With auto height the cut-out starts at the parent's base, so the level reads 0.
				// Setting a level switches auto height off.
				if(CutOutProps.AutoHeight)
				{
					return 0;
				}
				return CutOutProps.ParapetHeight;
			}
			set
			{
				CutOutProps.AutoHeight = false;
				CutOutProps.ParapetHeight = value;
			}
		}

		#endregion

		#region Properties

		[AssignableProperty(typeof(ResourceHelper), "strCommonProps", AssignablePropertyType.Base)]
		public BaseCutOutProperties CutOutProps
		{
			get
			{
				// Returns null when no BaseCutOutProperties entry is present.
				return objectProps.GetTypedObject(typeof(BaseCutOutProperties)) as BaseCutOutProperties;
			}
		}

		[AssignableProperty(typeof(ResourceHelper), "strRepresentationProps", AssignablePropertyType.Representation)]
		public OpeningRepresentationProperties RepresentationProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(CutOutRepresentationProperties)) as OpeningRepresentationProperties;
			}
		}

		#endregion

		#region Utility methods

		public void UpdateCutOut(bool baseCutOutPropertiesChanged)
		{
			if(baseCutOutPropertiesChanged)
			{
				BaseCutOutProperties baseCutOutProps = CutOutProps;
				if(Foil != null)
				{
					if(!baseCutOutProps.AutoHeight)
					{
						// zPos is the bottom of the cut-out above the foil's working plane. For
						// example, a centre z of 3.5, Height 2 and a plane at 2.0 give 1.5; with
						// Level 1.0 the move is -0.5.
						double zPos = transformation.ExtractTranslate().z - 0.5 * Height - Foil.WorkingPlane.PlanePoint.z;
						if(!Util.NearEqual(zPos, Level))
						{
							transformation.Move(0, 0, Level - zPos);
						}
					}
				}

				if(baseCutOutProps.AutoHeight)
				{
					// This adjustment also happens in ConstructSolidGeometry; after it, that
					// method finds the difference near zero and moves nothing.
					transformation.Move(0, 0, 0.5 * (parentHeight - Height));
					Height = parentHeight;
				}

				// The contour is created only when none exists, as a Width by Height rectangle
				// centred on the origin; an existing contour is kept as is.
				if(elementContour == null)
				{
					elementContour = new BaseOpeningElementContour();
					elementContour.AddRect(Width, Height);
					elementContour.Origin.x = -0.5 * Width;
					elementContour.Origin.y = -0.5 * Height;
				}
			}

			ConstructSolidGeometry();
		}

		#endregion
	}
}
