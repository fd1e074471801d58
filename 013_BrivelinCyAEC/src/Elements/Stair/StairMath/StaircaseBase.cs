/*
 * Turns a stair's input polygon and properties into curves, step layouts and solids. CreateCurves
 * offsets the polygon into left and right border curves, then builds from one of them a walking
 * line and two lines just inside the borders. Compute derives step count, going and step height
 * from the walking line and calls DistributeSteps, which creates the WinderDistributor that places
 * steps on those lines. Newels, staves, rails, step collections and the aperture all read that
 * distributor and the curves, so CreateCurves and DistributeSteps must have run first.
 * ReplacementSolid assembles a closed solid from side, tread, end and cover faces, and its helpers
 * pass heights and end points to each other through fields, so they must run in the order it calls
 * them.
 */
using System;
using System.Collections;
using System.Diagnostics;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;


namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
	/// <summary>
	/// Base model for one stair flight. Virtual members such as Compute, Flights, ArcElements,
	/// CreateSolids and CutHoles carry plain defaults here, while curve building, step distribution
	/// and the newel, stave, rail and replacement solids are implemented in this class.
	/// </summary>
	public class StaircaseBase
	{
		/// <summary>
		/// Properties shared with the caller by reference. Compute, ReconcileStairLength and the
		/// Change methods write StairLength, StairSteps, Going, StepHeight and the input polygon
		/// back into this object.
		/// </summary>
		public BaseStairProperties mProps;

		/// <summary>
		/// Z level of the cover face below or above the stair. CloseInvolutePoly computes it from
		/// the first side polygon it closes, and CreateCoverFace reads it.
		/// </summary>
		private double mCoverZ;

		/// <summary>
		/// True until CloseInvolutePoly first sets mCoverZ. Nothing in this class sets it back, so
		/// later side polygons built on the same instance reuse that first cover level.
		/// </summary>
		private bool mCoverZPending = true;

		/// <summary>
		/// Set by ReplacementSolid before any side polygon is built. It decides whether the cover
		/// lies above the stair (StairHeight is added) or below it, and it flips the cover face.
		/// </summary>
		private bool mAboveStair;

		/// <summary>
		/// Extra height between the stair profile and the cover. ReplacementSolid sets it before
		/// GetSidePolygons runs, because CloseInvolutePoly reads it there.
		/// </summary>
		private double mAddHeight;

		private double mEndHeightOffset;

		/// <summary>
		/// Carries the start-face height from CreateStartFace into CreateEndFace, so the start face
		/// must be built first.
		/// </summary>
		private double mFaceHeight;

		/// <summary>
		/// End-face corner points written by CreateEndFace. CreateCoverFace puts their XY in place
		/// of the last left and right border points.
		/// </summary>
		private Vector3 mEndLeftPoint;

		private Vector3 mEndRightPoint;

		/// <summary>
		/// Signed offset of the left border from the input polygon, set by CreateCurves from
		/// InputMode: width/2 for Center, width for Right and 0 for Left.
		/// </summary>
		internal double mBorderDistanceLeft;

		/// <summary>
		/// Upper bound in metres for a short walking-line element that DistributeSteps may merge into a
		/// neighbouring group. The bound actually used is the smaller of this and 1.25 × Going.
		/// </summary>
		private double mMaxShortGoing = 0.5;

		/// <summary>
		/// Offset of the right border, exposed as BorderDistanceRight. It is always mBorderDistanceLeft - StairWidth.
		/// </summary>
		internal double mBorderDistanceRight;

		internal double mXOffset;

		/// <summary>
		/// Border curves made by CreateBorderCurve from the input polygon offset by the two border
		/// distances. They are null until CreateCurves builds them.
		/// </summary>
		private StairCurve mCurveBorderLeft;

		private StairCurve mCurveBorderRight;

		/// <summary>
		/// Walking line at half the stair width from a border, plus two lines a small margin inside
		/// each border. CreateOffsetCurve builds all three, and DistributeSteps needs all three.
		/// </summary>
		private StairCurve mCurveWalkingLine;

		private StairCurve mCurveWalkingLineLeft;

		private StairCurve mCurveWalkingLineRight;

		/// <summary>
		/// A new distributor is created by each DistributeSteps call. BuildNewels, BuildStaves,
		/// BuildRail, GetSteps and ProjectingTheDisorationEdgesToTheBorder project steps through
		/// it, so they depend on an earlier DistributeSteps.
		/// </summary>
		internal A.WinderDistributor mWinderDistributor;

		/// <summary>
		/// When this is CurveEndKind.M, GetSidePolygon lengthens the last curve element by a
		/// slope-derived going and keeps the last step.
		/// </summary>
		internal A.CurveEndKind mCurveEndKind;

		internal bool mIsLandingFlight;

		/// <summary>
		/// Only stores the properties. No curves or step layout exist until CreateCurves or Compute
		/// runs.
		/// </summary>
		public StaircaseBase(BaseStairProperties props)
		{
			mProps = props;
		}

		/// <summary>Solids the stair model holds beside its own (the floor under the stair).</summary>
		internal SolidCollList mAddedSolids = new SolidCollList();

		/// <summary>
		/// Adds the solid to mAddedSolids and returns whatever the list's Add returns.
		/// </summary>
		public int Add(Solid solid)
		{
			return mAddedSolids.Add(solid);
		}

		/// <summary>
		/// Receives the first and last hole solids; the base model has no body for it.
		/// </summary>
		internal virtual void CutHoles(Solid holeFirst, Solid holeLast)
		{
		}

		/// <summary>
		/// This and the next curve accessors return the fields set by CreateCurves, so they are
		/// null before that call has built them.
		/// </summary>
		public StairCurve CurveBorderLeft
		{
			get
			{
				return mCurveBorderLeft;
			}
		}

		public StairCurve CurveBorderRight
		{
			get
			{
				return mCurveBorderRight;
			}
		}

		public StairCurve CurveWalkingLine
		{
			get
			{
				return mCurveWalkingLine;
			}
		}

		public StairCurve CurveWalkingLineLeft
		{
			get
			{
				return mCurveWalkingLineLeft;
			}
		}

		public StairCurve CurveWalkingLineRight
		{
			get
			{
				return mCurveWalkingLineRight;
			}
		}

		/// <summary>
		/// Builds all curves and takes the walking line length as StairLength, then settles the
		/// step data. With no step count set, it searches one through ComputeRiseToRunRatio.
		/// Otherwise it keeps StairSteps and spreads the length over StairSteps − 1 goings: a 3.0 m
		/// walking line with 13 steps gives Going 3.0 / 12 = 0.25. DistributeSteps then lays the
		/// steps out, and a false from either stage is returned.
		/// </summary>
		public virtual bool Compute()
		{
			if (!CreateCurves(withWalklinie: true, withDistoration: true))
			{
				return false;
			}
			mProps.StairLength = CurveWalkingLine.Lenght;
			// If the search fails, StairSteps, Going and StepHeight keep their previous values.
			if (mProps.StairSteps < 1)
			{
				double heightStep;
				if (ComputeRiseToRunRatio(mProps.StairHeight, mProps.StairLength, out var cntSteps, out heightStep, out var going))
				{
					mProps.StairSteps = cntSteps;
					mProps.Going = going;
					mProps.StepHeight = heightStep;
				}
			}
			else
			{
				// StairSteps counts risers, so there is one going fewer than steps, the same count
				// GetCntGoings returns.
				mProps.Going = CurveWalkingLine.Lenght / (double)(mProps.StairSteps - 1);
			}
			if (!DistributeSteps())
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// One going fewer than steps; for example, 14 steps have 13 goings. ChangeGoing multiplies
		/// a going by this count to get a stair length.
		/// </summary>
		public virtual int GetCntGoings()
		{
			return mProps.StairSteps - 1;
		}

		/// <summary>
		/// Makes the walking line match mProps.StairLength. missingLength is the wanted length
		/// minus the current curve length. If the last walking-line element plus that difference is
		/// longer than half the stair width, the last input point is moved along the last segment
		/// by the difference and all curves are rebuilt. Example: wanted 4.0, curve 3.8, last
		/// element 1.0 and width 1.0 give 1.2 &gt; 0.5, so the end point moves 0.2 further. A
		/// negative difference moves the end point back. Exceptions and a failed rebuild return
		/// false.
		/// </summary>
		internal bool ReconcileStairLength()
		{
			try
			{
				int index = CurveWalkingLine.Elements.Count - 1;
				double elemLenght = CurveWalkingLine.Elements[index].GetElemLenght();
				double missingLength = mProps.StairLength - CurveWalkingLine.Lenght;
				if (elemLenght + missingLength > mProps.StairWidth / 2.0)
				{
					// The polygon is changed in place, so mProps holds the adjusted end point
					// afterwards.
					Poly3 inputPolygon = mProps.InputPolygon;
					Vector3 beforeLast = inputPolygon.Points[inputPolygon.PointCount - 2];
					Vector3 last = inputPolygon.Points[inputPolygon.PointCount - 1];
					Vector3 direction = last - beforeLast;
					direction.Normalize();
					direction *= missingLength;
					inputPolygon.Points[inputPolygon.PointCount - 1] = last + direction;
					if (!CreateCurves(withWalklinie: true, withDistoration: true))
					{
						return false;
					}
				}
				else if (((CyDialogData)mProps).Changed)
				{
					string text = ResourceHelper.GetString(A.PP.L(52131));
					string caption = ResourceHelper.GetString(A.PP.L(52164));
					System.Windows.Forms.MessageBoxButtons buttons = System.Windows.Forms.MessageBoxButtons.OK;
					System.Windows.Forms.MessageBoxIcon icon = System.Windows.Forms.MessageBoxIcon.Exclamation;
					System.Windows.Forms.MessageBoxDefaultButton defaultButton = System.Windows.Forms.MessageBoxDefaultButton.Button1;
					System.Windows.Forms.MessageBox.Show(text, caption, buttons, icon, defaultButton);
				}
				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Virtual hook for the step search; here it uses the optimum search.
		/// </summary>
		public virtual bool ComputeRiseToRunRatio(double height, double len, out int cntSteps, out double heightStep, out double going)
		{
			return ComputeOptimumRiseToRunRatio(height, len, out cntSteps, out heightStep, out going);
		}

		/// <summary>
		/// Searches the step count whose rise and run best satisfy 2 × rise + run = 0.63. Trace for
		/// height 2.8 and length 3.0: the search starts at 29 steps and lowers the count while the
		/// deviation shrinks. At 14 steps, rise 0.2 and run 3/13 = 0.2308 give a sum of 0.6308. At
		/// 13 steps the sum is 0.6808, which is worse, so the result is 14 steps, going 0.2308 and
		/// step height 0.2. Fewer than two steps, for example a height under 0.1, returns false.
		/// </summary>
		public static bool ComputeOptimumRiseToRunRatio(double height, double len, out int cntSteps, out double heightStep, out double going)
		{
			cntSteps = 0;
			heightStep = 0.16;
			going = 0.26;
			double stepLength = 0.63;
			// One riser per 0.1 of height plus one (2.8 → 29), so the first trial has very small
			// rises and the loop only ever lowers the count.
			int steps = (int)(height / 0.1 + 1.0);
			if (steps < 2)
			{
				return false;
			}
			double bestDeviation = 1E+99;
			// run divides the length by one fewer than the trial count and rise divides the height
			// by the count itself. The loop breaks at the first trial whose deviation exceeds the
			// best so far, and it runs at most 100 trials.
			for (int i = 0; i < 100; i++)
			{
				if (steps < 2)
				{
					break;
				}
				double run = len / (double)(steps - 1);
				double rise = height / (double)steps;
				double sum = 2.0 * rise + run;
				double deviation = stepLength - sum;
				if (Util.Abs(deviation) > bestDeviation)
				{
					break;
				}
				steps--;
				bestDeviation = Util.Abs(deviation);
			}
			// The loop ends one count below the best trial, so steps + 1 restores it. If only one
			// step is left, the outputs keep 0, 0.16 and 0.26 and false is returned.
			if (steps > 1)
			{
				cntSteps = steps + 1;
				going = len / (double)(cntSteps - 1);
				heightStep = height / (double)cntSteps;
				return true;
			}
			return false;
		}

		/// <summary>
		/// The base model has no sub-flights or arc elements and returns null for both, so callers
		/// must allow for null.
		/// </summary>
		public virtual StaircaseBase[] Flights
		{
			get
			{
				return null;
			}
		}

		public virtual CurveBaseEleCollection ArcElements
		{
			get
			{
				return null;
			}
		}

		/// <summary>
		/// Lays out the steps on the three walking lines. First each line takes the going count,
		/// going and step height. Then arcs of the walking line, together with short straights or
		/// further arcs next to them, are grouped into winder zones, and each zone is bounded
		/// halfway to its neighbours. Finally the zones are distributed repeatedly, with their
		/// spread widened, until every going on the distorted lines reaches 0.08. Errors are logged
		/// and give false.
		/// </summary>
		internal bool DistributeSteps()
		{
			try
			{
				StairCurve walkingLine = CurveWalkingLine;
				StairCurve walkingLineLeft = CurveWalkingLineLeft;
				StairCurve walkingLineRight = CurveWalkingLineRight;
				// A missing line throws; the catch below turns that into a logged false.
				if (walkingLine == null || walkingLineLeft == null || walkingLineRight == null)
				{
					throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(10504)));
				}
				mWinderDistributor = new A.WinderDistributor(this);
				mWinderDistributor.Reset(mProps.InputPolygon.Points.Count + 1);
				// Any line that refuses the step data aborts the whole distribution the same way.
				if (!walkingLine.dAskAnzahlung(mProps.StairSteps - 1, mProps.Going, mProps.StepHeight))
				{
					throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(10504)));
				}
				if (!walkingLineLeft.dAskAnzahlung(mProps.StairSteps - 1, mProps.Going, mProps.StepHeight))
				{
					throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(10504)));
				}
				if (!walkingLineRight.dAskAnzahlung(mProps.StairSteps - 1, mProps.Going, mProps.StepHeight))
				{
					throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(10504)));
				}
				int i = 0;
				int cntGroups = 0;
				int step = 0;
				double startPos = 0.0;
				double endPos = 0.0;
				// Scans for arc elements that have a start position. Each one opens a zone that
				// starts at that position and may absorb following elements.
				for (; i < walkingLine.Elements.Count; i++)
				{
					if (!walkingLine.IsArc(i))
					{
						continue;
					}
					if (!walkingLine.GetStartxNumber(i, ref startPos))
					{
						continue;
					}
					endPos = startPos;
					bool repeat = true;
					while (repeat)
					{
						repeat = false;
						// Case arc–straight–arc: the straight is merged only if it is short and
						// dElemState does not hold for the two arcs.
						if (walkingLine.IsLine(i + 1) && walkingLine.IsArc(i + 2))
						{
							// Example: Going 0.28 gives min(0.35, 0.5) = 0.35, so a 0.30 straight
							// between arcs is merged; Going 0.45 gives min(0.5625, 0.5) = 0.5.
							double maxLength = Util.Min(1.25 * mProps.Going, mMaxShortGoing);
							double middleLength = walkingLine.dGetElemDistance(i + 1);
							// When dElemState holds for the two arcs, the zone ends with the
							// current arc and the scan moves on by one element.
							if (walkingLine.dElemState(i, i + 2))
							{
								walkingLine.GetStartxNumber(i, ref endPos);
								endPos += walkingLine.dGetElemDistance(i);
								step = 1;
							}
							else if (middleLength < maxLength)
							{
								walkingLine.GetStartxNumber(i + 2, ref endPos);
								endPos += walkingLine.dGetElemDistance(i + 2);
								step = 2;
								// The chain goes on from the arc just reached, provided it is an
								// arc and dElemState does not hold against the current arc.
								repeat = walkingLine.IsArc(i + step) && !walkingLine.dElemState(i, i + step);
							}
							else
							{
								walkingLine.GetStartxNumber(i, ref endPos);
								endPos += walkingLine.dGetElemDistance(i);
								step = 1;
							}
							i += step;
						}
						else if (walkingLine.IsArc(i + 1))
						{
							if (walkingLine.dElemState(i, i + 1))
							{
								walkingLine.GetStartxNumber(i, ref endPos);
								endPos += walkingLine.dGetElemDistance(i);
								step = 0;
							}
							else
							{
								walkingLine.GetStartxNumber(i + 1, ref endPos);
								endPos += walkingLine.dGetElemDistance(i + 1);
								step = 1;
								repeat = walkingLine.IsArc(i + step) && !walkingLine.dElemState(i, i + step);
							}
							i += step;
						}
						else
						{
							walkingLine.GetStartxNumber(i, ref endPos);
							endPos += walkingLine.dGetElemDistance(i);
						}
						// A zone is registered only once its chain has ended; it spans from the
						// first arc's start to endPos. cntGroups advances only when SetZoneRange
						// accepts the zone.
						if (!repeat && mWinderDistributor.SetZoneRange(cntGroups, startPos, endPos))
						{
							cntGroups++;
						}
					}
				}
				// Bounds each zone from the previous boundary to the midpoint between its end and
				// the next zone's start. Example: length 5.0, Going 0.25, zones 1.0–1.8 and
				// 3.0–3.6 give bounds 0–2.4 and 2.4–4.875.
				double rangeStart = 0.0;
				double rangeEnd = walkingLine.Lenght - 0.5 * mProps.Going;
				int index = 0;
				while (index < mWinderDistributor.Zones.Count)
				{
					A.WinderZone current = mWinderDistributor.Zones[index];
					A.WinderZone next = mWinderDistributor.Zones[index + 1];
					// When next is null, the bound keeps its reset value, walking length minus
					// half a going.
					if (next != null)
					{
						rangeEnd = 0.5 * (current.End + next.Start);
					}
					current.SetBounds(rangeStart, rangeEnd);
					rangeStart = rangeEnd;
					rangeEnd = walkingLine.Lenght - 0.5 * mProps.Going;
					index++;
				}
				bool retry = true;
				bool valid = false;
				long pass = 0L;
				int cntDivisions = mWinderDistributor.Zones.Count;
				// Smallest going accepted on the distorted lines after distribution.
				double minDifference = 0.08;
				mWinderDistributor.PrepareZones(3, 0.0);
				retry = true;
				pass = 0L;
				// Up to ten passes, each redistributing every zone from reset curves. A failed
				// zone or a failed projection onto the right line widens all spreads. A zone whose
				// minimum going is under 0.08 widens only its own spread before the next pass.
				for (; retry && pass < 10; pass++)
				{
					mWinderDistributor.ResetCurves();
					index = 0;
					valid = true;
					for (; index < cntDivisions && valid; index++)
					{
						valid = mWinderDistributor.Zones[index].Distribute();
					}
					if (!valid)
					{
						mWinderDistributor.IncreaseAllSpreads();
					}
					else
					{
						retry = !mWinderDistributor.ProjectRightCurve();
						if (retry)
						{
							mWinderDistributor.IncreaseAllSpreads();
						}
						else
						{
							for (index = 0; index < cntDivisions; index++)
							{
								if (mWinderDistributor.UpdateMinGoing(index) < minDifference)
								{
									mWinderDistributor.IncreaseSpread(index);
									retry = true;
								}
							}
							if (!retry)
							{
								retry = mWinderDistributor.GetMinGoing() < minDifference;
							}
						}
					}
				}
				// Fallback of up to three passes with a falling limit: 0.08, 0.04, then 0.0267.
				// Zones under the limit get that limit as an offset, every zone is redistributed,
				// and the pass succeeds when the projection works and the overall minimum going
				// reaches the limit.
				if (retry)
				{
					for (pass = 0L; retry && pass < 3; pass++)
					{
						double limit = minDifference / (double)(1 + pass);
						for (index = 0; index < cntDivisions; index++)
						{
							if (mWinderDistributor.UpdateMinGoing(index) < limit)
							{
								mWinderDistributor.SetOffset(index, limit);
							}
						}
						mWinderDistributor.ResetCurves();
						for (index = 0; index < cntDivisions; index++)
						{
							mWinderDistributor.Zones[index].Distribute();
						}
						if (mWinderDistributor.ProjectRightCurve())
						{
							retry = mWinderDistributor.GetMinGoing() < limit - 1E-08;
						}
						else
						{
							retry = true;
						}
					}
				}
				// True is returned even if the fallback passes end with retry still set; only an
				// exception gives false.
				return true;
			}
			catch (Exception x)
			{
				Logging.Log(this, A.PP.L(52193), x, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Returns the position of the element by Equals, or the element count when no element
		/// matches.
		/// </summary>
		private int IndexOfElement(StairCurve curve, CurveBaseEle element)
		{
			int result = 0;
			foreach (CurveBaseEle curveBaseEle in curve.Elements)
			{
				if (curveBaseEle.Equals(element))
				{
					return result;
				}
				result++;
			}
			return result;
		}

		private void ComputeElementPositions(StairCurve curve, double distance)
		{
			Vector2List spline = curve.CreateSpline(0.0, top: false);
			foreach (CurveBaseEle curveBaseEle in curve.Elements)
			{
				if (curveBaseEle.ClippSpline(spline) != null)
				{
					Vector2 start = new Vector2();
					Vector2 end = new Vector2();
					if (curveBaseEle.GetPositionXY(curveBaseEle.StartX, ref start))
					{
						curveBaseEle.GetPositionXY(curveBaseEle.EndX, ref end);
					}
				}
			}
		}

		/// <summary>
		/// Builds the newel posts for one handrail: a start newel on the first element of its rail
		/// curve and an end newel on the last. Each element is unrolled: x runs along the curve and
		/// y is height. A newel is a vertical beam at the crossing of a cut line with the clipped
		/// rail spline, mapped into plan by the element's matrix. Solids come from one NcTree that
		/// holds all newels.
		/// </summary>
		internal SolidCollList BuildNewels(HandrailProperties handrail)
		{
			NcTree ncTree = new NcTree();
			double newelThickness = handrail.NewelThickness;
			double newelWidth = handrail.NewelWidth;
			double halfNewelWidth = newelWidth / 2.0;
			// The side is chosen by comparing the handrail with HandrailLeft through Equals;
			// anything else is treated as the right handrail.
			bool isLeft = handrail.Equals(mProps.HandrailLeft);
			SolidCollList solidCollList = new SolidCollList();
			double railDist = handrail.HandrailWidth / 2.0;
			// Rail curves lie at minus and plus half the handrail width from the left and right
			// borders, with corner radius 0.1. Steps are projected onto both curves before the
			// spline is read.
			StairCurve curveLeft = CreateHandrailCurve(0.0 - railDist, 0.1, CurveBorderLeft);
			StairCurve curveRight = CreateHandrailCurve(railDist, 0.1, CurveBorderRight);
			mWinderDistributor.ProjectSteps(true, curveLeft, curveRight);
			StairCurve railCurve = (isLeft ? curveLeft : curveRight);
			Vector2List spline = railCurve.CreateSpline(0.0, top: true);
			foreach (CurveBaseEle curveBaseEle in railCurve.Elements)
			{
				Vector2List clipped = curveBaseEle.ClippSpline(spline);
				if (clipped != null)
				{
					Vector2 start = new Vector2();
					Vector2 end = new Vector2();
					if (curveBaseEle.GetPositionXY(curveBaseEle.StartX, ref start))
					{
						if (curveBaseEle.GetPositionXY(curveBaseEle.EndX, ref end))
						{
							// Maps unrolled element coordinates into plan. It shifts x by −StartX,
							// applies RotationX(0, −1), then the frame from the element's start
							// point to its end point. GetSidePolygon and PlaceStaves use the same
							// mapping.
							Matrix34 matrix = Matrix34.Translation(0.0 - curveBaseEle.StartX, 0.0, 0.0) * Matrix34.RotationX(0.0, -1.0) * Matrix34.FromTwoPoints(new Vector3(start), new Vector3(end));
							NcNode ncNode = ncTree.Root.CreateLogicalNode(A.PP.L(52224));
							ncNode.TransformCoordinates(withBeams: true, matrix);
							double linepartLenMin = 0.005;
							int lastPoint = clipped.Count - 1;
							// First spline line at the element start, made of parts of at least
							// 0.005. If there is none, the build stops and returns the solids made
							// so far.
							Line2 firstLine = A.StairGeometry.GetEndLine(clipped, 0, linepartLenMin);
							if (firstLine == null)
							{
								return solidCollList;
							}
							// Vertical cut half a newel width past the element start; its crossing
							// with the first spline line is where the start newel stands.
							Line2 startCut = new Line2(new Vector2(curveBaseEle.StartX + halfNewelWidth, 0.0), new Vector2(curveBaseEle.StartX + halfNewelWidth, 1.0));
							Vector2 startPoint = new Vector2();
							Line2.IntersectLineResult startResult = firstLine.IntersectLine(startCut, startPoint);
							Vector2 newelSize = new Vector2(newelThickness, newelWidth);
							Poly2 newelCross = CreatePolyCross(handrail.Newelform, newelSize);
							// The newel runs from the underside of the step to handrail height.
							// Wooden rails add 0.2 below and 0.08 above; for example, 0.04 thick
							// steps and a 0.9 height give −0.24 to 0.98.
							double bottom = 0.0 - mProps.StepThickness;
							double top = handrail.HandrailHeight;
							if (handrail.WoodenHandrail)
							{
								bottom -= 0.2;
								top += 0.08;
							}
							int lastElement = railCurve.Elements.Count - 1;
							if (railCurve.Elements[0].Equals(curveBaseEle))
							{
								// An IntersectLine result of E places no start newel.
								if (firstLine != null && startResult != Line2.IntersectLineResult.E)
								{
									Vector3List points = new Vector3List();
									points.Add(new Vector3(startPoint.x, startPoint.y + bottom, 0.0));
									points.Add(new Vector3(startPoint.x, startPoint.y + top, 0.0));
									NcNode newelNode = ncNode.CreateBeamNode(endLogicalNode: false, A.PP.L(52231), points, newelCross, mProps.mMatStavesID);
									// Metal newels are cut at the top by a plane across the spline
									// line, set back by the handrail thickness, and at the bottom
									// by the horizontal plane at StepHeight.
									if (!handrail.WoodenHandrail)
									{
										Vector3 normal = GetNormal(firstLine, matrix);
										PlanePN topPlane = new PlanePN(matrix.MultPoint(points[1]), normal * -1.0);
										CncSaws.CNC_PlaceSaw(newelNode, topPlane.Point, topPlane, null, 0.0 - handrail.HandrailThickness);
										Vector3 point = new Vector3(0.0, 0.0, mProps.StepHeight);
										Vector3 planeNormal = new Vector3(0.0, 0.0, 1.0);
										PlanePN bottomPlane = new PlanePN(point, planeNormal);
										CncSaws.CNC_PlaceSaw(newelNode, points[0], bottomPlane);
									}
								}
							}
							// With a wooden rail the end newel stands half a newel width before
							// EndX instead of after it, and its top drops back by the 0.08 added
							// above.
							if (railCurve.Elements[lastElement].Equals(curveBaseEle))
							{
								double endOffset = halfNewelWidth;
								if (handrail.WoodenHandrail)
								{
									top -= 0.08;
									endOffset = 0.0 - halfNewelWidth;
								}
								Line2 lastLine = A.StairGeometry.GetEndLine(clipped, lastPoint, linepartLenMin);
								if (lastLine == null)
								{
									return solidCollList;
								}
								Line2 endCut = new Line2(new Vector2(curveBaseEle.EndX + endOffset, 0.0), new Vector2(curveBaseEle.EndX + endOffset, 1.0));
								if (lastLine != null)
								{
									Vector2 endPoint = new Vector2();
									Line2.IntersectLineResult endResult = lastLine.IntersectLine(endCut, endPoint);
									if (endResult != Line2.IntersectLineResult.E)
									{
										Vector3List points2 = new Vector3List();
										points2.Add(new Vector3(endPoint.x, endPoint.y + bottom, 0.0));
										points2.Add(new Vector3(endPoint.x, endPoint.y + top, 0.0));
										NcNode newelNode2 = ncNode.CreateBeamNode(endLogicalNode: false, A.PP.L(52231), points2, newelCross, mProps.mMatStavesID);
										// The top cut is placed for both rail kinds; only metal
										// rails also get the bottom cut at StairHeight.
										Vector3 normal2 = GetNormal(lastLine, matrix);
										PlanePN topPlane2 = new PlanePN(matrix.MultPoint(points2[1]), normal2 * -1.0);
										CncSaws.CNC_PlaceSaw(newelNode2, topPlane2.Point, topPlane2, null, 0.0 - handrail.HandrailThickness);
										if (!handrail.WoodenHandrail)
										{
											Vector3 point2 = new Vector3(0.0, 0.0, mProps.StairHeight);
											Vector3 planeNormal2 = new Vector3(0.0, 0.0, 1.0);
											PlanePN bottomPlane2 = new PlanePN(point2, planeNormal2);
											CncSaws.CNC_PlaceSaw(newelNode2, points2[0], bottomPlane2);
										}
									}
								}
							}
							// Creates solids for the whole tree after each qualifying element.
							// The list is refilled each time, so every solid appears once.
							SolidObjCollection solidObjCollection = ncTree.CreateSolids();
							if (solidObjCollection != null)
							{
								solidCollList = new SolidCollList();
								foreach (SolidObj item in solidObjCollection)
								{
									solidCollList.Add(item.mCySolid);
								}
							}
						}
					}
				}
			}
			return solidCollList;
		}

		/// <summary>
		/// Turns the line's unit direction a quarter turn in the unrolled plane, so (1, 0) becomes
		/// (0, 1), and maps it through the matrix without normalising the result.
		/// </summary>
		private Vector3 GetNormal(Line2 line, Matrix34 matrix)
		{
			Vector2 vector = line.p2 - line.p1;
			vector.Normalize();
			Vector3 point = new Vector3(0.0 - vector.y, vector.x, 0.0);
			return matrix.MultNormalNotNormalize(point);
		}

		/// <summary>
		/// Builds the staves for one handrail. It makes the same offset rail curves and step
		/// projection as BuildNewels, then hands the chosen side's top spline to PlaceStaves.
		/// </summary>
		internal SolidCollList BuildStaves(HandrailProperties handrail)
		{
			bool isLeft = false;
			if (handrail.Equals(mProps.HandrailLeft))
			{
				isLeft = true;
			}
			else
			{
				if (!handrail.Equals(mProps.HandrailRight))
				{
					// A handrail that is neither side's handrail by Equals throws.
					throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(10288)));
				}
				isLeft = false;
			}
			double railDist = handrail.HandrailWidth / 2.0;
			StairCurve railCurve = null;
			StairCurve curveLeft = CreateHandrailCurve(0.0 - railDist, 0.1, CurveBorderLeft);
			StairCurve curveRight = CreateHandrailCurve(railDist, 0.1, CurveBorderRight);
			mWinderDistributor.ProjectSteps(true, curveLeft, curveRight);
			railCurve = (isLeft ? curveLeft : curveRight);
			Vector2List spline = railCurve.CreateSpline(0.0, top: true);
			return PlaceStaves(isLeft, handrail, railCurve, spline);
		}

		/// <summary>
		/// Places vertical staves along each straight element of the rail curve, spaced evenly
		/// between newel allowances. Each stave is a beam from the spline crossing up the stave
		/// length, with saw cuts for the rails that meet it. All staves share one NcTree and become
		/// solids at the end.
		/// </summary>
		internal SolidCollList PlaceStaves(bool isLeft, HandrailProperties handrail, StairCurve railCurve, Vector2List spline)
		{
			NcTree ncTree = new NcTree();
			double handrailHeight = handrail.HandrailHeight;
			double foodrailHeight = handrail.FoodrailHeight;
			double bottomZ = foodrailHeight;
			double stavesLength = handrailHeight - foodrailHeight;
			// Wooden rails get staves from 0 to handrail height. Otherwise staves run from
			// foodrail height to handrail height; for example, 0.9 and 0.1 give 0.8 starting at
			// 0.1.
			if (handrail.WoodenHandrail)
			{
				stavesLength = handrailHeight;
				bottomZ = 0.0;
			}
			SolidCollList solidCollList = new SolidCollList();
			foreach (CurveBaseEle element in railCurve.Elements)
			{
				// Only straight elements get staves, and elements shorter than 0.12 are skipped
				// below.
				if (!(element is A.LinearStairCurve))
				{
					continue;
				}
				Vector2List clipped = CurveBaseEle.ClippSpline(true, element.StartX, element.EndX, spline);
				if (clipped == null)
				{
					continue;
				}
				Vector2 start = new Vector2();
				Vector2 end = new Vector2();
				if (element.GetPositionXY(element.StartX, ref start))
				{
					if (!element.GetPositionXY(element.EndX, ref end))
					{
						continue;
					}
					double elementLength = element.EndX - element.StartX;
					double newelThickness = handrail.NewelThickness;
					double stavesThickness = handrail.StavesThickness;
					double stavesWidth = handrail.StavesWidth;
					double maxGap = 0.12;
					if (elementLength < maxGap)
					{
						continue;
					}
					// A full newel thickness is kept free at the outer stair ends and half a
					// thickness at inner joints.
					double startSpace = newelThickness;
					double endSpace = newelThickness;
					if (railCurve.Elements.IndexOf(element) > 0)
					{
						startSpace *= 0.5;
					}
					if (railCurve.Elements.IndexOf(element) < railCurve.Elements.Count - 1)
					{
						endSpace *= 0.5;
					}
					// Example for a single 2.0 element with newel thickness 0.1 and stave
					// thickness 0.03: free length is 2.0 − 0.2 + 0.03 = 1.83. The count is
					// (int)(1.83 / 0.15 + 1) = 13 and the spacing is 1.83 / 13 = 0.1408. The first
					// stave stands at StartX + 0.2108, and 12 staves are placed.
					double freeLength = elementLength - (startSpace + endSpace) + stavesThickness;
					int cntStaves = (int)(freeLength / (maxGap + stavesThickness) + 1.0);
					double stavesDistance = freeLength / (double)cntStaves;
					// StavesDistance is written for every element, so the handrail keeps the
					// spacing of the last straight element processed.
					handrail.StavesDistance = stavesDistance;
					Vector2List stavesPositions = new Vector2List();
					double position = element.StartX + startSpace + stavesDistance - stavesThickness;
					// Inner joints also get a stave exactly at the element start and end.
					if (railCurve.Elements.IndexOf(element) != 0)
					{
						stavesPositions.Add(new Vector2(element.StartX, 0.0));
					}
					for (int i = 0; i < cntStaves - 1; i++)
					{
						stavesPositions.Add(new Vector2(position, 0.0));
						position += stavesDistance;
					}
					if (railCurve.Elements.IndexOf(element) != railCurve.Elements.Count - 1)
					{
						stavesPositions.Add(new Vector2(element.EndX, 0.0));
					}
					double zOffset = 0.0;
					// Same unrolled-to-plan mapping as BuildNewels, followed by a lift to the
					// stave bottom height.
					Matrix34 matrix = Matrix34.Translation(0.0 - element.StartX, 0.0, zOffset) * Matrix34.RotationX(0.0, -1.0) * Matrix34.FromTwoPoints(new Vector3(start), new Vector3(end)) * Matrix34.Translation(0.0, 0.0, bottomZ);
					NcNode ncNode = ncTree.Root.CreateLogicalNode(A.PP.L(52224));
					ncNode.TransformCoordinates(withBeams: true, matrix);
					Vector2 stavesSize = new Vector2(stavesThickness, stavesWidth);
					Poly2 stavesCross = CreatePolyCross(handrail.Stavesform, stavesSize);
					int pointIndex = 0;
					// Each spline segment takes the staves whose x lies within its x range, and a
					// stave stands where its vertical line crosses that segment.
					while (pointIndex < clipped.Count - 1)
					{
						if (pointIndex + 1 <= clipped.Count - 1)
						{
							Line2 line = new Line2(new Vector2(clipped[pointIndex].x, clipped[pointIndex].y), new Vector2(clipped[pointIndex + 1].x, clipped[pointIndex + 1].y));
							foreach (Vector2 stavesPosition in stavesPositions)
							{
								if (!(stavesPosition.x < line.p1.x) && !(stavesPosition.x > line.p2.x))
								{
									Vector2 p = new Vector2();
									if (new Line2(stavesPosition.x, 0.0, stavesPosition.x, 1.0).IntersectLine(line, p) != Line2.IntersectLineResult.E)
									{
										// The bottom cut is set back by the foodrail thickness and
										// the top cut by the handrail thickness. Both planes use
										// the segment normal, with the top one reversed.
										double bottomCut = 0.0 - handrail.FoodrailThickness;
										double topCut = 0.0 - handrail.HandrailThickness;
										Vector3List points = new Vector3List();
										points.Add(new Vector3(p.x, p.y, 0.0));
										points.Add(new Vector3(p.x, p.y + stavesLength, 0.0));
										NcNode stavesNode = ncNode.CreateBeamNode(endLogicalNode: false, A.PP.L(52231), points, stavesCross, mProps.mMatStavesID);
										Vector3 normal = GetNormal(line, matrix);
										PlanePN bottomPlane = new PlanePN(matrix.MultPoint(points[0]), normal);
										PlanePN topPlane = new PlanePN(matrix.MultPoint(points[1]), normal * -1.0);
										if (!handrail.WoodenHandrail)
										{
											CncSaws.CNC_PlaceSaw(stavesNode, bottomPlane.Point, bottomPlane, null, bottomCut);
										}
										CncSaws.CNC_PlaceSaw(stavesNode, topPlane.Point, topPlane, null, topCut);
									}
								}
							}
						}
						pointIndex++;
					}
				}
			}
			// Solids are created once, after every element has been processed.
			SolidObjCollection solidObjCollection = ncTree.CreateSolids();
			if (solidObjCollection != null)
			{
				foreach (SolidObj item in solidObjCollection)
				{
					solidCollList.Add(item.mCySolid);
				}
			}
			return solidCollList;
		}

		/// <summary>
		/// Halves the size to half-extents. Round newels and staves get 8 rounding segments and
		/// every other form gets a rectangle.
		/// </summary>
		public static Poly2 CreatePolyCross(eNewelNStaves form, Vector2 size)
		{
			Poly2 poly = new Poly2();
			size /= 2.0;
			if (form != eNewelNStaves.Round)
			{
				poly = CreateCrossSection(size.x, size.y, 0L);
			}
			else
			{
				poly = CreateCrossSection(size.x, size.y, 8L);
			}
			poly.Closed = true;
			return poly;
		}

		/// <summary>
		/// None leaves an empty polygon. Type02 is rounded with 16 segments. Type03 is a fixed
		/// profile that ignores the size, and every other form is a rectangle.
		/// </summary>
		public static Poly2 CreatePolyCross(eRailform form, Vector2 size)
		{
			Poly2 poly = new Poly2();
			size /= 2.0;
			switch (form)
			{
			case eRailform.None:
				break;
			case eRailform.Type02:
				poly = CreateCrossSection(size.x, size.y, 16L);
				break;
			case eRailform.Type03:
				poly = CreateRailProfileType03();
				break;
			default:
				poly = CreateCrossSection(size.x, size.y, 0L);
				break;
			}
			poly.Closed = true;
			return poly;
		}

		/// <summary>
		/// Fixed nine-point rail profile, 0.06 wide and running from −0.035 to 0.055 in height.
		/// </summary>
		private static Poly2 CreateRailProfileType03()
		{
			Poly2 poly = new Poly2();
			poly.Points.Add(new Vector2(0.02, 0.0));
			poly.Points.Add(new Vector2(0.03, 0.04));
			poly.Points.Add(new Vector2(0.02, 0.05));
			poly.Points.Add(new Vector2(0.0, 0.055));
			poly.Points.Add(new Vector2(-0.02, 0.05));
			poly.Points.Add(new Vector2(-0.03, 0.04));
			poly.Points.Add(new Vector2(-0.02, 0.0));
			poly.Points.Add(new Vector2(-0.02, -0.035));
			poly.Points.Add(new Vector2(0.02, -0.035));
			return poly;
		}

		/// <summary>
		/// Builds a cross-section around the origin from half-extents; either half-extent below
		/// 1E-08 gives null. With no segments the result is a rectangle. Equal half-extents give a
		/// circle. Otherwise the result has semicircular ends on the shorter axis, each with
		/// segments − 1 points between its straight sides.
		/// </summary>
		internal static Poly2 CreateCrossSection(double halfWidth, double halfHeight, long segments)
		{
			Poly2 poly = new Poly2();
			if (Util.Abs(halfWidth) < 1E-08)
			{
				return null;
			}
			if (Util.Abs(halfHeight) < 1E-08)
			{
				return null;
			}
			if (segments <= 0)
			{
				poly.Points.Add(new Vector2(0.0 - halfWidth, 0.0 - halfHeight));
				poly.Points.Add(new Vector2(halfWidth, 0.0 - halfHeight));
				poly.Points.Add(new Vector2(halfWidth, halfHeight));
				poly.Points.Add(new Vector2(0.0 - halfWidth, halfHeight));
				return poly;
			}
			// Circle with 2 × segments points; for example, 8 segments give 16 points every 22.5°.
			if (Util.Abs(halfWidth - halfHeight) < 1E-08)
			{
				long cntPoints = 2 * segments;
				double angleStep = Math.PI / (double)segments;
				double radius = halfWidth;
				double angle = 0.0;
				for (int i = 0; i < cntPoints; i++)
				{
					poly.Points.Add(new Vector2(radius * Math.Cos(angle), radius * Math.Sin(angle)));
					angle += angleStep;
				}
				return poly;
			}
			// Wider than tall: the arcs have radius halfHeight and centres ±(halfWidth −
			// halfHeight) on x. For example, 0.03 × 0.01 with 16 segments gives centres at ±0.02
			// and 34 points.
			if (halfWidth > halfHeight)
			{
				double angleStep = Math.PI / (double)segments;
				double radius = halfHeight;
				double angle = -1.5707963267948966 + angleStep;
				double centerX = halfWidth - radius;
				poly.Points.Add(new Vector2(centerX, 0.0 - halfHeight));
				for (int j = 1; (long)j < segments; j++)
				{
					poly.Points.Add(new Vector2(centerX + radius * Math.Cos(angle), radius * Math.Sin(angle)));
					angle += angleStep;
				}
				poly.Points.Add(new Vector2(centerX, halfHeight));
				poly.Points.Add(new Vector2(0.0 - centerX, halfHeight));
				angle = 1.5707963267948966 + angleStep;
				for (int k = 1; (long)k < segments; k++)
				{
					poly.Points.Add(new Vector2(0.0 - centerX + radius * Math.Cos(angle), radius * Math.Sin(angle)));
					angle += angleStep;
				}
				poly.Points.Add(new Vector2(0.0 - centerX, 0.0 - halfHeight));
				return poly;
			}
			// Taller than wide: the same shape turned, with arcs of radius halfWidth centred at
			// ±(halfHeight − halfWidth) on y.
			double step = Math.PI / (double)segments;
			double arcRadius = halfWidth;
			double arcAngle = step;
			double centerY = halfHeight - arcRadius;
			poly.Points.Add(new Vector2(halfWidth, centerY));
			for (int l = 1; (long)l < segments; l++)
			{
				poly.Points.Add(new Vector2(arcRadius * Math.Cos(arcAngle), centerY + arcRadius * Math.Sin(arcAngle)));
				arcAngle += step;
			}
			poly.Points.Add(new Vector2(0.0 - halfWidth, centerY));
			poly.Points.Add(new Vector2(0.0 - halfWidth, 0.0 - centerY));
			arcAngle = Math.PI + step;
			for (int m = 1; (long)m < segments; m++)
			{
				poly.Points.Add(new Vector2(arcRadius * Math.Cos(arcAngle), 0.0 - centerY + arcRadius * Math.Sin(arcAngle)));
				arcAngle += step;
			}
			poly.Points.Add(new Vector2(halfWidth, 0.0 - centerY));
			return poly;
		}

		/// <summary>
		/// Builds a handrail (isHandrail) or foodrail beam along the chosen side's offset rail
		/// curve. The spline is cut per element into one main beam and, for three or more elements,
		/// separate start and end beams. The ends are sawn by planes at the first and last input
		/// points, and the solids are lifted by zOffset. Any error is rethrown as
		/// BaseArgumentException.
		/// </summary>
		internal SolidCollList BuildRail(HandrailProperties handrail, bool isHandrail, double zOffset)
		{
			try
			{
				double railDist = handrail.HandrailWidth / 2.0;
				StairCurve curveLeft = CreateHandrailCurve(0.0 - railDist, 0.1, CurveBorderLeft);
				StairCurve curveRight = CreateHandrailCurve(railDist, 0.1, CurveBorderRight);
				mWinderDistributor.ProjectSteps(true, curveLeft, curveRight);
				// The side is chosen by reference comparison with HandrailLeft.
				StairCurve railCurve = ((handrail != mProps.HandrailLeft) ? curveRight : curveLeft);
				SolidCollList solidCollList = new SolidCollList();
				NcTree ncTree = new NcTree();
				Vector2List spline;
				Vector2 rectSize;
				eRailform form;
				// The handrail spline is offset by plus half its thickness and the foodrail spline
				// by minus half its thickness.
				if (isHandrail)
				{
					rectSize = new Vector2(handrail.HandrailWidth, handrail.HandrailThickness);
					form = handrail.Handrailform;
					spline = railCurve.CreateSpline(0.5 * handrail.HandrailThickness, top: true);
				}
				else
				{
					rectSize = new Vector2(handrail.FoodrailWidth, handrail.FoodrailThickness);
					form = handrail.Foodrailform;
					spline = railCurve.CreateSpline(-0.5 * handrail.FoodrailThickness, top: true);
				}
				Poly2 polyCross = CreatePolyCross(form, rectSize);
				Vector3List mainPoints = new Vector3List();
				Vector3List startPoints = new Vector3List();
				Vector3List endPoints = new Vector3List();
				int lastElement = railCurve.Elements.Count - 1;
				for (int i = 0; i < railCurve.Elements.Count; i++)
				{
					CurveBaseEle curveBaseEle = railCurve.Elements[i];
					Vector2List parts = curveBaseEle.CreateRailSplineParts(spline);
					if (parts == null)
					{
						continue;
					}
					// With at most two elements, every element goes into the main beam. The first
					// point of each later part is dropped, as at every joint below.
					if (lastElement < 2)
					{
						Vector3List elementPoints = curveBaseEle.ProfileTo3D(parts);
						if (i > 0 && elementPoints.Count > 0)
						{
							elementPoints.RemoveAt(0);
						}
						mainPoints.AddRange(elementPoints);
						continue;
					}
					// The first element is split at half its length: the first half becomes the
					// start beam and the second half joins the main beam. The last element is
					// split the same way into main and end beams.
					if (i == 0)
					{
						double x = curveBaseEle.StartX + 0.5 * curveBaseEle.GetElemLenght();
						Vector2List firstHalf = CurveBaseEle.ClippSpline(curveBaseEle.StartX, x, spline);
						Vector2List secondHalf = CurveBaseEle.ClippSpline(x, curveBaseEle.EndX, spline);
						startPoints.AddRange(curveBaseEle.ProfileTo3D(firstHalf));
						mainPoints.AddRange(curveBaseEle.ProfileTo3D(secondHalf));
						continue;
					}
					if (i == lastElement)
					{
						double x2 = curveBaseEle.StartX + 0.5 * curveBaseEle.GetElemLenght();
						Vector2List firstHalf2 = CurveBaseEle.ClippSpline(curveBaseEle.StartX, x2, spline);
						Vector2List secondHalf2 = CurveBaseEle.ClippSpline(x2, curveBaseEle.EndX, spline);
						Vector3List halfPoints = curveBaseEle.ProfileTo3D(firstHalf2);
						if (halfPoints.Count > 0)
						{
							halfPoints.RemoveAt(0);
						}
						mainPoints.AddRange(halfPoints);
						endPoints.AddRange(curveBaseEle.ProfileTo3D(secondHalf2));
						continue;
					}
					Vector3List middlePoints = curveBaseEle.ProfileTo3D(parts);
					if (middlePoints.Count > 0)
					{
						middlePoints.RemoveAt(0);
					}
					mainPoints.AddRange(middlePoints);
				}
				NcNode startNode = null;
				NcNode endNode = null;
				// A beam needs at least two points. Without separate start or end beams, startNode
				// and endNode both refer to the main beam.
				if (mainPoints.Count > 1)
				{
					Vector3 first = mainPoints[0];
					Vector3 last = mainPoints[mainPoints.Count - 1];
					RayXYZ rayXYZ = new RayXYZ(first.x, first.y, last.x - first.x, last.y - first.y);
					startNode = (endNode = ncTree.Root.CreateBeamNode(withBeams: true, A.PP.L(52073), rayXYZ, mainPoints, polyCross, mProps.mMatHandrailID));
				}
				if (startPoints.Count > 1)
				{
					Vector3 first2 = startPoints[0];
					Vector3 last2 = startPoints[startPoints.Count - 1];
					RayXYZ rayXYZ2 = new RayXYZ(first2.x, first2.y, last2.x - first2.x, last2.y - first2.y);
					startNode = ncTree.Root.CreateBeamNode(withBeams: true, A.PP.L(52231), rayXYZ2, startPoints, polyCross, mProps.mMatHandrailID);
				}
				if (endPoints.Count > 1)
				{
					Vector3 first3 = endPoints[0];
					Vector3 last3 = endPoints[endPoints.Count - 1];
					RayXYZ rayXYZ3 = new RayXYZ(first3.x, first3.y, last3.x - first3.x, last3.y - first3.y);
					endNode = ncTree.Root.CreateBeamNode(withBeams: true, A.PP.L(52240), rayXYZ3, endPoints, polyCross, mProps.mMatHandrailID);
				}
				// Saw offsets at the start and end: wooden handrail −newel/2 and 0.01; wooden
				// foodrail 0.01 and 0.01; metal handrail 0.01 and 0.01 + newel width; metal
				// foodrail −newel/2 and +newel/2.
				double length = 0.01;
				double length2 = 0.01;
				if (handrail.WoodenHandrail)
				{
					if (isHandrail)
					{
						length = 0.0 - handrail.NewelWidth / 2.0;
						length2 = 0.01;
					}
				}
				else if (isHandrail)
				{
					length = 0.01;
					length2 = 0.01 + handrail.NewelWidth;
				}
				else
				{
					length = 0.0 - handrail.NewelWidth / 2.0;
					length2 = handrail.NewelWidth / 2.0;
				}
				// The start plane passes through the first input point with its normal toward the
				// second point. The end plane passes through the last point with its normal toward
				// the one before it.
				Vector3 p = mProps.InputPolygon[0];
				Vector3 pt = mProps.InputPolygon[1];
				PlanePN planePN = new PlanePN(p, Vector3.Normalize(pt - p));
				CncSaws.CNC_PlaceSaw(startNode, planePN.Point, planePN, null, length);
				int index = mProps.InputPolygon.PointCount - 1;
				p = mProps.InputPolygon[index];
				pt = mProps.InputPolygon[index - 1];
				PlanePN planePN2 = new PlanePN(p, Vector3.Normalize(pt - p));
				CncSaws.CNC_PlaceSaw(endNode, planePN2.Point, planePN2, null, length2);
				SolidObjCollection solidObjCollection = ncTree.CreateSolids();
				if (solidObjCollection != null)
				{
					foreach (SolidObj item in solidObjCollection)
					{
						Solid mCySolid = item.mCySolid;
						mCySolid.Translate(0.0, 0.0, zOffset);
						solidCollList.Add(mCySolid);
					}
				}
				return solidCollList;
			}
			catch
			{
				throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(10288)));
			}
		}

		/// <summary>
		/// Offsets the polygon's XY segments by −distance and joins each pair of neighbouring
		/// offset lines at their intersection. The first point is the first line's start, and the
		/// last line's end is added when it is more than 0.0001 from the last joint. Errors,
		/// including the end-angle checks, are logged and give null.
		/// </summary>
		private Poly2 OffsetPolygon(Poly3 polygon, double distance)
		{
			try
			{
				Line2List line2List = new Line2List(polygon.Points.Count + 1);
				for (int i = 1; i < polygon.Points.Count; i++)
				{
					Vector3 vector = polygon.Points[i - 1];
					Vector3 vector2 = polygon.Points[i];
					Line2 line = new Line2(vector.x, vector.y, vector2.x, vector2.y);
					// Segments of 0.0001 or less are dropped so that they do not produce
					// degenerate offset lines.
					if (line.Length > 0.0001)
					{
						A.StairGeometry.OffsetLine(line, 0.0 - distance);
						line2List.Add(line);
					}
				}
				Vector2List vector2List = new Vector2List();
				for (int j = 0; j < line2List.Count; j++)
				{
					if (j == 0)
					{
						vector2List.Add(line2List[0].p1.Clone() as Vector2);
					}
					else
					{
						Vector2 p = new Vector2();
						// An IntersectLine result of E adds no joint point for that pair.
						if (line2List[j - 1].IntersectLine(line2List[j], p) != Line2.IntersectLineResult.E)
						{
							vector2List.Add(p);
						}
					}
					if (j == line2List.Count - 1 && vector2List[vector2List.Count - 1].GetDistanceTo(line2List[j].p2) > 0.0001)
					{
						vector2List.Add(line2List[j].p2.Clone() as Vector2);
					}
				}
				// For a slanted start or end angle (not within 0.0017 of 0 or 90 degrees), the end
				// shifts by distance × tan(angle) and must fit on the first or last offset
				// segment. Example: distance −0.5 at 30° shifts 0.289, so that segment must be at
				// least 0.289 long.
				if (Util.Abs(distance) > 1E-05)
				{
					if (Util.Abs(mProps.AngleOnStarting) > 0.0017 && Util.Abs(mProps.AngleOnStarting - 90.0) > 0.0017)
					{
						double shift = (0.0 - distance) * Util.Tan(mProps.AngleOnStarting * Math.PI / 180.0);
						double distanceTo = vector2List[0].GetDistanceTo(vector2List[1]);
						if (Util.Abs(shift) > distanceTo)
						{
							throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(52249)));
						}
					}
					if (Util.Abs(mProps.AngleOnEnd) > 0.0017 && Util.Abs(mProps.AngleOnEnd - 90.0) > 0.0017)
					{
						double shift2 = (0.0 - distance) * Util.Tan(mProps.AngleOnEnd * Math.PI / 180.0);
						int lastIndex = vector2List.Count - 1;
						double distanceTo2 = vector2List[lastIndex].GetDistanceTo(vector2List[lastIndex - 1]);
						if (Util.Abs(shift2) > distanceTo2)
						{
							throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(52292)));
						}
					}
				}
				return new Poly2(vector2List);
			}
			catch (Exception x)
			{
				Logging.Log(this, A.PP.L(52325), x, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Builds a border curve from the input polygon offset by distance. It needs at least two
		/// input points, merges points within 0.02, forms one segment per point pair and adds each
		/// one with dAskW. It succeeds when at least one segment is taken; curve is already a new
		/// StairCurve when later steps fail.
		/// </summary>
		public bool CreateBorderCurve(double distance, out StairCurve curve)
		{
			curve = null;
			if (mProps.InputPolygon == null || mProps.InputPolygon.Points.Count < 2)
			{
				return false;
			}
			curve = new StairCurve();
			Poly2 poly = OffsetPolygon(mProps.InputPolygon, distance);
			if (poly == null)
			{
				return false;
			}
			Vector2List vector2List = A.StairGeometry.RemoveRepeatedPoints(2, poly.Points, 0.02);
			if (vector2List == null)
			{
				return false;
			}
			A.WalkingLineSegmentList segments = new A.WalkingLineSegmentList();
			for (int i = 1; i < vector2List.Count; i++)
			{
				A.WalkingLineSegment segment = new A.WalkingLineSegment(vector2List[i - 1], vector2List[i]);
				segments.Add(segment);
			}
			if (curve.SetNullSurfaces(segments.Count))
			{
				int cntAdded = 0;
				for (int j = 0; j < segments.Count; j++)
				{
					if (curve.dAskW(j, segments[j]))
					{
						cntAdded++;
					}
				}
				return cntAdded > 0;
			}
			return false;
		}

		/// <summary>
		/// Builds a handrail curve by reading the border's XY points, offsetting them by
		/// DistanceBorder and rounding each corner with a radius from GetRadius. A corner whose arc
		/// dAskWirkung refuses gets radius 0. Segments and corner arcs then alternate into the
		/// curve. Any error, including a ckMDL hit on the segments, gives null.
		/// </summary>
		public StairCurve CreateHandrailCurve(double DistanceBorder, double Radius, StairCurve StairsBorder)
		{
			try
			{
				StairCurve stairCurve = new StairCurve();
				Vector2 pt = new Vector2();
				Poly3 poly = new Poly3();
				while (StairsBorder.GetPointsXY(ref pt))
				{
					poly.Points.Add(new Vector3(pt.x, pt.y, 0.0));
				}
				Poly2 offsetPoly = OffsetPolygon(poly, DistanceBorder);
				if (offsetPoly == null)
				{
					return null;
				}
				Vector2List vector2List = A.StairGeometry.RemoveRepeatedPoints(2, offsetPoly.Points, 1E-08);
				if (vector2List == null)
				{
					return null;
				}
				A.WalkingLineSegmentList segments = new A.WalkingLineSegmentList();
				for (int i = 1; i < vector2List.Count; i++)
				{
					A.WalkingLineSegment segment = new A.WalkingLineSegment(vector2List[i - 1], vector2List[i]);
					segments.Add(segment);
				}
				if (StairCurve.ckMDL(segments))
				{
					throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(10461)));
				}
				stairCurve.Distance = DistanceBorder;
				double[] radii = new double[segments.Count];
				for (int j = 0; j < segments.Count - 1; j++)
				{
					radii[j] = StairCurve.GetRadius(Radius, segments[j], segments[j + 1]);
				}
				for (int k = 0; k < segments.Count - 1; k++)
				{
					if (!stairCurve.dAskWirkung(radii[k], segments[k], segments[k + 1]))
					{
						radii[k] = 0.0;
					}
				}
				// Room for up to 2n + 1 pieces. The index advances only when a piece is accepted,
				// so accepted pieces stay packed; 3 segments, for example, fill at most 5 of 7
				// slots.
				if (stairCurve.SetNullSurfaces(2 * segments.Count + 1))
				{
					int index = 0;
					if (stairCurve.dAskW(index, segments[0]))
					{
						index++;
					}
					for (int l = 1; l < segments.Count; l++)
					{
						if (stairCurve.dAskBogenRadius(index, radii[l - 1], segments[l - 1], segments[l]))
						{
							index++;
						}
						if (stairCurve.dAskW(index, segments[l]))
						{
							index++;
						}
					}
				}
				return stairCurve;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Builds a curve parallel to baseCurve at the given distance and stores width on it. The
		/// start and end elements use the start and end angles from mProps, and each inner corner
		/// gets a dAskL element. Joints between neighbouring elements come from dAskLW, and the
		/// curve is then filled with the start piece, the joint pieces and the end bow. Any
		/// exception, or a refused element or ckMDL hit, gives false.
		/// </summary>
		private bool CreateOffsetCurve(double distance, double width, StairCurve baseCurve, out StairCurve curve)
		{
			curve = null;
			try
			{
				curve = new StairCurve();
				Vector2 pt = new Vector2();
				Poly3 poly = new Poly3();
				while (baseCurve.GetPointsXY(ref pt))
				{
					poly.Points.Add(new Vector3(pt.x, pt.y, 0.0));
				}
				Poly2 offsetPoly = OffsetPolygon(poly, distance);
				if (offsetPoly == null)
				{
					return false;
				}
				Vector2List vector2List = A.StairGeometry.RemoveRepeatedPoints(2, offsetPoly.Points, 1E-08);
				if (vector2List == null)
				{
					return false;
				}
				A.WalkingLineSegmentList segments = new A.WalkingLineSegmentList();
				for (int i = 1; i < vector2List.Count; i++)
				{
					A.WalkingLineSegment segment = new A.WalkingLineSegment(vector2List[i - 1], vector2List[i]);
					segments.Add(segment);
				}
				if (segments.Count <= 0)
				{
					return false;
				}
				if (StairCurve.ckMDL(segments))
				{
					return false;
				}
				CurveBaseEle element = null;
				CurveBaseEleCollection curveBaseEleCollection = new CurveBaseEleCollection();
				curve.Distance = distance;
				curve.Width = width;
				if (!curve.dAskE(mProps.AngleOnStarting, segments[0], out element))
				{
					return false;
				}
				curveBaseEleCollection.Add(element);
				for (int j = 0; j < segments.Count - 1; j++)
				{
					if (!curve.dAskL(segments[j], segments[j + 1], out element))
					{
						return false;
					}
					curveBaseEleCollection.Add(element);
				}
				if (!curve.dAskP(mProps.AngleOnEnd, segments[segments.Count - 1], out element))
				{
					return false;
				}
				curveBaseEleCollection.Add(element);
				A.WalkingLineSegmentList joints = new A.WalkingLineSegmentList();
				for (int k = 1; k < curveBaseEleCollection.Count; k++)
				{
					A.WalkingLineSegment joint = null;
					A.ArcStairCurve previous = curveBaseEleCollection[k - 1] as A.ArcStairCurve;
					A.ArcStairCurve next = curveBaseEleCollection[k] as A.ArcStairCurve;
					if (curve.dAskLW(previous, next, out joint))
					{
						joints.Add(joint);
					}
				}
				if (curve.SetNullSurfaces(2 * segments.Count + 1))
				{
					int index = 0;
					if (curve.snackelt(mProps.AngleOnStarting, (A.ArcStairCurve)curveBaseEleCollection[0]))
					{
						index++;
					}
					if (curve.dAskW(index, joints[0]))
					{
						index++;
					}
					// Between two active joints, dAskLWrechts builds the piece directly. Otherwise
					// the plain segments stand in for the inactive joints, and dAskWirkung must
					// accept the pair first.
					for (int l = 0; l < joints.Count - 1; l++)
					{
						if (joints[l].Active && joints[l + 1].Active)
						{
							if (curve.dAskLWrechts(index, joints[l], joints[l + 1]))
							{
								index++;
							}
						}
						else
						{
							A.WalkingLineSegment first = new A.WalkingLineSegment(segments[l]);
							A.WalkingLineSegment second = new A.WalkingLineSegment(segments[l + 1]);
							if (joints[l].Active)
							{
								first = new A.WalkingLineSegment(joints[l]);
							}
							if (joints[l + 1].Active)
							{
								second = new A.WalkingLineSegment(joints[l + 1]);
							}
							if (curve.dAskWirkung(first, second) && curve.dAskLWrechts(index, first, second))
							{
								index++;
							}
						}
						if (curve.dAskW(index, joints[l + 1]))
						{
							index++;
						}
					}
					if (curve.SetBowCurve(index, mProps.AngleOnEnd, curveBaseEleCollection[curveBaseEleCollection.Count - 1] as A.ArcStairCurve))
					{
						index++;
					}
				}
				return true;
			}
			catch
			{
				return false;
			}
		}

		public double BorderDistanceLeft
		{
			get
			{
				return mBorderDistanceLeft;
			}
		}

		public double BorderDistanceRight
		{
			get
			{
				return mBorderDistanceRight;
			}
		}

		public double XOffset
		{
			get
			{
				return mXOffset;
			}
		}

		/// <summary>
		/// Checks whether the last input point leaves room for the stair's end. All points but the
		/// last are offset by distance, and then the original last point is appended. It fails when
		/// the final turn exceeds 120° (cosine below −0.5). It also fails when a turn over 90°
		/// brings an end corner, half a width to either side, into a tested zone of the previous
		/// segment, or when the last segment crosses an earlier one with result B. Fewer than two
		/// remaining points pass.
		/// </summary>
		private bool TestLastPoint(double distance)
		{
			Poly3 poly = new Poly3();
			int count = mProps.InputPolygon.Points.Count;
			for (int i = 0; i < count - 1; i++)
			{
				poly.Points.Add(mProps.InputPolygon.Points[i].Clone() as Vector3);
			}
			if (poly.Points.Count < 2)
			{
				return true;
			}
			Poly2 offsetPoly = OffsetPolygon(poly, distance);
			if (offsetPoly == null)
			{
				return false;
			}
			offsetPoly.Points.Add(new Vector2(mProps.InputPolygon.Points[count - 1]));
			int pointCount = offsetPoly.Points.Count;
			Vector2 p = offsetPoly.Points[pointCount - 3];
			Vector2 p2 = offsetPoly.Points[pointCount - 2];
			Vector2 p3 = offsetPoly.Points[pointCount - 1];
			Vector2 direction = p2 - p;
			Vector2 direction2 = p3 - p2;
			direction.Normalize();
			direction2.Normalize();
			double cosAngle = direction.x * direction2.x + direction.y * direction2.y;
			if (cosAngle < -0.5)
			{
				return false;
			}
			double halfWidth = mProps.StairWidth * 0.5;
			Vector2 normal = new Vector2(0.0 - direction2.y, direction2.x);
			Vector2 cornerLeft = p3 + normal * halfWidth;
			Vector2 cornerRight = p3 - normal * halfWidth;
			// Only turns beyond 90° are tested; both end corners are mapped into the frame built
			// by FromTwoPointsInvers from p2 to p.
			if (cosAngle < -0.0001)
			{
				Matrix34 matrix = Matrix34.FromTwoPointsInvers(new Vector3(p2), new Vector3(p));
				Vector2 localLeft = matrix.MultPointUV(cornerLeft.x, cornerLeft.y, 0.0);
				Vector2 localRight = matrix.MultPointUV(cornerRight.x, cornerRight.y, 0.0);
				if ((localLeft.x > 0.0 && localLeft.y < halfWidth) || (localRight.x > 0.0 && localRight.y < halfWidth))
				{
					return false;
				}
			}
			Vector2 intersection = new Vector2();
			Line2 lastLine = new Line2(p2, p3);
			for (int j = 0; j < offsetPoly.Points.Count - 3; j++)
			{
				Line2 line = new Line2(offsetPoly.Points[j], offsetPoly.Points[j + 1]);
				Line2.IntersectLineResult intersectLineResult = line.IntersectLine(lastLine, intersection);
				if (intersectLineResult == Line2.IntersectLineResult.B)
				{
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// Same as the full overload, without the last-point test.
		/// </summary>
		public bool CreateCurves(bool withWalklinie, bool withDistoration)
		{
			return CreateCurves(withWalklinie, withDistoration, testLastPoint: false);
		}

		/// <summary>
		/// Sets the border distances from InputMode and builds the two border curves, optionally
		/// tests the last point, and then builds the walking line and the two distortion lines from
		/// one border. All offsets are relative to the input polygon or to that border. Exceptions
		/// give false, and curves built before a failure stay assigned.
		/// </summary>
		public bool CreateCurves(bool withWalklinie, bool withDistoration, bool testLastPoint)
		{
			try
			{
				mBorderDistanceLeft = 0.0;
				mBorderDistanceRight = 0.0;
				double lastPointDistance = 0.0;
				double distanceLeft = 0.0;
				double distanceRight = 0.0;
				double distanceWalkingLine = 0.0;
				double width = mProps.StairWidth;
				double margin = 0.0;
				// Margin between a border and its distortion line: 0.025 for widths above 0.79,
				// otherwise width / 32 (0.64 → 0.02).
				margin = ((!(width > 0.79)) ? (width / 32.0) : 0.025);
				switch (mProps.InputMode)
				{
				// Example for Center with width 1.0: borders at +0.5 and −0.5. The walking line
				// lies 0.5 from the left border, which puts it on the polygon, and the distortion
				// lines lie 0.025 and 0.975 from the left border.
				case eStairSide.Center:
					mBorderDistanceLeft = width / 2.0;
					lastPointDistance = 0.0;
					mBorderDistanceRight = 0.0 - width / 2.0;
					distanceLeft = 0.0 - margin;
					distanceWalkingLine = 0.0 - width / 2.0;
					distanceRight = 0.0 - (width - margin);
					break;
				case eStairSide.Right:
					mBorderDistanceLeft = width;
					lastPointDistance = width / 2.0;
					mBorderDistanceRight = 0.0;
					distanceLeft = 0.0 - margin;
					distanceWalkingLine = 0.0 - width / 2.0;
					distanceRight = 0.0 - (width - margin);
					break;
				case eStairSide.Left:
				default:
					mBorderDistanceLeft = 0.0;
					lastPointDistance = 0.0 - width / 2.0;
					mBorderDistanceRight = 0.0 - width;
					distanceLeft = 0.0 - margin;
					distanceWalkingLine = 0.0 - width / 2.0;
					distanceRight = 0.0 - (width - margin);
					break;
				}
				if (!CreateBorderCurve(mBorderDistanceLeft, out mCurveBorderLeft))
				{
					return false;
				}
				if (!CreateBorderCurve(mBorderDistanceRight, out mCurveBorderRight))
				{
					return false;
				}
				if (testLastPoint && !TestLastPoint(lastPointDistance))
				{
					return false;
				}
				// The border with fewer elements is used as the base. From the right border the
				// signs are flipped, and the line near the right border becomes WalkingLineRight;
				// from the left border the line near it becomes WalkingLineLeft.
				if (mCurveBorderRight.Elements.Count < mCurveBorderLeft.Elements.Count)
				{
					if (withWalklinie && !CreateOffsetCurve(0.0 - distanceWalkingLine, width, mCurveBorderRight, out mCurveWalkingLine))
					{
						return false;
					}
					if (withDistoration)
					{
						if (!CreateOffsetCurve(0.0 - distanceLeft, width, mCurveBorderRight, out mCurveWalkingLineRight))
						{
							return false;
						}
						if (!CreateOffsetCurve(0.0 - distanceRight, width, mCurveBorderRight, out mCurveWalkingLineLeft))
						{
							return false;
						}
					}
				}
				else
				{
					if (withWalklinie && !CreateOffsetCurve(distanceWalkingLine, 0.0 - width, mCurveBorderLeft, out mCurveWalkingLine))
					{
						return false;
					}
					if (withDistoration)
					{
						if (!CreateOffsetCurve(distanceLeft, 0.0 - width, mCurveBorderLeft, out mCurveWalkingLineLeft))
						{
							return false;
						}
						if (!CreateOffsetCurve(distanceRight, 0.0 - width, mCurveBorderLeft, out mCurveWalkingLineRight))
						{
							return false;
						}
					}
				}
				return true;
			}
			catch
			{
				return false;
			}
		}

		public virtual SolidCollList CreateSolids()
		{
			return null;
		}

		/// <summary>
		/// Projects the distributed steps onto the border curves; a missing border or refused
		/// projection gives false.
		/// </summary>
		public bool ProjectingTheDisorationEdgesToTheBorder()
		{
			try
			{
				StairCurve borderLeft = CurveBorderLeft;
				StairCurve borderRight = CurveBorderRight;
				if (borderLeft == null || borderRight == null)
				{
					throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(10504)));
				}
				if (!mWinderDistributor.ProjectSteps(false, borderLeft, borderRight))
				{
					throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(10504)));
				}
				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Adds steps, spreads StairHeight over the new count and keeps the current going, so the
		/// stair length changes. Example: height 2.8 with 14 + 1 steps gives step height 0.1867.
		/// </summary>
		public virtual bool ChangeCntSteps(int addSteps, int index)
		{
			mProps.StairSteps += addSteps;
			mProps.StepHeight = mProps.StairHeight / (double)mProps.StairSteps;
			return ChangeGoing(mProps.Going, index);
		}

		/// <summary>
		/// Lengthens the stair by deltaLen: at the start for index 0, at the end for index 2, or
		/// half at each end otherwise. The first point moves back along the first segment and the
		/// last point forward along the last; a negative delta shortens. Example: deltaLen 0.4 with
		/// index 1 moves each end 0.2, so a 1.0 first segment becomes 1.2.
		/// </summary>
		public virtual bool ChangeStairLenght(double deltaLen, int index)
		{
			double deltaStart = 0.5 * deltaLen;
			double deltaEnd = 0.5 * deltaLen;
			if (index == 0)
			{
				deltaStart = deltaLen;
				deltaEnd = 0.0;
			}
			else if (index == 2)
			{
				deltaStart = 0.0;
				deltaEnd = deltaLen;
			}
			// The first and last points are overwritten in place, so this clone is what restores
			// the polygon on failure.
			Poly3 backup = mProps.InputPolygon.Clone() as Poly3;
			Vector3 start = new Vector3(mProps.InputPolygon.Points[0]);
			Vector3 startDirection = new Vector3(mProps.InputPolygon.Points[1]) - start;
			double length = startDirection.Length;
			startDirection.Normalize();
			int lastIndex = mProps.InputPolygon.PointCount - 1;
			Vector3 beforeEnd = new Vector3(mProps.InputPolygon.Points[lastIndex - 1]);
			Vector3 end = new Vector3(mProps.InputPolygon.Points[lastIndex]);
			Vector3 endDirection = end - beforeEnd;
			double length2 = endDirection.Length;
			endDirection.Normalize();
			start -= startDirection * deltaStart;
			end += endDirection * deltaEnd;
			mProps.InputPolygon.Points[0].CopyValuesFrom(start);
			mProps.InputPolygon.Points[lastIndex].CopyValuesFrom(end);
			if (CurveWalkingLine == null)
			{
				CreateCurves(withWalklinie: true, withDistoration: false);
			}
			// The result is checked on a fresh model built from the same properties. A failed
			// Compute, or an affected end segment shorter than 0.3, restores the backup polygon
			// and returns false.
			if (BaseStair.NewStairModel(mProps).Compute())
			{
				length += deltaStart;
				length2 += deltaEnd;
				double minLength = 0.3;
				bool tooShort = false;
				switch (index)
				{
				case 0:
					tooShort = length < minLength;
					break;
				case 1:
					tooShort = length < minLength || length2 < minLength;
					break;
				case 2:
					tooShort = length2 < minLength;
					break;
				}
				if (tooShort)
				{
					mProps.InputPolygon = backup;
					return false;
				}
			}
			else
			{
				mProps.InputPolygon = backup;
				return false;
			}
			return true;
		}

		/// <summary>
		/// Turns a new going into a length change: newLen × goings − StairLength. Example: 0.27 ×
		/// 12 against 3.0 gives +0.24. A negative index keeps the length and only sets Going to
		/// StairLength / (goings + 1).
		/// </summary>
		public virtual bool ChangeGoing(double newLen, int index)
		{
			double newLength = newLen * (double)GetCntGoings();
			double length = mProps.StairLength;
			double delta = newLength - length;
			if (index < 0)
			{
				delta = 0.0;
				mProps.Going = length / (double)(GetCntGoings() + 1);
			}
			return ChangeStairLenght(delta, index);
		}

		/// <summary>
		/// Builds steps between the left and right border curves.
		/// </summary>
		public virtual StairStepBaseCollection GetSteps(StairStepBase stepTemplate)
		{
			return GetSteps(stepTemplate, CurveBorderLeft, CurveBorderRight);
		}

		/// <summary>
		/// Projects the steps first if either curve has none, then creates CntSteps + 1 steps from
		/// the template, one per walking-line step index.
		/// </summary>
		public virtual StairStepBaseCollection GetSteps(StairStepBase stepTemplate, StairCurve left, StairCurve right)
		{
			if (left.Stairs.Count < 1 || right.Stairs.Count < 1)
			{
				mWinderDistributor.ProjectSteps(true, left, right);
			}
			StairStepBaseCollection stairStepBaseCollection = new StairStepBaseCollection();
			for (int i = 0; i <= CurveWalkingLine.CntSteps; i++)
			{
				StairStepBase value = stepTemplate.newStep(this, i);
				stairStepBaseCollection.Add(value);
			}
			return stairStepBaseCollection;
		}

		/// <summary>
		/// Same for another flight, using that flight's curves and walking line but this model's
		/// distributor for the projection.
		/// </summary>
		public virtual StairStepBaseCollection GetSteps(StairStepBase stepTemplate, StaircaseBase sCBase)
		{
			if (sCBase.CurveBorderLeft.Stairs.Count < 1 || sCBase.CurveBorderRight.Stairs.Count < 1)
			{
				mWinderDistributor.ProjectSteps(true, sCBase.CurveBorderLeft, sCBase.CurveBorderRight);
			}
			StairStepBaseCollection stairStepBaseCollection = new StairStepBaseCollection();
			for (int i = 0; i <= sCBase.CurveWalkingLine.CntSteps; i++)
			{
				StairStepBase value = stepTemplate.newStep(sCBase, i);
				stairStepBaseCollection.Add(value);
			}
			return stairStepBaseCollection;
		}

		/// <summary>
		/// Outline of the floor opening above the stair. It runs from the first step with too
		/// little headroom to the ends of both borders, or covers the whole stair if every step has
		/// enough. Negative signed area is reversed, so the result's signed area is not negative.
		/// </summary>
		public virtual Poly2 AperturePoly(double roomheight)
		{
			Poly2 poly = null;
			Vector2 distanceOfStep = GetDistanceOfStep(roomheight);
			if (distanceOfStep != null)
			{
				poly = StairStepBase.GetPoly2(0.0, distanceOfStep.x, CurveBorderLeft.Lenght, CurveBorderLeft, distanceOfStep.y, CurveBorderRight.Lenght, CurveBorderRight);
			}
			else
			{
				poly = StairStepBase.GetPoly2(0.0, 0.0, CurveBorderLeft.Lenght, CurveBorderLeft, 0.0, CurveBorderRight.Lenght, CurveBorderRight);
			}
			if (poly == null)
			{
				return null;
			}
			if (poly.SignedArea < 0.0)
			{
				poly.Revert();
			}
			poly.Closed = true;
			return poly;
		}

		/// <summary>
		/// Returns the border distances of the first step where roomheight − ZLevel is under
		/// Headway. Example: room height 2.8 and Headway 2.0 pick the first step above 0.8. The
		/// step index is also used on both borders' Stairs lists; null means no such step.
		/// </summary>
		public virtual Vector2 GetDistanceOfStep(double roomheight)
		{
			int stepIndex = 0;
			IEnumerator enumerator = GetSteps(new StairStepBase(null, 0)).GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					double zLevel = ((StairStepBase)enumerator.Current).ZLevel;
					if (roomheight - zLevel < mProps.Headway)
					{
						return new Vector2(CurveBorderLeft.Stairs[stepIndex].mDistance, CurveBorderRight.Stairs[stepIndex].mDistance);
					}
					stepIndex++;
				}
			}
			finally
			{
				(enumerator as IDisposable)?.Dispose();
			}
			return null;
		}

		/// <summary>
		/// Extends the spline ends, clears mInvolutePts on every step of the curve, and then lets
		/// GetSidePolygon refill them element by element. Elements that give no polygon are left
		/// out.
		/// </summary>
		internal Poly3List GetSidePolygons(bool withSplinePoints, A.StringerSideMode mode, Vector2List spline, StairCurve curve)
		{
			spline = ExtendEnds(spline);
			foreach (StepPoint stepPoint in curve.Stairs)
			{
				stepPoint.mInvolutePts = new Vector3List();
			}
			Poly3List poly3List = new Poly3List();
			foreach (CurveBaseEle curveBaseEle in curve.Elements)
			{
				Poly3 poly = GetSidePolygon(withSplinePoints, mode, spline, curve, curveBaseEle);
				if (poly != null)
				{
					poly3List.Add(poly);
				}
			}
			return poly3List;
		}

		/// <summary>
		/// Moves the first point 100 back and the last point 100 forward along their end
		/// directions, in the list passed in, so the spline covers every cut line. An empty list
		/// gives null.
		/// </summary>
		private Vector2List ExtendEnds(Vector2List points)
		{
			if (points.Count < 1)
			{
				return null;
			}
			Vector2 direction = points[1] - points[0];
			direction.Normalize();
			points[0] = points[0] - direction * 100.0;
			int lastIndex = points.Count - 1;
			direction = points[lastIndex] - points[lastIndex - 1];
			direction.Normalize();
			points[lastIndex] = points[lastIndex] + direction * 100.0;
			return points;
		}

		/// <summary>
		/// Builds one element's side polygon in unrolled coordinates, where x runs along the curve
		/// and y is height. The step profile over the element range is followed by the spline below
		/// it, cut at each tread's x range. The spline pieces are mapped to 3D and also stored on
		/// each step as its involute points, which TryGetTreads later joins. Mode E returns the
		/// closed profile and mode M returns the spline part closed to the cover level; any other
		/// mode gives null.
		/// </summary>
		internal Poly3 GetSidePolygon(bool withSplinePoints, A.StringerSideMode mode, Vector2List spline, StairCurve curve, CurveBaseEle element)
		{
			try
			{
				double minPointDistance = 0.02;
				Poly3 poly = new Poly3();
				double extension = 0.0;
				int skipLast = 1;
				// For an M-type end, the last step is rewritten to follow the previous one, with a
				// going from the slope offset. That going extends the element range, and skipLast
				// 0 keeps the last step.
				if (curve.Elements.IndexOf(element) == curve.Elements.Count - 1 && mCurveEndKind == A.CurveEndKind.M)
				{
					double lastGoing = A.SolidFlight.CalculateSlopeOffset(true, mProps.StepHeight, mProps.Going, mProps.FlightpanelThickness);
					extension = mProps.Going;
					skipLast = 0;
					if (curve.Stairs.Count > 1)
					{
						StepPoint lastStep = curve.Stairs[curve.Stairs.Count - 1];
						StepPoint previousStep = curve.Stairs[curve.Stairs.Count - 2];
						lastStep.mDistance = previousStep.mDistance + previousStep.mGoing;
						lastStep.mGoing = lastGoing;
						extension = lastGoing;
					}
				}
				Vector2 start = new Vector2();
				Vector2 end = new Vector2();
				if (!element.GetPositionXY(element.StartX, ref start))
				{
					return null;
				}
				if (!element.GetPositionXY(element.EndX + extension, ref end))
				{
					return null;
				}
				Matrix34 matrix = Matrix34.Translation(0.0 - element.StartX, 0.0, 0.0) * Matrix34.RotationX(0.0, -1.0) * Matrix34.FromTwoPoints(new Vector3(start), new Vector3(end));
				Line2 startLine = new Line2(element.StartX, 0.0, element.StartX, 1.0);
				Line2 endLine = new Line2(element.EndX + extension, 0.0, element.EndX + extension, 1.0);
				int firstStep = 0;
				int profileCount = 0;
				int lastIndex = 0;
				Vector2 pt = new Vector2(element.StartX, curve.Stairs[0].Z);
				// Finds the first step whose tread ends past the element start; the profile begins
				// there at StartX.
				for (int i = 0; i < curve.Stairs.Count - 1; i++)
				{
					StepPoint stepPoint = curve.Stairs[i];
					if (stepPoint.mDistance + stepPoint.mGoing > startLine.p1.x - 1E-06)
					{
						firstStep = i;
						pt.x = startLine.p1.x;
						pt.y = stepPoint.Z;
						break;
					}
				}
				poly.Points.Add(new Vector3(pt.x, pt.y, 0.0, curve.Stairs[firstStep]));
				for (int j = firstStep; j < curve.Stairs.Count - skipLast; j++)
				{
					StepPoint stepPoint2 = curve.Stairs[j];
					double stepEnd = stepPoint2.mDistance + stepPoint2.mGoing;
					if (skipLast == 0 && stepPoint2.mGoing < 1E-07)
					{
						stepEnd += extension;
					}
					// A tread that runs past the end line is cut at it, and the profile stops.
					if (stepEnd > endLine.p1.x + 1E-06)
					{
						if (endLine.p1.x > stepPoint2.mDistance + 1E-06)
						{
							poly.Points.Add(new Vector3(stepPoint2.mDistance, stepPoint2.mKoord.z, 0.0, stepPoint2));
							poly.Points.Add(new Vector3(endLine.p1.x, stepPoint2.mKoord.z, 0.0));
						}
						break;
					}
					if (j > firstStep)
					{
						poly.Points.Add(new Vector3(stepPoint2.mDistance, stepPoint2.mKoord.z, 0.0, stepPoint2));
					}
					if (startLine.p1.x < stepEnd - 1E-06)
					{
						poly.Points.Add(new Vector3(stepEnd, stepPoint2.mKoord.z, 0.0, stepPoint2));
					}
				}
				// Each profile point tagged with a step, and followed by a point further along x,
				// gives a tread line for that step.
				StepLineCollection stepLines = new StepLineCollection();
				for (int k = 0; k < poly.Points.Count - 1; k++)
				{
					Vector3 lineStart = poly.Points[k];
					if (lineStart.Tag != null)
					{
						Vector3 lineEnd = poly.Points[k + 1];
						if (lineEnd.x - lineStart.x > 1E-05)
						{
							stepLines.Add(new StepLine(new Line2(lineStart.x, lineStart.y, lineEnd.x, lineEnd.y), lineStart.Tag as StepPoint));
						}
					}
				}
				int segmentStart = 0;
				// Finds the spline segment that contains StartX to start the cuts from.
				for (int l = 1; l < spline.Count; l++)
				{
					if (spline[l].x - 1E-06 > element.StartX)
					{
						segmentStart = l - 1;
						break;
					}
				}
				int segmentEnd = segmentStart + 1;
				Vector3List involutePoints = new Vector3List();
				// For each tread, the spline is cut at the tread's start and end x. Where a
				// vertical cut misses the segment, the segment end point is used instead.
				for (int m = 0; m < stepLines.Count; m++)
				{
					Vector2List points = new Vector2List();
					StepLine stepLine = stepLines[m];
					double lineEndX = stepLine.Line.p2.x;
					Line2 cutStart = new Line2(stepLine.Line.p1.x, 0.0, stepLine.Line.p1.x, 1.0);
					Line2 cutEnd = new Line2(stepLine.Line.p2.x, 0.0, stepLine.Line.p2.x, 1.0);
					Vector2 segmentP1 = spline[segmentStart];
					Vector2 segmentP2 = spline[segmentStart + 1];
					Vector2 cutPoint = StairCurve.IntersectLine(new Line2(segmentP1, segmentP2), cutStart, 1E-12);
					if (cutPoint != null)
					{
						cutPoint.Tag = stepLine.Step;
						points.Add(cutPoint);
					}
					else
					{
						segmentP1.Tag = stepLine.Step;
						points.Add(segmentP1);
					}
					for (int n = segmentStart + 1; n < spline.Count - 1; n++)
					{
						if (spline[n].x + 1E-06 > lineEndX)
						{
							segmentEnd = n;
							break;
						}
					}
					// With withSplinePoints, inner spline points are kept at least 0.02 apart in
					// x.
					double nextX = points[0].x + minPointDistance;
					if (withSplinePoints)
					{
						for (int o = segmentStart + 1; o < segmentEnd; o++)
						{
							if (spline[o].x > nextX)
							{
								points.Add(spline[o]);
								nextX = spline[o].x + minPointDistance;
							}
						}
					}
					segmentP1 = spline[segmentEnd - 1];
					segmentP2 = spline[segmentEnd];
					Vector2 cutPoint2 = StairCurve.IntersectLine(new Line2(segmentP1, segmentP2), cutEnd, 1E-12);
					if (cutPoint2 != null)
					{
						cutPoint2.Tag = stepLine.Step;
						points.Add(cutPoint2);
					}
					else
					{
						segmentP2.Tag = stepLine.Step;
						points.Add(segmentP2);
					}
					// The next tread searches onwards from the segment before this one's end,
					// since neighbouring treads share that segment.
					segmentStart = segmentEnd - 1;
					Vector3List mappedPoints = new Vector3List();
					foreach (Vector2 point in points)
					{
						Vector3 mapped = matrix.MultPoint(point.x, point.y, 0.0);
						mapped.Tag = point.Tag;
						mappedPoints.Add(mapped);
					}
					// The last point of each tread is left out except for the final tread, so
					// shared joint points appear once.
					for (int q = 0; q < mappedPoints.Count - 1; q++)
					{
						involutePoints.Add(mappedPoints[q]);
					}
					if (m == stepLines.Count - 1)
					{
						involutePoints.Add(mappedPoints[mappedPoints.Count - 1]);
					}
					// A step seen for the first time takes every point; a step continued from the
					// previous element skips the first point, which repeats its last one.
					if (stepLine.Step.mInvolutePts.Count == 0)
					{
						foreach (Vector3 mappedPoint in mappedPoints)
						{
							stepLine.Step.mInvolutePts.Add(mappedPoint);
						}
						continue;
					}
					for (int r = 1; r < mappedPoints.Count; r++)
					{
						stepLine.Step.mInvolutePts.Add(mappedPoints[r]);
					}
				}
				// profileCount marks where the involute points start once they are appended after
				// the mapped profile.
				profileCount = poly.Points.Count;
				Poly3 transformedPoly = new Poly3();
				foreach (Vector3 profilePoint in poly.Points)
				{
					Vector3 transformed = matrix.MultPoint(profilePoint);
					transformed.Tag = profilePoint.Tag;
					transformedPoly.Points.Add(transformed);
				}
				poly = transformedPoly;
				Vector2List tagList = new Vector2List();
				int lastInvolute = involutePoints.Count - 1;
				// Involute points are appended in reverse so that the polygon closes back toward
				// its start.
				for (int s = lastInvolute; s >= 0; s--)
				{
					if (s == lastInvolute)
					{
						poly.Points.Add(new Vector3(involutePoints[s].x, involutePoints[s].y, involutePoints[s].z, tagList));
					}
					else
					{
						poly.Points.Add(new Vector3(involutePoints[s].x, involutePoints[s].y, involutePoints[s].z, null));
					}
				}
				lastIndex = poly.Points.Count - 1;
				if (mode == A.StringerSideMode.E)
				{
					poly.RemoveDuplicates();
					if (poly.Points.Count < 3)
					{
						return null;
					}
					return poly;
				}
				if (mode == A.StringerSideMode.M)
				{
					Poly3 result = new Poly3();
					Poly3 involutePoly = new Poly3();
					for (int t = profileCount; t <= lastIndex; t++)
					{
						involutePoly.Points.Add(poly.Points[t]);
					}
					involutePoly.RemoveDuplicates();
					foreach (Vector3 closedPoint in CloseInvolutePoly(curve, element, involutePoly).Points)
					{
						result.Points.Add(closedPoint);
					}
					return result;
				}
			}
			catch (Exception x)
			{
				Logging.Log(this, A.PP.L(52370), x, LoggingType.Error);
				return null;
			}
			return null;
		}

		/// <summary>
		/// Adds two points at the cover level, below the last and first involute points, to close
		/// the polygon. The cover level is fixed on the first call: below the stair it is z −
		/// mAddHeight, and above it is z + mAddHeight + StairHeight. Example: z 0.2, addHeight 0.1
		/// and height 2.8 give 3.1 above.
		/// </summary>
		private Poly3 CloseInvolutePoly(StairCurve curve, CurveBaseEle element, Poly3 involutePoly)
		{
			Poly3 poly = new Poly3();
			poly.Points.AddRange(involutePoly.Points);
			int index = involutePoly.Points.Count - 1;
			if (mCoverZPending)
			{
				if (!mAboveStair)
				{
					mCoverZ = involutePoly.Points[index].z - mAddHeight;
				}
				else
				{
					mCoverZ = involutePoly.Points[index].z + mAddHeight + mProps.StairHeight;
				}
				mCoverZPending = false;
			}
			Vector3 point = new Vector3(involutePoly.Points[index].x, involutePoly.Points[index].y, mCoverZ);
			poly.Points.Add(point);
			Vector3 point2 = new Vector3(involutePoly.Points[0].x, involutePoly.Points[0].y, mCoverZ);
			poly.Points.Add(point2);
			return poly;
		}

		/// <summary>
		/// Builds tread surfaces between matching left and right steps. Each step's left involute
		/// points run forward and its right ones backward. The outline is tessellated into
		/// triangles whose corners take their z back from the involute points. Outlines keep only
		/// step-tagged points, flattened to the left step's z. Steps with fewer than 3 points or
		/// null entries are skipped; true means at least one triangle.
		/// </summary>
		internal bool TryGetTreads(StairCurve left, StairCurve right, out Poly3List treads, out Poly3List outlines)
		{
			treads = new Poly3List();
			outlines = new Poly3List();
			try
			{
				StepPointCollection stairs = left.Stairs;
				StepPointCollection stairs2 = right.Stairs;
				for (int i = 0; i < stairs.Count; i++)
				{
					StepPoint stepPoint = stairs[i];
					if (stepPoint == null)
					{
						continue;
					}
					// The same index is used on both curves' Stairs lists; an index error is
					// caught and gives false.
					StepPoint stepPoint2 = stairs2[i];
					if (stepPoint2 == null)
					{
						continue;
					}
					Poly3 poly = new Poly3();
					foreach (Vector3 mInvolutePt in stepPoint.mInvolutePts)
					{
						poly.Points.Add(new Vector3(mInvolutePt.x, mInvolutePt.y, mInvolutePt.z));
					}
					for (int j = stepPoint2.mInvolutePts.Count - 1; j >= 0; j--)
					{
						poly.Points.Add(new Vector3(stepPoint2.mInvolutePts[j].x, stepPoint2.mInvolutePts[j].y, stepPoint2.mInvolutePts[j].z));
					}
					int count = poly.Points.Count;
					if (count < 3)
					{
						continue;
					}
					poly.RemoveDuplicates();
					// Points dropped by RemoveDuplicates are only reported through a trace
					// message.
					if (count != poly.Points.Count)
					{
						Trace.WriteLine(A.PP.L(52397));
					}
					foreach (Triangle3 triangle in Tesselator.Tesselate(poly))
					{
						Poly3 trianglePoly = new Poly3();
						trianglePoly.Points.Add(GetInvolutePoint(triangle.p1, stepPoint, stepPoint2));
						trianglePoly.Points.Add(GetInvolutePoint(triangle.p2, stepPoint, stepPoint2));
						trianglePoly.Points.Add(GetInvolutePoint(triangle.p3, stepPoint, stepPoint2));
						treads.Add(trianglePoly);
					}
					Poly3 outline = new Poly3();
					foreach (Vector3 mInvolutePt2 in stepPoint.mInvolutePts)
					{
						if (mInvolutePt2.Tag is StepPoint)
						{
							outline.Points.Add(new Vector3(mInvolutePt2.x, mInvolutePt2.y, stepPoint.mKoord.z));
						}
					}
					for (int k = stepPoint2.mInvolutePts.Count - 1; k >= 0; k--)
					{
						if (stepPoint2.mInvolutePts[k].Tag is StepPoint)
						{
							outline.Points.Add(new Vector3(stepPoint2.mInvolutePts[k].x, stepPoint2.mInvolutePts[k].y, stepPoint.mKoord.z));
						}
					}
					outlines.Add(outline);
				}
				return treads.Count > 0;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Returns the tread triangles, or null when none were built.
		/// </summary>
		internal Poly3List GetTreadSurfaces(StairCurve left, StairCurve right)
		{
			if (!TryGetTreads(left, right, out var treads, out var _))
			{
				return null;
			}
			return treads;
		}

		/// <summary>
		/// Matches a point to an involute point of the step by XY within 1E-06 and takes that
		/// point's z.
		/// </summary>
		private Vector3 FindInvolutePoint(Vector3 point, StepPoint stepPoint)
		{
			foreach (Vector3 mInvolutePt in stepPoint.mInvolutePts)
			{
				double dx = point.x - mInvolutePt.x;
				double dy = point.y - mInvolutePt.y;
				if (dx * dx + dy * dy < 1E-12)
				{
					return new Vector3(point.x, point.y, mInvolutePt.z);
				}
			}
			return null;
		}

		/// <summary>
		/// Looks up the left step first and then the right; an unmatched point gets z −1.
		/// </summary>
		private Vector3 GetInvolutePoint(Vector3 point, StepPoint leftStep, StepPoint rightStep)
		{
			Vector3 vector = FindInvolutePoint(point, leftStep);
			if (vector != null)
			{
				return vector;
			}
			vector = FindInvolutePoint(point, rightStep);
			if (vector != null)
			{
				return vector;
			}
			return new Vector3(point.x, point.y, -1.0);
		}

		/// <summary>
		/// Builds a closed solid for the stair's volume: side faces along both borders, tread
		/// faces, start and end faces, and a cover face at the cover level. It lies below the
		/// stair, or above it when aboveStair is set. The result is lowered by StepThickness.
		/// tPoints is always null. Errors are rethrown as BaseArgumentException.
		/// </summary>
		public virtual Solid ReplacementSolid(double offset, double addHeight, bool aboveStair, out SolidCollList tPoints)
		{
			tPoints = null;
			try
			{
				Solid solid = new Solid();
				// These fields must be set before GetSidePolygons, because CloseInvolutePoly reads
				// them there.
				mAboveStair = aboveStair;
				mAddHeight = addHeight;
				Poly3List faces = new Poly3List();
				double splineOffset = offset;
				Vector2List splineLeft = CurveBorderLeft.CreateSpline(splineOffset, top: false);
				Vector2List splineRight = CurveBorderRight.CreateSpline(splineOffset, top: false);
				Poly3List sidesLeft = GetSidePolygons(false, A.StringerSideMode.M, splineLeft, CurveBorderLeft);
				Poly3List sidesRight = GetSidePolygons(false, A.StringerSideMode.M, splineRight, CurveBorderRight);
				// The order matters. The start face stores mFaceHeight for the end face, and the
				// end face stores the end points for the cover face added last.
				faces.Add(CreateStartFace(sidesLeft, sidesRight, aboveStair, addHeight));
				faces.Add(CreateEndFace(sidesLeft, sidesRight, aboveStair, addHeight));
				// Left sides are reversed below the stair and right sides above it, as are the
				// treads below it, matching the start, end and cover faces.
				foreach (Poly3 poly in sidesLeft)
				{
					poly.Closed = true;
					if (!aboveStair)
					{
						poly.Revert();
					}
					faces.Add(poly);
				}
				foreach (Poly3 poly2 in sidesRight)
				{
					poly2.Closed = true;
					if (aboveStair)
					{
						poly2.Revert();
					}
					faces.Add(poly2);
				}
				foreach (Poly3 poly3 in GetTreadSurfaces(CurveBorderLeft, CurveBorderRight))
				{
					if (!aboveStair)
					{
						poly3.Revert();
					}
					faces.Add(poly3);
				}
				faces.Add(CreateCoverFace());
				// A scale of 1.0 only copies each point into new face polygons.
				double scale = 1.0;
				Poly3List scaledFaces = new Poly3List();
				foreach (Poly3 face in faces)
				{
					Poly3 scaledFace = new Poly3();
					foreach (Vector3 point in face.Points)
					{
						scaledFace.Points.Add(point * scale);
					}
					scaledFaces.Add(scaledFace);
				}
				faces = scaledFaces;
				solid.Construct(faces);
				solid.Translate(0.0, 0.0, 0.0 - mProps.StepThickness);
				return solid;
			}
			catch
			{
				throw new BaseArgumentException(ResourceHelper.GetString(A.PP.L(10402)));
			}
		}

		/// <summary>
		/// Finds points shared by fewer than two points of other polygons. Each point's Tag is
		/// replaced by a list, points of other polygons within 1E-06 are gathered into the first
		/// point seen, and gathered points lose their Tag. Clones of points with fewer than two
		/// partners are returned, or null when there are none.
		/// </summary>
		private Vector3List GetOpenEdgePoints(Poly3List polygons)
		{
			Vector3List vector3List = new Vector3List();
			foreach (Poly3 poly in polygons)
			{
				foreach (Vector3 point in poly.Points)
				{
					point.Tag = new Vector3List();
				}
			}
			foreach (Poly3 poly2 in polygons)
			{
				foreach (Vector3 point2 in poly2.Points)
				{
					if (point2.Tag == null)
					{
						continue;
					}
					foreach (Poly3 other in polygons)
					{
						if (poly2.Equals(other))
						{
							continue;
						}
						foreach (Vector3 otherPoint in other.Points)
						{
							if (otherPoint.Tag != null && point2.GetDistanceTo(otherPoint) < 1E-06)
							{
								(point2.Tag as Vector3List).Add(otherPoint);
								otherPoint.Tag = null;
							}
						}
					}
				}
			}
			foreach (Poly3 poly3 in polygons)
			{
				foreach (Vector3 point3 in poly3.Points)
				{
					if (point3.Tag != null)
					{
						Vector3List shared = point3.Tag as Vector3List;
						if (shared != null && shared.Count < 2)
						{
							vector3List.Add((Vector3)point3.Clone());
						}
					}
				}
			}
			if (vector3List.Count < 1)
			{
				return null;
			}
			return vector3List;
		}

		/// <summary>
		/// Quad closing the stair start between the first left and right side polygons. In mode M
		/// polygons, Count − 3 is the involute point at the element start and Count − 2 its point
		/// at cover level. mFaceHeight is set to the right inner z minus addHeight, or plus
		/// addHeight + StairHeight above the stair. Any error gives null.
		/// </summary>
		private Poly3 CreateStartFace(Poly3List sidesLeft, Poly3List sidesRight, bool aboveStair, double addHeight)
		{
			try
			{
				Poly3 poly = new Poly3();
				int leftOuterIndex = sidesLeft[0].Points.Count - 2;
				int leftInnerIndex = sidesLeft[0].Points.Count - 3;
				int rightOuterIndex = sidesRight[0].Points.Count - 2;
				int rightInnerIndex = sidesRight[0].Points.Count - 3;
				Vector3 leftOuter = sidesLeft[0].Points[leftOuterIndex];
				Vector3 leftInner = sidesLeft[0].Points[leftInnerIndex];
				Vector3 rightOuter = sidesRight[0].Points[rightOuterIndex];
				Vector3 rightInner = sidesRight[0].Points[rightInnerIndex];
				Vector3 shifted;
				if (aboveStair)
				{
					addHeight += mProps.StairHeight;
					shifted = new Vector3(rightInner.x, rightInner.y, rightInner.z + addHeight);
				}
				else
				{
					shifted = new Vector3(rightInner.x, rightInner.y, rightInner.z - addHeight);
				}
				mFaceHeight = shifted.z;
				poly.Points.Add(leftInner);
				poly.Points.Add(rightInner);
				poly.Points.Add(rightOuter);
				poly.Points.Add(leftOuter);
				poly.Closed = true;
				if (!aboveStair)
				{
					poly.Revert();
				}
				return poly;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Quad closing the stair end between the last side polygons' first point and last point
		/// (the cover point under the first involute point). The shifted corners always end at the
		/// z stored by the start face. Example above the stair: rightFirst.z 2.6, addHeight 0.3 and
		/// start height 3.1 give mFaceHeight −0.2, addHeight 0.5 and z 3.1. Only their XY is used
		/// by the cover.
		/// </summary>
		private Poly3 CreateEndFace(Poly3List sidesLeft, Poly3List sidesRight, bool aboveStair, double addHeight)
		{
			Poly3 poly = new Poly3();
			int lastLeft = sidesLeft.Count - 1;
			int lastRight = sidesRight.Count - 1;
			int lastLeftPoint = sidesLeft[lastLeft].Points.Count - 1;
			int lastRightPoint = sidesRight[lastRight].Points.Count - 1;
			Vector3 leftLast = sidesLeft[lastLeft].Points[lastLeftPoint];
			Vector3 leftFirst = sidesLeft[lastLeft].Points[0];
			Vector3 rightLast = sidesRight[lastRight].Points[lastRightPoint];
			Vector3 rightFirst = sidesRight[lastRight].Points[0];
			Vector3 rightShifted;
			Vector3 leftShifted;
			if (aboveStair)
			{
				mFaceHeight = rightFirst.z + addHeight - mFaceHeight;
				addHeight -= mFaceHeight;
				rightShifted = new Vector3(rightFirst.x, rightFirst.y, rightFirst.z + addHeight);
				leftShifted = new Vector3(leftFirst.x, leftFirst.y, leftFirst.z + addHeight);
			}
			else
			{
				addHeight += mProps.StairHeight;
				mFaceHeight = rightFirst.z - addHeight - mFaceHeight;
				addHeight += mFaceHeight;
				rightShifted = new Vector3(rightFirst.x, rightFirst.y, rightFirst.z - addHeight);
				leftShifted = new Vector3(leftFirst.x, leftFirst.y, leftFirst.z - addHeight);
			}
			mEndHeightOffset = mFaceHeight;
			mEndLeftPoint = leftShifted;
			mEndRightPoint = rightShifted;
			poly.Points.Add(leftFirst);
			poly.Points.Add(rightFirst);
			poly.Points.Add(rightLast);
			poly.Points.Add(leftLast);
			poly.Closed = true;
			if (aboveStair)
			{
				poly.Revert();
			}
			return poly;
		}

		/// <summary>
		/// Cover ring at mCoverZ: the left border's points with the last one moved to the end-left
		/// corner, followed by the right border's points in reverse with its last one moved to the
		/// end-right corner. It is reversed above the stair.
		/// </summary>
		private Poly3 CreateCoverFace()
		{
			Vector3 vector = mEndLeftPoint;
			Poly2 poly = new Poly2();
			poly.Points.AddRange(CurveBorderLeft.GetPointsXY().Points);
			poly.Points[poly.PointCount - 1].x = vector.x;
			poly.Points[poly.PointCount - 1].y = vector.y;
			vector = mEndRightPoint;
			Poly2 poly2 = new Poly2();
			poly2.Points.AddRange(CurveBorderRight.GetPointsXY().Points);
			poly2.Points[poly2.PointCount - 1].x = vector.x;
			poly2.Points[poly2.PointCount - 1].y = vector.y;
			for (int i = poly2.Points.Count - 1; i >= 0; i--)
			{
				poly.Points.Add(poly2.Points[i]);
			}
			Poly3 poly3 = new Poly3(poly, mCoverZ);
			if (mAboveStair)
			{
				poly3.Revert();
			}
			return poly3;
		}

		/// <summary>
		/// Typed wrapper over CollectionBase; the indexer casts each item to StepLine.
		/// </summary>
		internal class StepLineCollection : System.Collections.CollectionBase
		{
			public StepLine this[int index]
			{
				get
				{
					return (StepLine)base.List[index];
				}
				set
				{
					base.List[index] = value;
				}
			}

			public int Add(StepLine stepLine)
			{
				return base.List.Add(stepLine);
			}

			public void AddRange(StepLineCollection stepLines)
			{
				foreach (StepLine stepLine in stepLines)
				{
					base.List.Add(stepLine);
				}
			}
		}

		/// <summary>
		/// A tread line in unrolled side coordinates, paired with the step it belongs to;
		/// GetSidePolygon cuts the spline over its x range.
		/// </summary>
		internal class StepLine
		{
			public StepPoint Step;

			public Line2 Line = new Line2();

			public Vector3List Points = new Vector3List();

			public StepLine(Line2 line, StepPoint step)
			{
				Line = line;
				Step = step;
			}
		}
	}
}
