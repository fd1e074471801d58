/*
 * Variant of ToolBeamSelect that shows the selection as target beams on a cursor with the plane
 * flag set. It stores the picked point itself in Bough.Tag, without projecting it onto the beam in
 * 2D views. Selection rules, Shift handling and menus are inherited.
 */
using System;
using System.Windows.Forms;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyCore;
using Application = Brivelin.CyCore.Application;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyNcStruct;

namespace Brivelin.AECPlus.Elements.BeamTools
{
	/// <summary>
	/// Summary description for ToolBeamSelectTarget.
	/// </summary>
	public class ToolBeamSelectTarget : ToolBeamSelect 
	{
		public ToolBeamSelectTarget(Document doc, BFoil foil, string undoText, Cursor cursor, TypeList selTypeList): 
			base(doc, foil, undoText, cursor, selTypeList) 
		{
			this.flags=ToolFlags.duplicate;
			// For a null argument, the base constructor has already made a cursor; it is replaced
			// here by one that also draws planes.
			if(cursor==null)
			{
				CursorBeamSelect curs=new CursorBeamSelect(this);
				curs.cursorFlags=CursorBeamSelectFlags.boxed|CursorBeamSelectFlags.boxArrow|CursorBeamSelectFlags.plane;
				this.cursor=curs;
			}

		}


		protected override void RefreshCursor()
		{
			// Every change rebuilds the cursor's target beam list, wrapping each selected beam in
			// a TargetBeam.
			if((this.Cursor as CursorBeamSelect) == null)
				return;
			(this.Cursor as CursorBeamSelect).ClearTargetBeams();
			foreach(AECNcNodeElement acb in selectedObj)
			{
				(this.Cursor as CursorBeamSelect).AddTargetBeam(new TargetBeam(acb));
			}
		}

		public override void SetStatusbarText()
		{
			// The inherited text is set first and then fully overwritten below.
			base.SetStatusbarText ();
			String todo="";
			if(this.statusTodo.Length<1)
				todo=ResourceHelper.GetString("TODO");
			else
				todo=this.statusTodo;
			if (this.SelectionCount==1)
			{
				Application.StatusbarText=this.statusText+" "+todo+" "+ResourceHelper.GetString("TYPE");
			}
			else
			{
				Application.StatusbarText=this.statusText+" "+todo+" "+ResourceHelper.GetString("SRV3234")+" "+	ResourceHelper.GetString("TYPE");
			}
		}

		protected override Tool.Result TransferPoint(Vector3 point)
		{
			AECNcNodeElement beam=this.SnapBeamComponents(point);
			if(beam!=null)
			{
				// Unlike the base class, the raw picked point is kept even in 2D views.
				beam.Bough.Tag=point.Clone() as Vector3;
				AddSelectedObject(this.ShiftSelectionActive,beam);
			}
			return Tool.Result.GoOn;
		}
	}
}
