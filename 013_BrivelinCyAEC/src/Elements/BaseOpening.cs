using System;
using System.ComponentModel;
using System.IO;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Tools.MultiCopy;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Serialization;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Quantities;
namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// BaseOpening is the abstract base class all openings are derived from.
	/// </summary>
	/// <remarks>
	/// BaseOpening is derived from AECElement. The openings contour is defined by an instance of class BaseOpeningElementContour or by a
	/// list of instances of class BaseOpeningContour (see collection class BaseOpeningContourList).
	/// 
	/// Derived from this class are, among others, the cut-outs (BaseCutOut) and the roof windows (BaseRoofWindow).
	/// 
	/// A BaseOpening is normally not instantiated directly but derived openings classes are.
	/// </remarks>
	[Serializable]
	public abstract class BaseOpening : AECElement, IAnchorPointsProvider, IMeasureIntersectionLinesProvider, 
        IMeasureHeightProvider, IToggleOffsetProvider, ICustomTaskProvider, 
        IAreaProvider, IVolumeProvider, IChildTextProvider
	{
		#region fields
		protected BaseOpeningElementContour elementContour;
		protected V2DObjectList elementSymbol;
		protected BaseOpeningContourList contours;
		protected Vector3 refNormal;
		protected double refNormalRotation;
		protected Solid openingSolid;
		protected Poly3ExList openingPolys;
		protected double parentDepth;
		protected double solidDeeperInside;
		protected double solidDeeperOutside;
		protected double floorOffset;
		protected bool reconstructedSolidGeometry;
		protected bool mirrorOpeningSolid;
		protected bool flipOpeningContour;
		private const double DefaultParentDepth = 0.3;
		private const double DefaultParentHeight = 2.8;
		private const double SolidOverlap = 0.01;
		private const double DoubleSolidOverlap = 0.02;
		private int innerMatID = -1;
		private int outerMatID = -1;
		#endregion

		#region constructors
		/// <summary>
		/// Create a new instance of class BaseOpening with the given document and opening element contour.
		/// </summary>
		/// <param name="doc">Document</param>
		/// <param name="contour">Contour</param>
		/// <param name="transformation">Transformation</param>
		/// <param name="referenceNormal">Normal</param>
		public BaseOpening(Document doc , BaseOpeningElementContour contour , Transform3D transformation , Vector3 referenceNormal)
			: base(doc)
		{
			this.elementContour = contour == null ? null : (BaseOpeningElementContour) contour.Clone();
			this.elementSymbol  = null;
			this.contours       = null;
			this.refNormal      = (Vector3) referenceNormal.Clone();
			if(transformation != null)
			{
				this.transformation.CopyValuesFrom(transformation);
			}
		}
		/// <summary>
		/// Create a new instance of class BaseOpening with the given document and opening contours.
		/// </summary>
		/// <param name="doc">Document</param>
		/// <param name="contours">Contours</param>
		/// <param name="transformation">Transformation</param>
		/// <param name="referenceNormal">Normal</param>
		public BaseOpening(Document doc , BaseOpeningContourList contours , Transform3D transformation , Vector3 referenceNormal)
			: base(doc)
		{
			this.elementContour = null;
			this.elementSymbol  = null;
			this.contours       = contours == null ? null : contours.Copy();
			this.refNormal      = (Vector3) referenceNormal.Clone();
			if(transformation != null)
			{
				this.transformation.CopyValuesFrom(transformation);
			}
		}
		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">Object to be copied</param>
		public BaseOpening(BaseOpening source)
			: base(source)
		{
			if(source.elementContour != null)
			{
				this.elementContour = (BaseOpeningElementContour) source.elementContour.Clone();
			}
			else
			{
				this.elementContour = null;
			}
			if(source.elementSymbol != null)
			{
				this.elementSymbol = (V2DObjectList) ((V2DObjectCollList) source.elementSymbol).Clone();
			}
			else
			{
				this.elementSymbol = null;
			}
			if(source.contours != null)
			{
				this.contours = source.contours.Copy();
			}
			else
			{
				this.contours = null;
			}
			this.refNormal         = (Vector3) source.refNormal.Clone();
			this.refNormalRotation = source.refNormalRotation;
			if(source.openingSolid != null)
			{
				this.openingSolid = (Solid) source.openingSolid.Clone();
			}
			else
			{
				this.openingSolid = null;
			}
			if(source.openingPolys != null)
			{
				this.openingPolys = source.openingPolys.Copy();
			}
			else
			{
				this.openingPolys = null;
			}
			this.parentDepth     = source.parentDepth;
			this.parentHeight    = source.parentHeight;
			this.solidDeeperInside  = source.solidDeeperInside;
			this.solidDeeperOutside = source.solidDeeperOutside;
			this.floorOffset     = source.floorOffset;
			this.flipOpeningContour = source.flipOpeningContour;
		}
		#endregion

		#region public properties
		/// <summary>
		/// Gets the text describing the object. Is used by GUI list boxes or tree nodes.
		/// </summary>
		/// <returns>String, describing the object</returns>
		public override string ItemDescription { get { 
													Unit unitLen = Application.Settings.Unit.Units[(int) Brivelin.PrilaZo.UnitType.Length];
													if(unitLen != null)
													{
														return string.Format(AECStrings.CY_OPENINGS_ITEMDESCRIPTION_FORMAT , base.ItemDescription , unitLen.FormatValue(this.Width , false) , unitLen.FormatValue(this.Height , false));
													} 
													return base.ItemDescription;
												}}

		/// <summary>
		/// Gets the element contour of the opening.
		/// </summary>
		/// <returns>BaseOpeningElementContour</returns>
		public BaseOpeningElementContour ElementContour { get { return this.elementContour; } }
		/// <summary>
		/// Gets the opening contour list of the opening.
		/// </summary>
		/// <returns>BaseOpeningContourList</returns>
		public BaseOpeningContourList Contours { get { return this.contours; } }
		/// <summary>
		/// Gets the default orientation and position of the opening. Useful for placement.
		/// </summary>
		/// <returns>Default normal of opening</returns>
		public Vector3      RefNormal { get { return this.refNormal; } }
		/// <summary>
		/// Gets the rotation (in the xy-plane only) of of the opening in radians (counter clockwise).
		/// </summary>
		public double RefNormalRotation { get { return this.refNormalRotation; } }
		/// <summary>
		/// Gets the rotation angle of the RefNormal in the xy-plane.
		/// </summary>
		public double RefNormalRotationXY { get { return BaseOpening.GetNormalRotationXY(this.refNormal); }}
		/// <summary>
		/// Gets the rotation angle of the RefNormal around the z-axis.
		/// </summary>
		public double RefNormalRotationZ { get { return BaseOpening.GetNormalRotationZ(this.refNormal); }}
		/// <summary>
		/// Gets a value that determines if the orientation (see RefNormal) shows to the inside of the room or away from it.
		/// </summary>
		public bool RefNormalPointsInside 
		{ 
			get 
			{ 
				if(this.Parent == null)
				{
					return true;
				}
				if(this.Parent is BaseCeiling)
				{
					if(this.refNormal.NearEqual(CyMath.Vector3.unitZ)) 
					{
						return false;
					}
					return true;
				}
				BaseWall parentWall = this.Parent as BaseWall;
				if(parentWall != null)
				{
					WallSide wallSide = parentWall.GetInnerWallSide();
					if(wallSide == null || wallSide.Segments.Count == 0) return true;
					CyMath.Vector3 vec = wallSide.GetNormal();
					if(this.refNormal.NearEqual(vec)) return true;
					return false;			
				}

				return true;
			}
		}
		/// <summary>
		/// Gets the solid of the opening.
		/// </summary>
		/// <returns>Solid</returns>
		public Solid OpeningSolid { get { return this.openingSolid; } }
		/// <summary>
		/// Gets the opening properties of the element.
		/// </summary>
		/// <returns>BaseOpeningProperties</returns>
		public virtual BaseOpeningProperties OpeningProps { get { return this.objectProps.GetTypedObject(typeof(BaseOpeningProperties)) as BaseOpeningProperties; } }
		/// <summary>
		/// Gets the opening object properties of the element.
		/// </summary>
		public abstract OpeningObjectProperties OpeningObjectProps { get; }
		/// <summary>
		/// Gets the width of the opening.
		/// </summary>
		public abstract double Width { get; set; } 
		/// <summary>
		/// Gets the height of the opening.
		/// </summary>
		public abstract double Height { get; set; }
		/// <summary>
		/// Gets the depth of the opening or niche.
		/// </summary>
		/// <returns>Depth</returns>
		public virtual double Depth { get { return this.parentDepth + this.solidDeeperInside + this.solidDeeperOutside; } }
		
		/// <summary>
		/// Gets/Sets an opening's width property value relative to the wall. Special openings can have rabbets which are
		/// subtracted from the settable width.
		/// </summary>
		public double  OpeningWidth
		{
			get
			{
				BaseOpeningProperties opProps = this.OpeningProps;
				if(opProps != null && opProps.RabbetType != RabbetType.None)
				{
					return this.Width - opProps.RabbetLeft - opProps.RabbetRight;
				}
				return this.Width;
			}
			set
			{
				BaseOpeningProperties opProps = this.OpeningProps;
				if(opProps != null && opProps.RabbetType != RabbetType.None)
				{
					this.Width = value + opProps.RabbetLeft + opProps.RabbetRight;
				}
				else
				{
					this.Width = value;
				}
			}
		}
		/// <summary>
		/// Gets/Sets an opening's height property value relative to the wall. Special openings can have rabbets which are
		/// subtracted from the settable height.
		/// </summary>
		public double  OpeningHeight
		{
			get 
			{
				BaseOpeningProperties opProps = this.OpeningProps;
				if(opProps != null && opProps.RabbetType != RabbetType.None)
				{
					return this.Height - opProps.RabbetTop - opProps.RabbetBottom;
				}
				return this.Height;
			}
			set
			{
				BaseOpeningProperties opProps = this.OpeningProps;
				if(opProps != null && opProps.RabbetType != RabbetType.None)
				{
					this.Height = value + opProps.RabbetTop + opProps.RabbetBottom;
				}
				else
				{
					this.Height = value;
				}
			}						
		}
		internal double ParentDepth { get { return this.parentDepth; } }
        protected double parentHeight = 2.8;
		internal double ParentDeeperInside { get { return this.solidDeeperInside; } }
		internal double ParentDeeperOutside { get { return this.solidDeeperOutside; } }
		#endregion
	
		#region public methods
		/// <summary>
		/// Gets serialization data.
		/// </summary>
		/// <param name="info">Helper object that actually stores the data</param>
		/// <param name="context">Information about the serialization</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
			info.AddValue("parRefNormal", this.refNormal);
			info.AddValue("parRefNormalRotation", this.refNormalRotation);
		}
		/// <summary>
		/// Restricts the options of the multi copy tool for openings.
		/// </summary>
		/// <param name="modification">Modification</param>
		/// <param name="options">Options to be modified</param>
		public override void ModifyMutationOptions(Modifications modification , object options)
		{
			base.ModifyMutationOptions(modification , options);
			ToolMultiCopyOptions multiCopyOptions = options as ToolMultiCopyOptions;
			if(multiCopyOptions != null)
			{
				int permissions = (int) multiCopyOptions.Permissions;
				FlagSet.RemoveFlag(ref permissions , 2);
				FlagSet.RemoveFlag(ref permissions , 4);
				FlagSet.RemoveFlag(ref permissions , 8);
				FlagSet.RemoveFlag(ref permissions , 32);
				FlagSet.RemoveFlag(ref permissions , 128);
				FlagSet.RemoveFlag(ref permissions , 256);
				FlagSet.RemoveFlag(ref permissions , 512);
				multiCopyOptions.Permissions = (MultiCopyPermissionFlags) permissions;
				multiCopyOptions.UserNormal = new Vector3(this.refNormal);
				multiCopyOptions.UserDimensions = new Vector3(this.Width , this.parentDepth , this.Height);
			}
		}
		/// <summary>
		/// Gets the 2D polygon of the object for the given view.
		/// </summary>
		/// <param name="viewMan">View</param>
		/// <returns>Poly2</returns>
		public override Poly2 GetPoly2D(CyCore.ViewMan2D viewMan)
		{
			if(viewMan is ViewManTopView)
			{
				if(this.refNormal.NearEqual(CyMath.Vector3.unitZ) || this.refNormal.NearEqual(CyMath.Vector3.negativeUnitZ))
				{
					Poly2 openingPoly = this.GetOpeningPoly2(OpeningContourType.Element);
					if(openingPoly != null)
					{
						openingPoly.Transform(this.transformation.Matrix);
						return openingPoly;
					}
				}
			}
			return base.GetPoly2D(viewMan);
		}
		/// <summary>
		/// Resets the solid geometry state after references were reconstructed.
		/// </summary>
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
			this.reconstructedSolidGeometry = false;
		}
		/// <summary>
		/// Reconstructs the solid geometry.
		/// </summary>
		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
			this.ConstructSolidGeometry();
			this.reconstructedSolidGeometry = true;
		}
		/// <summary>
		/// Resets the solid geometry state after deserialization.
		/// </summary>
		public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished();
			this.reconstructedSolidGeometry = false;
		}
		/// <summary>
		/// Starts an update and updates the walls of the adjacent story the opening overlaps.
		/// </summary>
		/// <returns>true if update was initialized</returns>
		public override bool InitializeUpdate()
		{
			bool doUpdate = base.InitializeUpdate();
			BaseWall parentWall = this.Parent as BaseWall;
			if(parentWall == null)
			{
				return doUpdate;
			}
			if(AECManager.OpeningOverlapsStory(this , this.Foil))
			{
				BaseWallList adjacentWalls = parentWall.GetWallsFromAdjacentStory(this , true , true);
				if(adjacentWalls != null && adjacentWalls.Count > 0)
				{
					foreach(BaseWall adjacentWall in adjacentWalls)
					{
						AECManager.UpdateOneWall(adjacentWall , true);
					}
				}
			}
			return doUpdate;
		}
		/// <summary>
		/// Gets the reference plane of the opening.
		/// </summary>
		/// <returns>Plane</returns>
		public Plane GetRefPlane()
		{
			Vector3 pos = this.transformation.ExtractTranslate();
			return new Plane(this.refNormal , pos);
		}
		/// <summary>
		/// Sets the material IDs of the inside and outside part of the opening solid.
		/// </summary>
		/// <param name="insideMaterialID">Inside material ID</param>
		/// <param name="outsideMaterialID">Outside material ID</param>
		public void SetOpeningSolidMaterialIDs(int insideMaterialID , int outsideMaterialID)
		{
			this.innerMatID = insideMaterialID;
			this.outerMatID = outsideMaterialID;
		}
		/// <summary>
		/// Determines whether the opening lies within the given wall segment.
		/// </summary>
		/// <param name="wallSegment">Wall segment</param>
		/// <returns>true if inside</returns>
		public bool IsInsideWallSegment(WallSegment wallSegment)
		{
			if(wallSegment == null || wallSegment.Length.NearZero())
			{
				return false;
			}
			if(wallSegment.WallSide.Location == WallFaceLocation.Front || wallSegment.WallSide.Location == WallFaceLocation.Rear)
			{
				return false;
			}
			Vector2 origin = new Vector2(this.transformation.Matrix.Origin);
			Vector2 perpendicularPoint = wallSegment.PerpendicularPoint(origin);
			return wallSegment.OnLineSegment(perpendicularPoint);
		}
		#endregion

		#region internal methods
		/// <summary>
		/// Gets a value indicating that intersections with neighbouring objects are handled by the AECManager.
		/// </summary>
		public override bool IsHandledByAECManagerIntersection()
		{
			return true;
		}
		/// <summary>
		/// Constructs the solid geometry.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			if(this.openingSolid != null)
			{
				this.openingSolid.Dispose();
				this.openingSolid = null;
			}
			
			// retrieve floor offset
			OpeningObjectProperties opProps = this.OpeningObjectProps;
			this.floorOffset = opProps != null ? opProps.ElementFloorOffset : 0.0;
			if(this.Parent != null)
			{
				BaseWall parentWall = this.Parent as BaseWall;
				if(parentWall != null && opProps != null)
				{					
					if(opProps.AutoElementFloorOffset)
					{
						if(parentWall.Foil != null)
						{
							// determine a point inside the object through which the drop level must be computed
							Vector2 point = new Vector2(this.transformation.ExtractTranslate() + this.refNormal * (0.5 * parentWall.Thickness + 0.02));
							double dropLevel;
							try
							{
								dropLevel = parentWall.Foil.GetDropLevel(point.x, point.y);
							}
							catch
							{
								dropLevel = parentWall.Foil.WorkingPlane.PlanePoint.z;
							}
							this.floorOffset = dropLevel - parentWall.Foil.WorkingPlane.PlanePoint.z;
						}
                    }
				}
			}
			// for parapets and parapet-like openings do not apply the floor offset
			if(opProps == null || !opProps.ParapetHeight.NearZero())
			{
				this.floorOffset = 0.0;
			}
			if(this.contours != null && this.elementContour != null)
			{
				throw new CyUtil.BaseInvalidOperationException(AECStrings.CY_GENERALERROR_SHOULDNEVERHAPPEN);
			}
			if(this.elementContour != null || this.contours != null && this.contours.Count >= 1)
			{
				if(this.elementContour != null)
				{
					// opening solid is created with overlap
					this.openingSolid = this.CreateOpeningSolid(true); 

					// assign the inner and outer material IDs
					this.AssureOpeningSolidMaterialIDs();
				}
				this.openingPolys = this.openingSolid != null ? this.openingSolid.FacesPolys() : null;
				this.UpdateAnchorPoints();
				bool res = this.UpdateMeasureLines();
				this.TransformOpeningSolid(this.openingSolid);
			}
		}
		/// <summary>
		/// Gets a Poly2 that describes the contour of the opening.
		/// </summary>
		/// <param name="contourType">Type the contour is requested for</param>
		/// <returns>Poly2</returns>
		public Poly2 GetOpeningPoly2(OpeningContourType contourType)
		{
			// Compute Poly2 with the dimensions of the opening
			if(this.elementContour != null)
			{
				BaseOpeningElementContour contour = (BaseOpeningElementContour) this.elementContour.Clone();
				contour.ScaleTo(this.Width , this.Height);
				Poly2 retval = contour.GetPolygon();
				
				retval.Winding = CyMath.Util.WindingRule.CounterClockwise;
			    BaseOpeningProperties opProps = this.OpeningProps;

				switch(contourType)
				{
					case OpeningContourType.Inside:
					{
						if(opProps != null && opProps.RabbetType == RabbetType.Outside)
						{
							opProps.ApplyRabbet2D(retval);
						}
						break;
					}
					case OpeningContourType.Outside:
					{
						if(opProps != null && opProps.RabbetType == RabbetType.Inside)
						{
							opProps.ApplyRabbet2D(retval);
						}
						break;
					}
					case OpeningContourType.Element:
					{
						break;
					}
				}

				if(!this.refNormalRotation.NearZero())
				{
					retval.Rotate(this.refNormalRotation);
				}
				return retval;
			}
			return null;
		}
		/// <summary>
		/// Gets a Poly3 that describes the contour of the opening.
		/// </summary>
		/// <param name="contourType">Type the contour is requested for</param>
		/// <returns>Poly3</returns>
		public Poly3 GetOpeningPoly3(OpeningContourType contourType)
		{
			Poly2 openingPoly = this.GetOpeningPoly2(contourType);
			if(openingPoly == null)
			{
				return null;
			}
			return openingPoly.Raise(CyMath.Util.AxisType.YAxis , Plane.planeXZ);
		}
		/// <summary>
		/// Gets a Poly3List that describes the opening.
		/// </summary>
		/// <returns>Poly3List</returns>
		public Poly3ExList  GetOpeningPolys() 
		{ 
			if(this.openingPolys != null) 
				return this.openingPolys.Copy(); 
			return null; 
		}
	
		/// <summary>
		/// Gets a 3d Poly resulting from a the top view cut of the opening polys situated on the x-z plane.
		/// </summary>	
		/// <returns>Poly3</returns>
		public virtual Poly3 GetTopViewPoly()
		{
			BaseOpeningProperties opProps = this.OpeningProps;

			Poly3 retval = new Poly3();
			if(opProps == null) return retval;

			switch(opProps.RabbetType)
			{
				case RabbetType.Inside:
				{
					retval.Points.Add(-0.5 * this.Width , -0.5 * this.parentDepth , 0.0);
					retval.Points.Add(0.5 * this.Width , -0.5 * this.parentDepth , 0.0);
					retval.Points.Add(0.5 * this.Width , 0.5 * this.parentDepth - opProps.RabbetDepth , 0.0);
					int idx = retval.Points.Add(0.5 * this.Width - opProps.RabbetRight , 0.5 * this.parentDepth - opProps.RabbetDepth , 0.0);
					retval.Points.Add(0.5 * this.Width - opProps.RabbetRight , 0.5 * this.parentDepth , 0.0);
					retval.Points.Add(-0.5 * this.Width + opProps.RabbetLeft , 0.5 * this.parentDepth , 0.0);
					retval.Points.Add(-0.5 * this.Width + opProps.RabbetLeft , 0.5 * this.parentDepth - opProps.RabbetDepth , 0.0);
					retval.Points.Add(-0.5 * this.Width , 0.5 * this.parentDepth - opProps.RabbetDepth , 0.0);
				break;
				}
				case RabbetType.Outside:
				{
					retval.Points.Add(-0.5 * this.Width + opProps.RabbetLeft , -0.5 * this.parentDepth , 0.0);
					retval.Points.Add(0.5 * this.Width - opProps.RabbetRight , -0.5 * this.parentDepth , 0.0);
					retval.Points.Add(0.5 * this.Width - opProps.RabbetRight , 0.5 * this.parentDepth - opProps.RabbetDepth , 0.0);
					retval.Points.Add(0.5 * this.Width , 0.5 * this.parentDepth - opProps.RabbetDepth , 0.0);
					retval.Points.Add(0.5 * this.Width , 0.5 * this.parentDepth , 0.0);
					retval.Points.Add(-0.5 * this.Width , 0.5 * this.parentDepth , 0.0);
					retval.Points.Add(-0.5 * this.Width , 0.5 * this.parentDepth - opProps.RabbetDepth , 0.0);
					retval.Points.Add(-0.5 * this.Width + opProps.RabbetLeft , 0.5 * this.parentDepth - opProps.RabbetDepth , 0.0);
				break;
				}
				case RabbetType.None:
				{
					retval.Points.Add(-0.5 * this.Width , -0.5 * this.parentDepth , 0.0);
					retval.Points.Add(0.5 * this.Width , -0.5 * this.parentDepth , 0.0);
					retval.Points.Add(0.5 * this.Width , 0.5 * this.parentDepth , 0.0);
					retval.Points.Add(-0.5 * this.Width , 0.5 * this.parentDepth , 0.0);
				break;
				}
			}
			retval.Closed = true;
			opProps.ApplyMitre3D(retval);
			return retval;
		}
		/// <summary>
		/// Moves the object by the given vector.
		/// </summary>
		/// <param name="translation">Vector to translate by</param>
		/// <param name="createUndoEntry">Determines whether the movement shall be undoable</param>
		public override void Move(CyMath.Vector3 translation , bool createUndoEntry)
		{
			base.Move(translation , createUndoEntry);
			if(this.openingSolid != null)
			{
				this.openingSolid.Translate(translation);
			}
		}
		/// <summary>
		/// Rotates the object by the given angle around the given axis located at the given center.
		/// </summary>
		/// <param name="center">Center of rotation</param>
		/// <param name="axis">Axis of rotation</param>
		/// <param name="angle">Angle of rotation</param>
		/// <param name="createUndoEntry">Determines whether the rotation shall be undoable</param>
		public override void Rotate(CyMath.Vector3 center , CyMath.Vector3 axis , double angle , bool createUndoEntry)
		{
			base.Rotate(center , axis , angle , createUndoEntry);
			if(this.openingSolid != null) this.openingSolid.Rotate(center , axis , angle);
			if(axis.NearEqual(CyMath.Vector3.unitZ)) 
			{
				this.refNormal.Rotate(CyMath.Vector3.zeroVector , axis , angle);
				this.refNormal.Normalize();
			}
		}
		/// <summary>
		/// Gets the anchor points of the object.
		/// </summary>
		public CyMath.Collections.Vector3List AnchorPoints { get { return this.anchorPoints; } }
		/// <summary>
		/// Gets a list of measure intersection lines of the element.
		/// </summary>
		public Line3List MeasureIntersectionLines { get { return this.measureIntersectionLines; } }
		/// <summary>
		/// Gets the height used for measuring.
		/// </summary>
		public double MeasureHeight { get { return this.OpeningHeight; } }

		/// <summary>
		/// Gets a list of toggle offsets that are used to toggle directly inside the object's view in different ways.
		/// </summary>
		/// <param name="toggleOffsets">List of offsets to be filled</param>
		/// <param name="modification">Describes which toggle keys were pressed</param>
		/// <returns>true if toggle offsets could be added</returns>
		public override bool AddToggleOffsets(CyMath.Collections.Vector3List toggleOffsets , Modifications modification)
		{
			// Called when user gave toggle command, resulted list may contain new values
			double opW = this.Width;
			if(!opW.NearZero())
			{
				BaseOpeningProperties opProps = this.OpeningProps;
				bool refNormalPointsInside = this.RefNormalPointsInside;

				int idx = toggleOffsets.Add(new CyMath.Vector3(-0.5 * opW , 0.0 , 0.0));
				if(opProps != null && opProps.RabbetType != RabbetType.None)
				{
					if(refNormalPointsInside && !opProps.RabbetRight.NearZero())
					{
						idx = toggleOffsets.Add(new CyMath.Vector3(-0.5 * opW + opProps.RabbetRight , 0.0 , 0.0));
					}
					else if(!refNormalPointsInside && !opProps.RabbetLeft.NearZero())
					{
						idx = toggleOffsets.Add(new CyMath.Vector3(-0.5 * opW + opProps.RabbetLeft , 0.0 , 0.0));
					}
				}

				idx = toggleOffsets.Add(new CyMath.Vector3(0.5 * opW , 0.0 , 0.0));
				if(opProps != null && opProps.RabbetType != RabbetType.None)
				{
					if(refNormalPointsInside && !opProps.RabbetLeft.NearZero())
					{
						idx = toggleOffsets.Add(new CyMath.Vector3(0.5 * opW - opProps.RabbetLeft , 0.0 , 0.0));
					}
					else if(!refNormalPointsInside && !opProps.RabbetRight.NearZero())
					{
						idx = toggleOffsets.Add(new CyMath.Vector3(0.5 * opW - opProps.RabbetRight , 0.0 , 0.0));
					}
				}
				return true;
			}		
			return false;
		}
		/// <summary>
		/// Transforms a toggle offset vector, usually expressed in object space, into a global vector.
		/// </summary>
		/// <param name="toggleOffset">Toggle offset to be transformed, takes directions and, if offset has an origin, its position</param>
		public override void TransformToggleOffset(CyMath.Vector3 toggleOffset)
		{
			BaseWall parentWall = this.Parent as BaseWall;
			if(parentWall != null)
			{
				Vector3 directionCorrected = toggleOffset.x * parentWall.Direction; 
				toggleOffset.CopyValuesFrom(directionCorrected);
			}
		}
		/// <summary>
		/// Adds custom tasks for executing additional functions to the given task list.
		/// </summary>
		/// <param name="customTasks">List of tasks to which a new task is added</param>
		/// <returns>true if a task was added</returns>
		public bool AddCustomTasks(CustomTaskList customTasks)
		{
			if(customTasks == null) throw new BaseArgumentNullException(AECStrings.CY_BASEOBJECT_CUSTOMTASKNULL);
			if(!(this is BaseRoofWindow))
			{
				customTasks.Add(new CustomTask(ResourceHelper.GetString(AECStrings.CY_OPENING_CUSTOMTASK_NAME_INVERTNORMAL) , new EventHandler(this.InvertNormal) , System.Windows.Forms.Shortcut.None));
				OpeningObjectProperties openingObjectProps = this.OpeningObjectProps;
				if(openingObjectProps != null && openingObjectProps.ChoosableHinge)
				{
					int newIdx = customTasks.Add(new CustomTask(ResourceHelper.GetString(AECStrings.CY_DOOR_CUSTOMTASK_NAME_CHANGEHINGE) , new EventHandler(this.ChangeHinge) , System.Windows.Forms.Shortcut.None));
				}
				return true;
			}
			return false;
		}
		/// <summary>
		/// Gets the auto position of the child text within the object's own object space.
		/// </summary>
		/// <param name="childTextIndex">Index of child text</param>
		/// <returns>Position</returns>			
		public CyMath.Vector3 GetAutoPosition(int childTextIndex)
		{
			CyMath.Vector3 opPos = this.transformation.ExtractTranslate();

			BaseWall bw = this.Parent as BaseWall;
			if(bw != null)
			{
				opPos -= this.refNormal * (0.5 * bw.Thickness);
			}

			return opPos;
		}
		/// <summary>
		/// Gets the auto text of the child text.
		/// </summary>
		/// <param name="childTextIndex">Index of child text</param>
		/// <returns>Auto text</returns>
		public string GetAutoText(int childTextIndex)
		{
			bool sillLevel = true;
			OpeningRepresentationProperties repProps = this.objectProps.GetTypedObject(typeof(OpeningRepresentationProperties)) as OpeningRepresentationProperties;
			if(repProps != null)
			{
				sillLevel = repProps.ShowSillTextDimension;
			}
			Unit lengthUnit = Application.Settings.Unit.Units[(int)Brivelin.PrilaZo.UnitType.Length];
			if(lengthUnit != null)
			{
				return lengthUnit.FormatValue(this.Level , sillLevel);
			}
			return String.Format("{0}" , this.Level);
		}
		/// <summary>
		/// Gets the auto angle of the child text in radian.
		/// </summary>
		/// <param name="childTextIndex">Index of child text</param>
		/// <returns>Auto angle</returns>
		public double GetAutoAngle(int childTextIndex)
		{
			double result = -this.RefNormalRotationZ;
			if(result < -CyMath.Constants.kPi_Half || result.NearEqual(-CyMath.Constants.kPi_Half))
			{
				result += CyMath.Constants.kPi;
			}
			else
			if(result > CyMath.Constants.kPi_Half)
			{
				result -= CyMath.Constants.kPi;
			}
			return result;
		}
		/// <summary>
		/// Gets the auto horizontal alignment of the child text.
		/// </summary>
		/// <param name="childTextIndex">Index of child text</param>
		/// <returns>Alignment</returns>
		public CyGUI.Drawing.HAlignment GetAutoHAlign(int childTextIndex)
		{
			return CyGUI.Drawing.HAlignment.Center;
		}
		/// <summary>
		/// Gets the auto vertical alignment of the child text.
		/// </summary>
		/// <param name="childTextIndex">Index of child text</param>
		/// <returns>Alignment</returns>
		public CyGUI.Drawing.VAlignment GetAutoVAlign(int childTextIndex)
		{
			double result = -this.RefNormalRotationZ;
			if(result < -CyMath.Constants.kPi_Half || result.NearEqual(-CyMath.Constants.kPi_Half) || result > CyMath.Constants.kPi_Half)
			{
				return CyGUI.Drawing.VAlignment.Bottom;
			}
			return CyGUI.Drawing.VAlignment.Top;
		}
		/// <summary>
		/// Rotates the given solid according to the reference normal and moves it to the position of the opening.
		/// </summary>
		/// <param name="solid">Solid to be transformed</param>
		internal void TransformOpeningSolid(Solid solid)
		{
			if(solid == null)
			{
				return;
			}
			solid.Rotate(this.RefNormalRotationXY , 0.0 , 0.0);
			solid.Rotate(0.0 , 0.0 , this.RefNormalRotationZ);
			Vector3 pos = this.transformation.ExtractTranslate();
			solid.Translate(pos);
		}
		#endregion

		#region protected methods
		/// <summary>
		/// Invokes the event handler.
		/// </summary>
		/// <param name="eventArgs">BaseObjectEventArgs</param>
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification (eventArgs);
			if(this.updatingObject) return;
			if(this.Parent == eventArgs.Sender)
			{
				switch(eventArgs.Description)
				{
					case BaseObjectEventDescription.ParentChanged:
					{
						if(!eventArgs.Reactive)
						{
							this.OnParentChanged();
							this.ConstructSolidGeometry();
						}
						break;
					}
					case BaseObjectEventDescription.Moved:
					{
						if(!eventArgs.Reactive)
						{
							bool enableToggle = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.RenderUpdate);
							try
							{
								this.Document.ViewManRemove(this , false);
								this.OnParentChanged();
								this.ConstructSolidGeometry();
								this.Document.ViewManInsert(this , false);
								this.FireBaseObjectModifiedEvent(BaseObjectEventDescription.Moved , null , true);
							}
							finally
							{
								if(enableToggle)
								{
									this.Document.EnableAllViewMans(true);
								}
							}
						}
						break;
					}
					case BaseObjectEventDescription.Resized:
					{
						if(!eventArgs.Reactive)
						{
							bool enableToggle = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.RenderUpdate);
							try
							{
								BaseObjectEventDataResized eventData = eventArgs.Data as BaseObjectEventDataResized;
								if(eventData == null) return;
								Line3 oldLine = eventData.oldGeo as Line3;
								Line3 newLine = eventData.newGeo as Line3;
								if(oldLine == null || newLine == null) return;
								this.objectDocument.ViewManRemove(this , false);	
								Vector3 oldLineVec = oldLine.p2 - oldLine.p1;
								Vector3 newLineVec = newLine.p2 - newLine.p1;
								if(oldLineVec.NearEqual(newLineVec))
								{
									this.Move(newLine.p1 - oldLine.p1 , false);
								}
								else
								{
									Vector3 oldPos = this.transformation.ExtractTranslate();
									double factor;
									oldLine.OnLineSegment(oldPos , CyMath.Constants.kMeasureTolerance , out factor);
									Vector3 newPos = newLine.CreateCollinearPointEx(factor);
									newPos.z = oldPos.z;
									Vector2 refPoint = new Vector2(oldPos + this.refNormal * (0.5 * this.parentDepth));
									Line2 oldLine2 = new Line2(oldLine);
									Vector3 newNormal = newLineVec.CrossProduct(CyMath.Vector3.unitZ);
									newNormal.Normalize();
									if(oldLine2.OnLeftSide(refPoint))
									{
										newNormal.Invert();
									}							
									this.refNormal.CopyValuesFrom(newNormal);
									this.transformation.Reset();
									this.transformation.RotateZ(this.RefNormalRotationZ);
									this.transformation.Move(newPos);
									this.ConstructSolidGeometry();
								}
								this.objectDocument.ViewManInsert(this , false);
								this.FireBaseObjectModifiedEvent(BaseObjectEventDescription.Resized , null , true);
							}
							finally
							{
								if(enableToggle)
								{
									this.Document.EnableAllViewMans(true);
								}
							}
						}
						break;
					}
				}
			}
		}
		/// <summary>
		/// Validates the correct parent wall and may change the parent.
		/// </summary>
		/// <returns>true if parent was changed</returns>
		protected virtual bool ValidateParent()
		{
			IAECElement curParentWall = this.Parent;
			Vector3 pos = this.transformation.ExtractTranslate();
			BaseWall detectedParentWall = null;

			ObjectDetectionArgs odArgs = new ObjectDetectionArgs();
			int idx = odArgs.IncludeTypes.Add(typeof(BaseWall));
			odArgs.ActiveFoil = this.objectFoil;
			IViewMapGeo curVMapGeo = Application.ActiveViewMap as IViewMapGeo;
			if(curVMapGeo != null)
			{				
				detectedParentWall = curVMapGeo.ObjectUnderCursor(pos , odArgs) as BaseWall;
			}
			// change actual parent wall and parent floor
			if(detectedParentWall != null)
			{
				if(!detectedParentWall.IsInsertionWall)
				{
					detectedParentWall = null;
				}
			}
			if(curParentWall != detectedParentWall && detectedParentWall != null)
			{
				detectedParentWall.Document.ViewManRemove(detectedParentWall , false);
				this.objectDocument.ViewManRemove(this , false);
				detectedParentWall.AddChildElement(this , false);
				detectedParentWall.Document.ViewManInsert(detectedParentWall , false);
				this.objectDocument.ViewManInsert(this , false);
				return true;
			}  
			return false;
		}
		/// <summary>
		/// Inserts openings into the 2D representation.
		/// </summary>
		/// <param name="viewMan">Planview</param>
		/// <param name="representationProps">Opening properties</param>
		/// <param name="topViewPoly">View</param>
		protected void	InsertOpeningFilling2DRep(CyCore.ViewMan2D viewMan , OpeningRepresentationProperties representationProps , Poly3 topViewPoly)
		{
			if(!(viewMan is ViewManTopView)) return;			
			V2DPolygon filling = new V2DPolygon(new Poly2(topViewPoly) , representationProps.TopViewFillProps , LineProperties.Empty , V2DObjectBehaviorFlags.Default);
			((V2DObject) filling).Transform(this.transformation.Matrix);
			viewMan.InsertV2DObject((BaseObject) this , (V2DObject) filling);
		}
		/// <summary>
		/// Inserts edges into the 2D representation.
		/// </summary>
		/// <param name="viewMan">Planview</param>
		/// <param name="representationProps">Opening properties</param>
		/// <param name="topViewPoly">View</param>
		protected virtual void InsertOpeningEdges2DRep(CyCore.ViewMan2D viewMan , OpeningRepresentationProperties representationProps , Poly3 topViewPoly)
		{
			if(!(viewMan is ViewManTopView)) return;
			
			BaseOpeningProperties opProps = this.OpeningProps;
			if(opProps == null) return;

			Line2 l1 = new Line2();
			Line2 l2 = new Line2();

			l1.p1.x = -0.5 * this.Width;
			l1.p1.y = -0.5 * this.parentDepth;
			l1.p2.x = 0.5 * this.Width;
			l1.p2.y = -0.5 * this.parentDepth;

			l2.p1.x = -0.5 * this.Width;
			l2.p1.y = 0.5 * this.parentDepth;
			l2.p2.x = 0.5 * this.Width;
			l2.p2.y = 0.5 * this.parentDepth;

			switch(opProps.RabbetType)
			{
				case RabbetType.Inside:
					l2.p1.x += opProps.RabbetLeft;
					l2.p2.x -= opProps.RabbetRight;
				break;
				case RabbetType.Outside:
					l1.p1.x += opProps.RabbetLeft;
					l1.p2.x -= opProps.RabbetRight;
				break;
				case RabbetType.None:
				break;
			}
			if(opProps.MitreInfoLeft != null || opProps.MitreInfoRight != null)
			{
				l1.Extend(1.0 , 1.0);
				l2.Extend(1.0 , 1.0);
				Poly2 topViewPoly2 = new Poly2(topViewPoly);
				Line2List clippedLines = topViewPoly2.CreateClippedLines(l1 , true);	
				if(clippedLines.Count > 0)
				{
					l1.CopyValuesFrom(clippedLines[0]);
				}
				clippedLines = topViewPoly2.CreateClippedLines(l2 , true);	
				if(clippedLines.Count > 0)
				{
					l2.CopyValuesFrom(clippedLines[0]);
				}
			}
			V2DLine v2DL1 = V2DLine.CreateFromLine(l1 , representationProps.InnerEdgeLineProps , V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.ToggleChangesGeo);
			V2DLine v2DL2 = V2DLine.CreateFromLine(l2 , representationProps.OuterEdgeLineProps , V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.ToggleChangesGeo);
			((V2DObject) v2DL1).Transform(this.transformation.Matrix);
			((V2DObject) v2DL2).Transform(this.transformation.Matrix);
			viewMan.InsertV2DObject((BaseObject) this , (V2DObject) v2DL1);
			viewMan.InsertV2DObject((BaseObject) this , (V2DObject) v2DL2);
		}
		/// <summary>
		/// Creates the opening solid (cut into the parenting wall).
		/// </summary>
		/// <param name="useSolidOverlap">determines whether solid must overlap</param>
		/// <returns>Solid</returns>
		protected Solid CreateOpeningSolid(bool useSolidOverlap)
		{
			BaseOpeningProperties ops = this.OpeningProps;
			OpeningObjectProperties objectProperties = this.OpeningObjectProps;
			BaseOpeningElementContour scaledContour = (BaseOpeningElementContour) this.elementContour.Clone();
			scaledContour.ScaleTo(this.Width , this.Height);

			Poly2 efPoly2 = scaledContour.GetPolygon();
			if(this.flipOpeningContour)
			{
				efPoly2.Flip(false , true);
			}
			efPoly2.Winding = CyMath.Util.WindingRule.CounterClockwise;
			if(useSolidOverlap && objectProperties != null)
			{
				if(objectProperties.ParapetHeight.NearZero())
				{
					// set the minimum height of the opening at the bottom to a constant so that all openings
					// are well connected to the floor
					OpeningObjectProperties.EnlargeOpeningPolygon(efPoly2 , 0.01);
				}
			}
			Poly2 flipped2DPoly = (Poly2) efPoly2.Clone();

			if(!this.refNormalRotation.NearZero())
			{
				flipped2DPoly.Rotate(this.refNormalRotation);
			}
			Poly3 parallelPoly = flipped2DPoly.Raise(CyMath.Util.AxisType.YAxis , Plane.planeXZ);

			if(this.mirrorOpeningSolid)
			{
				parallelPoly.Rotate(CyMath.Vector3.zeroVector , CyMath.Vector3.unitZ , CyMath.Constants.kPi);
				parallelPoly.Revert();
			}
			if(ops != null) 
			{
				ops.ApplyLayerInfo(this);            
				ops.ApplyDepthLimit(this.parentDepth);
			}
			Solid retval = new Solid();			
			if(ops == null || ops.RabbetType == RabbetType.None)
			{
				BaseCutOut cutOut = this as BaseCutOut;
				BaseRoofWindow roofWindow = this as BaseRoofWindow;				
				if(roofWindow != null && ops != null)
				{
					BaseRoofWindowProperties rwProps = roofWindow.RoofWindowProps;
					// shift through parent
					double maxShift;
					maxShift = ops.RabbetDepth;
					if(ops.RabbetDepth < -this.elementContour.ElementThickness)
					{
						maxShift = -this.elementContour.ElementThickness;
					}
					if(ops.RabbetDepth > this.parentDepth + this.solidDeeperInside + this.solidDeeperOutside - this.elementContour.ElementThickness)
					{
						maxShift = this.parentDepth + this.solidDeeperInside + this.solidDeeperOutside - this.elementContour.ElementThickness;
					}
					double shiftedContourDepth = this.parentDepth + this.solidDeeperInside + this.solidDeeperOutside - maxShift - this.elementContour.ElementThickness;
					double newFacetHeight = maxShift + this.solidDeeperOutside + this.elementContour.ElementThickness;
					if(useSolidOverlap) newFacetHeight += 0.01;
					if(newFacetHeight > 0)
					{
						retval.Sweep(parallelPoly , CyMath.Vector3.unitY * newFacetHeight);
						double parentUpShift = 0.5 * this.parentDepth - maxShift - this.elementContour.ElementThickness;
						retval.Translate(0 , parentUpShift , 0);
					}
					// create part of solid that is outside (above) the roof solid					
					Solid upperSolid = new Solid();
					Poly2 ssPoly2 = (Poly2) efPoly2.Clone();
					Poly2 efPoly2CC = (Poly2) efPoly2.Clone();
					double localCCWRoofSlope = CyMath.Constants.kPi_Quarter;
					if(roofWindow.ParentRoofCrease != null)
					{
						localCCWRoofSlope = roofWindow.ParentRoofCrease.Pitch;
					}
					rwProps.UpdateReveals(ssPoly2 , shiftedContourDepth , localCCWRoofSlope);
					if(!this.refNormalRotation.NearZero())
					{
						ssPoly2.Rotate(this.refNormalRotation);
						efPoly2CC.Rotate(this.refNormalRotation);
					}
					Poly3 upperPoly = ssPoly2.Raise(CyMath.Util.AxisType.YAxis , Plane.planeXZ);
					Poly3 upperPolyCC = efPoly2CC.Raise(CyMath.Util.AxisType.YAxis , Plane.planeXZ);
					newFacetHeight = this.parentDepth - maxShift - this.elementContour.ElementThickness + this.solidDeeperInside;
					if(useSolidOverlap) newFacetHeight += 0.01;
					if(newFacetHeight > 0)
					{
						upperPolyCC.Translate(CyMath.Vector3.unitY * newFacetHeight);
						upperSolid.PolyBox(upperPoly , upperPolyCC);
						double upperShift = -(0.5 * this.parentDepth + this.solidDeeperInside);
						if(useSolidOverlap) upperShift -= 0.01;
						upperSolid.Translate(0 , upperShift , 0);
						retval.Union(upperSolid);
					}
				}
				else if(cutOut != null)
				{					
					bool inside = this.RefNormalPointsInside;
					double newFacetHeight = cutOut.Depth + (inside ? this.solidDeeperInside : this.solidDeeperOutside);
					if(useSolidOverlap) newFacetHeight += 0.01;
					retval.Sweep(parallelPoly , CyMath.Vector3.unitY * newFacetHeight);
					double parentUpShift = -0.5 * this.parentDepth;
					if(inside) parentUpShift -= this.solidDeeperInside;
					if(useSolidOverlap) parentUpShift -= 0.01;
					retval.Translate(0 , parentUpShift , 0);
				}
				else
				{
					double newFacetHeight = this.parentDepth + this.solidDeeperInside + this.solidDeeperOutside;
					if(useSolidOverlap) newFacetHeight += 0.02;
					if(ops != null && (ops.MitreInfoLeft != null || ops.MitreInfoRight != null))
					{
						Poly2 ssPoly2         = (Poly2) efPoly2.Clone();
						Poly2 ssPoly2Opposite = (Poly2) efPoly2.Clone();
						double depthShift = ops.RabbetDepth + this.solidDeeperOutside;
						if(useSolidOverlap) depthShift += 0.01;
						ops.ApplyMitre2D(ssPoly2 ,          true , depthShift , newFacetHeight);
						ops.ApplyMitre2D(ssPoly2Opposite , false , depthShift , newFacetHeight);
						if(!this.refNormalRotation.NearZero())
						{
							ssPoly2.Rotate(this.refNormalRotation);
							ssPoly2Opposite.Rotate(this.refNormalRotation);
						}
						Poly3 poly1 = ssPoly2.Raise(CyMath.Util.AxisType.YAxis , Plane.planeXZ);
						Poly3 poly2 = ssPoly2Opposite.Raise(CyMath.Util.AxisType.YAxis , Plane.planeXZ);
						poly2.Translate(CyMath.Vector3.unitY * newFacetHeight);
						retval.PolyBox(poly1 , poly2);
					}
					else
					{
						retval.Sweep(parallelPoly , CyMath.Vector3.unitY * newFacetHeight);
					}
					double parentUpShift = -(0.5 * this.parentDepth + this.solidDeeperInside);
					if(useSolidOverlap) parentUpShift -= 0.01;
					retval.Translate(0 , parentUpShift , 0);
				}
			}
			else if(ops.RabbetType == RabbetType.Inside)
			{
				double newFacetHeight = this.parentDepth - ops.RabbetDepth + this.solidDeeperInside;
				if(useSolidOverlap) newFacetHeight += 0.01;
				retval.Sweep(parallelPoly , CyMath.Vector3.unitY * newFacetHeight);
				double parentUpShift = -(0.5 * this.parentDepth + this.solidDeeperInside);
				if(useSolidOverlap) parentUpShift -= 0.01;
				retval.Translate(0 , parentUpShift , 0);
				Solid subSolid = new Solid();
				flipped2DPoly = (Poly2) efPoly2.Clone();
				ops.ApplyRabbet2D(flipped2DPoly);
				if(!this.refNormalRotation.NearZero())
				{
					flipped2DPoly.Rotate(this.refNormalRotation);
				}
				parallelPoly = flipped2DPoly.Raise(CyMath.Util.AxisType.YAxis , Plane.planeXZ);
				newFacetHeight = ops.RabbetDepth + this.solidDeeperOutside;
				if(useSolidOverlap) newFacetHeight += 0.01;
				subSolid.Sweep(parallelPoly , CyMath.Vector3.unitY * newFacetHeight);
				parentUpShift = 0.5 * this.parentDepth - ops.RabbetDepth;
				subSolid.Translate(0 , parentUpShift , 0);
				retval.Union(subSolid);
			}
			else if(ops.RabbetType == RabbetType.Outside)
			{
				double newFacetHeight = ops.RabbetDepth + this.solidDeeperOutside;
				if(useSolidOverlap) newFacetHeight += 0.01;
				retval.Sweep(parallelPoly , CyMath.Vector3.unitY * newFacetHeight);
				double parentUpShift = 0.5 * this.parentDepth - ops.RabbetDepth;
				retval.Translate(0 , parentUpShift , 0);
				Solid subSolid = new Solid();
				flipped2DPoly = (Poly2) efPoly2.Clone();
				ops.ApplyRabbet2D(flipped2DPoly);
				if(!this.refNormalRotation.NearZero())
				{
					flipped2DPoly.Rotate(this.refNormalRotation);
				}
				parallelPoly = flipped2DPoly.Raise(CyMath.Util.AxisType.YAxis , Plane.planeXZ);
				newFacetHeight = this.parentDepth - ops.RabbetDepth + this.solidDeeperInside;
				if(useSolidOverlap) newFacetHeight += 0.01;
				subSolid.Sweep(parallelPoly , CyMath.Vector3.unitY * newFacetHeight);
				parentUpShift = -(0.5 * this.parentDepth + this.solidDeeperInside);
				if(useSolidOverlap) parentUpShift -= 0.01;
				subSolid.Translate(0 , parentUpShift , 0);
				retval.Union(subSolid);
			}
			return retval;
		}
		/// <summary>
		/// Opening spezific addition function for reading serialized data.
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">Context</param>
		protected BaseOpening(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		: base(info , context)
		{
			this.refNormal = (Vector3) info.GetValue("parRefNormal" , typeof(Vector3));
			this.refNormalRotation = (double) info.GetValue("parRefNormalRotation" , typeof(double));
		}
		#endregion

		#region private methods
		private readonly Vector3List  anchorPoints = new Vector3List();
		private readonly Line3List measureIntersectionLines = new Line3List();
		/// <summary>
		/// Assigns the inner and outer material IDs to the opening solid, splitting it at the rabbet if necessary.
		/// </summary>
		private void AssureOpeningSolidMaterialIDs()
		{
			if(this.openingSolid == null || this.openingSolid.IsEmpty)
			{
				return;
			}
			if(this is BaseCutOut)
			{
				if(this.RefNormalPointsInside)
				{
					this.openingSolid.SetMaterialID(this.innerMatID);
					return;
				}
				this.openingSolid.SetMaterialID(this.outerMatID);
				return;
			}
			double rabbetDepth = 0.5 * this.parentDepth;
			BaseOpeningProperties opProps = this.OpeningProps;
			if(opProps != null)
			{
				rabbetDepth = opProps.RabbetDepth;
			}
			double splitY = 0.5 * this.parentDepth - rabbetDepth;
			if(splitY < -0.5 * this.parentDepth)
			{
				this.openingSolid.SetMaterialID(this.outerMatID);
				return;
			}
			if(splitY > 0.5 * this.parentDepth)
			{
				this.openingSolid.SetMaterialID(this.innerMatID);
				return;
			}
			Plane splitPlane = new Plane(CyMath.Vector3.unitY , new CyMath.Vector3(0.0 , splitY , 0.0));
			Solid outerPart = new Solid();
			Solid innerPart = new Solid();
			this.openingSolid.Split(splitPlane , outerPart , innerPart , -1);
			outerPart.SetMaterialID(this.outerMatID);
			innerPart.SetMaterialID(this.innerMatID);
			Solid unitedSolid = Solid.Union(outerPart , innerPart);
			if(unitedSolid != null && !unitedSolid.IsEmpty)
			{
				this.openingSolid.Dispose();
				this.openingSolid = unitedSolid;
			}
			outerPart.Dispose();
			innerPart.Dispose();
		}
		/// <summary>
		/// Updates the anchor points of the opening.
		/// </summary>
		/// <returns>true if updated</returns>
		private bool UpdateAnchorPoints()
		{
			this.anchorPoints.Clear();
			Poly3 topViewPoly = this.GetTopViewPoly();
			Poly3 bottomPoly  = new Poly3(topViewPoly);
			topViewPoly.Translate(0.0 , 0.0 , -0.5 * this.Height);
			topViewPoly.Transform(this.transformation.Matrix);
			this.anchorPoints.AddRange(topViewPoly.Points);
			bottomPoly.Translate(0.0 , 0.0 , 0.5 * this.Height);
			bottomPoly.Transform(this.transformation.Matrix);
			this.anchorPoints.AddRange(bottomPoly.Points);
			return true;
		}
		/// <summary>
		/// Updates the measure lines of the opening.
		/// </summary>
		/// <returns>true if updated</returns>
		private bool UpdateMeasureLines()
		{
			this.measureIntersectionLines.Clear();
			Poly3 topViewPoly= this.GetTopViewPoly();
			Poly3 bottomPoly  = new Poly3(topViewPoly);
			topViewPoly.Translate(0.0 , 0.0 , -0.5 * this.Height);
			topViewPoly.Transform(this.transformation.Matrix);
			bottomPoly.Translate(0.0 , 0.0 , 0.5 * this.Height);
			bottomPoly.Transform(this.transformation.Matrix);
			this.measureIntersectionLines.AddRange(topViewPoly.GetEdges());
			this.measureIntersectionLines.AddRange(bottomPoly.GetEdges());
			if(topViewPoly.PointCount == bottomPoly.PointCount)
			{
				for(int i = 0 ; i < topViewPoly.PointCount ; i++)
				{
					int idx = this.measureIntersectionLines.Add(new Line3(topViewPoly.Points[i] , bottomPoly.Points[i]));
				}
			}
			return true;		
		}
		/// <summary>
		/// Inverts the normal of the opening.
		/// </summary>
		/// <param name="sender">Sender</param>
		/// <param name="e">Event args</param>
		private void InvertNormal(object sender , System.EventArgs e)
		{
			bool doUpdate = this.InitializeUpdate();
			this.refNormal.Invert();
			Vector3 pos = this.transformation.ExtractTranslate();
			this.transformation.Reset();
			this.transformation.RotateZ(this.RefNormalRotationZ);
			this.transformation.Move(pos);
            this.ConstructSolidGeometry();
			this.FinalizeUpdate(doUpdate);
		}
		/// <summary>
		/// Changes the hinge of the opening.
		/// </summary>
		/// <param name="sender">Sender</param>
		/// <param name="e">Event args</param>
		private void ChangeHinge(object sender , System.EventArgs e)
		{
			bool doUpdate = this.InitializeUpdate();
			OpeningObjectProperties openingObjectProps = this.OpeningObjectProps;
			if(openingObjectProps != null && openingObjectProps.ChoosableHinge)
			{
				openingObjectProps.LeftHinge = !openingObjectProps.LeftHinge;
			}
            this.ConstructSolidGeometry();
			this.FinalizeUpdate(doUpdate);
		}
		#endregion

		#region public (static) functions
		/// <summary>This method gets the normal's rotation related to the xy-plane</summary>
		/// <returns>Rotation angle in radian</returns>
		public static double GetNormalRotationXY(Vector3 normal)
		{
			if(normal.NearEqual(Vector3.zeroVector)) return 0.0;

			if(normal.NearEqual(Vector3.unitZ) || normal.NearEqual(Vector3.negativeUnitZ))
			{
				return -CyMath.Constants.kPi_Half;
			}
			else
			{
				Vector3 vecNormalPlanar = new CyMath.Vector3(normal.x , normal.y , 0.0);
				return -normal.GetAngleTo(vecNormalPlanar);
			}
		}
		/// <summary>
		/// This method gets the normal's rotation related to the z-axis.
		/// </summary>
		/// <returns>Rotation angle in radian</returns>
		public static double GetNormalRotationZ(Vector3 normal)
		{
			if(normal.NearEqual(Vector3.zeroVector) || normal.NearEqual(Vector3.unitZ) || normal.NearEqual(Vector3.negativeUnitZ))
			{
				return 0.0;
			}
			else
			{
				Vector2 vecNormalPlanar = new Vector2(normal.x , normal.y);
				return -(vecNormalPlanar.Angle + CyMath.Constants.kPi_Half);
			}
		}
		
		/// <summary>
		/// Defines an opening contour type.
		/// </summary>
		public enum OpeningContourType
		{
			Inside,
			Outside,
			Element,
		}

		/// <summary>
		/// Activates the given scene node into an opening chunk and returns its contours.
		/// </summary>	
		/// <param name="sceneNode">SceneNode</param>	
		/// <returns>Opening contours</returns>
		public static BaseOpeningContourList ReadOpeningChunkFromSceneNode(ISceneNode sceneNode)
		{
			if(sceneNode == null) return null;
			BaseOpeningContourList c = null; 
			IFileChunkEnumerator enumerator = sceneNode.NonVisualChunks.GetEnumerator();
			try
			{
				while(enumerator.MoveNext())
				{
					FileChunk chunk = enumerator.Current;
					if(chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_OPENING)
					{
						try
						{
							c = BaseOpening.ReadOpeningChunk(chunk);
						}
						catch(Exception ex)
						{
							Logging.Log(null , AECStrings.CY_EXCEPTIONNOTACTIVATE_OPENING , ex.ToString() , LoggingType.Error);
						}
					}
				}
			}
			finally
			{
				IDisposable disposer = enumerator as IDisposable;
				if(disposer != null)
				{
					disposer.Dispose();
				}
			}
			return c;
		}
		/// <summary>
		/// Activates the given chunk into an opening contour list.
		/// </summary>
		/// <param name="fileChunk">Chunk</param>
		/// <returns>Opening contours</returns>
		public static BaseOpeningContourList ReadOpeningChunk(FileChunk fileChunk)
		{
			if(fileChunk == null || fileChunk.ChunkID != BrivelinChunkIDs.CYG_CHUNK_ID_OPENING)  return null;
			BaseOpeningContourList contours = null;      
			try
			{
				BinaryReader reader = fileChunk.OpenRead();        
				string assemblyQualifiedClassName = reader.ReadString();           
					int chunkContentSize = reader.ReadInt32();										
					MemoryStream chunkContentStream = new MemoryStream(reader.ReadBytes(chunkContentSize));
				contours = (BaseOpeningContourList) CyUtil.Serialization.Util.CreateFormatter(new OpeningChunkBinder()).Deserialize(chunkContentStream);				
				chunkContentStream.Close();
			}
			catch(Exception ex)
			{
				Logging.Log(null , AECStrings.CY_EXCEPTIONNOTACTIVATE_OPENING , ex.ToString() , LoggingType.Error);
			}
			finally
			{
				fileChunk.Close();
			}
			return contours;
		}	
		/// <summary>
		/// Writes an opening chunk and returns it.
		/// </summary>
		/// <param name="contours">Opening contours</param>
		/// <returns>Chunk</returns>
		public static FileChunk WriteOpeningChunk(BaseOpeningContourList contours)
		{
			if(contours == null || contours.Count == 0)
			{
				return null;
			}
			FileChunk fileChunk = null;
			try
			{
				MemoryStream chunkContentStream = new MemoryStream();
				BinaryWriter chunkContentWriter = new BinaryWriter(chunkContentStream);
				
				chunkContentWriter.Write(contours.GetType().AssemblyQualifiedName);
				
					MemoryStream contoursSerializeStream = new MemoryStream();
					CyUtil.Serialization.Util.DefaultFormatter.Serialize(contoursSerializeStream , contours);
				chunkContentWriter.Write((int) contoursSerializeStream.Length);
				chunkContentWriter.Write(contoursSerializeStream.GetBuffer() , 0 , (int) contoursSerializeStream.Length);
				contoursSerializeStream.Close();
				fileChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_OPENING , chunkContentStream.ToArray());
				chunkContentStream.Close();
			}
			catch(Exception ex)
			{
				Logging.Log(null , AECStrings.CY_EXCEPTIONNOTGENERATE_OPENING , ex.ToString() , LoggingType.Error);
			}
			return fileChunk;
		}
		/// <summary>
		/// Activates the given scene node into an opening chunk and returns its contours.
		/// </summary>	
		/// <param name="sceneNode">SceneNode</param>	
		/// <returns>BaseOpeningElementContour</returns>
		public static BaseOpeningElementContour ReadOpeningElementChunkFromSceneNode(ISceneNode sceneNode)
		{
			if(sceneNode == null) return null;
			BaseOpeningElementContour c = null; 
			IFileChunkEnumerator enumerator = sceneNode.NonVisualChunks.GetEnumerator();
			try
			{
				while(enumerator.MoveNext())
				{
					FileChunk chunk = enumerator.Current;
					if(chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_OPENING_ELEMENT)
					{
						try
						{
							c = BaseOpening.ReadOpeningElementChunk(chunk);
							break;
						}
						catch(Exception ex)
						{
							Logging.Log(null , AECStrings.CY_EXCEPTIONNOTACTIVATE_OPENINGELEMENT , ex.ToString() , LoggingType.Error);
						}
					}
				}
			}
			finally
			{
				IDisposable disposer = enumerator as IDisposable;
				if(disposer != null)
				{
					disposer.Dispose();
				}
			}
			return c;
		}
		/// <summary>
		/// Activates the given chunk into an opening contour list.
		/// </summary>
		/// <param name="fileChunk">Chunk</param>
		/// <returns>BaseOpeningElementContour</returns>
		public static BaseOpeningElementContour ReadOpeningElementChunk(FileChunk fileChunk)
		{
			if(fileChunk == null || fileChunk.ChunkID != BrivelinChunkIDs.CYG_CHUNK_ID_OPENING_ELEMENT)  return null;
			BaseOpeningElementContour contour = null;      
			try
			{
				BinaryReader reader = fileChunk.OpenRead();   				
				string assemblyQualifiedClassName = reader.ReadString();           
					int chunkContentSize = reader.ReadInt32();							
					MemoryStream chunkContentStream = new MemoryStream(reader.ReadBytes(chunkContentSize));					
				contour = (BaseOpeningElementContour) CyUtil.Serialization.Util.CreateFormatter(new OpeningChunkBinder()).Deserialize(chunkContentStream);				
				chunkContentStream.Close();
			}
			catch(Exception ex)
			{
				Logging.Log(null , AECStrings.CY_EXCEPTIONNOTACTIVATE_OPENINGELEMENT , ex.ToString() , LoggingType.Error);
			}
			finally
			{
				fileChunk.Close();
			}
			return contour;
		}	
		/// <summary>
		/// Writes an opening chunk and returns it.
		/// </summary>
		/// <param name="contour">Opening contour element</param>
		/// <returns>Chunk</returns>
		public static FileChunk WriteOpeningElementChunk(BaseOpeningElementContour contour)
		{
			if(contour == null)
			{
				return null;
			}
			FileChunk fileChunk = null;
			try
			{
				MemoryStream chunkContentStream = new MemoryStream();
				BinaryWriter chunkContentWriter = new BinaryWriter(chunkContentStream);
				
				chunkContentWriter.Write(contour.GetType().AssemblyQualifiedName);
				
					MemoryStream contoursSerializeStream = new MemoryStream();
					Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize(contoursSerializeStream , contour);
				chunkContentWriter.Write((int) contoursSerializeStream.Length);
				chunkContentWriter.Write(contoursSerializeStream.GetBuffer() , 0 , (int) contoursSerializeStream.Length);
				contoursSerializeStream.Close();
				fileChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_OPENING_ELEMENT , chunkContentStream.ToArray());
				chunkContentStream.Close();
			}
			catch(Exception ex)
			{
				Logging.Log(null , AECStrings.CY_EXCEPTIONNOTGENERATE_OPENINGELEMENT , ex.ToString() , LoggingType.Error);
			}
			return fileChunk;
		}
		/// <summary>
		/// Resolves types as the default formatter does, but admits only what the opening chunks
		/// hold: the contour list and contours with their enums, and the CyMath geometry of the
		/// paths. Any other type stops the read.
		/// </summary>
		private sealed class OpeningChunkBinder : DefaultSerializationBinder
		{
			public override Type BindToType(string assemblyName, string typeName)
			{
				Type type = base.BindToType(assemblyName, typeName);
				if(type != null && (type.Assembly == typeof(Path2).Assembly || type == typeof(BaseOpeningContourList) || type.DeclaringType == typeof(BaseOpeningContourList)
					|| type == typeof(BaseOpeningContour) || type == typeof(BaseOpeningElementContour) || type == typeof(OpeningContourDirectionType) || type == typeof(BaseOpeningObject.OpeningObjectType)))
				{
					return type;
				}
				throw new SerializationException(typeName + ", " + assemblyName);
			}
		}
		#endregion
        public double GetArea(params object[] options)
        {
            OpeningContourType contourType = OpeningContourType.Element;
            if (options != null)
            {
                if (options.Length > 0 && options[0] != null && options[0] is OpeningContourType)
                {
                    contourType = (OpeningContourType)options[0];
                }
            }
            Poly2 poly2 = GetOpeningPoly2(contourType);
            if (poly2 != null)
            {
                return poly2.Area;
            }
            return 0.0;
        }
        public AreaResult GetAreaResult(params object[] options)
        {
            OpeningContourType contourType = OpeningContourType.Element;
            if (options != null)
            {
                if (options.Length > 0 && options[0] != null && options[0] is OpeningContourType)
                {
                    contourType = (OpeningContourType)options[0];
                }
            }
            Poly2 poly2 = GetOpeningPoly2(contourType);
            if (poly2 != null)
            {
                Poly3Ex poly3Ex = new Poly3Ex(new Poly3(poly2));                
                AreaResult result=FormulaCreator.CreateAreaResult(poly3Ex);
                return result;
            }
            return null;
        }

        public double GetVolume(params object[] options)
        {
            if (this.elementContour == null)
            {
                return 0.0;
            }
            Solid solid = this.CreateOpeningSolid(false);
            double rval = solid.Volume();
            solid.Dispose();
            return rval;
        }
        public VolumeResult GetVolumeResult(params object[] options)
        {
            if (this.elementContour == null)
            {
                return null;
            }
            Solid solid = this.CreateOpeningSolid(false);
            VolumeResult result = FormulaCreator.CreateVolumeResult(solid);
            return result;
        }
        public virtual void OnParentChanged()
        {
            this.parentDepth = 0.3;
            this.parentHeight = 2.8;
            this.solidDeeperInside = 0.0;
            this.solidDeeperOutside = 0.0;
            if (this.Parent != null)
            {
                BaseWall parentWall = this.Parent as BaseWall;
                if (parentWall != null)
                {
                    this.parentDepth = parentWall.Thickness;
                    this.parentHeight = parentWall.Height;
                return;        
                }
                BaseCeiling parentCeiling = null;
                Vector3 pos = this.transformation.ExtractTranslate();
                BaseStair stair = Parent as BaseStair;                
                if (stair != null)
                {
                    BStory story = AECManager.GetStoryFromFoil(stair.Document,stair.Foil);
                    if (story != null && story.Building!=null)
                    {
                       parentCeiling = story.Building.Environment.GetObjectAtPos(ObjectSearchScope.GivenObject, story, typeof(BaseCeiling), new CyMath.Vector2(pos.x,pos.y))as BaseCeiling;
                    }
                }
                if (parentCeiling == null)
                    parentCeiling = this.Parent as BaseCeiling;
                if (parentCeiling != null)
                {
                    this.parentDepth = parentCeiling.Thickness;
                    this.parentHeight = parentCeiling.Thickness;

                    BStory parentStory = AECManager.GetStoryFromFoil(parentCeiling.Document, parentCeiling.Foil);                    
                    if (parentStory != null && parentStory.Building!=null)
                    {
                        BStory adjacentStory = parentStory.Building.GetAdjacentStory(parentStory,true);
                        if(adjacentStory != null)
                        {
                            BaseFloor FloorBelow = parentStory.Building.Environment.GetObjectAtPos(ObjectSearchScope.GivenObject, adjacentStory, typeof(BaseFloor), new CyMath.Vector2(pos.x,pos.y))as BaseFloor;
                            if (FloorBelow != null)
                            {                               
                                this.solidDeeperOutside = FloorBelow.FloorProps.Thickness;
                            }
                        }
                    }
                    return;
                }
                BaseRoof parentRoof = this.Parent as BaseRoof;
                if (parentRoof != null)
                {
                    double minOverlapCCW = parentRoof.RoofProps.CladdingProps.CladdingThickness;
                    double minOverlapCW = parentRoof.RoofProps.DefaultCrease.ConstructionThickness;
                    BStory story = AECManager.GetStoryFromFoil(this.objectDocument , this.objectFoilGuid);
                    if (story != null && story.Building != null)
                    {
                        BaseInternalCladding intCladding =story.Building.Environment.GetObjectAtPos(ObjectSearchScope.GivenObject, story, typeof(BaseInternalCladding), new CyMath.Vector2(pos.x,pos.y)) as BaseInternalCladding;
                        if (intCladding != null)
                        {                        
                            minOverlapCW = parentRoof.RoofProps.DefaultCrease.Rafter.Height + intCladding.Thickness;
                        }
                    }
					if(minOverlapCCW < minOverlapCW)
					{
						this.parentDepth = 2.0 * minOverlapCCW;
						this.solidDeeperInside = minOverlapCW - minOverlapCCW;
					}
					else
					{
						this.parentDepth = 2.0 * minOverlapCW;
						this.solidDeeperOutside = minOverlapCCW - minOverlapCW;
					}	
                }
            }
        }
        public override void OnPastedObject(CopyObjectsEventArgs eventArgs)
        {
            base.OnPastedObject(eventArgs);
            bool validate = true;
            if (this.Parent is BaseWall)
            {
                IIBaseObjectEnumerator enumerator = eventArgs.Objects.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        object current = enumerator.Current;
                        if ((current != this) && (current == this.Parent))
                        {
                            validate = false;
                            break;
                        }
                    }
                }
                finally
                {
                    IDisposable disposer = enumerator as IDisposable;
                    if (disposer != null)
                    {
                        disposer.Dispose();
                    }
                }
            }
            if (validate && this.ValidateParent())
            {
                this.OnParentChanged();
            }
        }
        public virtual double GetNicheDepth(bool inside)
        {
            BaseOpeningProperties opProps = this.OpeningProps;
            if (opProps == null)
            {
                return 0.0;
            }
            double elemThickness = 0.0;
            if (this.elementContour != null)
            {
                elemThickness = this.elementContour.ElementThickness;
            }
            if (inside)
            {
                return ((this.parentDepth - opProps.RabbetDepth) - elemThickness) + this.solidDeeperInside;
            }
            return opProps.RabbetDepth + this.solidDeeperOutside;
        }
        public virtual Poly3 GetNichePolygon(bool inside, bool extrudeBoundingEdge, double additionalBoundingEdgeMovement)
        {
            BaseOpeningProperties opProps = this.OpeningProps;
            double rabbetDepth = 0.0;
            if (opProps != null)
            {
                rabbetDepth = opProps.RabbetDepth;
            }
            else
            {
                BaseCutOut cutOut = this as BaseCutOut;
                if (cutOut != null)
                {
                    rabbetDepth = inside ? - cutOut.Depth : cutOut.Depth;
                }
            }
            double elemThickness = 0.0;
            if (this.elementContour != null)
            {
                elemThickness = this.elementContour.ElementThickness;
            }
            Poly2 nichePoly = new Poly2(this.GetTopViewPoly());
            Poly2 envelopePoly2 = new Poly2();
            if (inside)
            {                                
                double yshift = 0.5 * this.parentDepth - rabbetDepth - elemThickness ;
                if (yshift > -0.5 * this.parentDepth)
                {                    
                    int vertIdx = envelopePoly2.Points.Add(new Vector2(  this.Width, yshift));
                    vertIdx = envelopePoly2.Points.Add(new Vector2(- this.Width, yshift));
                    vertIdx = envelopePoly2.Points.Add(new Vector2(- this.Width, yshift + this.parentDepth));
                    vertIdx = envelopePoly2.Points.Add(new Vector2(  this.Width, yshift + this.parentDepth));
                }
            }
            else
            {                
                double affYShift = 0.5 * this.parentDepth - rabbetDepth ;
                if (affYShift < 0.5 * this.parentDepth)
                {                    
                    int vertIdx = envelopePoly2.Points.Add(new Vector2(- this.Width, affYShift));
                    vertIdx = envelopePoly2.Points.Add(new Vector2(  this.Width, affYShift));
                    vertIdx = envelopePoly2.Points.Add(new Vector2(  this.Width, affYShift - this.parentDepth));
                    vertIdx = envelopePoly2.Points.Add(new Vector2(- this.Width, affYShift - this.parentDepth));
                }
            }
            if (envelopePoly2.PointCount == 0)
            {
                return null;
            }
            Poly2List polyClipRes = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, nichePoly, envelopePoly2);
            if (polyClipRes != null && polyClipRes.Count >= 1)
            {
                nichePoly.CopyValuesFrom(polyClipRes[0]);
            }

            // extend niche height by shifting contour lying on opposite side of refNormal
            if (extrudeBoundingEdge || !additionalBoundingEdgeMovement.NearZero() ||
                ( inside && !solidDeeperInside.NearZero() || !inside && !solidDeeperOutside.NearZero()))
            {
                int boundingEdgeIdx = -1;
                double boundingVertexYPos = inside ? - 0.5 * parentDepth : 0.5 * parentDepth;
                CyMath.Geo2D.Line2 tmpEdge = new Line2();
                for (int edgeIdx = 0; edgeIdx < nichePoly.EdgeCount; edgeIdx++)
                {
                    nichePoly.GetEdge(edgeIdx, tmpEdge);
                    if (tmpEdge.p1.y.NearEqual(boundingVertexYPos))
                    {
                        if (tmpEdge.p2.y.NearEqual(boundingVertexYPos))
                        {
                            boundingEdgeIdx = edgeIdx;
                            break;
                        }
                    }
                }
                if (boundingEdgeIdx >= 0)
                {
                    double shift = inside ? solidDeeperInside : solidDeeperOutside;
                    if (extrudeBoundingEdge)
                    {
                        shift += 0.01;
                    }
                    shift += additionalBoundingEdgeMovement;
                    bool suc = nichePoly.MoveEdgeParallel(boundingEdgeIdx, shift);
                }

            }
            return new Poly3(nichePoly);
        }
        public virtual Solid GetNicheSolid(bool inside, bool extrudeBoundingEdge, double additionalBoundingEdgeMovement)
        {
            Poly3 nicheSolid = this.GetNichePolygon(inside, extrudeBoundingEdge, additionalBoundingEdgeMovement);
            if ( nicheSolid == null || !nicheSolid.IsValid)
            {
                return null;
            }
            Solid nicheSolidShapeCopy = new Solid();
            nicheSolidShapeCopy.Sweep(nicheSolid, CyMath.Vector3.unitZ * this.Height);
            nicheSolidShapeCopy.Translate(0, 0, -0.5 * this.Height);
            return nicheSolidShapeCopy;
        }
	}
}
