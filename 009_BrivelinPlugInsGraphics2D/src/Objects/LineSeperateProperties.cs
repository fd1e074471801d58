/*
 * Splits a set of lines wherever they cross a set of cutting lines or guides, and keeps each cut
 * line's pieces together with the original. CutLines calls SeperateLines, which builds a ray for
 * every line and every cutter and then passes each line with its ray to SeperateLine. SeperateLine
 * collects the crossing points, sorts them along the line, merges near duplicates, adds the line's
 * own ends and clones the line once per piece. Results go to ObjectsBuffer, which is rebuilt on
 * every call. The copy constructor clones the line list and shares the cutters.
 */
#define DEBUG_MONITOR

using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Guides;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;

using Brivelin.CyCore.Collections;

namespace Brivelin.PlugIns.Graphics2D.Objects
{
	/// <summary>
	/// Container class for separated line properties.
	/// </summary>
	public class SeperatedLine
	{
		/// <summary>
		/// The pieces in ascending order along the original line; CutObjects treats entry 0 as the
		/// piece that takes the original's place.
		/// </summary>
		public List<BaseLine> theNewElements;
		/// <summary>
		/// The line that was cut; each piece is a clone of it with new end points.
		/// </summary>
		public BaseLine theSeperatedElement;

		public SeperatedLine(List<BaseLine> theNewElements, BaseLine theSeperatedElement)
		{
			this.theNewElements = theNewElements;
			this.theSeperatedElement = theSeperatedElement;
		}
	}

	// **************************************************************
	/// <summary>
	/// Line separation properties.
	/// </summary>
	public class LineSeperateProperties : AECProperties
	{
		/// <summary>
		/// Lines to be cut; SeperateLines reads them by index alongside the rays built from them,
		/// so every entry must be a BaseLine.
		/// </summary>
		private BaseObjectCollList lines;
		/// <summary>
		/// Results of the last SeperateLines call, one entry per line that had at least one
		/// crossing.
		/// </summary>
		private List<SeperatedLine> objBuffer;
		/// <summary>
		/// Cutting objects; only BaseLine and BGuide3D entries are used, and any other type is
		/// skipped.
		/// </summary>
		private BaseObjectCollList seperatingObjs;

		#region Ctor

		// **********************************************************
		/// <summary>
		/// Creates an instance of LineSeperateProperties;
		/// </summary>
		public LineSeperateProperties() : base(typeof(LineSeperateProperties), 0)
		{}
		// **********************************************************
		/// <summary>
		/// Creates an instance of LineSeperateProperties;
		/// </summary>
		public LineSeperateProperties(Type baseObjTyp) : base(baseObjTyp, 0)
		{}
		// **********************************************************
		/// <summary>
		/// Creates an instance of LineSeperateProperties;
		/// </summary>
		public LineSeperateProperties(BaseObjectCollList selectedObjects, BaseObjectCollList seperatingObjects) : base(typeof(LineSeperateProperties), 0)
		{
			lines = selectedObjects;
			seperatingObjs = seperatingObjects;
		}

		// **********************************************************
		/// <summary>
		/// Copy constructor
		/// </summary>
		public LineSeperateProperties(LineSeperateProperties source) : base(source)
		{
			if (source.lines != null)
			{
				// The line list is cloned, while the cutting objects are shared with the source
				// and the result buffer is not carried over.
				lines = source.lines.Clone() as BaseObjectCollList;
			}
			if (source.seperatingObjs != null)
			{
				seperatingObjs = source.seperatingObjs;
			}
		}
		// **********************************************************
		/// <summary>
		/// Constructor for serialization.
		/// </summary>
		protected LineSeperateProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{}
		#endregion

