using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyGUI;
using Brivelin.CyAEC;
using Brivelin.PrilaZo;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using DortaRo.Common.Tools;
using DortaRo.Elements.BarElements;
using DortaRo.Elements.BarTools;
using Cursor = Brivelin.CyCore.Cursors.Cursor;

namespace DortaRo.Elements.Edit
{
	/// <summary>
	/// to difference 2 or more solids (create a union of 1 or more solids) and 2 or more solids buffers.
	/// </summary>
	public partial class EleToolDiffSolids : Tool
	{
		public string statusText = Constants._EditBeams_Msg_SelectElementsToCut;

		BaseObjectCollList objectList=new BaseObjectCollList();
		BaseObjectCollList diffObjectList=new BaseObjectCollList();
		
		int count = 1;

		public EleToolDiffSolids(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode)
		: base(doc,foil,undoText,cursor,exclusiveMode)
		{
		}
		
		
		/// <summary>
		/// Shared by all instances; once the user ticks "don't show again" in either dialog, help
		/// stays off for the rest of the session.
		/// </summary>
		static private  bool _bShowHelpMessge = true;
		/// <summary>
		/// Returns false when the dialog is closed without OK, which makes the caller abort all
		/// tools; any step other than 1 or 2 also returns false while help is on.
		/// </summary>
		public static bool ShowHelpMessge(int step)
		{
			if (_bShowHelpMessge)
			{
				switch (step)
				{
				case 1:
					{
						FormDiffSolidsMsg001 f = new FormDiffSolidsMsg001();
						if (f.ShowDialog() != DialogResult.OK)
							return false;
						_bShowHelpMessge = !f.DontShowAgain;
						return true;
					}
				case 2:
					{
						FormDiffSolidsMsg002 f = new FormDiffSolidsMsg002();
						if (f.ShowDialog() != DialogResult.OK)
							return false;
						_bShowHelpMessge = !f.DontShowAgain;
						return true;
					}
				default: return false;
				}
			}
			return true;
		}


		#region MyRegion

		void UnselectObjects()
		{
			CadTool3dUniversal.DeSelectObjects(true, this.document, this.objectList);
			CadTool3dUniversal.DeSelectObjects(true, this.document, this.diffObjectList);
		}

		#endregion

		#region FromTool

		public override Result Finish(bool aborted)
		{
			UnselectObjects();
			return  base.Finish (aborted);
		}
		
		public override void OnActivate()
		{
			base.OnActivate ();
		}
		
		public override void OnDeactivate()
		{
			UnselectObjects();
			base.OnDeactivate ();
		}

		/// <summary>
		/// Runs as a two-step loop driven by count: 1 fills objectList with the elements to cut from, 2
		/// fills diffObjectList with the elements to subtract and runs DiffSolids, then count goes back to 1.
		/// </summary>
		public override void OnDataReceived (Result result)
		{
			base.OnDataReceived(result); //			within base.OnDataReceived(result); the resultingObject will be created

			try
			{
				// Only results from an element selection advance the steps; anything else is
				// ignored.
				var tmp = resultingObject as CadToolSelectElements; 
				if (tmp == null)
					return;

				if (count == 1)
				{
					this.objectList.AddRange(tmp.selectedObj); // first selection

					// set given items back to normal (in case of beam = resore the long elements)
					foreach (INcElement ncEle in objectList)
					{
						var element = ncEle as BConstructionalElement;
						if (element != null)
						{
							this.Document.ViewManRemove(ncEle as BaseObject, false);
							element.Deselect(CurrentViewMap.ViewMan);
							ncEle.IsWireFrame = true;
							this.Document.ViewManInsert(ncEle as BaseObject, false);
						}
					}
				}
				else if (count == 2)
				{
					this.diffObjectList.AddRange(tmp.selectedObj); // second selection			- may be only 1 


					// set given items back to normal (in case of beam = resore the long elements)
					UnselectObjects();
					DiffSolids();

					var nTmp = new BaseObjectCollList(this.objectList) ;
					nTmp.AddRange(diffObjectList);

					// selectes
					foreach (BaseObject iBaseObject in nTmp)
					{
						var element = iBaseObject as INcElement;
						if (element != null)
						{
							element.IsWireFrame = false;
						}

						var element1 = iBaseObject as BConstructionalElement;
						if (element1 != null)
						{
							this.Document.ViewManRemove(iBaseObject, false);
							element1.IsSelected = true;
							element1.Select(CurrentViewMap.ViewMan);
							this.Document.ViewManInsert(iBaseObject, false);
						}
					}

					// Listeners receive both selections together as the cut result.
					DortaRo.FireEvent(new DortaRoEventArgs(DortaRoEventDescription.finishedCutNcElements, this, nTmp));

					var messageResult = MessageBox.Show(ResourceHelper.GetString(Constants._EditBeams_Msg_ElementsMergedPartialHoles), this.undoText, MessageBoxButtons.OK, MessageBoxIcon.Information);
				}


				count++;
				// After the second step the lists are emptied and count returns to 1, so the next
				// pass starts with a new first selection.
				if (count > 2)
				{
					// set given items back to normal (in case of beam = resore the long elements)
					UnselectObjects();
					this.objectList.Clear();
					this.diffObjectList.Clear();
					
					count = 1;
				}

				if (!ShowHelpMessge(count))
				{
					UnselectObjects();
					this.Document.ToolStack.AbortAllTools();
					return;
				}

				var stool = new CadToolSelectElements(Document, Foil, this, undoText, null, null);
				stool.statusText= statusText;
				// Only the first selection of a pass is pushed as transparent.
				if (count == 1) stool.transparent = true;
				Document.ToolStack.Push(stool, true);
			}
			catch (System.Exception ex)
			{
				UnselectObjects();
				MessageBox.Show(ex.Message, this.undoText, MessageBoxButtons.OK, MessageBoxIcon.Error);
				this.Document.ToolStack.AbortAllTools();
			}
		}
		
		#endregion

		/// <summary>
		/// Gives outside access to the first and second selection lists; setting them replaces the
		/// lists the tool works on.
		/// </summary>
		public BaseObjectCollList ObjectList { get { return this.objectList; } set { this.objectList = value; } }
		public BaseObjectCollList DiffObjectList { get { return this.diffObjectList; } set { this.diffObjectList = value; } }
		
	}
} // end of namespace
