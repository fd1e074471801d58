/*
 * Provides two tools that create insulation as BaseLine objects using line properties at index 1.
 * InsulationLineTool draws one line from StartPoint to CurrentPoint with a CursorInsulation cursor
 * and inserts it with its stored properties unchanged. InsulationRectTool collects points; for the
 * three-point type it derives a rectangle. The rectangle's height above the first two points' line
 * becomes the DeviationHeight of a per-object properties clone. A zero height or zero length is
 * rejected with a message box. Both tools start from a clone of the stored properties and insert
 * either only into the starting view or into the foil.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PlugIns.Graphics2D.Cursors;
using Brivelin.PlugIns.Graphics2D.Tools;
using System.Windows.Forms;
using System;

namespace Brivelin.PlugIns.Graphics2D
{

	//////////////////////////////////////////////////////////////////////
	// 
	//  Class InsulationLineTool
	//
	//////////////////////////////////////////////////////////////////////
	
	public class InsulationLineTool : LineTool
	{
		Brivelin.CyCore.Graphics2D.Line2DProperties lineProperties;

		public InsulationLineTool(Document doc, BFoil foil, string undoText, CyCore.Cursors.Cursor cursor, ExclusiveMode exclusiveMode)
			: base(doc, foil, undoText, cursor, exclusiveMode)
		{
			this.restrictToWorkingPlane = false;
			
			// CreateCursor is overridden below, so a missing cursor becomes a CursorInsulation.
			if (cursor == null)
			{
				CreateCursor();
			}

			// we always default to last chosen props
			CyCore.Graphics2D.Line2DProperties temp = CyCore.Application.BaseProps.FindBaseProperties(typeof(CyCore.Graphics2D.BaseLine), 1) as CyCore.Graphics2D.Line2DProperties;
			if (temp != null)
			{
				lineProperties = temp.Clone() as CyCore.Graphics2D.Line2DProperties;
			}


			if (lineProperties == null)
			{
				lineProperties = new CyCore.Graphics2D.Line2DProperties(typeof(CyCore.Graphics2D.BaseLine), 1);
			}
		}

		//////////////////////////////////////////////////////////////////////
		
		protected override void CreateLineAndInsert()
		{
			this.UpdateAllViews(ViewUpdateReason.ClearCursor);

			// Without a 2D view manager the line is still inserted, into the foil.
			bool viewSpecific = false;
			ViewMan2D vm2 = startViewMap.ViewMan as ViewMan2D;
			if (vm2 != null)
			{
				viewSpecific = vm2.PrefersViewSpecific;
			}

			BaseLine newLine = CreateBaseInsulation(viewSpecific, new Line3(StartPoint, CurrentPoint), true);
			if (newLine == null)
			{
				return;
			}

			if (newLine.IsViewSpecific)
			{
				document.InsertExclusively(newLine, startViewMap, this.undoText);
			}
			else
			{
				document.Insert(newLine, foil, this.undoText);
			}
		}
		/// <summary>
		/// Builds the line straight from StartPoint and CurrentPoint; the line and showUserMessage
		/// arguments are not read here. Because the method is virtual, an override may return null,
		/// and CreateLineAndInsert then skips insertion.
		/// </summary>
		protected virtual BaseLine CreateBaseInsulation(bool viewSpecific, Line3 line, bool showUserMessage)
		{
			return new BaseLine(this.document, viewSpecific, StartPoint, CurrentPoint, lineProperties);
		}

		protected override void CreateCursor()
		{

			cursor = new CursorInsulation(this);
		}

		// IPropertiable
		//////////////////////////////////////////////////////////////////////
	
		public override BasePropertiesCollList Properties
		{
			get
			{
				BasePropertiesCollList colProps = new BasePropertiesCollList();
				int pos1 = colProps.Add(lineProperties);
	
				return colProps;
			}
		}
	}
	
	
	//////////////////////////////////////////////////////////////////////
	// 
	//  Class InsulationRectTool
	//
	//////////////////////////////////////////////////////////////////////

	public class InsulationRectTool : ToolInsulation
	{
		//////////////////////////////////////////////////////////////////////
		//
		// private member variables
		//

		Brivelin.CyCore.Graphics2D.Line2DProperties lineProperties;

		/// <summary>
		/// The base gets no cursor and exclusive mode; the default cursor is created at the end of
		/// the constructor.
		/// </summary>
		public InsulationRectTool(Document doc, BFoil foil, string undoText, int nPoints, ToolRectangle.RectType rectType)
			: base(doc, foil, undoText, null, ExclusiveMode.Exclusive, nPoints, rectType)
		{
			this.restrictToWorkingPlane = false;
			
			// we always default to last chosen props
			CyCore.Graphics2D.Line2DProperties temp = CyCore.Application.BaseProps.FindBaseProperties(typeof(CyCore.Graphics2D.BaseLine), 1) as CyCore.Graphics2D.Line2DProperties;
			if (temp != null)
			{
				lineProperties = temp.Clone() as CyCore.Graphics2D.Line2DProperties;
			}
			

			if (lineProperties == null)
			{
				
				lineProperties = new CyCore.Graphics2D.Line2DProperties(typeof(CyCore.Graphics2D.BaseLine), 1);
			}


			CreateDefaultCursor(false);  // mouse pointer cursor
		}

		//////////////////////////////////////////////////////////////////////
		//  Properties

		// IPropertiable
		//////////////////////////////////////////////////////////////////////
	
		public override BasePropertiesCollList Properties
		{
			get
			{
				BasePropertiesCollList colProps = new BasePropertiesCollList();
				int pos1 = colProps.Add(lineProperties);

				return colProps;
			}
		}

		// helper functions AddInsulationJO
		//////////////////////////////////////////////////////////////////////

		bool AddInsulationJO()
		{
			// Like the line tool, this uses the start view to find the 2D view manager.
			ViewMan2D vm2 = startViewMap.ViewMan as ViewMan2D;
			// Unlike the line tool, a missing 2D view manager inserts nothing and returns false.
			if (vm2 == null)
			{
				return false;
			}
			bool viewSpecific = vm2.PrefersViewSpecific;

			switch (this.Type)
			{

				case ToolRectangle.RectType.TwoPoints :
				{
					Vector3List points = new Vector3List(new Vector3[]{this.Points[0], this.Points[1]});

					BaseLine newObj= CreateBaseInsulation(viewSpecific, points, true);
					if (newObj == null)
						return false;

					if (newObj.IsViewSpecific)
					{
						document.InsertExclusively(newObj, startViewMap, this.undoText);
					}
					else
					{
						document.Insert(newObj, foil, this.undoText);
					}


					break;	
				}
				case ToolRectangle.RectType.ThreePoints:
				{

					// Builds a rectangle from a base edge and a height point. Example: P0 (0,0,0),
					// P1 (4,0,0) and P2 (1,2,0) give foot (1,0,0) and offset (0,2,0), so the
					// corners become (4,2,0) and (0,2,0).
					Line3 line = new Line3(this.Points[0], this.Points[1]);
					Vector3 nnpunkt = line.PerpendicularPoint(this.Points[2]);

					Vector3 txx = this.Points[2] - nnpunkt;
					Vector3 point3 = this.Points[1] + txx;
					Vector3 point4 = this.Points[0] + txx;

					Vector3List points = new Vector3List(new Vector3[]{this.Points[0], this.Points[1], point3, point4});

					// CreateBaseInsulation reads only P0, P1 and point3; in the example point3
					// lies 2 from the base line, and 2 becomes DeviationHeight.
					BaseLine newObj = CreateBaseInsulation(viewSpecific, points, true);

					if (newObj == null)
						return false;

					if (newObj.IsViewSpecific)
					{
						document.InsertExclusively(newObj, startViewMap, this.undoText);
					}
					else
					{
						document.Insert(newObj, foil, this.undoText);
					}

				}
					break;
				// Any other rectangle type inserts nothing.
				default:
					return false;
			}

			return true;
		}
		protected virtual BaseLine CreateBaseInsulation(bool viewSpecific, Vector3List points, bool showUserMessage)
		{
			Line3 line = new Line3(points[0], points[1]);

			// dist is the third point's distance from the line through the first two points, and
			// len is that line's length.
			double dist = line.GetDistanceTo(points[2]);
			double len = line.Length;
			// a deviation or a length of zero is not allowed
			if (Util.NearZero(dist) || Util.NearZero(len))
			{
				if (showUserMessage == true)
				{
					DialogResult _DRespnse = MessageBox.Show(null, ResourceHelper.GetString("InsulationDeviationLengthLowerThanLimit"),
					ResourceHelper.GetString("Message"),
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
				}

				return null;
			}

			//clone the props and set the DeviationHeight
			Line2DProperties Init_L = lineProperties.Clone() as Line2DProperties;
			Init_L.DeviationHeight = dist;
			return new BaseLine(this.document, viewSpecific, points[0], points[1], Init_L);
		}

		protected override Tool.Result TransferPoint(CyMath.Vector3 point)
		{
			// The insulation is built only when the base reports Done; points are cleared either
			// way, and GoOn keeps the tool active.
			if (base.TransferPoint(point) == Result.Done)
			{
				bool ok = AddInsulationJO();
				Points.Clear();
				Count = 0;

			}

			return CyCore.Tools.Tool.Result.GoOn;
		}
	}
	//////////////////////////////////////////////////////////////////////

}
