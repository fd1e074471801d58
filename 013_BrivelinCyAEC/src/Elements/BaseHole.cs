using System;
using System.Collections.Generic;
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Views;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Openings;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyAEC.Elements.Wall;
using System.Collections;

namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// Base element for all hole types.
	/// </summary>
	[Serializable]
	public class BaseHole : BaseOpening
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="doc">Document.</param>
		/// <param name="insertionParent">Insertion parent.</param>
		/// <param name="contour">Contours</param>
		/// <param name="transformation">Transformation.</param>
		/// <param name="referenceNormal">Reference normal.</param>
		/// <param name="propsList">Properties.</param>
		/// <param name="holeType">Hole Type.</param>
		/// <param name="previewObject">Set this parameter to true to create a preview object.</param>
		public BaseHole(
			Document doc,
			AECElement insertionParent,
			BaseOpeningElementContour contour,
			Transform3D transformation,
			Vector3 referenceNormal,
			IList propsList,
			HoleType holeType,
			bool previewObject )
			: base(doc, contour, transformation, referenceNormal)
		{
			// With a list, only entries whose base type is BaseHole and whose subtype equals the
			// hole type are taken; if none match, no properties are added and HoleProps reads back
			// null.
			if ( propsList != null )
			{
				Type baseHoleType = typeof(BaseHole);
				foreach ( object obj in propsList )
				{
					BaseProperties bp = obj as BaseProperties;
					if ( bp == null )
						continue;
					// A preview object shares the list's instances so dialog edits show live; a
					// real hole gets clones so it never alters the shared templates.
					if ( bp.BaseObjectType == baseHoleType && bp.BaseObjectSubType == (int)holeType )
						objectProps.Add( previewObject ? bp : bp.Clone() as BaseProperties );
				}
			}
			else
			{
				// With no list given, default properties for the requested hole type are created
				// so HoleProps is never null on this path.
				BaseHoleProperties openingProps = new BaseHoleProperties( holeType );
				objectProps.Add( openingProps );
			}

			// The contour shape and size are taken from the given contour, so the later UpdateHole
			// rebuilds the same shape at the same bounding-box size instead of a default.
			if ( contour != null )
			{
				if ( contour.IsRectangle )
					HoleProps.ContourShape = BaseHoleProperties.ContourType.Rect;
				else if ( contour.IsCircleOrEllipse )
					HoleProps.ContourShape = BaseHoleProperties.ContourType.Circle;
				else
					HoleProps.ContourShape = BaseHoleProperties.ContourType.Polygon;
				BBox2 bbox = contour.GetBBox();
				Width = bbox.Width;
				Height = bbox.Height;
			}

			// Ceiling holes are cut from below, so their contour is mirrored; OnDeserialization
			// sets the same flag because it is not saved here.
			if ( holeType == HoleType.Ceiling )
				flipOpeningContour = true;

			// The parent is set only for the duration of alignment and geometry building, which
			// need its level and thickness; it is cleared again so that adding the hole to a host
			// is left to the caller.
			SetInsertionParent( insertionParent );
			OnParentChanged();
			UpdateHole(true, true);
			SetInsertionParent( null );
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="doc">Document.</param>
		/// <param name="insertionParent">Insertion parent.</param>
		/// <param name="contours">Contours.</param>
		/// <param name="transformation">Transformation.</param>
		/// <param name="referenceNormal">Reference normal.</param>
		/// <param name="propsList">Properties.</param>
		/// <param name="holeType">Hole Type.</param>
		/// <param name="previewObject">Set this parameter to true to create a preview object.</param>
		public BaseHole(
			Document doc,
			AECElement insertionParent,
			BaseOpeningContourList contours,
			Transform3D transformation,
			Vector3 referenceNormal,
			IList propsList,
			HoleType holeType,
			bool previewObject )
			: base( doc, contours, transformation, referenceNormal )
		{
			// Same filtering as the single-contour constructor; the shape and size are not read
			// from the contour list here, so they come from the matched or default properties.
			if ( propsList != null )
			{
				Type baseHoleType = typeof(BaseHole);
				foreach ( object obj in propsList )
				{
					BaseProperties bp = obj as BaseProperties;
					if ( bp == null )
						continue;
					if ( bp.BaseObjectType == baseHoleType )
					{
						if ( bp.BaseObjectSubType == (int)holeType )
							objectProps.Add( previewObject ? bp : bp.Clone() as BaseProperties );
					}
				}
			}
			else
			{
				BaseHoleProperties openingProps = new BaseHoleProperties( holeType );
				objectProps.Add( openingProps );
			}

			if ( holeType == HoleType.Ceiling )
				flipOpeningContour = true;

			SetInsertionParent( insertionParent );
			OnParentChanged();
			UpdateHole( true, true );
			SetInsertionParent( null );
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">Source.</param>
		public BaseHole( BaseHole source )
			: base( source )
		{
		}

		/// <summary>
		/// Constructor used for deserialization.
		/// </summary>
		/// <param name="info">See <see cref="SerializationInfo"/>.</param>
		/// <param name="context">See <see cref="StreamingContext"/>.</param>
		protected BaseHole( System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context ) : base( info, context )
		{
			// The contour is saved by this class under the key "elementContours"; the key must
			// stay the same as in GetObjectData or saved drawings will fail to load.
			elementContour = (BaseOpeningElementContour)info.GetValue("elementContours", typeof(BaseOpeningElementContour));
		}

		/// <summary>
		/// Gets the assignable BaseHole properties.
		/// </summary>
		[AssignableProperty( typeof(ResourceHelper), "strCommonProps",
			AssignablePropertyType.Common )]
		public BaseHoleProperties HoleProps
		{
			get
			{
				// Returns null when no BaseHoleProperties entry exists, for example when the props
				// list held no match.
				return objectProps.GetTypedObject( typeof(BaseHoleProperties) ) as BaseHoleProperties;
			}
		}

		/// <summary>
		/// Gets the assignable OpeningRepresentation properties.
		/// </summary>
		[AssignableProperty( typeof(ResourceHelper), "strRepresentationProps",
			AssignablePropertyType.Accessible )]
		public OpeningRepresentationProperties RepresentationProps
		{
			get
			{
				// The lookup uses the hole-specific type and is cast to the base representation
				// type, so a plain OpeningRepresentationProperties entry is not found.
				return objectProps.GetTypedObject( typeof(HoleRepresentationProperties) ) as OpeningRepresentationProperties;
			}
		}

		/// <summary>
		/// This function is always called when data has been applied to all added dialog pages.
		/// </summary>
		/// <param name="eventArgs">Event arguments.</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			// Without dialog event args the update is forced: the contour is rebuilt only when the
			// applied data is hole properties, or when there is no data at all.
			if ( eventArgs == null || eventArgs.EventArgs == null )
			{
				if ( eventArgs != null && eventArgs.Data != null )
					UpdateHole(eventArgs.Data is BaseHoleProperties, true);
				else
					UpdateHole(true, true);
				return;
			}

			DialogChangeReason changeReason = eventArgs.EventArgs.Reason;
			// Other dialog reasons, such as preview changes or cancel, must not rebuild the hole.
			if ( changeReason != DialogChangeReason.DialogClosedOk &&
				changeReason != DialogChangeReason.PropertiesAssignedToObject )
				return;

			UpdateHole(
				eventArgs.Data == null || eventArgs.Data is BaseHoleProperties,
				true);
		}

		/// <summary>
		/// Specifies whether the receiveing object provides the given modification
		/// operation. For example TransformBySymMat, TransformByMat, HTransform,
		/// Copy, Delete... are typical modifications.
		/// </summary>
		/// <param name="modification">Modification flag.</param>
		/// <returns>True or False</returns>
		public override bool IsMutableBy(Modifications modification)
		{
			// A hole may be aligned to the normal only while it lies flat; every other positional
			// transform is refused because the hole follows its host.
			if ( (modification & Modifications.AlignZAxisToNormal ) == Modifications.AlignZAxisToNormal )
			{
				if ( refNormal.NearEqual( Vector3.unitZ ) )
					return true;
			}

			if ( FlagSet.AnyFlagsSet( modification, Modifications.positionalTransformations ) )
				return false;

			return true;
		}

		/// <summary>
		/// Get the constraint of this object when a mutation command is active.
		/// </summary>
		/// <param name="tool">Tool providing the command.</param>
		/// <param name="modification">Modification flags.</param>
		/// <returns>Appropriate constraint.</returns>
		public override ToolConstraint GetMutationConstraint(Tool tool, Modifications modification)
		{
			if ( Parent != null )
			{
				// Inside a wall, mutation tools are constrained to the wall.
				if ( Parent is BaseWall )
					return new WallElementToolConstraint( tool, this, Parent as BaseWall );
			}

			return base.GetMutationConstraint( tool, modification );
		}

		/// <summary>
		///  Applies a rotation to this object.
		/// </summary>
		/// <param name="center">Rotation center in world coordinates.</param>
		/// <param name="axis">Rotation axis.</param>
		/// <param name="angle">Rotation angle (in radiant).</param>
		/// <param name="createUndoEntry">Saves an undo item if true.</param>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);
			// For a flat hole turned about Z, the outline is turned the opposite way in its own
			// frame and re-centred, so the plan footprint shows the rotation while the stored size
			// becomes the new bounding box.
			if ( refNormal.NearEqual(Vector3.unitZ) )
			{
				if ( axis.NearEqual( Vector3.unitZ ) &&
					 elementContour != null )
				{
					Poly2 poly = elementContour.GetPolygon();
					// Example: a 2 x 1 rectangle turned 90 degrees gives a bounding box 1 wide and
					// 2 high.
					poly.Rotate( Vector2.zeroVector, -angle );
					BBox2 bbox = poly.GetBBox();
					Width = bbox.Width;
					Height = bbox.Height;
					Vector2 center2 = bbox.GetCenter();
					poly.Translate( -center2.x, -center2.y );
					elementContour.Clear();
					elementContour.Origin.x = -0.5 * Width;
					elementContour.Origin.y = -0.5 * Height;
					elementContour.AddShape( poly );
					// The rotated outline is kept as a polygon so the next rebuild does not square
					// it back into an axis-aligned rectangle.
					HoleProps.ContourShape = BaseHoleProperties.ContourType.Polygon;
					UpdateHole( false, true );
				}
			}
		}

		/// <summary>
		/// Inserts 2D representations into the provided view manager.
		/// </summary>
		/// <param name="viewMan">View manager.</param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			OpeningRepresentationProperties openingRepProps = RepresentationProps;
			if ( viewMan is ViewManTopView)
			{
				// Floor holes draw fill and edges from the plan footprint; all other hole types
				// draw their opening outlines turned down into plan.
				if ( HoleProps.HoleType == HoleType.Floor )
				{
					Poly3 outerPoly = GetTopViewPoly();
					InsertOpeningFilling2DRep( viewMan, openingRepProps, outerPoly );
					InsertOpeningEdges2DRep( viewMan, openingRepProps, outerPoly );
				}
				else
				{
					Poly3ExList polyList = GetOpeningPolys();
					if (polyList != null)
					{
						polyList.Rotate(Vector3.zeroVector, Vector3.unitX, RefNormalRotationXY);
						polyList.Translate(transformation.ExtractTranslate());
						foreach (Poly3Ex poly3Ex in polyList)
						{
							viewMan.InsertPoly3Ex(this, poly3Ex, Brivelin.CyGUI.Drawing.LineProperties.Default, FillProperties.Empty, V2DObjectBehaviorFlags.DragMask);
						}
					}
				}
			}
		}

		/// <summary>
		/// Inserts 3D representations into the provided view manager.
		/// </summary>
		/// <param name="viewMan">View manager.</param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			// Holes add nothing of their own to 3D views.
			return;
		}

		/// <summary>
		/// Clones this (bit wise copy).
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			BaseHole clone = new BaseHole( this );
			// A clone gets a new identity; the undo clone keeps the old one so undo can match the
			// original object.
			clone.objectGuid = Guid.NewGuid();
			return clone;
		}

		/// <summary>
		/// Clones this for undo purposes.
		/// </summary>
		/// <returns>Undo clone.</returns>
		public override object CloneUndo()
		{
			return new BaseHole( this );
		}

		/// <summary>
		/// Retrieves the type name in a specific case.
		/// </summary>
		/// <param name="nameCase">Name case.</param>
		/// <returns>Name in case.</returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch ( nameCase )
			{
				case TypeNameCase.Singular:
					return ResourceHelper.GetString("strSingularHole");
				case TypeNameCase.Plural:
					return ResourceHelper.GetString("strPluralHole");
				case TypeNameCase.Capital:
					return ResourceHelper.GetString("strCapitalHole");
			}
			return base.GetTypeName(nameCase);
		}

		/// <summary>
		/// Prepares properties dialog.
		/// </summary>
		/// <param name="args">See <see cref="CyDialogPageArgs"/>.</param>
		/// <returns>List of common dialog pages.</returns>
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if ( args == null )
				return null;

			IList list = AddDialogPages( args );
			// Preview events from the dialog are discarded, so edits reach the hole only when the
			// data is applied.
			args.PageDialog.PreviewEventHandling = PageEventHandlingType.Discard;
			return list;
		}

		/// <summary>
		/// Notifies complex objects of changes in baseobjects.
		/// </summary>
		/// <param name="eventArgs">Event arguments.</param>
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification(eventArgs);

			// Ignores notifications raised while this hole is itself being updated, which would
			// otherwise loop.
			if ( updatingObject )
				return;

			// if the notification is sent not from our parent
			if ( this.Parent != eventArgs.Sender )
			{
				if ( eventArgs.Sender == null )
					return;

				// Only ceilings and floors that are not the parent are followed, such as the
				// ceiling found for a hole in a stair.
				if ( !(eventArgs.Sender is BaseCeiling ) &&
					!(eventArgs.Sender is BaseFloor ) )
					return;

				switch ( eventArgs.Description )
				{
					case BaseObjectEventDescription.Modified:
						// Reactive notifications are skipped so that the update does not feed back
						// into a chain of mutual updates.
						if ( !eventArgs.Reactive )
						{
							OnParentChanged();

							ConstructSolidGeometry();

							// The reference is kept so later changes of that host are reported
							// here as well.
							if ( !HasReferenceTo( eventArgs.Sender ) )
								AddReferenceTo( eventArgs.Sender );
						}
						break;
					case BaseObjectEventDescription.ModifiedViewMan:
						if ( !eventArgs.Reactive )
						{
							// Views are disabled while the hole is taken out of them and put back
							// in, and are always enabled again even if the rebuild throws.
							if ( Document.DisableAllViewMans( ViewManEnableToggleFlags.UseSnapshot ) )
							{
								try
								{
									Document.ViewManRemove( this, false );
									OnParentChanged();
									ConstructSolidGeometry();
									Document.ViewManInsert( this, false );
									FireBaseObjectModifiedEvent( BaseObjectEventDescription.Modified, null );
								}
								finally
								{
									Document.EnableAllViewMans( true );
								}
							}
						}
						break;
				}
			}
		}

		/// <summary>
		/// Gets/sets the z-Level of the element.
		/// </summary>
		public override double Level
		{
			get
			{
				// The z level of a hole is stored as its parapet height.
				return HoleProps.ParapetHeight;
			}
			set
			{
				HoleProps.ParapetHeight = value;
			}
		}

		/// <summary>
		/// Determines whether the intersection of this object with another one
		/// should be handled by AECManager.
		/// </summary>
		/// <returns>True or False.</returns>
		public override bool IsHandledByAECManagerIntersection()
		{
			return true;
		}

		/// <summary>
		/// This function is called whenever the parent of
		/// this node changed. This function doesn't need to
		/// be called explictly.
		/// </summary>
		public override void OnParentChanged()
		{
			base.OnParentChanged();

			// correct the height...
			AlignWithFloorOrCeiling( HoleProps );
		}

		/// <summary>
		/// Gets/sets the width.
		/// </summary>
		public override double Width
		{
			get
			{
				return HoleProps.Width;
			}
			set
			{
				HoleProps.Width = value;
			}
		}

		/// <summary>
		/// Gets/sets the height.
		/// </summary>
		public override double Height
		{
			get
			{
				return HoleProps.Height;
			}
			set
			{
				HoleProps.Height = value;
			}		
		}

		/// <summary>
		/// Gets the assignable opening properties.
		/// </summary>
		[AssignableProperty( typeof(ResourceHelper), "strOpeningProps",
			AssignablePropertyType.Common )]
		public override BaseOpeningProperties OpeningProps
		{
			get
			{
				return base.OpeningProps;
			}
		}

		/// <summary>
		/// We need this override for hiding this in the attribute dialog.
		/// </summary>
		public override OpeningObjectProperties OpeningObjectProps
		{
			get
			{
				// Returns null so these properties stay hidden in the attribute dialog.
				return null;
			}
		}

		/// <summary>
		/// Gets the hole polygon in topview.
		/// </summary>
		/// <returns>Polygon.</returns>
		public override Poly3 GetTopViewPoly()
		{
			BaseHoleProperties hp = HoleProps;
			if (hp == null || hp.HoleType == HoleType.Floor)
				return base.GetTopViewPoly();

			BaseOpeningProperties bop = OpeningProps;
			// A ceiling hole is drawn as an axis-aligned rectangle centred on the origin; an
			// inside rabbet moves each side inward by its own rabbet size.
			if (hp.HoleType == HoleType.Ceiling)
			{
				Poly3 poly = new Poly3();
				int nIndex;
				switch (bop.RabbetType)
				{
					case RabbetType.None:
						nIndex = poly.Points.Add(new Vector3(-0.5 * Width, -0.5 * Height, 0.0));
						nIndex = poly.Points.Add(new Vector3(0.5 * Width, -0.5 * Height, 0.0));
						nIndex = poly.Points.Add(new Vector3(0.5 * Width, 0.5 * Height, 0.0));
						nIndex = poly.Points.Add(new Vector3(-0.5 * Width, 0.5 * Height, 0.0));
						break;
					case RabbetType.Inside:
						nIndex = poly.Points.Add(new Vector3(-0.5 * Width + bop.RabbetLeft, -0.5 * Height + bop.RabbetTop, 0.0));
						nIndex = poly.Points.Add(new Vector3(0.5 * Width - bop.RabbetRight, -0.5 * Height + bop.RabbetTop, 0.0));
						nIndex = poly.Points.Add(new Vector3(0.5 * Width - bop.RabbetRight, 0.5 * Height - bop.RabbetBottom, 0.0));
						nIndex = poly.Points.Add(new Vector3(-0.5 * Width + bop.RabbetLeft, 0.5 * Height - bop.RabbetBottom, 0.0));
						break;
					case RabbetType.Outside:
						nIndex = poly.Points.Add(new Vector3(-0.5 * Width, -0.5 * Height, 0.0));
						nIndex = poly.Points.Add(new Vector3(0.5 * Width, -0.5 * Height, 0.0));
						nIndex = poly.Points.Add(new Vector3(0.5 * Width, 0.5 * Height, 0.0));
						nIndex = poly.Points.Add(new Vector3(-0.5 * Width, 0.5 * Height, 0.0));
						break;
				}
				poly.Closed = true;
				return poly;
			}

			// For other hole types the opening outlines are turned into plan and replaced by their
			// convex hull, so concave shapes show as their outer envelope.
			Poly3ExList polyList = GetOpeningPolys();
			polyList.Rotate( Vector3.zeroVector, Vector3.unitX, RefNormalRotationXY );
			Poly2 poly2 = polyList.Flatten( Util.PlaneType.PlaneXY ).ConvexHull();
			poly2.RemoveUnnecessaryPoints();
			return new Poly3( poly2 );
		}

		/// <summary>
		/// This function is called by "ReconstructSolidGeometry" in advance.
		/// </summary>
		public override void OnReconstructSolidGeometry()
		{
			// Avoids doing the same rebuild twice in one reconstruct pass.
			if ( reconstructedSolidGeometry )
				return;
		
			OnParentChanged();
			// Only realigns and rebuilds the contour here; the base call goes on to build the
			// solid.
			UpdateHole( true, false );

			base.OnReconstructSolidGeometry();
		}

		/// <summary>
		/// Validates the parent of this element. You need to
		/// override this method to check the element's position and
		/// do some possible corrections and/or reparenting.
		/// </summary>
		/// <returns>True if any changes were made, false if not.</returns>
		protected override bool ValidateParent()
		{
			if ( this.HoleProps.HoleType == HoleType.Ceiling )
			{
				IAECElement parent = Parent;
				// The ceiling under the hole's origin becomes its new parent when it differs from
				// the current one; with no active view or no ceiling found, the hole stays where
				// it is.
				Vector3 trans = transformation.ExtractTranslate();

				BaseCeiling ceiling = null;
				ObjectDetectionArgs args = new ObjectDetectionArgs();
				args.IncludeTypes.Add(typeof(BaseCeiling));
				args.ActiveFoil = objectFoil;
				IViewMapGeo view = Application.ActiveViewMap as IViewMapGeo;
				if ( view != null )
					ceiling = view.ObjectUnderCursor( trans, args ) as BaseCeiling;

				if ( parent != ceiling && ceiling != null )
				{
					ceiling.AddChildElement( this, false );
					return true;
				}
				return false;
			}
			else
			{
				return base.ValidateParent();
			}
		}

		/// <summary>
		/// Returns the serialization data of <container>this</container>.
		/// </summary>
		/// <param name="info">See <see cref="SerializationInfo"/>.</param>
		/// <param name="context">See <see cref="StreamingContext"/>.</param>
		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData( info, context );
			info.AddValue("elementContours", elementContour);
		}

        /// <summary>
        /// Called after all objects in the object graph have been deserialized.
        /// </summary>
        /// <param name="sender">Not used.</param>
        public override void OnDeserialization(object sender)
        {
            base.OnDeserialization(sender);

            BaseHoleProperties bhp = HoleProps;
            if (bhp != null)
            {
                if (bhp.HoleType == HoleType.Ceiling)
                    flipOpeningContour = true;
            }
        }

        /// <summary>
        /// Updates the hole.
        /// </summary>
        /// <param name="baseHolePropertiesChanged">True if BaseHoleProperties changed.</param>
        /// <param name="constructSolidGeometry">True if solid geometry has to be recalculated.</param>
        public void UpdateHole( bool baseHolePropertiesChanged, bool constructSolidGeometry )
		{
			if ( baseHolePropertiesChanged )
			{
				// update the height to make sure that floor hole are aligned with the floor and
				// ceiling holes with the ceiling.
                BaseHoleProperties hp = HoleProps;
				// Alignment runs before the contour is rebuilt.
				AlignWithFloorOrCeiling( hp );

				// update the hole contour
                bool polyIsCircle = false;
				Poly2 oldPoly = null;
                if (elementContour == null)
                {
                    elementContour = new BaseOpeningElementContour();
                }
                else
                {
                    // An open polygon outline is kept so it can be refitted to the new size
                    // instead of being lost when it is rebuilt.
                    if (!elementContour.IsClosedPolygon)
                    {
                        if (hp.ContourShape == BaseHoleProperties.ContourType.Polygon)
                        {
                            oldPoly = elementContour.GetPolygon();
                            if (oldPoly != null)
                            {
                                if (elementContour.IsCircleOrEllipse)
                                {
                                    polyIsCircle = true;
                                }
                            }
                        }
                    }

                    // Clears the contour when its current shape no longer matches the requested
                    // shape.
                    if ((elementContour.IsRectangle && hp.ContourShape != BaseHoleProperties.ContourType.Rect)
                        || (elementContour.IsCircleOrEllipse
                           && hp.ContourShape != BaseHoleProperties.ContourType.Circle))
                    {
                        elementContour.Clear();
                    }
                }

				switch ( hp.ContourShape )
				{
					case BaseHoleProperties.ContourType.Rect:
						elementContour.Clear();
						elementContour.Origin.x = -0.5 * Width;
						elementContour.Origin.y = -0.5 * Height;
						elementContour.AddRect( Width, Height );
						break;
					case BaseHoleProperties.ContourType.Circle:
						elementContour.Clear();
						elementContour.Origin.x = -0.5 * Width;
						elementContour.Origin.y = -0.5 * Height;
						elementContour.AddEllipse( 0.5 * Width, 0.5 * Height );
						break;
					case BaseHoleProperties.ContourType.Polygon:
						if (oldPoly != null)
						{
                            elementContour.Clear();
                            if (polyIsCircle)
                            {
                                // A polygon taken from a circle has its start at the right-hand
                                // end of the horizontal axis rather than at the lower-left corner.
                                elementContour.Origin.x = 0.5 * Width;
                                elementContour.Origin.y = 0.0;
                            }
                            else
                            {
                                elementContour.Origin.x = -0.5 * Width;
                                elementContour.Origin.y = -0.5 * Height;
                            }

                            elementContour.AddShape(oldPoly);
                            // The kept outline is stretched to the current width and height.
                            elementContour.ScaleTo(Width, Height);
						}
						else if ( elementContour.IsEmpty )
						{
                            elementContour.Origin.x = -0.5 * Width;
                            elementContour.Origin.y = -0.5 * Height;

                            Poly2 poly = new Poly2();
							poly.Closed = true;
							int nIndex = poly.Points.Add( new Vector2( -0.5 * Width, -0.5 * Height ) );
							nIndex = poly.Points.Add( new Vector2( 0.5 * Width, -0.5 * Height ) );
							nIndex = poly.Points.Add( new Vector2( 0.5 * Width, 0.5 * Height ) );
							nIndex = poly.Points.Add( new Vector2( -0.5 * Width, 0.5 * Height ) );
							elementContour.AddPoly( poly );
						}
						break;
				}
			}
            
            if ( constructSolidGeometry )
				ConstructSolidGeometry();
		}

		/// <summary>
		/// Add the opening to the floor above if any.
		/// </summary>
		public void AddOpeningToFloorAbove()
		{
			if (Document == null || Foil == null)
				return;

			BStory story = AECManager.GetStoryFromFoil( Document, Foil );
			if ( story == null )
				return;
			BStory adjStory = story.Building.GetAdjacentStory( story, true );
			if ( adjStory == null )
				return;

			Vector3 trans = transformation.ExtractTranslate();
			BaseFloor floor = story.Building.Environment.GetObjectAtPos(
				ObjectSearchScope.GivenObject, adjStory, typeof( BaseFloor ),
				new Vector2( trans.x, trans.y ) ) as BaseFloor;

			if ( floor == null )
				return;

			Document.ViewManRemove( floor, true );
			int openingIndex = floor.AddOpening( this );
			floor.ConstructSolidGeometry();
			Document.ViewManInsert( floor, true );
		}

		#region Helper functions

		/// <summary>
		/// Aligns the opening element correctly with the floor or ceiling.
		/// </summary>
		private void AlignWithFloorOrCeiling( BaseHoleProperties holeProps )
		{
			if ( holeProps == null )
				return;
			
			if ( Foil != null )
			{
				Vector3 v = transformation.ExtractTranslate();
				switch ( holeProps.HoleType )
				{
					case HoleType.Floor:
					{
						// Example: hole centre at z = 3.5, height 1, working plane at z = 0 gives
						// z = 3.0, the hole's bottom; the hole is moved by Level - z so its bottom
						// sits at Level.
						double z = v.z - 0.5 * Height - Foil.WorkingPlane.PlanePoint.z;
						if ( !Util.NearEqual( z, Level ) )
							transformation.Move( 0, 0, Level - z );
					}
					break;
					case HoleType.Ceiling:
					{
						BaseCeiling ceiling = null;
						// For a hole in a stair, the ceiling found at the hole's position in the
						// stair's story is used; otherwise the parent ceiling is used.
						BaseStair stair = Parent as BaseStair;
						if ( stair != null )
						{
							BStory story = AECManager.GetStoryFromFoil( stair.Document, stair.Foil );
							if ( story != null )
							{
								ceiling = story.Building.Environment.GetObjectAtPos(
									ObjectSearchScope.GivenObject, story, typeof( BaseCeiling ),
									new Vector2( v.x, v.y ) ) as BaseCeiling;
							}
						}
						if ( ceiling == null )
							ceiling = Parent as BaseCeiling;
						if ( ceiling != null )
						{
							// The hole centre is placed at mid-thickness of the ceiling, e.g.
							// plane 0, level 2.8, thickness 0.2 gives z0 = 2.9.
							double z0 = Foil.WorkingPlane.PlanePoint.z + ceiling.CeilingProps.Level + 0.5 * ceiling.CeilingProps.Thickness;
							if ( !Util.NearEqual( v.z, z0 ) )
								transformation.Move( 0, 0, z0 - v.z );
						}
					}
					break;
				}
			}
		}

		#endregion
	}
}
