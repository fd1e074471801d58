/*
 * Implements the three-point straight-section tool. Once enough points are picked in a top view,
 * it builds an oriented section box and opens a new section view on it. It then inserts a BSection
 * with start and end labels and renames an active section view after those labels. TransferPoint
 * collects points through the base class and ends the tool after the last pick, whether creation
 * worked or not. The public CreateAndInsertSection checks its inputs and resolves properties. The
 * private overload computes the geometry, opens the view, and returns the SectionData, or null for
 * degenerate input.
 */
namespace Brivelin.CyCore.Sections
{
	using System;
	using System.Text;
	using A;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Cursors;
	using Brivelin.CyCore.Text;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Collections;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.PrilaZo;
	using Brivelin.CyCore.Tools;
	using ResourceHelper = Brivelin.CyCore.ResourceHelper;


	public class ToolStraightSection : Brivelin.CyCore.Tools.ToolRectangle
	{
		/// <summary>
		/// Looked up once per tool, so every section created by this tool uses the same properties.
		/// </summary>
		private readonly SectionProperties sectionDefaultProperties;
	

		public ToolStraightSection(IViewMap viewMap,
								   Document doc,
								   BFoil foil,
								   string undoText,
								   Brivelin.CyCore.Cursors.Cursor cursor,
								   Brivelin.CyCore.Tools.Tool.ExclusiveMode exclusiveMode,
								   int nPoints,
								   Brivelin.CyCore.Tools.ToolRectangle.RectType rectType) : base(doc, foil, undoText, cursor, exclusiveMode, nPoints, rectType)
		{
			if (cursor == null)
			{
				// With no cursor passed, the base tool's default cursor is created.
				this.CreateDefaultCursor(false);
			}
			
			this.sectionDefaultProperties = (SectionProperties) Application.BaseProps.FindBaseProperties(typeof(BSection),
															  0,
															  typeof(SectionProperties));
			// If no properties are registered, a fresh instance is loaded from the configuration
			// defaults.
			if (this.sectionDefaultProperties == null)
			{
				this.sectionDefaultProperties = new SectionProperties(typeof(BSection), 0);
				this.sectionDefaultProperties.ReadDefaults(new CyDialogDefaultsEventArgs(this.sectionDefaultProperties, false));
			}
			
			// startViewMap is set after the base constructor, and SectionRectangleCursor compares
			// against it.
			this.startViewMap = viewMap;
		}


		protected override Tool.Result TransferPoint(Vector3 point)
		{
			Tool.Result result = base.TransferPoint(point);

			// The base has stored the new point first, so with three points the third pick
			// triggers creation.
			if (this.Count >= this.NumberOfPoints)
			{
				try
				{
					ToolStraightSection.CreateAndInsertSection(
											this.startViewMap.View,
											this.Points,
											this.sectionDefaultProperties,
											this.undoText);
				}
				catch (BaseException)
				{
				}
				catch (Exception e)
				{
					Logging.Log(this, UA.L(16133), e, LoggingType.ExceptionCaught);
				}
				finally
				{
					result = Tool.Result.Done;
				}
			}

			return result;
		}


		public static void CreateAndInsertSection(IView topView, Vector3List points, SectionProperties sectionProperties, string undoText)
		{
			if (topView == null)
			{
				throw new BaseArgumentNullException(UA.L(16160));
			}

			if (points == null)
			{
				throw new BaseArgumentNullException(UA.L(16175));
			}

			// Views without a ViewMap or Document are rejected first, then views whose view
			// manager is not a top view.
			if ((topView.ViewMap == null) || (topView.Document == null))
			{
				throw new BaseArgumentException(UA.L(16160), UA.L(16188));
			}
			else if (!(topView.ViewMap.ViewMan is ViewManTopView))
			{
				throw new BaseArgumentException(UA.L(16160), UA.L(16215));
			}

			// Resolved the same way as in the tool constructor.
			if (sectionProperties == null)
			{
				sectionProperties = (SectionProperties) Application.BaseProps.FindBaseProperties(typeof(BSection), 0, typeof(SectionProperties));				
				if (sectionProperties == null)
				{
					sectionProperties = new SectionProperties(typeof(BSection), 0);
					sectionProperties.ReadDefaults(new CyDialogDefaultsEventArgs(sectionProperties, false));
				}
			}

			try
			{
				// A null result means the points were degenerate or the view had no 2D plane;
				// nothing is inserted then.
				SectionData sectionData = CreateAndInsertSection(points, topView.ViewMap);
				if (sectionData != null)
				{
					BSection section = new BSection(topView.Document, sectionData, sectionProperties, (BFoil) topView.ViewMap.ViewFoil);

					TextProperties textProperties = new TextProperties(typeof(BSectionText), 0);
					textProperties.ReadDefaults(new CyDialogDefaultsEventArgs(textProperties, false));

					// Label indices 0 and 1 stand for the section's start and end.
					BSectionText sectionStart = new BSectionText(topView.Document, section, topView, textProperties, 0);
					BSectionText sectionEnd   = new BSectionText(topView.Document, section, topView, textProperties, 1);

					// The section is inserted as one undoable step named undoText.
					topView.Document.InsertExclusively(section, topView.ViewMap, undoText);

					#region update preview
					IView activeView = Application.ActiveView;
					if (activeView != null)
					{
						// Only an active section view whose foil is a BView2D is renamed.
						if (activeView.ViewMap.ViewMan is ViewManSection)
						{
							BView2D view = activeView.ViewMap.ViewFoil as BView2D;
							if (view != null)
							{
								StringBuilder sb = new StringBuilder(ResourceHelper.GetString(UA.L(14785)));
								// The new name joins a resource string, the end label's text and
								// the start label's text, separated by fixed strings.
								// FireAppliedData then announces the change.
								sb.Append(UA.L(1)).Append(sectionEnd.TextProps.Text).Append(UA.L(12299)).Append(sectionStart.TextProps.Text);
								view.ViewProps.ObjectName = sb.ToString();
								view.FireAppliedData(null);
							}
						}
					}
					#endregion
				}
			}
			catch (BaseException)
			{
			}
			catch (Exception e)
			{
				Logging.Log(null, UA.L(16290), e, LoggingType.ExceptionCaught);
			}
		}


