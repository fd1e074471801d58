/*
 * Lets the user define a plane from three picked points. Picks fill corners p1 to p3 of a triangle
 * in order. While IsCursor holds, p3 follows the mouse and the triangle is drawn as a plane on the
 * cursor. Once two points are picked, Return or the menu's End item builds inputPlane from p1 and
 * the triangle normal, attaches the triangle to the Tag of the plane's point and leaves the tool.
 */
using System;
using System.Windows.Forms;
using Brivelin.AECPlus;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Tools;
using Brivelin.CyCore;
using Application = Brivelin.CyCore.Application;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using System.Drawing;

namespace Brivelin.AECPlus.Elements.BeamTools
{
	/// <summary>
	/// Summary description for ToolSelectPlane3P.
	/// </summary>
	public class ToolSelectPlane3P: ToolNestable 
	{
        
		/// <summary>
		/// Set only on the Return path, not by the menu End item.
		/// </summary>
		public bool isDone=false;
		public string statusText="";
	    /// <summary>
	    /// Result read after the tool leaves; it stays a default PlanePN until Return or End builds
	    /// it.
	    /// </summary>
	    public PlanePN inputPlane= new PlanePN();
		/// <summary>
		/// Despite the name, holds all three triangle corners.
		/// </summary>
		Triangle3 nLine=new Triangle3();
	

		public ToolSelectPlane3P(Document doc, BFoil foil, string undoText, Cursor cursor) : base(doc, foil, undoText, cursor, null) 
		{
            
			// The cursor must be a non-null CursorBeamSelect; otherwise the cast below gives null
			// and the flag assignment throws.
			this.flags=ToolFlags.duplicate;
			((cursor as CursorBeamSelect)).cursorFlags=CursorBeamSelectFlags.boxed|CursorBeamSelectFlags.boxArrow|CursorBeamSelectFlags.plane;
		}



		public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
		{
			if(e.KeyCode==Keys.Return)
			{
				// Return with fewer than two picks falls through to the base handler.
				if(this.Step>=2)
				{
                    this.inputPlane = new PlanePN(nLine.p1, nLine.Normal);
					Triangle3List tl=new Triangle3List();
					tl.Add(this.nLine);
					// The triangle travels with the plane through the Tag of its point.
					this.inputPlane.Point.Tag=tl;
					this.isDone=true;
					return LeaveObject();
				}
			}
			return base.OnKeyDown (sender, e, viewMap);
		}


		public override Tool.Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
		{
			Tool.Result res=base.OnMouseUp (sender, e, viewMap, contextMenu);
			// The menu is filled only on a right click that comes with a menu; the base result is
			// ignored.
			if(e.Button== MouseButtons.Right)
			{
				if(contextMenu!=null)
				{
					this.menu=contextMenu;
					this.FillMenu();
				}
			}
			return Tool.Result.GoOn;
		}

		public override Tool.Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
		{
			// After the third pick IsCursor is false, so the triangle stops following the mouse.
			if(this.IsCursor)
			{
				nLine.p3 = this.GetInterPoint(0); 
				this.AddGraphicsToCursor();
				UpdateAllViews(ViewUpdateReason.UpdateCursor);

			}
			return base.OnMouseMove (sender, e, viewMap);
		}

		public override void Menu_ExitClick(object sender, EventArgs e)
		{
			base.Menu_ExitClick(sender, e);
			this.Document.ToolStack.Pop(Tool.Result.Exit);
        }

		private void AddGraphicsToCursor()
		{
			if((this.Cursor as CursorBeamSelect)==null)
				return;
			Triangle3List tl=new Triangle3List();
			tl.Add(this.nLine);
			(this.Cursor as CursorBeamSelect).AddPlane(tl);
		}

		//This function is executed after selecting a point
		protected override Tool.Result TransferPoint(Vector3 point)
		{
			new PlanePN();
			int help;
			if(this.Step==0)
			{
				help=this.Step;help++;this.Step=help;
                // Corners come from GetInterPoint with tolerance 0, not from the point argument.
                this.nLine.p1 = GetInterPoint(0);

				return Tool.Result.GoOn;
			}
			else if(this.Step==1)
			{
				help=this.Step;help++;this.Step=help;
                this.nLine.p2 = GetInterPoint(0);
			
                
				return Tool.Result.GoOn;
			}
            else if (this.Step == 2)
			{
				help=this.Step;help++;this.Step=help;
                this.nLine.p3 = GetInterPoint(0);
				// Turning IsCursor off freezes p3 at the third pick.
				this.IsCursor=false;
                
				return Tool.Result.GoOn;
			}
			
		
			// Picks after the third change nothing.
			return Tool.Result.GoOn;
		}
		
		public  override void SetStatusbarText()
		{
			base.SetStatusbarText ();
			if(this.Step==0)
			{
				Application.StatusbarText=this.statusText+" "+ResourceHelper.GetString("SRV6972");
			}
			else if(this.Step==1)
			{
				Application.StatusbarText=this.statusText+" "+ResourceHelper.GetString("SRV6973");
			}
			else if(this.Step==2)
			{
				Application.StatusbarText=this.statusText+" "+ResourceHelper.GetString("SRV6976");
			}
			else
			{
				// From step 3 on, the final prompt is shown.
				Application.StatusbarText=this.statusText+" "+ResourceHelper.GetString("SRV6977")+" "+ResourceHelper.GetString("ESC");	
			}
		}

		private void FillMenu()
		{

			int menuItemCount = this.menu.MenuItems.Add(0, new System.Windows.Forms.MenuItem(ResourceHelper.GetString("TT000034_MouseMenuEnd"), 
				new System.EventHandler(this.Menu_BeamSelectionEnd)));
			// End is inserted at the top of the menu, with a separator below it.
			int sepIndex=this.menu.MenuItems.Add(1, new System.Windows.Forms.MenuItem("-"));
		}

		/// <summary>
		/// Builds the plane from the current triangle once at least two points are picked; the
		/// third corner may still be the moving one.
		/// </summary>
		public void Menu_BeamSelectionEnd(object sender, EventArgs e)
		{
			if(this.Step<2)
				return;
            this.inputPlane = new PlanePN(this.nLine.p1, this.nLine.Normal);
			Triangle3List tl=new Triangle3List();
			tl.Add(this.nLine);
			this.inputPlane.Point.Tag=tl;

			ToolStack ts=this.document.ToolStack;
			if(ts!=null)
			{
				// Finish runs before the pop, and the pop receives LeaveObject's result.
				Tool.Result res=Finish(true);
				Tool t=ts.Pop(LeaveObject());
			}
		}
	}
}
