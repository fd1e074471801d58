/*
 * Models one sloped plane of a roof section in a 2D profile whose x axis runs horizontally from
 * the wall reference and whose y axis is height. It stores the layer geometry, its child parts
 * (battens, eaves board, tie pieces) and the settings for an optional second double-roof layer. It
 * persists these through ISerializable and dialog defaults. It builds section outlines for the
 * rafter, purlins and double roof. When an eave, ridge or purlin value is dragged, an Adjust
 * method first sets Pitch from a moved point and a fixed point, then ComputeAfterCreaseRotation
 * re-derives the inferior purlin, the projection or the eaves height. Child parts keep a
 * ParentCrease back-link that construction, copying and OnReconstructReferences must each set
 * again.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using GarmeZo;

using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.Elements.Roof;
using System.Windows.Forms;
using Brivelin.AECPlus.BatiRoof.SectionPair;

namespace Brivelin.AECPlus.BatiRoof
{	
	/// <summary>
	/// The serialization keys written in GetObjectData must match those read by the protected
	/// deserialization constructor. The double-roof keys are the exception: they are read inside a
	/// try block, so streams that lack them still load.
	/// </summary>
	[Serializable]
	public class Crease: RoofCrease, ICloneable, ISerializable, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// Horizontal x at which this crease starts. The crease line's height there is
		/// GetCutPointHeight.
		/// </summary>
		private double mLayerDistance;
		/// <summary>
		/// Height of the crease line at x = 0. GetCreaseLine(eWallPoint) starts from (0,
		/// LayerHeight).
		/// </summary>
		private double mLayerHeight;
		/// <summary>
		/// Height of the crease line at the eave point x = LayerDistance - Projection.
		/// GetCreaseLine(eEavePoint) and GetFixedPoint(eEave) use this point.
		/// </summary>
		private double mEavesHeight;
		/// <summary>
		/// Horizontal run of the crease. LayerDistance + SectionWidth is the x of the ridge end in
		/// CreateRafterView and in the rotation helpers.
		/// </summary>
		private double mSectionWidth;
		/// <summary>
		/// Set only by ComputeHeight. It is serialized, but CopyValues does not copy it.
		/// </summary>
		private double mProjectionHeight;
		/// <summary>
		/// When true, GetSuppHeight derives purlin support heights from EavesHeight and Overhang
		/// instead of from GetHeightAboutWall or LayerHeight.
		/// </summary>
		private bool mEavesHeightFix;

		/// <summary>
		/// When true and the previous crease has exactly one purlin, InfPurlin returns that purlin.
		/// GetHeightAboutWall clears this flag if the previous crease is not IsPurlinGarret.
		/// </summary>
		private bool mWithGarretRoofPurlin;
		/// <summary>
		/// Battens of this crease. The Overhang setter keeps their ProjectionAbout equal to the
		/// overhang.
		/// </summary>
		private Battens mLathing;
		//Traufbohle
		private EavesBoard mEavesBoard;
		/// <summary>
		/// ReadDefaults guarantees at least one entry. OnReconstructReferences removes a lone entry
		/// whose Create flag is off.
		/// </summary>
		private TiePieceCollection mTiePieces;
		/// <summary>
		/// Copied by CopyValues and serialized. Nothing else in this class reads it.
		/// </summary>
		private Guid mBaseObjectReference = Guid.Empty;
		/// <summary>
		/// Held only through JointedCrease. It is neither serialized nor copied.
		/// </summary>
		private Crease mJointedCrease;
		/// <summary>
		/// Geometry source for GetDoubleSurfaces and GetDoubleCreaseMatrix. Like the bottom
		/// reference below, it is neither serialized nor copied.
		/// </summary>
		private GarmeZoCreaseBase mCyDoubleRoofCreaseReference;
		private GarmeZoCreaseBase mCyDoubleRoofCreaseReferenceBottom;

		/// <summary>
		/// Filled on the first successful GetDoubleCreaseMatrix call. Callers get a copy, so they
		/// cannot alter the cached value.
		/// </summary>
		private CyMath.Matrix34 mDoubleCreaseMatrix;
		private bool mWithDoubleRoof;
		/// <summary>
		/// Double-roof section size. The constructor and ReadDefaults fall back to the rafter's
		/// width and height.
		/// </summary>
		private double mDoubleRoofWidth;
		private double mDoubleRoofHeight;
		/// <summary>
		/// Gap between rafter and double roof. Together with mDoubleRoofHeight, it sets how far
		/// CreateDoubleRoofView lifts the outline.
		/// </summary>
		private double mDoubleRoofDistance;
		/// <summary>
		/// x offset from LayerDistance of the vertical line where CreateRafterView trims the rafter
		/// when the double roof is on.
		/// </summary>
		private double mDoubleRoofCutProjection;
		/// <summary>
		/// x offset from LayerDistance of the cut line that CreateDoubleRoofView uses at the
		/// ridge-side end. It defaults to 0.5.
		/// </summary>
		private double mDoubleRoofGroundDistance;
		/// <summary>
		/// Shared by reference between copies in CopyValues, not cloned.
		/// </summary>
		private object mTag = null;

		/// <summary>
		/// Overhang is assigned before mLathing exists, so the Overhang setter's null check skips
		/// the battens at this point. The battens receive this crease through their constructor,
		/// and the eaves board through ParentCrease. The double-roof defaults match the fallbacks
		/// in ReadDefaults.
		/// </summary>
		public Crease(Section parentSection) : base(parentSection)
		{
			Overhang = 0.0;

			mLathing = new Battens(this);			
			mEavesBoard = new EavesBoard();
			mEavesBoard.ParentCrease = this;
			mTiePieces = new TiePieceCollection();

			mDoubleRoofWidth = Rafter.Width;
			mDoubleRoofHeight = Rafter.Height;
			mDoubleRoofDistance = Battens.RoofDistance;
			mDoubleRoofCutProjection = 0.0;
			mDoubleRoofGroundDistance = 0.5;
		}

		/// <summary>
		/// The base constructor copies the RoofCrease state. CopyValues then clones the child parts
		/// and points them back at this instance.
		/// </summary>
		public Crease(Crease source) : base(source)
		{
			CopyValues(this, source);
		}

		/// <summary>
		/// Children come back without ParentCrease links. OnReconstructReferences sets those links
		/// again. The double-roof references and the cached matrix start out null.
		/// </summary>
		protected Crease(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			mLayerDistance = (double)info.GetValue("LayerDistance", typeof(double));
			mLayerHeight = (double)info.GetValue("LayerHeight", typeof(double));
			mEavesHeight = (double)info.GetValue("EavesHeight", typeof(double));
			mSectionWidth = (double)info.GetValue("SectionWidth", typeof(double));
			mProjectionHeight = (double)info.GetValue("ProjectionHeight", typeof(double));
			mEavesHeightFix = (bool)info.GetValue("EavesHeightFix", typeof(bool));
			mWithGarretRoofPurlin = (bool)info.GetValue("WithGarretRoofPurlin", typeof(bool));
			mLathing = (Battens)info.GetValue("Lathing", typeof(Battens));
			mEavesBoard = (EavesBoard)info.GetValue("EavesBoard", typeof(EavesBoard));
			mTiePieces = (TiePieceCollection)info.GetValue("TiePieces", typeof(TiePieceCollection));
			// If any double-roof key is missing, reading throws. The empty catch keeps the values
			// already read and leaves the rest at false or 0.0, not at the constructor defaults.
			try
			{
				mWithDoubleRoof = (bool)info.GetValue("WithDoubleRoof", typeof(bool));
				mDoubleRoofWidth = (double)info.GetValue("DoubleRoofWidth", typeof(double));
				mDoubleRoofHeight = (double)info.GetValue("DoubleRoofHeight", typeof(double));
				mDoubleRoofDistance = (double)info.GetValue("DoubleRoofDistance", typeof(double));
				mDoubleRoofCutProjection = (double)info.GetValue("DoubleRoofCutProjection", typeof(double));
				mDoubleRoofGroundDistance = (double)info.GetValue("DoubleRoofGroundDistance", typeof(double));
			}
			catch{}
			mBaseObjectReference = (Guid)info.GetValue("BaseObjectReference", typeof(Guid));
		}

		/// <summary>
		/// A deep copy of battens, eaves board and tie pieces, made through the copy constructor.
		/// Tag stays shared.
		/// </summary>
		public override object Clone()
		{
			return new Crease(this);
		}

		/// <summary>
		/// The battens, eaves board and first tie piece read their own defaults. Each double-roof
		/// option missing from the category falls back to the same value the constructor uses.
		/// </summary>
		public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool bOk = base.ReadDefaults(eventArgs);
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category != null)
			{
				bool bOk1 = Battens.ReadDefaults(eventArgs);
				// Overrides whatever projection the battens' defaults loaded, so that the battens
				// follow this crease's current overhang.
				Battens.ProjectionAbout = Overhang;
					
				bool bOk2 = EavesBoard.ReadDefaults(eventArgs);

				// Makes sure index 0 exists before reading into it. Create is cleared first, so
				// the tie piece is created only if its own stored defaults switch it on.
				if (TiePieces.Count == 0)
					TiePieces.Add(new TiePiece(this, eTiePieceType.eCollarBeam));
				TiePieces[0].Create = false;
				bool bOk3 = TiePieces[0].ReadDefaults(eventArgs);

				// A present option is cast directly to bool or double. A value of another type
				// throws here, and nothing in this method catches it.
				CyConfigOption option = category.Options["WithDoubleRoof"];
				if (option != null && option.Value != null)
					mWithDoubleRoof = (bool)option.Value;
				else
					mWithDoubleRoof = false;

				option = category.Options["DoubleRoofWidth"];
				if (option != null && option.Value != null)
					mDoubleRoofWidth = (double)option.Value;
				else
					mDoubleRoofWidth = Rafter.Width;

				option = category.Options["DoubleRoofHeight"];
				if (option != null && option.Value != null)
					mDoubleRoofHeight = (double)option.Value;
				else
					mDoubleRoofHeight = Rafter.Height;

				option = category.Options["DoubleRoofDistance"];
				if (option != null && option.Value != null)
					mDoubleRoofDistance = (double)option.Value;
				else
					mDoubleRoofDistance = Battens.RoofDistance;

				option = category.Options["DoubleRoofCutProjection"];
				if (option != null && option.Value != null)
					mDoubleRoofCutProjection = (double)option.Value;
				else
					mDoubleRoofCutProjection = 0.0;

				option = category.Options["DoubleRoofGroundDistance"];
				if (option != null && option.Value != null)
					mDoubleRoofGroundDistance = (double)option.Value;
				else
					mDoubleRoofGroundDistance = 0.5;
			}
			return true;
		}
		
		/// <summary>
		/// Mirrors ReadDefaults. Only the first tie piece is written, because ReadDefaults reads
		/// only into index 0.
		/// </summary>
		public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool bOk = base.WriteDefaults(eventArgs);
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category != null)
			{
				bool bOk1 = Battens.WriteDefaults(eventArgs);
				bool bOk2 = EavesBoard.WriteDefaults(eventArgs);
				if (TiePieces.Count > 0)
				{
					bool bOk3 = TiePieces[0].WriteDefaults(eventArgs);
				}

				// Unlike ReadDefaults, the lookups here use the two-argument indexer with true.
				// Each value is written only if the returned option is not null.
				CyConfigOption option = category.Options["WithDoubleRoof", true];
				if (option != null)
					option.Value = mWithDoubleRoof;

				option = category.Options["DoubleRoofWidth", true];
				if (option != null)
					option.Value = mDoubleRoofWidth;

				option = category.Options["DoubleRoofHeight", true];
				if (option != null)
					option.Value = mDoubleRoofHeight;

				option = category.Options["DoubleRoofDistance", true];
				if (option != null)
					option.Value = mDoubleRoofDistance;

				option = category.Options["DoubleRoofCutProjection", true];
				if (option != null)
					option.Value = mDoubleRoofCutProjection;

				option = category.Options["DoubleRoofGroundDistance", true];
				if (option != null)
					option.Value = mDoubleRoofGroundDistance;
			}
			return true;
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Base data is written first. The order of the calls does not matter to the reader,
			// which looks values up by key.
			base.GetObjectData (info, context);
			info.AddValue("LayerDistance", mLayerDistance);
			info.AddValue("LayerHeight", mLayerHeight);
			info.AddValue("EavesHeight", mEavesHeight);
			info.AddValue("SectionWidth", mSectionWidth);
			info.AddValue("ProjectionHeight", mProjectionHeight);
			info.AddValue("EavesHeightFix", mEavesHeightFix);
			info.AddValue("WithGarretRoofPurlin", mWithGarretRoofPurlin);
			info.AddValue("Lathing", mLathing);
			info.AddValue("EavesBoard", mEavesBoard);
			info.AddValue("TiePieces", mTiePieces);
			info.AddValue("BaseObjectReference", mBaseObjectReference);
			info.AddValue("WithDoubleRoof", mWithDoubleRoof);
			info.AddValue("DoubleRoofCutProjection", mDoubleRoofCutProjection);
			info.AddValue("DoubleRoofDistance", mDoubleRoofDistance);
			info.AddValue("DoubleRoofHeight", mDoubleRoofHeight);
			info.AddValue("DoubleRoofWidth", mDoubleRoofWidth);
			info.AddValue("DoubleRoofGroundDistance", mDoubleRoofGroundDistance);
		}			

		/// <summary>
		/// Never returns null. Without a double-roof reference, or when any surface call throws,
		/// the result is an empty list. Null surfaces are skipped.
		/// </summary>
		public Poly3List GetDoubleSurfaces()
		{
			try
			{
				Poly3List surfaces = new Poly3List();
				if(mCyDoubleRoofCreaseReference != null)
				{
					int count = mCyDoubleRoofCreaseReference.GetSurfaceCount();
					for(int i = 0; i < count; i++)
					{
						GarmeZoSurface surface = mCyDoubleRoofCreaseReference.GetSurface(i);
						if(surface != null)
							surfaces.Add(surface);
					}
				}
				return surfaces;
			}
			catch
			{
				return new Poly3List();
			}
		}

		public Matrix34 GetDoubleCreaseMatrix()
		{
			try
			{
				// Computed once from the reference and then reused. If there is no reference, the
				// result is null and nothing is cached.
				if(mDoubleCreaseMatrix == null)
				{
					if(mCyDoubleRoofCreaseReference == null)
					{
						return null;
					}
					else
					{
						mDoubleCreaseMatrix = mCyDoubleRoofCreaseReference.ComputeMatrix();
					}
				}
				// Returns a fresh copy, so callers may modify the matrix freely.
				return new Matrix34(mDoubleCreaseMatrix);
			}
			catch(Exception ex)
			{
				Logging.Log(this, "GetCreaseMatrix", ex.Message, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Intersects the segment's line with the crease plane. The plane passes through the origin
		/// of GetMatrix, and its normal is the local Z axis mapped to global space. Any exception
		/// gives null.
		/// </summary>
		public Vector3 GetIntersectionPoint(Vector3 p1, Vector3 p2)
		{
			try
			{
				// The normal does not need unit length to define the plane, so the non-normalizing
				// transform is enough.
				Matrix34 m = GetMatrix();
				return Vector3.IntersectionLinePlane(p1, p2, m.Origin, m.MultNormalNotNormalize(new Vector3(0, 0, 1)));
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Builds the trimmer rectangle around a roof window in crease-local coordinates, with z =
		/// 0. If M is given, the four corners are mapped through it. Windows without
		/// TimberReplacementProperties use the base outline. Example: window 1.0 × 1.2, joist
		/// distance 0.05 and joist width 0.08 give half-sizes a = 0.5 + 0.05 = 0.55 and b = 0.6 +
		/// 0.05 + 0.08 = 0.73, before the side and top/bottom spaces are added.
		/// </summary>
		public override Poly3 GetReplacementPoly(Matrix34 M, Matrix34 MInv, BaseRoofWindow win)
		{
			try
			{
				TimberReplacementProperties props = win.Properties.GetTypedObject(typeof(TimberReplacementProperties)) as TimberReplacementProperties;
				if(props == null)
				{
					return base.GetReplacementPoly(M, MInv, win);
				}

				double joistWidth = props.TrimmerJoistWidth;
				double joistHeight = props.TrimmerJoistHeight;
				double joistDistance = props.TrimmerJoistDistance;
				// With this flag set, the joist cross-section is taken from the rafter of the
				// window's parent crease instead of the stored trimmer values.
				if(props.TrimmerJoistRafterHeight)
				{
					joistWidth = win.ParentRoofCrease.GetWoodDimension(RoofComponentType.Rafter, false);
					joistHeight = win.ParentRoofCrease.GetWoodDimension(RoofComponentType.Rafter, true);
				}
				double spaceLeft = 0.0, spaceRight = 0.0, spaceTop = 0.0, spaceBottom = 0.0;
				RoofCrease.GetTrimmerSpaces(win, joistHeight, ref spaceLeft, ref spaceRight, ref spaceTop, ref spaceBottom);
				spaceTop += props.TrimmerJoistDistance;
				spaceBottom += props.TrimmerJoistDistance;
				spaceLeft += props.PackedPieceDistanceSides;
				spaceRight += props.PackedPieceDistanceSides;
				// The window origin is made relative to the crease level before the inverse
				// transform, so MInv must map level-relative points.
				Vector3 v = new Vector3(win.Transformation.Matrix.Origin);
				v.z -= win.ParentRoofCrease.GetLevelZ();
				Vector3 p = MInv.MultPoint(v);
				double aL = joistDistance;
				double a = win.Width / 2.0 + aL;
				double b = win.Height / 2.0 + aL + joistWidth;

				// Corner order is left-bottom, right-bottom, right-top, left-top.
				// ExtendHoleToRafters relies on indices 0 and 3 being the left edge and indices 1
				// and 2 the right edge.
				Poly3 P1 = new Poly3();
				Vector3 p1 = new Vector3(p.x - a - spaceLeft, p.y - b - spaceBottom, 0.0);
				Vector3 p2 = new Vector3(p.x + a + spaceRight, p.y - b - spaceBottom, 0.0);
				Vector3 p3 = new Vector3(p.x + a + spaceRight, p.y + b + spaceTop, 0.0);
				Vector3 p4 = new Vector3(p.x - a - spaceLeft, p.y + b + spaceTop, 0.0);
				if(M != null)
				{
					P1.Points.Add(M.MultPoint(p1));
					P1.Points.Add(M.MultPoint(p2));
					P1.Points.Add(M.MultPoint(p3));
					P1.Points.Add(M.MultPoint(p4));
				}
				else
				{
					P1.Points.Add(p1);
					P1.Points.Add(p2);
					P1.Points.Add(p3);
					P1.Points.Add(p4);
				}
				return P1;
			}
			catch(Exception ex)
			{
				// Failures are logged without a source object, and the method returns null.
				Logging.Log(null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

        public override bool PlaceWindow(BaseRoofWindow win)
        {
            return base.PlaceWindow(win);
        }
		
		/// <summary>
		/// Widens a window hole in x so its left and right edges reach the inner faces of the
		/// neighbouring rafters. The rafter axes must be ordered by increasing x. Example: rafter
		/// width 0.08, axes at x = 0, 0.8 and 1.6, hole from 0.3 to 1.2. Axis 1's right face (0.84)
		/// passes 0.3, so axis 0 becomes the left rafter. Axis 2's left face (1.56) passes 1.2, so
		/// it becomes the right rafter. The hole then spans 0.04 to 1.56.
		/// </summary>
		private void ExtendHoleToRafters(GarmeZoSurface winHole, RayXYZArray locAxisRays)
		{
			try
			{
				BBox3 holeBox = winHole.GetBBox();

				double rafterWidth = 0.0;
				rafterWidth = this.Rafter.Width;
				RayXYZ leftRay = null;
				RayXYZ rightRay = null;
				for(int i = 0; i < locAxisRays.Rays.Count; i++)
				{
					RayXYZ ray = locAxisRays.Rays[i] as RayXYZ;
					// Only axes running along local y count as rafters. Slanted or horizontal rays
					// are ignored.
					if(Math.Abs(ray.Dir.x) > 0.0001)
						continue;
					// The 1e-8 tolerance treats a rafter face that exactly touches the hole edge
					// as not yet past it. The left rafter is the axis before the first one whose
					// right face passes the hole's min x. No left rafter is found if that axis is
					// the first in the list.
					double edge = (ray.Org.x + 0.5 * rafterWidth - 1e-8);
					if(leftRay == null)
						if(edge > holeBox.min.x)
							if(i > 0)
								leftRay = locAxisRays.Rays[i - 1] as RayXYZ;
					// The right rafter is the first axis whose left face lies beyond the hole's
					// max x. The search stops there.
					edge = (ray.Org.x - 0.5 * rafterWidth + 1e-8);
					if(rightRay == null)
						if(edge > holeBox.max.x)
						{
							rightRay = ray;
							break;
						}
				}

				// Gaps are clamped at zero, so the hole only ever grows. Gaps at or below 0.0001
				// are ignored.
				double leftGap = 0.0;
				double rightGap = 0.0;
				if(leftRay != null)
					leftGap = Math.Max(0.0, holeBox.min.x - (leftRay.Org.x + 0.5 * rafterWidth));
				if(rightRay != null)
					rightGap = Math.Max(0.0, rightRay.Org.x - 0.5 * rafterWidth - holeBox.max.x);
				if(leftGap > 0.0001)
				{
					winHole.Points[0].x = holeBox.min.x - leftGap;
					winHole.Points[3].x = winHole.Points[0].x;
				}
				if(rightGap > 0.0001)
				{
					winHole.Points[1].x = holeBox.max.x + rightGap;
					winHole.Points[2].x = winHole.Points[1].x;
				}
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		protected override void ReplacementHoleMoveCoordinatesNearRafter(GarmeZoSurface winHole, RayXYZArray locAxisRays)
		{
			try
			{
				// A hole with fewer than four points is rebuilt from the window's replacement
				// rectangle in local coordinates, by passing a null M and the inverse crease
				// matrix. If it still has fewer than four points, it is left as it is.
				if(winHole.Points.Count < 4)
				{
					Matrix34 inverse = Matrix34.Invert(GetMatrix());
					Poly3 replacementPoly = GetReplacementPoly(null, inverse, winHole.Tag as BaseRoofWindow);
					RoofCrease.ReplacementHoleAddEdges(replacementPoly, winHole);
					if(winHole.Points.Count < 4)
						return;
				}

				ExtendHoleToRafters(winHole, locAxisRays);
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// An internal entry point that widens an existing four-corner hole without first
		/// rebuilding it. It logs and returns false if an exception escapes.
		/// </summary>
		internal bool TryExtendHoleToRafters(GarmeZoSurface winHole, RayXYZArray locAxisRays)
		{
			try
			{
				ExtendHoleToRafters(winHole, locAxisRays);
				return true;
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}			
		}

		/// <summary>
		/// Sets the ParentCrease back-links again, for example after deserialization. A single
		/// purlin or tie piece marked as not to be created is then removed, so the collection is
		/// empty instead. IsPurlinGarret and InfPurlin treat the two cases differently.
		/// </summary>
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences ();

			if (Battens != null)
			{
				Battens.ParentCrease = this;
			}
			if (TiePieces != null)
			{
				foreach (TiePiece tiePiece in TiePieces)
				{
					tiePiece.ParentCrease = this;
				}
			}
			if (mEavesBoard != null)
			{
				mEavesBoard.ParentCrease = this;
			}
			if (Purlins != null)
			{
				if(Purlins.Count == 1)
				{
					if(!Purlins[0].ToCreate)
					{
						Purlins.Clear();
					}
				}
			}
			if(TiePieces != null)
			{
				if(TiePieces.Count == 1)
				{
					if(!TiePieces[0].Create)
					{
						TiePieces.Clear();
					}
				}
			}
		}

		public Vector2 GetCreasePos()
		{
			try
			{
				// This point equals (LayerDistance, GetCutPointHeight) for non-verge creases, but
				// it ignores IsVerge. Example: LayerHeight 2.5, LayerDistance 4 and pitch 45° give
				// (4, 6.5). An exception gives null.
				return new Vector2(LayerDistance, LayerHeight + LayerDistance * Util.Tan(Pitch));
			}
			catch
			{
				return null;
			}
		}

		#region IL Roof
		/// <summary>
		/// Height of the top of the roof construction above the purlin or wall point that carries
		/// this crease. A verge or top-aligned crease simply returns EavesHeight. As a side effect,
		/// it can clear WithGarretRoofPurlin. Any exception is shown to the user, and the result is
		/// then 0.
		/// </summary>
		public virtual double GetHeightAboutWall()
		{
			try
			{
				int ind = ParentSection.RoofCreases.IndexOf(this);

				double pit = Pitch;
				double theRes = 0.0;
				double cosPitch = Util.Cos(pit);

				if (IsVerge || Typ == eCreaseTyp.eTopAligned)
					return EavesHeight;
				// A garret purlin is only possible if the previous crease actually creates its
				// first purlin. Otherwise the flag is switched off here.
				if (ind != 0)
				{
					if (!((Crease)ParentSection.RoofCreases[ind - 1]).IsPurlinGarret)
						WithGarretRoofPurlin = false;
				}
				// The first crease rests on the section's inferior purlin, a garret crease on the
				// first purlin of the previous crease.
				if (WithGarretRoofPurlin || ind == 0)
				{
					TemplatePurlin pur = null;
					if (ind == 0)
					{
						pur = ParentSection.InferiorPurlin;
					}
					else
					{
						pur = (ParentSection.RoofCreases[ind - 1] as Crease).Purlins[0];
					}
					double suppHeight = pur.SuppHeight;
					double purlinHeight = pur.Size.y;
					double plumbDis = pur.PlumbDis;
					double groundDis = pur.GroundDist;

					ePurlinLocationType thetype = pur.LocationType;

					double pur2only_verticalDistance = 0.0;

					// Vertical purlins: plumb distance made vertical, plus SuppHeight and purlin
					// height, minus the rise over GroundDist. Example at 30° with plumb 0.1,
					// SuppHeight 2.5, height 0.2 and GroundDist 0.3: 0.1155 + 2.5 + 0.2 − 0.1732 ≈
					// 2.642.
					switch (thetype)
					{
						case ePurlinLocationType.eVertical:
						default:

							double plumbDis2 = plumbDis / Util.Cos(pit);
							pur2only_verticalDistance = suppHeight + purlinHeight - groundDis * Util.Tan(pit);
							theRes = plumbDis2 + pur2only_verticalDistance;							
							break;

						// Rotated purlins measure SuppHeight at their top reference point, so the
						// purlin height is not added.
						case ePurlinLocationType.eRotatedLocal:

							double plumbDis3 = plumbDis / Util.Cos(pit);
							theRes = suppHeight + plumbDis3 - groundDis * Util.Tan(pit);
							break;

					}

				}
				else
				{
					// Without a supporting purlin, the value is derived back from EavesHeight over
					// the horizontal distance LayerDistance − Overhang. GetEavesHeight(double)
					// inverts this.
					double delta_Layer = LayerDistance - Overhang;
					theRes = EavesHeight - Util.Tan(pit) * delta_Layer;
				}
				return theRes;
			}
			catch(Exception e)
			{
				Globals.ShowError(e);
				return 0.0;
			}
		}

		public virtual double GetEavesHeight()
		{
			return GetEavesHeight(GetHeightAboutWall());
		}

		public double GetEavesHeight(double heightAboutWall)
		{
			if (IsVerge)
				return heightAboutWall;

			double dRes = 0.0;
			// Adds the rise over LayerDistance − Overhang. For a crease without a supporting
			// purlin, GetEavesHeight() therefore returns EavesHeight again.
			double dOverhang = (LayerDistance - Overhang)*Util.Tan(Pitch);
			dRes = heightAboutWall + dOverhang;
			return dRes;
		}
		public double GetEavesHeightRefHeight(double refHeight)
		{
			if (IsVerge)
				return refHeight;

			double dRes = 0.0;
			// Unlike GetEavesHeight, only the rise over Overhang is added here.
			double dOverhang = Overhang*Util.Tan(Pitch);
			dRes = refHeight + dOverhang;
			return dRes;
		}


		public void ComputeHeight()
		{			
			// Stores the same rise that SectionHeight computes on the fly. Example: width 4 at 30°
			// gives ≈ 2.309.
			mProjectionHeight = SectionWidth * Util.Tan(Pitch);
		}
		
		#endregion

		#region static helper functions
		/// <summary>
		/// Copies b into a. It does nothing if either is null or both are equal. The eaves board,
		/// battens and tie pieces are cloned and pointed back at a, so the two creases share no
		/// child parts. Tag is shared by reference. The projection height, jointed crease,
		/// double-roof references and cached matrix are not copied.
		/// </summary>
		public static void CopyValues(Crease a, Crease b)
		{
			if(a == null || b == null)
				return;
			if(a.Equals(b)) return;
			a.mLayerDistance = b.LayerDistance;
			a.mLayerHeight = b.LayerHeight;
			a.mEavesHeight = b.EavesHeight;
			a.mSectionWidth = b.mSectionWidth;
			a.mEavesHeightFix = b.mEavesHeightFix;
			a.mWithGarretRoofPurlin = b.mWithGarretRoofPurlin;
			a.mWithDoubleRoof = b.mWithDoubleRoof;
			a.mDoubleRoofHeight = b.mDoubleRoofHeight;
			a.mDoubleRoofWidth = b.mDoubleRoofWidth;
			a.mDoubleRoofGroundDistance = b.mDoubleRoofGroundDistance;
			a.mDoubleRoofDistance = b.mDoubleRoofDistance;
			a.mDoubleRoofCutProjection = b.mDoubleRoofCutProjection;
			a.mEavesBoard = b.mEavesBoard.Clone() as EavesBoard;
			a.mEavesBoard.ParentCrease = a;
			a.mLathing = b.mLathing.Clone() as Battens;
			a.mLathing.ParentCrease = a;
			a.mTag = b.mTag;
			a.mBaseObjectReference = b.mBaseObjectReference;
			a.mTiePieces = b.mTiePieces.Clone() as TiePieceCollection;
			foreach(TiePiece p in a.mTiePieces)
				p.ParentCrease = a;
		}

		public override void CopyValuesTo(RoofCrease destination)
		{
			base.CopyValuesTo(destination);
			// The base copy runs first. If the destination is not a Crease, the "as" cast yields
			// null and only the base values are copied.
			CopyValues(destination as Crease, this);
		}

		public override void CopyValuesFrom(RoofCrease source)
		{
			base.CopyValuesFrom(source);
			// Same order as CopyValuesTo. A source that is not a Crease leaves the Crease-specific
			// values unchanged.
			CopyValues(this, source as Crease);
		}

		/// <summary>
		/// Copies only the six double-roof settings, through the target's properties. Child parts
		/// and layer geometry stay untouched.
		/// </summary>
		public void CopyDoubleRoofValuesTo(Crease cr)
		{
			cr.WithDoubleRoof =  mWithDoubleRoof;
			cr.DoubleRoofHeight = mDoubleRoofHeight;
			cr.DoubleRoofWidth = mDoubleRoofWidth;
			cr.DoubleRoofGroundDistance = mDoubleRoofGroundDistance;
			cr.DoubleRoofDistance = mDoubleRoofDistance;
			cr.DoubleRoofCutProjection = mDoubleRoofCutProjection;
		}
		#endregion static helper functions

		#region Rafter
		/// <summary>
		/// Returns the direction of a rafter end cut in degrees, while rafterAngle is in radians.
		/// Example: eNoCut at a 30° pitch gives 30 − 90 = −60, which is perpendicular to the
		/// rafter. Cut types not listed keep 90.
		/// </summary>
		protected double GetCutAngle(eRafterCutType type, double rafterAngle)
		{
			double ang = 90.0;
			switch(type)
			{
				case eRafterCutType.eNoCut:
					ang = Util.RadiansToDegrees(this.Pitch) - 90.0;
					break;
				case eRafterCutType.eVertical:
					ang = -90;
					break;
				case eRafterCutType.eHorizontal:
					ang = 0;
					break;
				case eRafterCutType.eNormalToCrease:
					ang = -Util.RadiansToDegrees(rafterAngle);
					break;
			}
			return ang;
		}

		/// <summary>
		/// Builds the rafter's side outline into poly, which it clears. The eave cut comes first,
		/// then an optional notch over the inferior purlin, then the ridge end. The first point is
		/// tagged with the crease, the second with the rafter's tag, and the outline is mirrored
		/// about dPos. It returns false for a verge, where poly gets only a vertical marker at the
		/// eave, or when the double-roof trim lines do not intersect.
		/// </summary>
		public virtual bool CreateRafterView(double dPos, bool bMirrow, Poly2 poly, double deltaOverhang, Crease oppositeCrease)
		{			
			if(IsVerge)
			{
				int p1 = poly.Points.Add(new Vector2(LayerDistance - Projection, 0.5));
				int p2 = poly.Points.Add(new Vector2(LayerDistance - Projection, 4));
				poly.Points[0].Tag = this;
				PairMath.MirroringHor(bMirrow, dPos, poly);
				return false;
			}
			double cosPitch = Util.Cos(Pitch);
			double secCutAngle = 90.0;	
			double cutAngle = 0.0;
			
			// The head distance is at least 0.01, so the first cut line L1 always has a length.
			double rafterHeadDist = 0.01;
			if(Rafter.HeadDistance > 0.01)
				rafterHeadDist = Rafter.HeadDistance;

			// The first cut's direction, in degrees, for the eave end.
			secCutAngle = GetCutAngle(Rafter.CutType1, Rafter.CutAngle1);

			long index = 0;
			//Creasegerade
			Line2 Lcr1 = new Line2();
			//Abhoelzung
			Line2 Lpur1 = new Line2();
			//1. Fallgerade
			Line2 L1 = new Line2();
			//2. Schnittgerade
			Line2 L2 = new Line2();
			
			Line2 Lpur2 = new Line2();
			Vector2[] verts = new Vector2[8];
			//Traufe
			Lcr1.p1.x = 0;
			// Top line through (0, LayerHeight) along the pitch. Lpur1 below it is the bottom
			// line, lowered by the rafter's vertical thickness, for example 0.2 / cos 30° ≈ 0.231.
			Lcr1.p1.y = LayerHeight;
			Lcr1.p2.x = Lcr1.p1.x + 100 * Util.Cos(Pitch);
			Lcr1.p2.y = Lcr1.p1.y + 100 * Util.Sin(Pitch);
			Lpur1.p1.x = 0;
			Lpur1.p1.y = LayerHeight - Rafter.Height/cosPitch;
			Lpur1.p2.x = Lpur1.p1.x + 100 * Util.Cos(Pitch);
			Lpur1.p2.y = Lpur1.p1.y + 100 * Util.Sin(Pitch);

			Vector2 v = new Vector2();
			// x of the eave cut, shortened by the overhang and by the caller's extra
			// deltaOverhang.
			double cut = LayerDistance - Overhang - deltaOverhang;
			Line2.IntersectLineResult whatResultGot = Lcr1.IntersectLine(new Line2(cut, 1, cut, 0), v);
			verts[0] = new Vector2(v);//Schnittpunkt Traufe Dach
			index++;
			Vector2 v2 = new Vector2();
			// The head point lies rafterHeadDist along the first cut direction from the eave point
			// on the top line.
			v2.x = verts[0].x + rafterHeadDist * Util.Cos(Util.DegreesToRadians(secCutAngle));
			v2.y = verts[0].y + rafterHeadDist * Util.Sin(Util.DegreesToRadians(secCutAngle));
			L1 = new Line2(new Vector2(verts[0]), new Vector2(v2));
			// Section data is read directly. ParentSection and its InferiorPurlin must be set.
			TemplatePurlin infpur = ParentSection.InferiorPurlin;
			
			int intCrIndex = ParentSection.RoofCreases.IndexOf(this);
			
			// A notch is cut only on the first crease with a rotated inferior purlin whose plumb
			// distance is smaller than the rafter height, and dHeight is the notch depth.
			double dHeight = Rafter.Height - infpur.PlumbDis;
			bool bIsInfPurAndNeedCut = false;
			if(infpur.LocationType == ePurlinLocationType.eRotatedLocal && dHeight > 0.0001 && intCrIndex == 0)
				bIsInfPurAndNeedCut = true;
			if(bIsInfPurAndNeedCut)
			{
				// Temporarily offsets the bottom line by the notch depth. The notch code below
				// offsets it back by +dHeight, so Lpur1 is the full-depth bottom line again when
				// the ridge vertices are computed.
				Lpur1 = Lpur1.CreateParallel(-dHeight);
			}
			double dLen = -Lcr1.GetDistanceTo(v2);
			dLen /= 100.0;
			// A second cut is made only if a second cut type is set and the first cut is not
			// horizontal. The head point must also still lie within the rafter depth by this
			// measure.
			if(Rafter.CutType2 != eRafterCutType.eNoCut && Rafter.CutType1 != eRafterCutType.eHorizontal && Rafter.Height - dLen > 0.001)
			{
				if(Rafter.CutType2 == eRafterCutType.eHorizontal)
					cutAngle = 0.0;
				else
					cutAngle = Util.DegreesToRadians(Util.RadiansToDegrees(Pitch) - Util.RadiansToDegrees(Rafter.CutAngle2));
				//Schnittgerade 
		
				L2 = new Line2();
				L2.p1.x = L1.p2.x;
				L2.p1.y = L1.p2.y;
				L2.p2.x = L2.p1.x + 1.0 * Util.Cos(cutAngle);
				L2.p2.y = L2.p1.y + 1.0 * Util.Sin(cutAngle);
		
				// With a second cut, the head point becomes a vertex, followed by the point where
				// the second cut meets the bottom line.
				verts[index] = new Vector2(L1.p2);
				index++;
		
				//Schnittpunkt Hilfsgerade - Schnittgerade
				if(L2.IntersectLine(Lpur1, v)!= Line2.IntersectLineResult.None)
				{
					verts[index] = new Vector2(v);
					index++;
				}
			}
			else
			{
				if(L1.IntersectLine(Lpur1, v)!= Line2.IntersectLineResult.None)
				{
					verts[index] = new Vector2(v);
					index++;
				}
			}

			// The notch face runs from the purlin's reference point (GroundDist, SuppHeight)
			// perpendicular to the crease, over one rafter height.
			if(bIsInfPurAndNeedCut)
			{
				Line2 LinfPur = new Line2();
				LinfPur.p1.x = infpur.GroundDist;
				LinfPur.p1.y = infpur.SuppHeight;
				LinfPur.p2.x = LinfPur.p1.x - Rafter.Height * Util.Sin(Pitch);
				LinfPur.p2.y = LinfPur.p1.y + Rafter.Height * Util.Cos(Pitch);
				if(Lpur1.IntersectLine(LinfPur, v) != Line2.IntersectLineResult.None)
				{
					if(L2.Length > 0.00001)
					{
						// If the last eave vertex already lies at or beyond the notch face, the
						// bottom line is restored and that vertex recomputed on it. The notch is
						// then dropped.
						if(verts[index-1].x > v.x - 0.001)// Last intersection is too close to eave line
						{
							Lpur1.CreateParallel(dHeight, Lpur1);
							if(L2.IntersectLine(Lpur1, v) != Line2.IntersectLineResult.None)
							{
								verts[index-1] = new Vector2(v);
							}
							bIsInfPurAndNeedCut = false;
						}
					}
					if(bIsInfPurAndNeedCut)
					{
						verts[index] = new Vector2(v);
						index++;
					}
				}
				// The second notch vertex lies on the restored full-depth bottom line, which
				// closes the notch.
				if(bIsInfPurAndNeedCut)
				{
					Lpur1.CreateParallel(dHeight, Lpur1);
					if(Lpur1.IntersectLine(LinfPur, v) != Line2.IntersectLineResult.None)
					{
						verts[index] = new Vector2(v);
						index++;
					}
				}
			}
			
			
			// Ridge end. If a next crease follows and the ridge type is eNeighbour, the cut runs
			// from the ridge point on the top line along the next crease's pitch. A vertical line
			// is kept when that pitch is near 90°.
			int roofCr_index = ParentSection.RoofCreases.IndexOf(this);
			if(roofCr_index + 1 < ParentSection.RoofCreases.Count && RafterRidgeType == eRafterRidgeType.eNeighbour)
			{
				double sw = LayerDistance + SectionWidth;
				Lpur2 = new Line2(sw, 0, sw, 1);
				Vector2 ridgePoint = new Vector2();
				Lcr1.IntersectLine(Lpur2, ridgePoint);

				//use layerdist + secw
				double nextPitch = ParentSection.RoofCreases[roofCr_index + 1].Pitch;
				if(Util.Abs(Util.Cos(nextPitch)) > 0.00001)
				{
					Lpur2 = new Line2(ridgePoint, new Vector2(ridgePoint.x + 1 * Util.Cos(nextPitch), ridgePoint.y + 1 * Util.Sin(nextPitch)));
				}
			}
			else if(oppositeCrease != null && RafterRidgeType == eRafterRidgeType.eNeighbour)
			{
				// Without a next crease but with an opposite crease, the cut descends from the
				// ridge point at the opposite crease's pitch, mirroring the other roof side.
				double sw = LayerDistance + SectionWidth ;
				Lpur2 = new Line2(sw, 0, sw, 100);
				Vector2 ridgePoint = new Vector2();
				Line2.IntersectLineResult tempResult = Lcr1.IntersectLine(Lpur2, ridgePoint);

				//use layerdist + secw
				
				double oppoPitch = oppositeCrease.Pitch;
				if(Util.Abs(Util.Cos(oppoPitch)) > 0.00001)
				{
					Lpur2 = new Line2(ridgePoint, new Vector2(ridgePoint.x + 100 * Util.Cos(oppoPitch), ridgePoint.y - 100 * Util.Sin(oppoPitch)));
				}
			}
			else
			{
				// eine RafterRidgeType auf eSquare setzen, wenn kein Nachbar Crease vorhanden ist.
				RafterRidgeType = eRafterRidgeType.eVertial;
				// Otherwise the ridge type is forced to vertical, and the cut is moved back from
				// the ridge by the section's RafterRidgeCutProjection.
				double sw = LayerDistance + SectionWidth - ParentSection.RafterRidgeCutProjection;
				Lpur2 = new Line2(sw, 0, sw, 100);
			}
			
			// The last two vertices are the bottom line and then the top line at the ridge cut.
			// The last point therefore always lies on the top line, which the double-roof code
			// below relies on.
			if(Lpur1.IntersectLine(Lpur2, v)!= Line2.IntersectLineResult.None)
			{
				verts[index] = new Vector2(v);
				index++;
			}

			if(Lcr1.IntersectLine(Lpur2, v) != Line2.IntersectLineResult.None)
			{
				verts[index] = new Vector2(v);
				index++;
			}
			// poly is output only. Any points it held before are discarded.
			poly.Points.Clear();
			
			for(long j=0;j<index;j++)
			{
				int point_1 = poly.Points.Add(new Vector2(verts[j].x, verts[j].y));
			}
			// With a double roof, the outline is reduced to four points and trimmed at x =
			// LayerDistance + mDoubleRoofCutProjection. The two outer points are kept, and the two
			// new points lie where the trim line crosses the top edge and the ridge-side edge. At
			// least three vertices are needed here.
			if(mWithDoubleRoof)
			{
				Vector2 vDoubCR_3 = poly.Points[poly.Points.Count - 1];
				Vector2 vDoubCR_2 = poly.Points[poly.Points.Count - 2];

				Vector2 vDoubCR_0 = new Vector2();//Schnittpunkt dropCR_1 dropCR_cut
				Vector2 vDoubCR_1 = new Vector2();

				Line2 dropCR_1 = new Line2(poly.Points[0], vDoubCR_3);// neue Dachkonturen Überstandslinie
				Line2 dropCR_2 = new Line2(vDoubCR_2, poly.Points[poly.Points.Count - 3]); // neue Dachkonturen rechte Abschneidlinie
				Line2 dropLine3 = new Line2(LayerDistance + mDoubleRoofCutProjection, 0, LayerDistance + mDoubleRoofCutProjection, 100);// doppelte Dachkonturen Abschnittslinie 1
			 
				//Schnittpunkt CR(Achse) Abschnittslinie 1
				
				if(dropCR_1.IntersectLine(dropLine3, vDoubCR_0) == Line2.IntersectLineResult.None)
					return false;
				//Schnittpunkt CR(Achse) Abschnittslinie 2
				if(dropCR_2.IntersectLine(dropLine3, vDoubCR_1) == Line2.IntersectLineResult.None)
					return false;
				
				//Kontur mit 4 Eckpunkten neu aufstellen
				poly.Points.Clear();
				poly.AddPoint(vDoubCR_0);
				poly.AddPoint(vDoubCR_1);

				poly.AddPoint(vDoubCR_2);
				poly.AddPoint(vDoubCR_3);
			}
			
			// The tags identify the outline's owner: the first point is tagged with the crease,
			// the second with the rafter's tag.
			poly.Points[0].Tag = this;
			poly.Points[1].Tag = Rafter.Tag;
			PairMath.MirroringHor(bMirrow, dPos, poly);

			return true;
		}

		/// <summary>
		/// Draws the second roof layer by temporarily turning off the double roof and using the
		/// double-roof height as rafter height. Both are restored as soon as the rafter outline is
		/// built, so an early false return leaves them unchanged.
		/// </summary>
		public virtual bool CreateDoubleRoofView(double dPos, bool bMirrow, Poly2 poly, double deltaOverhang, Crease oppositeCrease)
		{
			if(!mWithDoubleRoof)
				return false;
			
			if(IsVerge)
			{
				int p1 = poly.Points.Add(new Vector2(0.0, 0.0));
				poly.Points[0].Tag = this;
				PairMath.MirroringHor(bMirrow, dPos, poly);
				return false;
			}
			// Switching the double roof off for the nested call keeps CreateRafterView from
			// trimming the outline to four points. Mirroring is skipped there and applied once at
			// the end, after the outline is lifted.
			mWithDoubleRoof = false;
			double oldHeight = Rafter.Height;
			Rafter.Height = mDoubleRoofHeight;

			bool bRet = CreateRafterView(0.0, false, poly, deltaOverhang, oppositeCrease);
			mWithDoubleRoof = true;
			Rafter.Height = oldHeight;

			// The last two points of the rafter outline are the ridge-side bottom and top corners.
			Vector2 vDoubCR_3 = new Vector2(poly.Points[poly.Points.Count - 1]);
			Vector2 vDoubCR_2 = new Vector2(poly.Points[poly.Points.Count - 2]);

			Vector2 v1 = new Vector2();//Schnittpunkt dropCR_1 dropCR_cut
			Vector2 v2 = new Vector2();

			Line2 dropCR_1 = new Line2(new Vector2(poly.Points[0]), vDoubCR_3);
			Line2 dropCR_2 = new Line2(vDoubCR_2, new Vector2(poly.Points[poly.Points.Count - 3]));
			// The cut line starts at x = LayerDistance + mDoubleRoofGroundDistance. Its crossing
			// with the ridge-side edge becomes v2, and the line is then redefined to start at v2.
			Line2 dropLine3 = new Line2(LayerDistance + mDoubleRoofGroundDistance, 0, LayerDistance + mDoubleRoofGroundDistance, 100);
			 
			//Schnittpunkt CR(Achse) Abschnittslinie 1
			if(dropCR_2.IntersectLine(dropLine3, v2) == Line2.IntersectLineResult.None)
				return false;
			dropLine3.p1 = v2;
			dropLine3.p2.x = -100.0 * Util.Sin(this.Pitch);
			dropLine3.p2.y = 100.0 * Util.Cos(this.Pitch);
			if(dropCR_1.IntersectLine(dropLine3, v1) == Line2.IntersectLineResult.None)
				return false;
			
			//Kontur mit 4 Eckpunkten neu aufstellen
			poly.Points[poly.Points.Count - 1] = v1;//neue Punkten
			poly.Points[poly.Points.Count - 2] = v2;
			// Clearing the tags keeps the double-roof outline from being tied to the crease or the
			// rafter.
			poly.Points[0].Tag = null;
			poly.Points[1].Tag = null;
			if(Tag is CyDialogPage)
				poly.Points[1].Tag = (Rafter.Tag as CyDialogPage).PageNodes[0].DialogPage;// make non selectable
			// Lifts the whole outline by the vertical thickness of gap plus layer height. Example:
			// 0.05 + 0.1 at 30° gives 0.15 / 0.866 ≈ 0.173.
			double vertHeight = GetVertWood(mDoubleRoofDistance+mDoubleRoofHeight);
			foreach(Vector2 v in poly.Points)
				v.y += vertHeight;
			PairMath.MirroringHor(bMirrow, dPos, poly);
			return true;
		}

		#endregion Rafter

		#region Purlins

		/// <summary>
		/// For rotated purlins, this writes the crease pitch into the purlin's AngleX as a side
		/// effect. The rotation is 90° minus AngleX, and 0 when AngleX is about zero, so vertical
		/// purlins stay axis-aligned. A 30° pitch gives a 60° rotation. The result also includes a
		/// translation to (GroundDist, SuppHeight).
		/// </summary>
		public static Matrix34 GetPurMatrix(TemplatePurlin pur, Crease cr)
		{
			if(pur.LocationType == ePurlinLocationType.eRotatedLocal)
				pur.AngleX = cr.Pitch;
			double piece = Util.DegreesToRadians(90.0 - Util.RadiansToDegrees(pur.AngleX));
			if(pur.AngleX < 0.00001)
				piece = 0.0;
			Vector2 v = new Vector2(pur.GroundDist, pur.SuppHeight);
			
			return new Matrix34() * Matrix34.RotationZ(Util.Cos(piece), Util.Sin(piece)) * Matrix34.Translation(v.x, v.y, 0.0);
		}

		/// <summary>
		/// 3D counterpart of GetPurMatrix. It lifts by the purlin height in z, rotates about X by
		/// the same angle and places the purlin at (0, GroundDist, SuppHeight), so profile x
		/// becomes global y.
		/// </summary>
		public static Matrix34 GetPurAxisMatrix(TemplatePurlin pur, Crease cr)
		{
			if(pur.LocationType == ePurlinLocationType.eRotatedLocal)
				pur.AngleX = cr.Pitch;
			double piece = Util.DegreesToRadians(90.0 - Util.RadiansToDegrees(pur.AngleX));
			if(pur.AngleX < 0.00001)
				piece = 0.0;
			Vector2 v = new Vector2(pur.GroundDist, pur.SuppHeight);

			return Matrix34.Translation(0.0, 0.0, pur.Size.y) * Matrix34.RotationX(piece) * Matrix34.Translation(0.0, v.x, v.y);
		}

		/// <summary>
		/// A rectangle of Size.x by Size.y in the purlin frame of cr. The first point is tagged
		/// with the purlin, the second with the purlin's tag.
		/// </summary>
		public Poly2 GetPurlinPoly(TemplatePurlin pur, Crease cr, bool isRidgePurlin)
		{
			Poly2 poly = new Poly2();
			Vector2List cutPoints = new Vector2List();

			double aufholz = pur.Size.y;
			double breite = pur.Size.x;
			Matrix34 m = GetPurMatrix(pur, cr);

			int p1 = poly.Points.Add(new Vector2(m.MultPoint(0.0, 0.0, 0.0)));//left lower
			poly.Points.Add(new Vector2(m.MultPoint(0.0, aufholz, 0.0))); //left upper
			int p3 = poly.Points.Add(new Vector2(m.MultPoint(breite, aufholz, 0.0)));//right upper
			poly.Points.Add(new Vector2(m.MultPoint(breite, 0.0, 0.0))); //right lower
			poly.Points[0].Tag = pur;
			poly.Points[1].Tag = pur.Tag;//Dialogpage

			return poly;
		}

		/// <summary>
		/// The first crease also draws the section's inferior purlin. Mirroring runs over the whole
		/// list, so polygons already in polyPurlins before the call are mirrored as well. A verge
		/// adds nothing and returns false.
		/// </summary>
		public bool CreatePurlinPolys(double dPos, bool bMirrow, Poly2List polyPurlins)
		{
			// CreatePurlins
			if(IsVerge)
				return false;

			if(ParentSection.RoofCreases.IndexOf(this) == 0)
			{
				polyPurlins.Add(GetPurlinPoly(ParentSection.InferiorPurlin, this, false));
			}
 
			foreach (TemplatePurlin pur in Purlins)
			{									
				int a = polyPurlins.Add(GetPurlinPoly(pur, this, false));
			}
			foreach (Poly2 poly2 in polyPurlins)
			{
				PairMath.MirroringHor(bMirrow, dPos, poly2);
			}
			return true;
		}

		/// <summary>
		/// Computes SuppHeight for a purlin and writes it into the purlin. A near-vertical pitch
		/// returns 0 without writing. Example with EavesHeightFix on, vertical purlin: eaves 2.0,
		/// overhang 0.5, GroundDist 3.0, pitch 45°, plumb 0.1, height 0.2 gives 2.0 + 3.5 − 0.1414
		/// − 0.2 ≈ 5.159.
		/// </summary>
		public double GetSuppHeight(TemplatePurlin purlin)
		{
			if(Util.Abs(Util.Cos(Pitch)) < 0.00001)
				return 0.0;
			double suppHeight = purlin.SuppHeight;
			if(!EavesHeightFix)
			{
				// Vertical purlins also subtract their own height, because their SuppHeight is
				// their underside. Rotated purlins measure SuppHeight at their top reference
				// point.
				if(purlin.LocationType == ePurlinLocationType.eVertical)
				{
					suppHeight = purlin.GroundDist * Util.Tan(Pitch) + GetHeightAboutWall() - GetVertWood(purlin.PlumbDis) - purlin.Size.y;
				}
				else
				{
					suppHeight = purlin.GroundDist * Util.Tan(Pitch) + LayerHeight - GetVertWood(purlin.PlumbDis);
				}
			}
			else
			{
				if(purlin.LocationType == ePurlinLocationType.eVertical)
				{
					suppHeight = EavesHeight + (Overhang + purlin.GroundDist) * Util.Tan(Pitch) - GetVertWood(purlin.PlumbDis)- purlin.Size.y;
				}
				else
				{
					suppHeight = EavesHeight + (Overhang + purlin.GroundDist) * Util.Tan(Pitch) - GetVertWood(purlin.PlumbDis);
				}
			}
			purlin.SuppHeight = suppHeight;
			return suppHeight;
		}

		/// <summary>
		/// Converts a thickness measured perpendicular to the crease into vertical thickness, for
		/// example 0.2 at 60° gives 0.4. A near-vertical pitch returns the input unchanged.
		/// </summary>
		public double GetVertWood(double aufholz)
		{
			double cosPitch = Util.Cos(Pitch);
			if(Util.Abs(cosPitch) < 0.00001)
				return aufholz;
			return aufholz/cosPitch;
		}

		/// <summary>
		/// cos(90° − pitch) equals sin(pitch), so this gives the horizontal thickness, for example
		/// 0.2 at 30° gives 0.4. A near-flat pitch returns the input unchanged.
		/// </summary>
		public double GetHorizontalAufholz(double aufholz)
		{
			double value =  Util.Cos(Util.DegreesToRadians(90.0 - Util.RadiansToDegrees(Pitch)));
			if(Util.Abs(value) < 0.00001)
				return aufholz;
			return aufholz/value;
		}
		#endregion Purlins

		#region ComputeLines

		/// <summary>
		/// ePrevCreaseIntersectPoint uses this crease's own (LayerDistance, GetCutPointHeight).
		/// Callers invoke it on the previous crease to get that crease's line through the shared
		/// junction. Unlisted reference points start at (0, 0).
		/// </summary>
		public Line2 GetCreaseLine(eDirectionLineRefPoint refPoint, bool plumbDisParallel)
		{
			Vector2 v = new Vector2(0.0, 0.0);
			switch(refPoint)
			{
				case eDirectionLineRefPoint.ePrevCreaseIntersectPoint:
					v = new Vector2(LayerDistance, GetCutPointHeight);
					break;
				case eDirectionLineRefPoint.eWallPoint:
					v = new Vector2(0, LayerHeight);
					break;
				case eDirectionLineRefPoint.eEavePoint:
					v = new Vector2(LayerDistance - Projection, EavesHeight);
					break;
			}			
			return GetCreaseLine(v, plumbDisParallel);
		}

		/// <summary>
		/// A unit-length line along the pitch. With plumbDisParallel, it is offset by the inferior
		/// purlin's plumb distance, or by 0 when there is none.
		/// </summary>
		public Line2 GetCreaseLine(Vector2 RefPoint, bool plumbDisParallel)
		{
			double pd = 0.0;
			Line2 L = new Line2();
			if(InfPurlin != null)
				pd = InfPurlin.PlumbDis;
			L.p1 = RefPoint.Clone() as Vector2;
			L.p2.x = L.p1.x + 1.0 * Util.Cos(this.Pitch);
			L.p2.y = L.p1.y + 1.0 * Util.Sin(this.Pitch);
			if(plumbDisParallel)
				L = L.CreateParallel(pd);
			return L;
		}

		//this is not the eave line
		public Line2 GetRafterLine()
		{
			Line2 Ld = new Line2();
			Ld.p1.x = LayerDistance-Projection;
			Ld.p1.y = EavesHeight;
			Ld.p2.x = Ld.p1.x + mSectionWidth * Util.Cos(this.Pitch);
			Ld.p2.y = Ld.p1.y + mSectionWidth * Util.Sin(this.Pitch);
			return Ld;
		}

		#endregion ComputeLines
	
		#region InferiorPie_Engine

 		/// <summary>
 		/// Solves each purlin's GroundDist from its support height and the current height about
 		/// wall. Example, vertical purlin at 45°: plumb 0.1 (0.1414 vertical), SuppHeight 3.0,
 		/// height 0.2 and height about wall 2.6 give (0.1414 + 3.0 + 0.2 − 2.6) / 1 ≈ 0.741.
 		/// </summary>
 		public void ComputeCentrePurlins()
 		{
 			try
 			{
 				double hAboutWall = GetHeightAboutWall();
 				foreach (TemplatePurlin pur in Purlins)
 				{
 					ePurlinLocationType lox = pur.LocationType;
 					switch (lox)
 					{
						case ePurlinLocationType.eVertical:
 						{
 							double dis2 = (GetVertWood(pur.PlumbDis) + pur.SuppHeight + pur.Size.y - hAboutWall) / Util.Tan(Pitch);
 							pur.GroundDist = dis2;
 							break;
 						}
						case ePurlinLocationType.eRotatedLocal:
 						{							
 							double tan = Util.Tan(Pitch);
 							// A flat pitch ends the whole method, so purlins after this one keep
 							// their GroundDist.
 							if(Util.Abs(tan) < 0.00001)
 								return;
 							double dis1 = (GetVertWood(pur.PlumbDis) + pur.SuppHeight - hAboutWall) / tan;
 							pur.GroundDist = dis1;
 							break;
 						}
 					}
 				}
 			}
 			catch (Exception e)
 			{
 				Globals.ShowError(e);
 			}
 		}

		public void ComputeTiePieces()
		{
			foreach(TiePiece piece in TiePieces)
			{
				piece.Compute();
			}
		}

		//not for verge because it never called for verge item
		public double GetTopCutPoint()
		{
			try
			{
				int ind = ParentSection.RoofCreases.IndexOf(this);
				if(ind == ParentSection.RoofCreases.Count - 1)
					return (ParentSection as Section).GetRidgeHeight();
				return (ParentSection.RoofCreases[ind+1] as Crease).GetCutPointHeight;
			}
			catch(Exception e)
			{
				Globals.ShowError(e);
				return 0.0;
			}
		}

		/// <summary>
		/// The crease at the same index in the opposite section, or null when there is no opposite
		/// section or it has fewer creases.
		/// </summary>
		public Crease GetOppoCrease()
		{
			try
			{
				Section oppoSec = (ParentSection as Section).OppoSection;
				if(oppoSec == null)
					return null;
				int iIndex = ParentSection.RoofCreases.IndexOf(this);
				if(iIndex + 1 <= oppoSec.RoofCreases.Count)
					return oppoSec.RoofCreases[iIndex] as Crease;
				return null;
			}
			catch(Exception e)
			{
				Globals.ShowError(e);
				return null;
			}
		}

		/// <summary>
		/// Shifts plumb distances by the change in rafter height, for example 0.2 to 0.24 adds
		/// 0.04. The first crease also shifts the inferior purlin and the last crease the ridge
		/// purlin. A single crease shifts both.
		/// </summary>
		public void OptimizePurlinPlumbDis(double oldRafterHeight)
		{
			double diffHeight = Rafter.Height - oldRafterHeight;
			if(ParentSection.RoofCreases.IndexOf(this) == 0)
				ParentSection.InferiorPurlin.PlumbDis += diffHeight;
			if(ParentSection.RoofCreases.IndexOf(this) == ParentSection.RoofCreases.Count - 1)
                ParentSection.RidgePurlin.PlumbDis += diffHeight;
			foreach (TemplatePurlin pur in Purlins)
			{
				pur.PlumbDis += diffHeight;
			}
		}

 		/// <summary>
 		/// Only creases above the first have a previous crease to meet. The junction L4 with the
 		/// previous crease's line fixes where this crease line through refPoint must pass.
 		/// EavesHeight is then this line's height at Projection to the left of the junction.
 		/// </summary>
 		public void ComputeEaveByRefPoint(Vector2 refPoint)
 		{
 			if(CreaseIndex == 0)
 				return;
 			Line2 L1 = null;
 			Line2 L2 = null;
 			Line2 L3 = null;
 			Vector2 L4 = new Vector2();
 			Vector2 L5 = new Vector2();
 			
 			L1 = (ParentSection.RoofCreases[CreaseIndex - 1] as Crease).GetCreaseLine(eDirectionLineRefPoint.ePrevCreaseIntersectPoint, false);
 			L2 = GetCreaseLine(refPoint, false);

 			if (L2.IntersectLine(L1, L4) == Line2.IntersectLineResult.None)
 				return;
 			L3 = new Line2(L4.x - Projection, 100, L4.x - Projection, -100);		
 			if (L2.IntersectLine(L3, L5) == Line2.IntersectLineResult.None)
 				return;

			EavesHeight = L5.y;
 		}

 		/// <summary>
 		/// The new projection is the horizontal distance from the eave point to where the crease
 		/// line through it meets the reference line. For the first crease, that is the wall line x
 		/// = 0. Example: LayerDistance 0.5 and Projection 0.8 put the eave at x = −0.3, so the
 		/// projection becomes 0.3.
 		/// </summary>
 		public void ComputeProjectionByEave()
 		{
 			Line2 L1 = new Line2();
 			Vector2 P2 = new Vector2();
 			// The first crease needs an inferior purlin. Without one, nothing is recomputed.
 			if(CreaseIndex == 0)
 			{
 				if(this.InfPurlin == null)
 					return;
 				L1.p1.x = 0;
 				L1.p1.y = -100;
 				L1.p2.x = 0;
 				L1.p2.y = 100;
 			}
 			else
 			{
 				L1 = (ParentSection.RoofCreases[ParentSection.RoofCreases.IndexOf(this) - 1] as Crease).GetCreaseLine(eDirectionLineRefPoint.eWallPoint, false);
 			}
 			Line2 L2 = GetCreaseLine(eDirectionLineRefPoint.eEavePoint, false);
 			Vector2 P1 = new Vector2();
 			Line2 L3 = new Line2(0, EavesHeight, 1, EavesHeight);
 			if (L2.IntersectLine(L1, P2) == Line2.IntersectLineResult.None)
 				return;
 			if (L2.IntersectLine(L3, P1) == Line2.IntersectLineResult.None)
 				return;
 			// P1 is the eave point itself, because L2 passes through it at EavesHeight.
 			double dprojection = P2.x - P1.x;
 			// Without automatic section width, the width absorbs the projection change. In the
 			// example above, e = 0.8 − 0.3, so SectionWidth grows by 0.5.
 			if (!(ParentSection as Section).AutoSectionWidth)
 			{
 				double e = Projection - dprojection;
 				SectionWidth += e;
 			}
			// Set projection without recalc of the lathing i.e. battens
 			Projection = dprojection;
			// Only the battens' projection is updated here. The battens are not recalculated.
			Battens.ProjectionAbout = dprojection;
 		}
				
 		/// <summary>
 		/// Moves the inferior purlin so that its reference point (SuppHeight + Size.y) sits on the
 		/// crease line offset by the plumb distance. For the first crease, the target x is the
 		/// purlin's own GroundDist, so only its height changes. The projection is recomputed first.
 		/// </summary>
 		public void ComputeInfPur(Vector2 creaseLineStartPoint)
 		{
 			if(this.InfPurlin == null)
 				return;
 			Line2 creaseLine = GetCreaseLine(creaseLineStartPoint, true);

 			Line2 theLine = new Line2();
 			Vector2 PSek = new Vector2();
 			double dHorizontalDis = 0.0;
 			double dVerticalDis = 0.0;
 			
 			ComputeProjectionByEave();
 			if(CreaseIndex == 0)
 			{
 				theLine.p1.x = InfPurlin.GroundDist;
 				theLine.p1.y = -100;
 				theLine.p2.x = InfPurlin.GroundDist;
 				theLine.p2.y = 100;
 			}				
 			else
 			{
 				theLine = (ParentSection.RoofCreases[CreaseIndex - 1] as Crease).GetCreaseLine(eDirectionLineRefPoint.ePrevCreaseIntersectPoint, true);
 			}
 			if (creaseLine.IntersectLine(theLine, PSek) == Line2.IntersectLineResult.None)// no output line found
 				return;
 			dHorizontalDis = PSek.x - InfPurlin.GroundDist;
 			dVerticalDis = PSek.y - (InfPurlin.SuppHeight + InfPurlin.Size.y);
 			InfPurlin.SuppHeight += dVerticalDis;
 			InfPurlin.GroundDist += dHorizontalDis;
 		}
			
 		/// <summary>
 		/// A positive delta lowers the purlin and the eave by the same amount, keeping them
 		/// aligned.
 		/// </summary>
 		public void MoveInfPurlinSuppHeight(double delta)
 		{
 			if(InfPurlin == null)
 				return;
 			InfPurlin.SuppHeight -= delta;
 			this.EavesHeight -= delta;
 		}
 		#endregion InferiorPie_Engine

 		#region Buildup_Drag_Engine

 		/// <summary>
 		/// Lowering the eave by d along the slope lengthens the overhang by d / tan(pitch). At 45°
 		/// with d = 0.1, the overhang grows by 0.1 and the eave drops by 0.1.
 		/// </summary>
 		public void CalcOverhangOnEaveMove(double eaveDelta)
 		{
 			double value = eaveDelta / Util.Tan(Pitch);
 			Overhang += value;
 			EavesHeight -= eaveDelta;
 		}
				
		public void AdjustEave_Height (eEavesHeightAdjustPoint rotationPoint, double newHeight)
		{
			try
			{
				switch (rotationPoint)
				{
					case eEavesHeightAdjustPoint.eAdjustAtRidge:
						// The ridge point is taken before Pitch changes, so the rotation is
						// corrected around its old position.
						Vector2 ridgePoint_ = new Vector2(LayerDistance + SectionWidth, GetCutPointHeight + SectionHeight);
						Pitch = CalcPitchOnCrease(eRotationPoint.eEave, eRotationPoint.eRidge, newHeight);
						ComputeAfterCreaseRotation(eRotationPoint.eRidge, ridgePoint_);
						break;
					case eEavesHeightAdjustPoint.eAdjustAtHeightAboutWall:
						Vector2 wallPoint = new Vector2(LayerDistance, GetCutPointHeight);
 						Pitch = CalcPitchOnCrease(eRotationPoint.eEave, eRotationPoint.eRoofOutSide, newHeight);
 						ComputeAfterCreaseRotation(eRotationPoint.eRoofOutSide, wallPoint);
 						break;
					// The inferior-purlin pivot only changes Pitch. No follow-up geometry is
					// recomputed.
					case eEavesHeightAdjustPoint.eAdjustAtInferiorPurlin:
						if (InfPurlin != null)
						{
							Pitch = CalcPitchWithPurlin(eRotationPoint.eInferiorPurlin, eRotationPoint.eEave, InfPurlin, newHeight);
						}
 						break;
 				}
 			}
 			catch (Exception e)
 			{
 				Globals.ShowError(e);
 			}
		}

 		public void AdjustRidge_Height(eRidgeHeightAdjustPoint rotationPoint, double newHeight)
 		{
			try
			{
 				switch(rotationPoint)
 				{
					case eRidgeHeightAdjustPoint.eAdjustAtEave:
						Pitch = CalcPitchOnCrease(eRotationPoint.eRidge, eRotationPoint.eEave, newHeight);
 						// Unlike the rotation helpers, this pivot uses the overhang, not
 						// Projection, for the eave x.
 						ComputeAfterCreaseRotation(eRotationPoint.eEave, new Vector2(LayerDistance - Overhang, EavesHeight));
 						break;
					case eRidgeHeightAdjustPoint.eAdjustAtHeightAboutWall:
						Vector2 gtStrPoint = new Vector2(LayerDistance, GetCutPointHeight);
 						Pitch = CalcPitchOnCrease(eRotationPoint.eRidge, eRotationPoint.eRoofOutSide, newHeight);
 						ComputeAfterCreaseRotation(eRotationPoint.eRoofOutSide, gtStrPoint);
 						break;
					case eRidgeHeightAdjustPoint.eAdjustAtInferiorPurlin:
 						if(InfPurlin != null)
 						{
 							Pitch = CalcPitchWithPurlin(eRotationPoint.eInferiorPurlin, eRotationPoint.eRidge, InfPurlin, newHeight);
 						}
 						break;
 				}
 			}
 			catch (Exception e)
 			{
 				Globals.ShowError(e);
 			}
 		}

 		public void AdjustRidgePurlin_SuppHeight(eRidgeHeightAdjustPoint rotationPoint, double newSuppHeight)
 		{
 			try
 			{
				TemplatePurlin pur = ParentSection.RidgePurlin;
 				if(pur == null)
 					return;
 				// The purlin is updated first, because CalcPitchWithPurlin reads the purlin's
 				// position from the purlin itself and not from newSuppHeight.
 				pur.SuppHeight = newSuppHeight;
 				switch(rotationPoint)
 				{
					case eRidgeHeightAdjustPoint.eAdjustAtEave:
						Pitch = CalcPitchWithPurlin(eRotationPoint.eEave, eRotationPoint.eRidgePurlin, pur, newSuppHeight);
 						ComputeAfterCreaseRotation(eRotationPoint.eEave, new Vector2(LayerDistance - Overhang, EavesHeight));
 						break;
					case eRidgeHeightAdjustPoint.eAdjustAtHeightAboutWall:
 						Vector2 sP = new Vector2(LayerDistance, GetCutPointHeight);
 						Pitch = CalcPitchWithPurlin(eRotationPoint.eRoofOutSide, eRotationPoint.eRidgePurlin, pur, newSuppHeight);
 						ComputeAfterCreaseRotation(eRotationPoint.eRoofOutSide, sP);
 						break;
					case eRidgeHeightAdjustPoint.eAdjustAtInferiorPurlin:
 						if(InfPurlin != null)
 						{
 							Pitch = CalcPitchBetweenPurlins(pur, InfPurlin, newSuppHeight);
 						}
 						break;
 				}
 			}
 			catch (Exception e)
 			{
 				Globals.ShowError(e);
 			}
 		}

 		public void AdjustCentrePurlin_SuppHeight(eCentrePurSuppHeightAdjustPoint rotationPoint, int centrePurlinIndex, double newSuppHeight)
 		{
 			try
 			{
 				TemplatePurlin pur = CentrePurlin(centrePurlinIndex);
 				if(pur == null)
 					return;
 				pur.SuppHeight = newSuppHeight;
 				switch(rotationPoint)
 				{
					case eCentrePurSuppHeightAdjustPoint.eAdjustAtEave:
						Pitch = CalcPitchWithPurlin(eRotationPoint.eEave, eRotationPoint.eCentrePurlin, pur, newSuppHeight);
 						ComputeAfterCreaseRotation(eRotationPoint.eEave, new Vector2(LayerDistance - Overhang, EavesHeight));
 						break;
					case eCentrePurSuppHeightAdjustPoint.eAdjustAtHeightAboutWall:
 						Vector2 sP = new Vector2(LayerDistance, GetCutPointHeight);
						Pitch = CalcPitchWithPurlin(eRotationPoint.eRoofOutSide, eRotationPoint.eCentrePurlin, pur, newSuppHeight);
 						ComputeAfterCreaseRotation(eRotationPoint.eRoofOutSide, sP);
 						break;
					case eCentrePurSuppHeightAdjustPoint.eAdjustAtRidge:
 						Vector2 ridgePoint = new Vector2(LayerDistance + SectionWidth, GetCutPointHeight + SectionHeight);
						Pitch = CalcPitchWithPurlin(eRotationPoint.eRidge, eRotationPoint.eCentrePurlin, pur, newSuppHeight);
 						ComputeAfterCreaseRotation(eRotationPoint.eRidge, ridgePoint);
 						break;
					case eCentrePurSuppHeightAdjustPoint.eAdjustAtRidgePurlin:
 						if(ParentSection.RidgePurlin != null)
 						{
							Pitch = CalcPitchBetweenPurlins(pur, ParentSection.RidgePurlin, newSuppHeight);
							ComputeAfterCreaseRotation(eRotationPoint.eRidgePurlin, new Vector2(ParentSection.RidgePurlin.GroundDist, ParentSection.RidgePurlin.SuppHeight + ParentSection.RidgePurlin.Size.y));
 						}
 						break;
					case eCentrePurSuppHeightAdjustPoint.eAdjustAtInferiorPurlin:
 						if(InfPurlin != null)
 						{
							Pitch = CalcPitchBetweenPurlins(pur, InfPurlin, newSuppHeight);
 						}
 						break;
					// This case only sets the support height and leaves Pitch unchanged.
					case eCentrePurSuppHeightAdjustPoint.eGroundDistanceVariable:
 						pur.SuppHeight = newSuppHeight;
 						break;
 				}
 			}
 			catch (Exception e)
 			{
 				Globals.ShowError(e);
 			}
 		}

		public void AdjustCentrePurlin_GroundDis(eCentrePurGroundDisAdjustPoint rotationPoint, int centrePurlinIndex, double newGroundDis)
		{
			try
			{
				TemplatePurlin pur = CentrePurlin(centrePurlinIndex);
				if(pur == null)
					return;
				// The moved purlin point is taken from pur.GroundDist set here. GetMovedPoint
				// ignores newValue for purlins.
				pur.GroundDist = newGroundDis;
				switch(rotationPoint)
				{
					case eCentrePurGroundDisAdjustPoint.eAdjustAtEave:
						Pitch = CalcPitchWithPurlin(eRotationPoint.eEave, eRotationPoint.eCentrePurlin, pur, newGroundDis);
						ComputeAfterCreaseRotation(eRotationPoint.eEave, new Vector2(LayerDistance - Overhang, EavesHeight));
						break;
					case eCentrePurGroundDisAdjustPoint.eAdjustAtHeightAboutWall:
						Vector2 secP1 = new Vector2(LayerDistance, GetCutPointHeight);
						Pitch = CalcPitchWithPurlin(eRotationPoint.eRoofOutSide, eRotationPoint.eCentrePurlin, pur, newGroundDis);
						ComputeAfterCreaseRotation(eRotationPoint.eRoofOutSide, secP1);
						break;
					case eCentrePurGroundDisAdjustPoint.eAdjustAtRidge:
						Vector2 ridgePoint = new Vector2(LayerDistance + SectionWidth, GetCutPointHeight + SectionHeight);
						Pitch = CalcPitchWithPurlin(eRotationPoint.eRidge, eRotationPoint.eCentrePurlin, pur, newGroundDis);
						ComputeAfterCreaseRotation(eRotationPoint.eRidge, ridgePoint);
						break;
					case eCentrePurGroundDisAdjustPoint.eAdjustAtRidgePurlin:
						if(ParentSection.RidgePurlin != null)
						{
							Pitch = CalcPitchBetweenPurlins(pur, ParentSection.RidgePurlin, newGroundDis);
							ComputeAfterCreaseRotation(eRotationPoint.eRidgePurlin, new Vector2(ParentSection.RidgePurlin.GroundDist, ParentSection.RidgePurlin.SuppHeight + ParentSection.RidgePurlin.Size.y));
						}
						break;
					case eCentrePurGroundDisAdjustPoint.eAdjustAtInferiorPurlin:
						if(InfPurlin != null)
						{
							Pitch = CalcPitchBetweenPurlins(pur, InfPurlin, newGroundDis);
						}
						break;
					// Pitch is kept. GetSuppHeight recomputes the purlin's support height for the
					// new ground distance and writes it into the purlin.
					case eCentrePurGroundDisAdjustPoint.eSuppHeightVariable:
						pur.GroundDist = newGroundDis;
						double theDis = GetSuppHeight(pur);
						break;
				}
			}
			catch (Exception e)
			{
				Globals.ShowError(e);
			}
		}

 		/// <summary>
 		/// Null for any index outside the purlin list.
 		/// </summary>
 		public TemplatePurlin CentrePurlin(int index)
 		{
 			try
 			{
 				int count = Purlins.Count - 1;
 				if(index >= 0 && index <= count)
 					return Purlins[index];
 				return null;
 			}
 			catch (Exception e)
 			{
 				Globals.ShowError(e);
 				return null;
 			}
 		}

		/// <summary>
		/// A direction at angle π − pitch in the crease's local YZ plane, mapped to global space
		/// without normalizing. At 30°, the local vector is (0, −0.866, 0.5).
		/// </summary>
		public Vector3 GetRafterDoubleRoofCut()
		{
			Matrix34 m = GetMatrix();
			double secCutAngle = Math.PI - Pitch;
			return m.MultNormalNotNormalize(new Vector3(0, Util.Cos(secCutAngle), Util.Sin(secCutAngle)));
		}

		#endregion Buildup_Drag_Engine

		#region Math_Area		
		/// <summary>
		/// Finds the pitch of the line from the fixed point to the purlin, with the purlin point
		/// raised by a vertical offset. The loop repeats until that offset, turned into a
		/// perpendicular distance (cos(pitch) · offset), equals the purlin's PlumbDis. Each pass
		/// adds the error to the offset, for up to 999 passes, and converges to offset ≈ PlumbDis /
		/// cos(pitch). A result near zero keeps the current Pitch.
		/// </summary>
		private double CalcPitchWithPurlin(eRotationPoint fixedPoint, eRotationPoint movedPoint, TemplatePurlin purlin, double newValue)
 		{
 			if(purlin == null)
 				return Pitch;

 			double theRes = 0.0;
 			double plumbDis = purlin.PlumbDis;
 			double offset = 0.01;
 			double result = 0.0;
 			double error = 0.0;

 			theRes = CalcPitch(movedPoint, fixedPoint, purlin, 0.01, newValue);
 			// A purlin with no plumb distance starts from offset 0 instead of 0.01.
 			if(Util.Abs(plumbDis) < 0.00001)
 				offset = 0.0;
 			result = CalcPlumbDistance(theRes, offset);
 			if(Util.Abs(result - plumbDis) < 0.00001)
 				return Pitch;
 			for(int i = 1; i < 1000; i++)
 			{
 				error = plumbDis - result;
 				if(Util.Abs(error) < 0.00001)
 				{
 					break;
 				}
 				offset += error;
 				theRes = CalcPitch(movedPoint, fixedPoint, purlin, offset, newValue);
 				result = CalcPlumbDistance(theRes, offset);
 			}
 			if(theRes < 0.00001)
 				return Pitch;
 			return theRes;
 		}
 		
 		/// <summary>
 		/// Same iteration as CalcPitchWithPurlin, but both purlins carry their own offsets. It
 		/// stops only when both perpendicular distances match their plumb distances.
 		/// </summary>
 		private double CalcPitchBetweenPurlins(TemplatePurlin movedPurlin, TemplatePurlin fixedPurlin, double newValue)
 		{
 			if(movedPurlin == null || fixedPurlin == null)
 				return Pitch;
 			double theRes = 0.0;
 			double movedPlumbDis = movedPurlin.PlumbDis;
 			double fixedPlumbDis = fixedPurlin.PlumbDis;
 			double movedOffset = 0.01;
 			double fixedOffset = 0.01;
 			double movedResult = 0.0;
 			double fixedResult = 0.0;
 			double movedError = 0.0;
 			double fixedError = 0.0;

 			theRes = CalcPitchForPurlins(movedPurlin, fixedPurlin, movedOffset, fixedOffset, newValue);
 			movedResult = CalcPlumbDistance(theRes, movedOffset);
 			fixedResult = CalcPlumbDistance(theRes, fixedOffset);

 			if (Util.Abs(movedResult - movedPlumbDis) < 0.00001)
 			{
 				if (Util.Abs(fixedResult - fixedPlumbDis) < 0.00001)
 					return Pitch;
 			}
 			for (int i = 1; i < 1000; i++)
 			{
 				movedError = movedPlumbDis - movedResult;
 				fixedError = fixedPlumbDis - fixedResult;

 				if(Util.Abs(movedError) < 0.00001)
 				{
 					if(Util.Abs(fixedError) < 0.00001)
 						break;
 				}
 				movedOffset += movedError;
 				fixedOffset += fixedError;
 				theRes = CalcPitchForPurlins(movedPurlin, fixedPurlin, movedOffset, fixedOffset, newValue);
 				movedResult = CalcPlumbDistance(theRes, movedOffset);
 				fixedResult = CalcPlumbDistance(theRes, fixedOffset);
 			}
 			if(theRes < 0.00001)
 				return Pitch;
 			return theRes;
 		}

 		/// <summary>
 		/// Both points must lie on the crease (eave, ridge or roof outside). Purlin points return
 		/// the current Pitch.
 		/// </summary>
 		private double CalcPitchOnCrease(eRotationPoint movedPoint, eRotationPoint fixedPoint, double newHeight)
 		{
 			if (!IsPointOnCrease(movedPoint) || !IsPointOnCrease(fixedPoint))
 				return Pitch;
 			double theRes = CalcPitch(movedPoint, fixedPoint, null, 0, newHeight);
 			if (theRes < 0.00001)
 				return Pitch;
 			return theRes;
 		}

		/// <summary>
		/// Points on the crease place the eave or ridge at newHeight. eRoofOutSide is not handled
		/// and yields (0, 0). Purlin points ignore newHeight and use the purlin's reference point
		/// raised by plumbOffset.
		/// </summary>
		private Vector2 GetMovedPoint(eRotationPoint point, double newHeight, TemplatePurlin purlin, double plumbOffset)
 		{
 			Vector2 V = new Vector2(0.0, 0.0);
 			if(!IsPointOnCrease(point))
 			{
 				if(purlin == null)
 					return V;
				if(purlin.LocationType == ePurlinLocationType.eVertical)
 				{
 					V = new Vector2(purlin.GroundDist, purlin.SuppHeight + purlin.Size.y + plumbOffset);
 				}
				else if(purlin.LocationType == ePurlinLocationType.eRotatedLocal)
 				{
 					V = new Vector2(purlin.GroundDist, purlin.SuppHeight + plumbOffset);
 				}
 			}
 			else
 			{
 				switch(point)
 				{
					case eRotationPoint.eEave:
						V = new Vector2(LayerDistance - Projection, newHeight);
 						break;
					case eRotationPoint.eRidge:
						V = new Vector2(LayerDistance + SectionWidth, newHeight);
 						break;
 				}
 			}
 			return V;
 		}

		/// <summary>
		/// Returns current positions only: the eave at EavesHeight, the roof outside at the cut
		/// point, and the ridge at GetCutPointHeight + SectionHeight.
		/// </summary>
		private Vector2 GetFixedPoint(eRotationPoint point, TemplatePurlin purlin, double plumbOffset)
 		{
 			Vector2 V = new Vector2(0.0, 0.0);
 			if(!IsPointOnCrease(point))
 			{
 				if(purlin == null)
 					return V;
				if(purlin.LocationType == ePurlinLocationType.eVertical)
 				{
 					V = new Vector2(purlin.GroundDist, purlin.SuppHeight + purlin.Size.y + plumbOffset);
 				}
				else if(purlin.LocationType == ePurlinLocationType.eRotatedLocal)
 				{
 					V = new Vector2(purlin.GroundDist, purlin.SuppHeight + plumbOffset);
 				}
 			}
 			else
 			{
 				switch(point)
 				{
					case eRotationPoint.eEave:
						V = new Vector2(LayerDistance - Projection, EavesHeight);
 						break;
					case eRotationPoint.eRoofOutSide:
						V = new Vector2(LayerDistance, GetCutPointHeight);
 						break;
					case eRotationPoint.eRidge:
						V = new Vector2(LayerDistance + SectionWidth, GetCutPointHeight + SectionHeight);
 						break;
 				}
 			}
 			return V;
 		}

		/// <summary>
		/// Absolute differences keep the result between 0 and π/2, for example (0, 2) and (4, 5)
		/// give atan2(3, 4) ≈ 36.87°. Points with the same x keep the current Pitch.
		/// </summary>
		private double CalcPitch(eRotationPoint movedPoint, eRotationPoint fixedPoint, TemplatePurlin purlin, double plumbOffset, double newValue)
 		{
 			Vector2 V1 = GetMovedPoint(movedPoint, newValue, purlin, plumbOffset);
 			Vector2 V2 = GetFixedPoint(fixedPoint, purlin, plumbOffset);
 			double R1 = Util.Abs(V1.y - V2.y);
 			double R2 = Util.Abs(V1.x - V2.x);
 			if(Util.Abs(R2) < 0.00001)
 				return Pitch;
 			return Util.Atan2(R1, R2);
 		}

 		private double CalcPitchForPurlins(TemplatePurlin movedPurlin, TemplatePurlin fixedPurlin, double movedOffset, double fixedOffset, double newValue)
 		{
 			Vector2 V1 = GetMovedPoint(eRotationPoint.eCentrePurlin, newValue, movedPurlin, movedOffset);
 			Vector2 V2 = GetFixedPoint(eRotationPoint.eCentrePurlin, fixedPurlin, fixedOffset);
 			double R1 = Util.Abs(V1.y - V2.y);
 			double R2 = Util.Abs(V1.x - V2.x);
 			if(Util.Abs(R2) < 0.00001)
 				return Pitch;
 			return Util.Atan2(R1, R2);
 		}

 		public void ComputeAfterCreaseRotation(eRotationPoint rotationPoint, Vector2 centerOfRotation)
 		{
 			// A ridge-purlin pivot is first projected onto the crease line offset by the ridge
 			// purlin's plumb distance.
 			if(rotationPoint == eRotationPoint.eRidgePurlin)
 			{
 				if(ParentSection.RidgePurlin != null)
 				{
 					Line2 temp = GetCreaseLine(centerOfRotation, false).CreateParallel(-ParentSection.RidgePurlin.PlumbDis);
 					centerOfRotation = temp.PerpendicularPoint(centerOfRotation);
 				}
 			}
 			// An existing inferior purlin takes priority, and ComputeInfPur recomputes the
 			// projection as well. Otherwise an eave pivot recomputes only the projection, and any
 			// other pivot recomputes EavesHeight.
 			if(InfPurlin != null)
 			{
 				ComputeInfPur(centerOfRotation);
 			}
 			else if(rotationPoint == eRotationPoint.eEave)
 			{
 				ComputeProjectionByEave();
 			}
 			else
 			{
 				ComputeEaveByRefPoint(centerOfRotation);
 			}
 		}

 		/// <summary>
 		/// Converts a vertical offset into the distance perpendicular to a crease of the given
 		/// pitch. At 30°, 0.1 becomes 0.0866.
 		/// </summary>
 		public static double CalcPlumbDistance(double pitch, double verticalPlumbDis)
 		{
 			return Util.Cos(pitch) * verticalPlumbDis;
 		}

 		/// <summary>
 		/// Eave, ridge and roof outside lie on the crease line. Every other rotation point is
 		/// treated as a purlin.
 		/// </summary>
 		public static bool IsPointOnCrease(eRotationPoint rotPoint)
 		{
 			if(rotPoint == eRotationPoint.eEave || rotPoint == eRotationPoint.eRidge || rotPoint == eRotationPoint.eRoofOutSide)
 				return true;
 			return false;
 		}
 		#endregion Math_Area
 		#region Facades
 	
 		public GarmeZoCreaseBase DoubleRoofCreaseReference
 		{
 			get
 			{
 				return mCyDoubleRoofCreaseReference;
 			}
 			set
 			{
 				mCyDoubleRoofCreaseReference = value;
 			}
 		}
 		
		public GarmeZoCreaseBase DoubleRoofCreaseReferenceBottom
 		{
 			get
 			{
 				return mCyDoubleRoofCreaseReferenceBottom;
 			}
 			set
 			{
 				mCyDoubleRoofCreaseReferenceBottom = value;
 			}
 		}
 		public Guid BaseObjectReference
 		{
 			get
 			{
 				return mBaseObjectReference;
 			}
 			set
 			{
 				mBaseObjectReference = value;
 			}
 		}
			
		/// <summary>
		/// True only when a first purlin exists and is to be created. Any exception gives false.
		/// </summary>
		public bool IsPurlinGarret
		{
			get
			{
				try
				{
					if(Purlins.Count < 1)
						return false;
					if(Purlins[0].ToCreate)
						return true;
					return false;
				}
				catch
				{
					return false;
				}
			}
		}

		/// <summary>
		/// True whenever the section holds a crease count other than one.
		/// </summary>
		public bool IsGarret
		{
			get
			{
				if(ParentSection.RoofCreases.Count == 1)
					return false;
				return true;
			}
		}

		public bool WithGarretRoofPurlin
		{
			get
			{
				return mWithGarretRoofPurlin;
			}
			set
			{
				mWithGarretRoofPurlin = value;
			}
		}

		public double LayerDistance
		{
			get
			{
				return mLayerDistance;
			}
			set
			{
				mLayerDistance = value;
			}
		}

		/// <summary>
		/// Height of the crease line at LayerDistance, for example LayerHeight 2.5, LayerDistance 4
		/// and 30° give 2.5 + 2.309 ≈ 4.809. A verge returns LayerHeight.
		/// </summary>
		public double GetCutPointHeight
		{
			get
			{
				if(IsVerge)
					return LayerHeight;
				return LayerHeight + Util.Tan(Pitch) * mLayerDistance;
			}
		}

		public double LayerHeight
		{
			get
			{
				return mLayerHeight;
			}
			set
			{
				mLayerHeight = value;
			}
		}

		public override double EavesHeight
		{
			get
			{
				return mEavesHeight;
			}
			set
			{
				mEavesHeight = value;
			}
		}

		public double SectionWidth
		{
			get
			{
				return mSectionWidth;
			}
			set
			{
				mSectionWidth = value;
			}
		}

		/// <summary>
		/// Rise over the horizontal section width, computed anew from the current pitch on each
		/// read.
		/// </summary>
		public double SectionHeight
		{
			get
			{
				return SectionWidth * Util.Tan(Pitch);
			}
		}

		public Crease JointedCrease
		{
			get
			{
				return mJointedCrease;
			}
			set
			{
				mJointedCrease = value;
			}
		}

		public bool EavesHeightFix
		{
			get
			{
				return mEavesHeightFix;
			}
			set
			{
				mEavesHeightFix = value;
			}
		}

		public EavesBoard EavesBoard
		{
			get
			{
				return mEavesBoard;
			}
			set
			{
				mEavesBoard = value;
			}
		}

		public override double Overhang
		{
			get
			{
				return base.Overhang;
			}
			set
			{
				base.Overhang = value;
				// The null check also matters while the constructor runs, because Overhang is set
				// there before mLathing is created.
				if (mLathing != null) // This preserves legacy IL Generators i.e. batilathing not set
				{
					mLathing.ProjectionAbout = value;
				}
			}
		}

		/// <summary>
		/// Sets the overhang without moving the battens' ProjectionAbout.
		/// </summary>
		public double OverhangNotAbout
		{
			set
			{
				base.Overhang = value;
			}
		}

 		public Battens Battens
 		{
 			get
 			{
				return mLathing;
 			}
			set
			{
				mLathing = value;
			}
 		}
 		
 		public override System.Collections.IEnumerable GetTiePieces()
 		{
 			return mTiePieces;
 		}

 		public TiePieceCollection TiePieces
 		{
 			get
 			{
 				return mTiePieces;
 			}
 			set
 			{
 				mTiePieces = value;
 			}
 		}

		/// <summary>
		/// The first crease uses the section's inferior purlin. A higher crease uses the previous
		/// crease's purlin only when WithGarretRoofPurlin is set and that crease has exactly one
		/// purlin, and null otherwise.
		/// </summary>
		public TemplatePurlin InfPurlin
 		{
 			get
 			{
 				int ind = ParentSection.RoofCreases.IndexOf(this);
 				if (ind == 0)
 				{
 					return ParentSection.InferiorPurlin;
 				}
				if(WithGarretRoofPurlin)
				{
					if(ParentSection.RoofCreases[ind - 1].Purlins.Count == 1)
						return ParentSection.RoofCreases[ind - 1].Purlins[0];
				}
				return null;
 			}
 		}

 		/// <summary>
 		/// -1 when there is no parent section.
 		/// </summary>
 		public int CreaseIndex
 		{
 			get
 			{
 				if(ParentSection == null)
 					return -1;
 				return ParentSection.RoofCreases.IndexOf(this);
 			}
 		}
 		
		public bool WithDoubleRoof
 		{
 			get
 			{
 				return mWithDoubleRoof;
 			}
 			set
 			{
 				mWithDoubleRoof = value;
 			}
 		}
 		
		public double DoubleRoofHeight
 		{
 			get
 			{
 				return mDoubleRoofHeight;
 			}
 			set
 			{
 				mDoubleRoofHeight = value;
 			}
 		}
 		
		public double DoubleRoofWidth
 		{
 			get
 			{
 				return mDoubleRoofWidth;
 			}
 			set
 			{
 				mDoubleRoofWidth = value;
 			}
 		}
 		
		public double DoubleRoofCutProjection
 		{
 			get
 			{
 				return mDoubleRoofCutProjection;
 			}
 			set
 			{
 				mDoubleRoofCutProjection = value;
 			}
 		}
 		
		public double DoubleRoofDistance
 		{
 			get
 			{
 				return mDoubleRoofDistance;
 			}
 			set
 			{
 				mDoubleRoofDistance = value;
 			}
 		}
 				
		public double DoubleRoofGroundDistance
 		{
 			get
 			{
 				return mDoubleRoofGroundDistance;
 			}
 			set
 			{
 				mDoubleRoofGroundDistance = value;
 			}
 		}
		
		/// <summary>
		/// Copies made by CopyValues share the same Tag object.
		/// </summary>
		public object Tag
		{
			get
			{
				return mTag;
			}
			set
			{
				mTag = value;
			}
		}
 		#endregion Facades
	}
}
