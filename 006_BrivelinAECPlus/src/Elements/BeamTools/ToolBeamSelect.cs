/*
 * Lets the user pick beam elements one click at a time, keeping them in selectedObj and showing
 * that list on a CursorBeamSelect cursor. Each pick snaps to a beam, stores a hit point in the
 * beam's Bough.Tag and goes through AddSelectedObject, which applies the toggle, limit and Shift
 * rules. With MultiSelect on, holding Shift makes picks additive until any key is released. The
 * context menu can push a ToolBeamSelectOverLine, whose foundObj is merged back in OnDataReceived,
 * or it can end the selection; Return also leaves.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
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
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using SL=A.SL;

namespace Brivelin.AECPlus.Elements.BeamTools
{
	/// <summary>
	/// Summary description for ToolBeamSelect.
	/// </summary>
	public class ToolBeamSelect : ToolNestable 
	{

		/// <summary>
		/// Ordered pick list; when SelectionCount sets a limit, the newest entry is the one
		/// replaced once the list is full.
		/// </summary>
		public  BaseObjectCollList selectedObj=new BaseObjectCollList();
		public string statusText="";
		public string statusTodo="";
	
		public ToolBeamSelect(Document doc, BFoil foil, string undoText, Cursor cursor, TypeList selTypeList): 
			base(doc, foil, undoText, cursor, selTypeList) 
		{
			this.flags=ToolFlags.duplicate;
			// When no cursor is passed, a CursorBeamSelect that draws boxed beams is created so
			// RefreshCursor has somewhere to show the selection.
			if(cursor==null)
			{
				CursorBeamSelect curs=new CursorBeamSelect(this);
				curs.cursorFlags=CursorBeamSelectFlags.boxed|CursorBeamSelectFlags.boxArrow;
				this.cursor=curs;
			}

		}

		public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
		{
			if(e.KeyCode==Keys.Return)
			{
				return LeaveObject();
			}
			else if(e.KeyCode==Keys.ShiftKey)
			{
				// Shift switches to additive picking only when MultiSelect is on; otherwise the
				// key goes to the base handler.
				if(this.MultiSelect)
				{
					this.ShiftSelectionActive=true;
					return Tool.Result.GoOn;
				}
			}
			return base.OnKeyDown (sender, e, viewMap);
		}
		
		public override Tool.Result OnKeyUp(object sender, KeyEventArgs e, IViewMapGeo viewMap)
		{
			// Releasing any key, not just Shift, ends additive picking.
			this.ShiftSelectionActive=false;
			return base.OnKeyUp (sender, e, viewMap);
		}


		public override Tool.Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
		{
			Tool.Result res=base.OnMouseUp (sender, e, viewMap, contextMenu);
			// The menu is filled only on a right click that comes with a menu; the base result is
			// discarded and the tool always continues.
			if(e.Button== MouseButtons.Right &&  contextMenu!=null)
			{
				this.menu=contextMenu;
				this.FillMenu();
			}
			return Tool.Result.GoOn;
		}


		public override void Menu_ExitClick(object sender, EventArgs e)
		{
			base.Menu_ExitClick(sender, e);
			this.Document.ToolStack.Pop(Tool.Result.Exit);
		}
		


		protected void AddSelectedObject(bool multiSelect,BaseObject obj)
		{
			
			// Picking a beam that is already selected removes it, whatever multiSelect is, so a
			// second click toggles it off.
			if(this.selectedObj.IndexOf(obj)>=0)
			{
				this.selectedObj.Remove(obj);
			}
			else if(this.SelectionCount!=0 && selectedObj.Count>=SelectionCount && multiSelect!=false)
			{
				selectedObj.RemoveAt(selectedObj.Count-1);
				selectedObj.Add(obj);
			}
			else if(this.SelectionCount==0 && multiSelect!=false)
			{
				selectedObj.Add(obj);
			}
			else if(multiSelect)
			{
				selectedObj.Add(obj);
			}
			else
			{
				// Without multiSelect, a pick replaces the whole selection with this one beam.
				selectedObj.Clear();
				selectedObj.Add(obj);
			}

			FireOnSelectedObject(this, new ToolEventSenderArgs(obj));
			this.RefreshCursor();
		}

		protected virtual void RefreshCursor()
		{
			// The cursor's beam list is cleared and rebuilt from selectedObj on every change, so
			// removals show up as well.
			if((this.Cursor as CursorBeamSelect) == null)
				return;
			(this.Cursor as CursorBeamSelect).ClearBeams();
			foreach(AECNcNodeElement acb in selectedObj)
			{
				(this.Cursor as CursorBeamSelect).AddBeam(acb);
			}
		}

		//This function is executed after selecting a point
		protected override Tool.Result TransferPoint(Vector3 point)
		{
			AECNcNodeElement beam=this.SnapBeamComponents(point);
			if(beam!=null)
			{
				beam.Bough.Tag=point.Clone() as Vector3;
				//Project cursor position into selected beam
				if(CurrentViewMap.ViewMan is ViewMan2D)
				{
					// In 2D views the pick is moved onto the beam's own axis: the ray from the
					// beam's page is intersected with the view ray through the point's screen
					// position, and the tag keeps the raw point when no intersection comes back.
					RayXYZ rayRAY=new NcPage(beam.Bough, default(eRefPageTyp), false).GetRay(0,0);

					Point dropPosition=CurrentViewMap.WCtoDC(point);
					Ray ray= (CurrentViewMap as ViewMapGeo).GetViewRay(dropPosition);
					RayXYZ rayWP=new RayXYZ(false, ray.origin, ray.direction);

					Vector3 v3=RayXYZ.InterSectionTwoRays(rayRAY, rayWP);
					if(v3!=null)
					{
						beam.Bough.Tag=v3;
					}
				}
				// The Shift state decides whether this pick adds to the selection or replaces it.
				this.AddSelectedObject(this.ShiftSelectionActive,beam);
			}
			return Tool.Result.GoOn;
		}

		public override void OnDataReceived(Tool.Result result)
		{
			base.OnDataReceived (result);
			// Each beam from the line tool takes the additive path, so a beam that is already
			// selected is toggled off rather than listed twice.
			if(this.resultingObject as ToolBeamSelectOverLine!=null)
			{
				foreach(BaseObject obj in (this.resultingObject as ToolBeamSelectOverLine).foundObj)
				{
					this.AddSelectedObject(true, obj);
				}
			}
		}
		
		public  override void SetStatusbarText()
		{
			base.SetStatusbarText ();
			String todo="";
			if(this.statusTodo.Length<1)
				todo=ResourceHelper.GetString("SRV2140");
			else
				todo=this.statusTodo;
			// Any SelectionCount other than 1, including 0 for unlimited, adds an extra text part.
			if (this.SelectionCount==1)
			{
				Application.StatusbarText=this.statusText+" "+todo+" "+
					ResourceHelper.GetString("SRV1274") ;
			}
			else
			{
				Application.StatusbarText=this.statusText+" "+todo+" "+ResourceHelper.GetString("SRV3234")+" "+	ResourceHelper.GetString("SRV1274") ;
			}
		}

		public virtual void FillMenu()
		{
			int cr;
			// Items are inserted at the top of the supplied menu: End at 0 and an item with no
			// handler at 1; with MultiSelect, the line-selection entry goes at 2 and another item
			// with no handler at 3.
			int menuItemCount = this.menu.MenuItems.Add(0, new System.Windows.Forms.MenuItem(ResourceHelper.GetString("TT000034_MouseMenuEnd"), 
				new System.EventHandler(this.Menu_BeamSelectionEnd)));
			cr=this.menu.MenuItems.Add(1, new System.Windows.Forms.MenuItem(SL.L(215926)));
			if(this.MultiSelect)
			{
				this.menu.MenuItems.Add(2, new System.Windows.Forms.MenuItem(ResourceHelper.GetString("SRV1553"),
					new System.EventHandler(this.Menu_BeamSelectionOverLine)));
				var cs = this.menu.MenuItems.Add(3, new System.Windows.Forms.MenuItem(SL.L(215926)));
			}
		}

		public void Menu_BeamSelectionOverLine(object sender, EventArgs e)
		{
			// The line tool reuses this tool's cursor and takes over its status text; its
			// constructor adds the line flags to that shared cursor.
			ToolBeamSelectOverLine bs=new ToolBeamSelectOverLine(this.document, this.foil, this.undoText, this.cursor);
			bs.statusText=this.statusText;
			ToolStack ts=this.document.ToolStack;
			if(ts!=null)
			{
				ts.Push(bs, true);
			}
		}

		public void Menu_BeamSelectionEnd(object sender, EventArgs e)
		{
			// Ending with nothing selected does nothing and keeps the tool running.
			if(this.selectedObj.Count<=0)
				return;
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