			/// <summary>
			/// Cuts one line: seperatingLine is the ray built from theLine and SeperatingLines
			/// holds the cutter rays. A cutter counts when its line meets theLine's line and the
			/// meeting point lies on the cutter's own segment within epsilon.
			/// </summary>
			private void SeperateLine(BaseLine theLine, RayXYZ seperatingLine, ArrayList SeperatingLines)
			{
				try
				{
					if (theLine == (BaseLine)(null))
						return;

					if ((seperatingLine == (RayXYZ)(null)) || (SeperatingLines == (ArrayList)(null)))
						return;

					// Tolerance for the on-segment test and for merging cut points that lie close
					// together along the line.
					double epsilon = 0.1e-3;

					ArrayList SeperationPoints = new ArrayList();

					IEnumerator SeperatingLinesEnum = SeperatingLines.GetEnumerator();

					while (SeperatingLinesEnum.MoveNext())
					{
						RayXYZ checkmeRay = (RayXYZ)(SeperatingLinesEnum.Current);

						if (RayXYZ.InterSectionTwoLines(seperatingLine, checkmeRay, (double)(1e99)) != (Vector3)(null))
						{
							Vector3 sepPoint = RayXYZ.InterSectionTwoRays(seperatingLine, checkmeRay);

							if (sepPoint != (Vector3)(null))
							{
								if (Vector3.OnLineSegment(sepPoint, checkmeRay.P1, checkmeRay.P2, epsilon))
								{
									// lambdaPrime is the point's position along theLine; it is
									// compared below with 0 and with Dir.Length, so it is measured
									// in length units from the start point.
									SeperationPoints.Add(new PlumbAngle(sepPoint, checkmeRay, RayXYZ.GetLambdaPlumb(seperatingLine, sepPoint)));
								}
							}
						}
					}

					// A line crossed by nothing gets no buffer entry.
					if (SeperationPoints.Count < 1)
						return;

					int N, el, i;
					N = SeperationPoints.Count;

					// Shell sort:
					for (i = N / 2; i > 0; i /= 2)
					{
						for (el = i; el < N; el++)
						{
							int j = el - i;

							// Sorts ascending by lambdaPrime. A swap copies the values between the
							// two existing objects, so dummy2 must be an independent copy taken
							// before dummy is overwritten.
							while (j >= 0 && ((PlumbAngle)(SeperationPoints[j])).lambdaPrime > ((PlumbAngle)(SeperationPoints[j + i])).lambdaPrime)
							{
								// Swap
								PlumbAngle dummy = SeperationPoints[j] as PlumbAngle;
								PlumbAngle other = SeperationPoints[j + i] as PlumbAngle;

								PlumbAngle dummy2 = (new PlumbAngle(dummy));

								dummy.CopyValuesFrom(other);
								other.CopyValuesFrom(dummy2);

								j -= i;
							}
						}
					}

					// Drops near duplicates: a point is kept only if it lies more than epsilon
					// past the last kept one, so 3.0, 3.00005 and 7.0 give 3.0 and 7.0.
					ArrayList unique = new ArrayList();

					unique.Add(SeperationPoints[0]);
					el = 1;

					int j2 = 0;

					while (el < SeperationPoints.Count)
					{
						PlumbAngle cur = unique[j2] as PlumbAngle;
						PlumbAngle check = SeperationPoints[el] as PlumbAngle;

						if (check.lambdaPrime > (cur.lambdaPrime + epsilon))
						{
							unique.Add(check);
							j2++;
						}

						el++;
					}

					SeperationPoints.Clear();

					// Overlaps?
					// ---
					if (((PlumbAngle)(unique[0])).lambdaPrime > epsilon)
					{
						// When the first cut is not at the start, the start point (lambda 0, no
						// cutter) is added as the first bound.
						SeperationPoints.Add(new PlumbAngle(seperatingLine.Org, null, 0));
					}
					// ---

					foreach (PlumbAngle current in unique)
					{
						SeperationPoints.Add(current);
					}

					el = (SeperationPoints.Count - 1);

					// Overlaps?
					// --- 
					if (((PlumbAngle)(SeperationPoints[el])).lambdaPrime < (seperatingLine.Dir.Length - epsilon))
					{
						// Likewise, the end point (lambda Dir.Length) closes the last piece unless
						// a cut already lies there.
						SeperationPoints.Add(new PlumbAngle(seperatingLine.End, null, seperatingLine.Dir.Length));
					}
					// ---

					ArrayList linefactors = new ArrayList();

					// Each consecutive pair of bounds becomes one piece. A line of length 10 cut
					// at 3 and 7 gives bounds 0, 3, 7 and 10 and pieces 0–3, 3–7 and 7–10, while a
					// single cut at 0 gives bounds 0 and 10 and one piece.
					for (el = 0; el < (SeperationPoints.Count - 1); el++)
					{
						linefactors.Add(new CutRayHelper(SeperationPoints[el] as PlumbAngle, SeperationPoints[el + 1] as PlumbAngle));
					}

					List<BaseLine> seperated = new List<BaseLine>();

					IEnumerator linesEnum = linefactors.GetEnumerator();

					while (linesEnum.MoveNext())
					{
						CutRayHelper current = (CutRayHelper)(linesEnum.Current);

						// Cloning keeps the original's other attributes; only the end points are
						// replaced.
						BaseLine newLine = theLine.Clone() as BaseLine;

						if (newLine != (BaseLine)(null))
						{
							newLine.StartPoint = current.one.point;
							newLine.EndPoint = current.two.point;
							seperated.Add(newLine);
						}
					}

					objBuffer.Add(new SeperatedLine(seperated, theLine));
				}
				catch(Exception ex)
				{
					// The buffer entry is added only as the last step, so a failure leaves this
					// line without an entry while the other lines are still cut.
					Logging.Log(null, ex.StackTrace, LoggingType.Warning);
				}
			}
			// ***************************************************
			public void SeperateLines()
			{
				// The buffer is replaced at the start, so results from an earlier call never
				// remain.
				objBuffer = new List<SeperatedLine>();

				try
				{
					ArrayList cuttingLines = new ArrayList();
					ArrayList seperatingLines = new ArrayList();

					IIBaseObjectEnumerator objEnumerator = lines.GetEnumerator();

					while (objEnumerator.MoveNext())
					{
						// The cast throws for an entry that is not a line; the outer catch then
						// logs it and ends the whole pass.
						BaseLine theObj = (BaseLine)(objEnumerator.Current);

						RayXYZ lineOrg = new RayXYZ(true, theObj.StartPoint, theObj.EndPoint, theObj);

						cuttingLines.Add(lineOrg);
					}


					objEnumerator = seperatingObjs.GetEnumerator();

					while (objEnumerator.MoveNext())
					{
						BaseObject obj = (BaseObject)(objEnumerator.Current);

						if (obj is BaseLine)
						{
							BaseLine newLine = obj as BaseLine;

							RayXYZ line = new RayXYZ(true, newLine.StartPoint, newLine.EndPoint, newLine);

							seperatingLines.Add(line);
						}
						else if (obj is BGuide3D)
						{
							BGuide3D newLine = obj as BGuide3D;

							// Add a guide as line type:
							RayXYZ line = new RayXYZ(true, newLine.P1, newLine.P2);

							// We may add some info to this line, extending it with two demi-lines, whose endless setting can be recovered:
							if (newLine.Endless)
							{
								// An endless guide is stretched 1e3 units past each end along its
								// direction, so it can also cut lines that lie beyond its stored
								// points.
								Vector3 normalized = Vector3.Normalize(line.Dir);

								Vector3 sout1 = line.Org - normalized * 1e3;
								Vector3 sout2 = line.End + normalized * 1e3;

								line = new RayXYZ(true, sout1, sout2, newLine);
							}

							seperatingLines.Add(line);
						}
					}

					int cuttingObject = 0;

					while (cuttingObject < cuttingLines.Count)
					{
						// lines and cuttingLines are indexed together; this works because
						// cuttingLines was filled from lines in enumeration order.
						SeperateLine(lines[cuttingObject] as BaseLine, cuttingLines[cuttingObject] as RayXYZ, seperatingLines);

						cuttingObject++;
					}

				}
				catch (Exception ex)
				{
					Logging.Log(null, ex.StackTrace, LoggingType.Warning);
				}
			}
			// ***************************************************
			public void CutLines()
			{
				// Fills ObjectsBuffer, which CutObjects reads right after this call.
				SeperateLines();
			}
			// *************************************************
			static private void CopyValues(LineSeperateProperties dest, LineSeperateProperties src)
			{
				// The new buffer list holds the same SeperatedLine entries, the cutting objects
				// are shared, and the line list is not copied here.
				dest.objBuffer = src.objBuffer != null ? new List<SeperatedLine>(src.objBuffer) : null;

				dest.seperatingObjs = src.seperatingObjs;
			}