		/// <summary>
		/// create Section in wing coord system, AND create view coord system
		/// </summary>
		private static SectionData CreateAndInsertSection(IVector3List points, IViewMap viewMap)
		{
			ViewMan2D viewMan2D = viewMap.ViewMan as ViewMan2D;
			// The result is null when the view map has no 2D view manager or no view plane.
			if ((viewMan2D == null) || (viewMan2D.ViewPlane == null))
			{
				return null;
			}

			Vector3 normalVector       = new Vector3(viewMan2D.ViewPlane.Normal);
			Vector3 lhsLineDirection   = new Vector3(points[1] - points[0]);
			// A first side shorter than 1e-5 is rejected, since the squared length is compared
			// against 1e-10.
			if (lhsLineDirection.LengthSquared < (1e-5 * 1e-5))
			{
				return null;
			}
			// widthDirection is perpendicular to the first side within the view plane, and span
			// runs from points[1] along it.
			Vector3 widthDirection     = Vector3.CrossProduct(lhsLineDirection, normalVector);
			Line3 span                 = new Line3(points[1], points[1] + widthDirection);
			if (span.Length < 1e-5)
			{
				return null;
			}
			
			// rhsLineDirection is the second side, from points[1] to the third pick projected onto
			// span. For normal (0,0,1) with points (0,0,0), (4,0,0) and (5,-3,0), lhs is (4,0,0).
			// widthDirection is (0,-4,0), and rhs is (0,-3,0).
			Vector3 rhsLineDirection   = new Vector3(span.Project(points[2]) - points[1]);
			if (rhsLineDirection.LengthSquared < (1e-5 * 1e-5))
			{
				return null;
			}
			Vector3 lineDir3           = Vector3.CrossProduct(normalVector, lhsLineDirection);

			// In that example lineDir3 is (0,4,0) and the dot product is -12. The origin therefore
			// moves to (4,0,0) and lhs becomes (-4,0,0), which puts the second side on the
			// normal-cross-lhs side. This writes into the passed list, so the caller's first point
			// moves as well.
			if (Vector3.DotProduct(rhsLineDirection, lineDir3) < 0.0)
			{
				//flip points
				points[0] += lhsLineDirection;
				lhsLineDirection *= -1;
			}
			
			Vector3 widthDirectionN = lhsLineDirection.Normalized();
			Vector3 lengthDirection = rhsLineDirection.Normalized();

			Matrix4 m4 = new Matrix4();
			// The local frame has its origin at the first corner, with axes along the first side,
			// the plane normal and the second side.
			m4.SetCoordinateSystem(points[0], widthDirectionN, normalVector, lengthDirection);

			#region create 3D section and 2D
			Document document = viewMap.View.Document;
			// The box uses the unnormalized sides, so its size equals the picked distances, 4 by 3
			// in the example.
			SectionData sectionData = new SectionData(new SectionBox(points[0], lhsLineDirection, rhsLineDirection));
			ViewManSection viewManSection = new ViewManSection(document, m4, sectionData);

			// Opens a new view on the section. ShowAll fits the contents only when the new view
			// map is a ViewMapGeo.
			ViewMapGeo viewMap2D = Application.CreateView(document, viewManSection, viewMap.ActiveFoil, false).ViewMap as ViewMapGeo;
			if (viewMap2D != null)
			{
				viewMap2D.ShowAll();
			}
			#endregion

			return sectionData;
		}
	}
}
