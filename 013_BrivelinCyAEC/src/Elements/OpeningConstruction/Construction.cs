/*
 * Holds a door or window construction's dimensions, flags, raster, frame, profiles, casements and
 * parameters, and turns them into 2D and 3D geometry. ComputeGeometry drives the pipeline: it
 * sizes the raster and applies parameters, computes each casement shape, builds the frame shape
 * from the casement contours, applies parameters to the frame, clips the raster cells, then
 * computes casement geometry and clears the invalidated flag. The raster, frame, casements and
 * parameters are handed this instance by ReconstructReferences, which runs after copying and after
 * deserialization. Clipping problems are collected through AddError and read back by
 * GetErrorMessage and HasErrors, while UpdateElementContour and CreateSolids read the computed
 * frame and raster.
 */
using System;
using System.Text;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using WindingRule = Brivelin.CyMath.Util.WindingRule;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	/// <summary>
	/// The base class for building constructions, that can be doors or windows.
	/// </summary>
	[Serializable]
	public class Construction : ICloneable, ICopyable<Construction>, ISerializable, IDeserializationCallback
	{
		#region Fields - Construction

		/// <summary>
		/// Format version of the stored data. Constructors and Clear set it to VersionCurrent,
		/// GetObjectData resets it before writing, and the deserialization constructor reads it to
		/// upgrade older data.
		/// </summary>
		int version;
		string name;
		/// <summary>
		/// Bit flags read and written through IsDoor and UseParapetHeight.
		/// </summary>
		ConstructionFlags flags;
		double width;
		double height;
		double parapetHeight;

		Raster raster;
		Frame frame;
		BaseList<Profile> profiles;
		BaseList<Casement> casements;
		ParameterList parameters;
		/// <summary>
		/// One box per raster field, indexed [fieldX, fieldY] and rebuilt by ConstructRasterCells.
		/// It is null until the first ComputeGeometry and again after Clear, which keeps IsComputed
		/// false.
		/// </summary>
		BBox2[,] rasterCells;
		/// <summary>
		/// Created on first use by AddError, so null means nothing has been recorded yet.
		/// </summary>
		BaseList<string> errors;

		/// <summary>
		/// Starts true so that a new or copied instance reports IsComputed false until
		/// ComputeGeometry runs.
		/// </summary>
		bool invalidated = true;

		/// <summary>
		/// Values handed to FlagSet by the IsDoor and UseParapetHeight setters.
		/// </summary>
		const int FlagIsDoor = 1;
		const int FlagMullionProfile = 3;
		const int FlagUseParapetHeight = 2;
		const int VersionCurrent = 1;

		// offsets, tolerances

		const double OffsetCellsSplit = 1.0;
		/// <summary>
		/// Distance by which both shapes are grown before a retried union in ConstructFrameShape;
		/// the result is shrunk back by the same amount.
		/// </summary>
		const double ToleranceFrameShapeClip = 0.01;
		/// <summary>
		/// Margin passed to CreateOutlinePoly2 when frame element outlines are built for clipping
		/// the raster cells.
		/// </summary>
		const double ToleranceNodeInside = 0.01;
		/// <summary>
		/// A clipped frame edge of this length or shorter is discarded, and the element keeps its
		/// unclipped parallel edge.
		/// </summary>
		const double ToleranceElementLength = 0.01;
		/// <summary>
		/// Points closer than this are merged when the frame union is cleaned.
		/// </summary>
		const double ToleranceDuplicatePoints = 0.001;

		#endregion

		#region Methods, Overridden - System

		/// <summary>
		/// Builds the copy through the copy constructor, which duplicates the children and rebinds
		/// them to the copy.
		/// </summary>
		public virtual object Clone()
		{
			return new Construction(this);
		}

		#endregion

		#region Methods, Overridden - ISerializable/IDeserializationCallback

		/// <summary>
		/// Writes each persisted field under the keys that the deserialization constructor reads
		/// back. rasterCells, errors and invalidated are not stored, so a loaded instance has to be
		/// recomputed. Because version is reset first, loading old data and saving it again stores
		/// it as the current version.
		/// </summary>
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The current version (1), the entry indicated through the version property.

			version = VersionCurrent;
			info.AddValue(A.PP.L(72799), version);
			info.AddValue(A.PP.L(58244), name);
			info.AddValue(A.PP.L(68555), flags);
			info.AddValue(A.PP.L(53556), width);
			info.AddValue(A.PP.L(54245), height);
			info.AddValue(A.PP.L(72814), parapetHeight);
			info.AddValue(A.PP.L(72841), raster);
			info.AddValue(A.PP.L(72854), frame);
			info.AddValue(A.PP.L(72865), profiles);
			info.AddValue(A.PP.L(72882), casements);
			info.AddValue(A.PP.L(72901), parameters);
		}

		/// <summary>
		/// Runs once the whole object graph is deserialized, when the children exist and can be
		/// handed this instance.
		/// </summary>
		public void OnDeserialization(object sender)
		{
			ReconstructReferences();
		}

		#endregion

		#region Methods

		/// <summary>
		/// Creates a window rather than a door.
		/// </summary>
		public Construction()
			: this(false)
		{
		}

		/// <summary>
		/// Sets up a 1 by 1 construction with no fields and no casements, plus three unnamed
		/// default profiles.
		/// </summary>
		public Construction(bool isDoor)
		{
			version = VersionCurrent;
			name = ResourceHelper.GetString(A.PP.L(14538));
			flags = isDoor ? ConstructionFlags.Door : ConstructionFlags.Standard;
			width = 1.0;
			height = 1.0;
			parapetHeight = 0.0;
			profiles = new BaseList<Profile>(3);
			casements = new BaseList<Casement>(2);
			parameters = new ParameterList(1);

			// All three profiles must exist before the frame is created, because the frame takes
			// profiles[0] through DefaultFrameProfile.
			profiles.Add(new Profile());
			profiles.Add(new Profile());
			profiles.Add(new Profile());

			raster = new Raster(this);
			frame = new Frame(this, DefaultFrameProfile);
		}

		/// <summary>
		/// Copies the scalar fields and duplicates the raster, frame, profile, casement and
		/// parameter lists. Computed cells and errors are not copied, so the copy starts
		/// invalidated.
		/// </summary>
		public Construction(Construction srcConstruction)
		{
			if (srcConstruction == null)
				throw new BaseArgumentNullException(A.PP.L(73049));

			version = srcConstruction.version;
			name = srcConstruction.name;
			flags = srcConstruction.flags;
			width = srcConstruction.width;
			height = srcConstruction.height;
			parapetHeight = srcConstruction.parapetHeight;
			raster = new Raster(srcConstruction.raster);
			frame = new Frame(srcConstruction.frame);
			profiles = (BaseList<Profile>)srcConstruction.profiles.Copy();
			casements = (BaseList<Casement>)srcConstruction.casements.Copy();
			parameters = (ParameterList)srcConstruction.parameters.Copy();

			// Rebinds the copied raster, frame, casements and parameters to this new instance.
			ReconstructReferences();
		}

		/// <summary>
		/// Reads the fields written by GetObjectData. References are rebuilt later in
		/// OnDeserialization, once the whole graph is complete.
		/// </summary>
		protected Construction(SerializationInfo info, StreamingContext context)
		{
			version = info.GetInt32(A.PP.L(72799));
			name = info.GetString(A.PP.L(58244));
			// Flags are stored as an integer and cast back to the enum.
			flags = (ConstructionFlags)info.GetInt32(A.PP.L(68555));
			width = info.GetDouble(A.PP.L(53556));
			height = info.GetDouble(A.PP.L(54245));
			parapetHeight = info.GetDouble(A.PP.L(72814));
			raster = (Raster)info.GetValue(A.PP.L(72841), typeof(Raster));
			frame = (Frame)info.GetValue(A.PP.L(72854), typeof(Frame));
			profiles = (BaseList<Profile>)info.GetValue(A.PP.L(72865), typeof(BaseList<Profile>));
			casements = (BaseList<Casement>)info.GetValue(A.PP.L(72882), typeof(BaseList<Casement>));
			parameters = (ParameterList)info.GetValue(A.PP.L(72901), typeof(ParameterList));

			// Upgrades data by its stored version, and current data needs no change. The version
			// field keeps the stored number until the data is saved again.
			switch (version) {
				case 0:

					// Version 0 data holds only two profiles, the third default profile is added.

					if (profiles.Count == 2) {
						Profile profile = new Profile();
						profile.Name = ResourceHelper.GetString(A.PP.L(19945));
						profiles.Add(profile);
					}
					break;
			}
		}

		/// <summary>
		/// Delegates to destination.CopyValuesFrom. Copying onto the same instance returns at once.
		/// </summary>
		public virtual void CopyValuesTo(Construction destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException(A.PP.L(4369));

			if (destination == this)
				return;

			destination.CopyValuesFrom(this);
		}

		/// <summary>
		/// Copies values into the existing raster, frame and lists instead of replacing them, so
		/// outside references to those objects stay in use. The version field is not copied.
		/// </summary>
		public virtual void CopyValuesFrom(Construction source)
		{
			if (source == null)
				throw new BaseArgumentNullException(A.PP.L(4575));

			if (source == this)
				return;

			name = source.name;
			flags = source.flags;
			width = source.width;
			height = source.height;
			parapetHeight = source.parapetHeight;
			raster.CopyValuesFrom(source.raster);
			frame.CopyValuesFrom(source.frame);
			profiles.CopyValuesFrom(source.profiles);
			casements.CopyValuesFrom(source.casements);
			parameters.CopyValuesFrom(source.parameters);

			// Rebinds the children and marks the geometry stale, because the copied dimensions and
			// elements no longer match the cells.
			ReconstructReferences();
			Invalidate();
		}

		/// <summary>
		/// Resets the name, dimensions and door flag, and empties the casements, parameters and
		/// frame elements. The profiles and raster fields are left as they are, while cells and
		/// errors are dropped so IsComputed turns false.
		/// </summary>
		public void Clear(bool isDoor)
		{
			version = VersionCurrent;
			name = ResourceHelper.GetString(A.PP.L(14538));
			flags = isDoor ? ConstructionFlags.Door : ConstructionFlags.Standard;
			width = 1.0;
			height = 1.0;
			parapetHeight = 0.0;
			casements.Clear();
			parameters.Clear();
			frame.Elements.Clear();

			invalidated = true;
			rasterCells = null;
			errors = null;
		}

		/// <summary>
		/// Passes this instance to the raster, the frame, each casement and each parameter.
		/// Profiles are not included.
		/// </summary>
		public void ReconstructReferences()
		{
			raster.ReconstructReferences(this);
			frame.ReconstructReferences(this);

			foreach (Casement casementCur in casements) {
				casementCur.ReconstructReferences(this);
			}
			foreach (Parameter paramCur in parameters) {
				paramCur.ReconstructReferences(this);
			}
		}

		/// <summary>
		/// Returns an empty string when nothing is recorded and the single message when there is
		/// one. Otherwise it joins the messages: errors A and B give A, a blank line, B and a
		/// trailing line break.
		/// </summary>
		public string GetErrorMessage()
		{
			if (errors == null || errors.Count == 0)
				return string.Empty;

			if (errors.Count == 1)
				return errors[0];
			else {
				StringBuilder message = new StringBuilder(errors[0]);
				message.Append(Environment.NewLine);

				for (int i = 1; i < errors.Count; i++) {
					message.Append(Environment.NewLine);
					message.AppendLine(errors[i]);
				}

				return message.ToString();
			}
		}

		/// <summary>
		/// Each step reads what earlier steps produced. The frame shape is built from the casement
		/// shapes, and the raster cells are clipped against the frame's inner contour and element
		/// outlines. Casement geometry runs last, after the cells exist. Errors from a previous run
		/// are cleared first.
		/// </summary>
		public void ComputeGeometry()
		{
			if (errors != null)
				errors.Clear();

			// The raster takes the construction's dimensions before any shape is computed.
			raster.Width = width;
			raster.Height = height;
			raster.ApplyParameters(parameters);

			foreach (Casement casementCur in casements) {
				casementCur.ComputeShape();
			}

			ConstructFrameShape();

			frame.ApplyParameters(parameters);
			ConstructRasterCells();
			foreach (Casement casementCur in casements) {
				casementCur.ComputeGeometry();
			}

			// This flag is cleared even when errors were recorded, so callers check HasErrors
			// separately.
			invalidated = false;
		}

		/// <summary>
		/// Refills the given contour from the frame outline and places its origin at the negative
		/// half of the raster size. For example, a 2 by 1.5 raster gives an origin of (-1, -0.75).
		/// The thickness is taken from the frame profile depth.
		/// </summary>
		public void UpdateElementContour(BaseOpeningElementContour elementContour)
		{
			if (elementContour == null)
				throw new BaseArgumentNullException(A.PP.L(69129));

			elementContour.Clear();

			if (frame.Shape.Contour.Reorder())
				elementContour.AddPoly(frame.Shape.Contour);
			else
				elementContour.AddShape(frame.Shape.Contour);

			elementContour.Origin.x = -0.5 * raster.Width;
			elementContour.Origin.y = -0.5 * raster.Height;

			elementContour.ElementThickness = frame.Profile.Depth;
			elementContour.ElementType = BaseOpeningObject.OpeningObjectType.DoubleLeaf;
		}

		/// <summary>
		/// Appends the frame and casement solids to the list, then translates only the solids this
		/// call added. If the list held 3 solids and holds 7 afterwards, indexes 3 to 6 move.
		/// </summary>
		public void CreateSolids(SolidCollList solids, double inDepthTranslation)
		{
			if (solids == null)
				throw new BaseArgumentNullException(A.PP.L(69091));

			int solidCount = solids.Count;

			frame.CreateSolids(solids);
			foreach (Casement casementCur in casements) {
				casementCur.CreateSolids(solids);
			}

			// Centres the solids on the raster, with the raster width applied on x, the depth
			// offset on y and the raster height on z.
			Vector3 vecTranslate = new Vector3(
				-0.5 * raster.Width,
				inDepthTranslation,
				-0.5 * raster.Height
				);

			for (int i = solidCount; i < solids.Count; i++)
				solids[i].Translate(vecTranslate);
		}

		/// <summary>
		/// Valid only after ComputeGeometry has built the cells. Both indexes are checked against
		/// the array bounds.
		/// </summary>
		public BBox2 GetRasterCell(int cellX, int cellY)
		{
			if (cellX < 0 || cellX >= rasterCells.GetLength(0))
				throw new BaseArgumentOutOfRangeException(A.PP.L(72922), A.PP.L(72933));

			if (cellY < 0 || cellY >= rasterCells.GetLength(1))
				throw new BaseArgumentOutOfRangeException(A.PP.L(72986), A.PP.L(72933));

			return rasterCells[cellX, cellY];
		}

		/// <summary>
		/// A node lies on the grid lines between fields. For the max point it uses the cell below
		/// and to the left of the node, and for the min point the cell that starts at the node. For
		/// example, node (2, 1) gives the max corner of cell (1, 0) or the min corner of cell (2,
		/// 1).
		/// </summary>
		public Vector2 GetRasterCellPoint(RasterNode node, bool returnMax)
		{
			if (node == null)
				throw new BaseArgumentNullException(A.PP.L(72152));

			if (returnMax)
				return GetRasterCellPoint(node.NodeX - 1, node.NodeY - 1, true);
			else
				return GetRasterCellPoint(node.NodeX, node.NodeY, false);
		}

		/// <summary>
		/// Returns a new vector from the cell's min or max corner. After clipping, these are the
		/// bounds of the clipped cell rather than the raw grid lines.
		/// </summary>
		public Vector2 GetRasterCellPoint(int cellX, int cellY, bool returnMax)
		{
			if (cellX < 0 || cellX >= rasterCells.GetLength(0))
				throw new BaseArgumentOutOfRangeException(A.PP.L(72922), A.PP.L(72933));

			if (cellY < 0 || cellY >= rasterCells.GetLength(1))
				throw new BaseArgumentOutOfRangeException(A.PP.L(72986), A.PP.L(72933));

			if (returnMax)
				return new Vector2(rasterCells[cellX, cellY].max);
			else
				return new Vector2(rasterCells[cellX, cellY].min);
		}

		/// <summary>
		/// Wraps the width and depth in a new profile and stores it, or returns an equal profile
		/// that is already stored.
		/// </summary>
		public Profile SetProfile(double profileWidth, double profileDepth, ref int profileID)
		{
			Profile profileNew = new Profile();
			profileNew.Width = profileWidth;
			profileNew.Depth = profileDepth;
			return SetProfile(profileNew, ref profileID);
		}

		/// <summary>
		/// Searches from index 1 for a profile equal to newProfile, so index 0 is never matched by
		/// the loop. When none is found the profile is appended. profileID receives the position of
		/// the returned profile; a profile added to a list of three gets 3.
		/// </summary>
		public Profile SetProfile(Profile newProfile, ref int profileID)
		{
			for (int i = 1; i < profiles.Count; i++) {
				if (profiles[i].Equals(newProfile)) {
					profileID = profiles.IndexOfReference(profiles[i]);
					return profiles[i];
				}
			}

			profiles.Add(newProfile);
			profileID = profiles.IndexOfReference(newProfile);
			return newProfile;
		}

		/// <summary>
		/// Gives each unnamed casement, profile and parameter a generated name and returns true if
		/// any name was set. Casements and parameters are numbered from 1. Profiles 0 to 2 get the
		/// three default names, and later profiles get their index, so the fourth profile gets
		/// number 3.
		/// </summary>
		public bool ValidateElementNames()
		{
			bool bIsDirty = false;

			for (int i = 0; i < casements.Count; i++) {
				if (String.IsNullOrEmpty(casements[i].Name)) {
					casements[i].Name = string.Format(A.PP.L(26378), ResourceHelper.GetString(A.PP.L(12572)), i + 1);
					bIsDirty = true;
				}
			}
			for (int i = 0; i < profiles.Count; i++) {
				if (String.IsNullOrEmpty(profiles[i].Name)) {
					if (i == 0)
						profiles[i].Name = ResourceHelper.GetString(A.PP.L(20011));
					else if (i == 1)
						profiles[i].Name = ResourceHelper.GetString(A.PP.L(19974));
					else if (i == 2)
						profiles[i].Name = ResourceHelper.GetString(A.PP.L(19945));
					else
						profiles[i].Name = string.Format(A.PP.L(26378), ResourceHelper.GetString(A.PP.L(19924)), i);
					bIsDirty = true;
				}
			}
			for (int i = 0; i < parameters.Count; i++) {
				if (String.IsNullOrEmpty(parameters[i].Name)) {
					parameters[i].Name = string.Format(A.PP.L(26378), ResourceHelper.GetString(A.PP.L(19794)), i + 1);
					bIsDirty = true;
				}
			}

			return bIsDirty;
		}

		/// <summary>
		/// Only marks the geometry stale. Cells and errors stay until the next ComputeGeometry or
		/// Clear.
		/// </summary>
		public void Invalidate()
		{
			invalidated = true;
		}

		#endregion

		#region Methods, Static

		/// <summary>
		/// Builds a window with one 1 by 1 field and one rectangular casement (DepthOffset -0.02,
		/// Overlap 0.02), then names every element.
		/// </summary>
		public static Construction CreateDefaultConstruction()
		{
			Construction newConstr = new Construction();

			// Field dimensions

			newConstr.Raster.FieldsX.Add(1.0);
			newConstr.Raster.FieldsY.Add(1.0);

			// Casement

			CasementRectangle newCasementSingle = new CasementRectangle(newConstr);
			newCasementSingle.DepthOffset = -0.02;
			newCasementSingle.Overlap = 0.02;
			newConstr.Casements.Add(newCasementSingle);

			// Just in case
			bool bDirty = newConstr.ValidateElementNames();

			return newConstr;
		}

		#endregion

		#region Methods, Internal

		/// <summary>
		/// Only collects the message; ComputeGeometry clears the list at the start of each run.
		/// </summary>
		internal void AddError(string error)
		{
			if (errors == null)
				errors = new BaseList<string>(2);
			errors.Add(error);
		}

		#endregion

		#region Methods, Private

		/// <summary>
		/// Sets the frame outline from the casement contours, then trims each frame element's two
		/// edges to the frame's inner contour. With no casements the method returns at once, so the
		/// frame keeps its previous shape and edges.
		/// </summary>
		void ConstructFrameShape()
		{
			// Computation of the initial frame shape

			if (casements.Count < 1)
				return;

			// Simple copy is OK in a single casement case, because the shape does not overlap
			// with the field borders.

			if (casements.Count == 1) {
				// A single casement contour is copied without any clipping.
				frame.Shape.Contour.CopyValuesFrom(casements[0].Shape.Contour);
			}
			else {
				bool isFallBackNecessary = false;
				Poly2 shapeUnion = null;

				// Merges the casements one at a time into shapeUnion. A union is accepted only
				// when it yields exactly one valid polygon. Otherwise both shapes are grown by
				// ToleranceFrameShapeClip, joined again and the result shrunk back, so shapes up
				// to 0.02 apart can still merge.
				try {
					shapeUnion = (Poly2)casements[0].Shape.Contour.Clone();

					for (int i = 1; i < casements.Count; i++) {
						Poly2 shapeNew = (Poly2)casements[i].Shape.Contour.Clone();
						Poly2List results = Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, shapeUnion, shapeNew);

						// Perform with offset, otherwise we end up with an invalid polygon

						if (results != null && results.Count == 1 && results[0].IsValid) {
							shapeUnion.CopyValuesFrom(results[0]);
						}
						else {
							Logging.Log(this, A.PP.L(72997), A.PP.L(73022),
								LoggingType.Warning);

							shapeUnion.Inflate(ToleranceFrameShapeClip);
							shapeNew.Inflate(ToleranceFrameShapeClip);
							results = Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, shapeUnion, shapeNew);

							if (results != null && results.Count == 1 && results[0].IsValid) {
								results[0].Inflate(-ToleranceFrameShapeClip);
								shapeUnion.CopyValuesFrom(results[0]);
							}
							else {
								// A second failed union stops the loop and triggers the rectangle
								// fallback.
								isFallBackNecessary = true;
								break;
							}
						}
					}
				}
				catch (Exception ex) {
					// Unexpected clipping error indicates invalid graph result.
					Logging.Log(this, A.PP.L(72997), ex, LoggingType.ExceptionCaught);
					isFallBackNecessary = true;
				}

				// The fallback frame is the rectangle from raster point (0, 0) to the point after
				// the last field; with 2 by 1 fields, its corners are raster points (0, 0) and (2,
				// 1). An error is recorded for the caller.
				if (shapeUnion == null || isFallBackNecessary) {
					Vector2 p1 = raster.GetRasterPoint(0, 0);
					Vector2 p2 = raster.GetRasterPoint(raster.FieldsX.Count, raster.FieldsY.Count);

					frame.Shape.Contour.Points.Clear();
					frame.Shape.Contour.AddPoint(p1);
					frame.Shape.Contour.AddPoint(new Vector2(p2.x, p1.y));
					frame.Shape.Contour.AddPoint(p2);
					frame.Shape.Contour.AddPoint(new Vector2(p1.x, p2.y));
					frame.Shape.Contour.Closed = true;

					AddError(ResourceHelper.GetString(A.PP.L(11173)));
				}
				else {
					// Shape point duplicities are removed

					shapeUnion.Points.RemoveDuplicates(ToleranceDuplicatePoints, true);
					frame.Shape.Contour.CopyValuesFrom(shapeUnion);
				}
			}

			Poly2 contour = frame.CreateInnerContour();

			// Rotate the frame shape edges to fit the clipped casement shapes.
			// If this is not done we end up with taller or shorter frame profiles and frame profile
			// faceter fails to create spaces between the frames.

			foreach (ElementBase elemCur in frame.Elements) {
				// Rebuilds each frame element's edges as lines parallel to its node-to-node axis,
				// half the profile width to each side, and clips them to the inner contour. A
				// clipped edge replaces the old one only if the clip returns both edges and that
				// edge is longer than ToleranceElementLength.
				ElementFrame elem = elemCur as ElementFrame;
				if (elem != null) {
					Line2 elemLine = new Line2(raster.GetRasterPoint(elem.Node1), raster.GetRasterPoint(elem.Node2));
					elemLine.CreateParallel(0.5 * elem.Profile.Width, elem.Edge1);
					elemLine.CreateParallel(-0.5 * elem.Profile.Width, elem.Edge2);
					Line2List elemEdges = new Line2List(2);

					elemEdges.Add(elem.Edge1);
					elemEdges.Add(elem.Edge2);

					Line2List results = contour.CreateClippedLines(elemEdges, true);

					if (results.Count == 2) {
						if (results[0].Length > ToleranceElementLength)
							elem.Edge1.CopyValuesFrom(results[0]);

						if (results[1].Length > ToleranceElementLength)
							elem.Edge2.CopyValuesFrom(results[1]);
					}
				}
			}
		}

		/// <summary>
		/// Construction of the raster cell shape.
		/// </summary>
		void ConstructRasterCells()
		{
			// Starts with plain grid boxes, so cell (i, j) spans raster points (i, j) to (i+1,
			// j+1).
			rasterCells = new BBox2[raster.FieldsX.Count, raster.FieldsY.Count];

			for (int i = 0; i < raster.FieldsX.Count; i++) {
				for (int j = 0; j < raster.FieldsY.Count; j++) {
					rasterCells[i, j] = new BBox2(
						raster.GetRasterPoint(i, j),
						raster.GetRasterPoint(i + 1, j + 1));
				}
			}

			// Clip raster cells with parapet and casements

			Poly2 contour = frame.CreateInnerContour();
			// Without an inner contour the cells stay plain grid boxes.
			if (contour == null)
				return;

			Poly2Ex rasterRect = new Poly2Ex(2);

			// A 1-casement shape can occupy the whole 1-cell raster thas clipping is then empty,
			// because a 1-cell raster is laid outside the window frame. To mend this it is necessary
			// to inflate by one cell width/height, that no empty clipping occurs. Alternatively, this
			// could also be computed reversely by subtracting the casement(s) from the outer rectangle.

			Poly2 rect = new Poly2();
			// The outer rectangle reaches OffsetCellsSplit, 1.0, beyond the raster on every side;
			// a 2 by 1.5 raster gives corners (-1, -1) and (3, 2.5). With the frame's inner
			// contour as its hole, the region covers everything outside the opening.
			rect.Closed = true;
			int pn1 = rect.Points.Add(new Vector2(-OffsetCellsSplit, -OffsetCellsSplit));
			int pn2 = rect.Points.Add(new Vector2(raster.Width + OffsetCellsSplit, -OffsetCellsSplit));
			int pn3 = rect.Points.Add(new Vector2(raster.Width + OffsetCellsSplit, raster.Height + OffsetCellsSplit));
			int pn4 = rect.Points.Add(new Vector2(-OffsetCellsSplit, raster.Height + OffsetCellsSplit));

			rasterRect.AddPoly(rect);
			rasterRect.AddHole(contour);

			// This local list hides the casements field within the method and collects the
			// clockwise outlines of computed frame elements.
			Poly2List casements = new Poly2List(frame.Elements.Count);

			foreach (ElementBase element in frame.Elements) {
				if (element.IsComputed && element is ElementFrame) {
					// Because of elements width and elements left overlap and to have a shape
					// all the way to meet the field shape, we have to inflate the element shape.

					Poly2 poly = element.CreateOutlinePoly2(ToleranceNodeInside);
					poly.Winding = WindingRule.Clockwise;
					int pn = casements.Add(poly);
				}
			}

			Poly2List intersection;
			// Several outlines are first united into one list, and the outer region is then united
			// with them. With no computed elements, the outer region alone is used.
			if (casements.Count > 0) {
				if (casements.Count > 1) {
					Poly2Ex src = new Poly2Ex(casements[0]);
					casements.RemoveAt(0);
					casements = Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, src, casements);
				}

				intersection = Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, rasterRect, casements);
			}
			else {
				intersection = rasterRect.Contours;
			}

			// Only cells covered by a casement are clipped, by intersecting the cell box with the
			// merged region. A cell is replaced only when the result is exactly one polygon: its
			// box becomes the cell and the polygon is kept in Tag. All other cells keep their grid
			// box.
			for (int i = 0; i < rasterCells.GetLength(0); i++) {
				for (int j = 0; j < rasterCells.GetLength(1); j++) {
					if (IsRasterCellUsed(i, j)) {
						Poly2List result = Poly2Clipper.Clip(
							Poly2Clipper.OperationType.Intersection,
							new Poly2Ex(rasterCells[i, j].CreatePolygon()),
							intersection);

						if (result != null && result.Count == 1) {
							rasterCells[i, j] = result[0].GetBBox();
							rasterCells[i, j].Tag = result[0];
						}
					}
				}
			}
		}

		/// <summary>
		/// Returns true if any casement spans the cell, with x from NodeLeftBottom.NodeX up to but
		/// not including NodeRightTop.NodeX, and likewise for y. For example, a casement from node
		/// (0, 0) to (2, 1) covers cells (0, 0) and (1, 0). Missing cells or out-of-range indexes
		/// give false.
		/// </summary>
		bool IsRasterCellUsed(int cellX, int cellY)
		{
			if (rasterCells == null)
				return false;

			if (cellX < 0 || cellY < 0 || cellX >= rasterCells.GetLength(0) || cellY >= rasterCells.GetLength(1))
				return false;

			foreach (Casement casementCur in casements) {
				if (cellX >= casementCur.NodeLeftBottom.NodeX) {
					if (cellX < casementCur.NodeRightTop.NodeX) {
						if (cellY >= casementCur.NodeLeftBottom.NodeY) {
							if (cellY < casementCur.NodeRightTop.NodeY) {
								return true;
							}
						}
					}
				}
			}

			return false;
		}

		#endregion

		#region Properties

		public string Name
		{
			get { return name; }
			set { name = value; }
		}

		public double Width
		{
			get { return width; }
			set { width = value; }
		}

		public double Height
		{
			get { return height; }
			set { height = value; }
		}

		public double ParapetHeight
		{
			get { return parapetHeight; }
			set { parapetHeight = value; }
		}

		/// <summary>
		/// The setter changes an integer copy of flags through FlagSet and stores the result back.
		/// </summary>
		public bool IsDoor
		{
			get { return FlagSet.AllFlagsSet(flags, ConstructionFlags.Door); }
			set
			{
				int f = (int)flags;
				if (value)
					FlagSet.SetFlag(ref f, FlagIsDoor);
				else
					FlagSet.RemoveFlag(ref f, FlagIsDoor);
				flags = (ConstructionFlags)f;
			}
		}

		public bool UseParapetHeight
		{
			get { return FlagSet.AllFlagsSet(flags, ConstructionFlags.UseParapet); }
			set
			{
				int f = (int)flags;
				if (value)
					FlagSet.SetFlag(ref f, FlagUseParapetHeight);
				else
					FlagSet.RemoveFlag(ref f, FlagUseParapetHeight);
				flags = (ConstructionFlags)f;
			}
		}

		public Raster Raster
		{
			get { return raster; }
		}

		public Frame Frame
		{
			get { return frame; }
		}

		public BaseList<Profile> Profiles
		{
			get { return profiles; }
		}

		public BaseList<Casement> Casements
		{
			get { return casements; }
		}

		public ParameterList Parameters
		{
			get { return parameters; }
		}

		/// <summary>
		/// Default profiles are looked up by position, so the first three entries of profiles must
		/// exist and keep this order.
		/// </summary>
		public Profile DefaultFrameProfile
		{
			get { return profiles[0]; }
		}

		public Profile DefaultCasementProfile
		{
			get { return profiles[1]; }
		}

		public Profile DefaultBarsProfile
		{
			get { return profiles[2]; }
		}

		/// <summary>
		/// True only after ComputeGeometry has run since the last Invalidate, CopyValuesFrom or
		/// Clear.
		/// </summary>
		public bool IsComputed
		{
			get { return !invalidated && rasterCells != null; }
		}

		public bool HasErrors
		{
			get { return errors != null ? errors.Count > 0 : false; }
		}

		/// <summary>
		/// For upgraded version 0 data this stays 0 until the construction is saved again.
		/// </summary>
		internal int Version
		{
			get { return version; }
		}

		#endregion
	}
}