			// *************************************************
			/// <summary>
			/// This method copies the current values into the given destination data class.
			/// </summary>
			/// <param name="destination">CyDialogData we want the values copied in</param>
			public override void CopyValuesTo(CyDialogData destination)
			{
				if (destination == null)
				{
					throw (new BaseArgumentNullException("destination"));
				}

				// Copying onto itself does nothing, while a target that is not a
				// LineSeperateProperties throws.
				if (ReferenceEquals(destination, this))
					return;

				LineSeperateProperties change = destination as LineSeperateProperties;

				if (change == null)
				{
					throw (new BaseArgumentException("Invalid data type.", "destination"));
				}

				base.CopyValuesTo(destination);

				LineSeperateProperties.CopyValues(change, this);
			}

			// ********************************************************
			/// <summary>
			/// This method copies the values from another LineSeperateProperties.
			/// </summary>
			/// <param name="source">source of type LineSeperateProperties.</param>
			public override void CopyValuesFrom(CyDialogData source)
			{
				if (source == null)
				{
					throw (new BaseArgumentNullException("source"));
				}

				if (ReferenceEquals(source, this))
					return;

				LineSeperateProperties change = source as LineSeperateProperties;

				if (change == null)
				{
					throw (new BaseArgumentException("Invalid data type.", "source"));
				}
				base.CopyValuesFrom(source);

				LineSeperateProperties.CopyValues(this, change);
			}

			#region Accessors
			/// <summary>
			/// The lines to be cut.
			/// </summary>
			public BaseObjectCollList Objects
			{
				get
				{
					return lines;
				}
				set
				{
					lines = value;
				}
			}

			/// <summary>
			/// Filled by CutLines; it is null until the first cut unless it is set or copied.
			/// </summary>
			public List<SeperatedLine> ObjectsBuffer
			{
				get
				{
					return objBuffer;
				}
				set
				{
					objBuffer = value;
				}
			}

			public BaseObjectCollList SeperatingObjs
			{
				get
				{
					return seperatingObjs;
				}
				set
				{
					seperatingObjs = value;
				}
			}
		#endregion

			public override object Clone()
			{
				return new LineSeperateProperties(this);
			}
	}
}
