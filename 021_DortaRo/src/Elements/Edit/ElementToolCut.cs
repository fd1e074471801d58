/*
 * Cuts elements against picked planes in a repeating two-step loop. A returning
 * CadToolSelectElements supplies the elements and their reference points, and a plane picker
 * limited to cntTargetPlanes is then pushed. A returning CadToolSelectPlanes supplies the planes,
 * which join the stored elements and points in a TrimCutProperties for
 * TrimCutElement.CutObjectsFree; a new element selection then starts. selectedBars and refPoints
 * are kept between the two steps, so the plane step relies on the element step having run first.
 */
using System.Collections.Generic;
using Brivelin.CyAEC;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using DortaRo.Common.Tools;
using DortaRo.Elements.BarElements;
using DortaRo.Elements.BarTools;
using Brivelin.CyCore.Collections;

namespace DortaRo.Elements.Edit
{
	public class ElementToolCut : Tool
	{
		public string statusText = Constants._EditBeams_Msg_SelectElementsToCut;

		BaseObjectCollList selectedBars = null;
		
		/// <summary>
		/// Holds one point per selected element, in the same order, since the cut reads
		/// refPoints[i] for element i.
		/// </summary>
		Vector3List refPoints;
		List<PlanePN> selPlanes;
		/// <summary>
		/// The number of planes to pick, set by the constructor; a value of 1 also switches the
		/// plane picker to single selection.
		/// </summary>
		int cntTargetPlanes = -1;

		#region constructor/destructor

		public ElementToolCut(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode,int cntTargetPlanes)
			: base(doc,foil,undoText,cursor,exclusiveMode)
		{
			this.cntTargetPlanes = cntTargetPlanes;
		}

		#endregion

		
		public override Result Finish(bool aborted)
		{
			CadTool3dUniversal.DeSelectObjects(true,document,selectedBars);

			return  base.Finish (aborted);
		}
		
		public override void OnActivate()
		{
			base.OnActivate ();
		}
		
		public override void OnDeactivate()
		{
			if (selectedBars != null)
				CadTool3dUniversal.DeSelectObjects(true,document,selectedBars);

			base.OnDeactivate ();
		}

		
		public override void OnDataReceived (Brivelin.CyCore.Tools.Tool.Result result)
		{
			base.OnDataReceived(result);
		
			try
			{
				//	Select elements
				{
					CadToolSelectElements cadToolSelectElements = resultingObject as CadToolSelectElements;
					if (cadToolSelectElements != null)
					{
						#region SelectBars
						selectedBars=cadToolSelectElements.selectedObj;

						refPoints = new Vector3List();
						foreach (INcElement iBars in selectedBars)
						{
							// The point is the Tag of the element's Bough. A Tag that is not a
							// Vector3 adds null, which keeps the list aligned with the elements.
							Vector3 pnt = ((NcBaseNode)iBars.Bough).Tag as Vector3;
							refPoints.Add(pnt);
						}


						
						// set given items (bars) back to normal state (not rendered as wire -frame)
						foreach (INcElement ncEle in selectedBars)
						{
							BConstructionalElement element = ncEle as BConstructionalElement;
							if (element != null)
							{
								// Each element is taken out of the view managers and put back, so
								// its changed wireframe and selection state are drawn.
								this.Document.ViewManRemove(ncEle as BaseObject, false);
								element.Deselect(CurrentViewMap.ViewMan);
								ncEle.IsWireFrame = true;
								this.Document.ViewManInsert(ncEle as BaseObject, false);
							}
                        }

						Cursor3dSelectBar cursorBase = new Cursor3dSelectBar(cadToolSelectElements);
						// The flags go through none so that only the plane flag is set for
						// picking.
						cursorBase.cursorFlags = Cursor3dSelectBarFlags.none;
						cursorBase.cursorFlags = Cursor3dSelectBarFlags.plane;

						// second selection : plane
						CadToolSelectPlanes cadToolSelectPlanes = new CadToolSelectPlanes(Document,Foil,this,undoText,cursorBase);
						cadToolSelectPlanes.statusText = statusText;
						cadToolSelectPlanes.SelectionCount = cntTargetPlanes;
						cadToolSelectPlanes.SingleSelection = cntTargetPlanes==1;
						Document.ToolStack.Push(cadToolSelectPlanes, false);
						#endregion
                    }
					else
					{
						#region Select Planes
						CadToolSelectPlanes cadToolSelectPlanes = resultingObject as CadToolSelectPlanes;
						if (cadToolSelectPlanes!=null)
						{
							selPlanes = new List<PlanePN>();
							foreach (PlanePN p in cadToolSelectPlanes.selectedPln)
							{
								// Planes are added in pick order; the cut uses the first as the
								// cut plane and the second, if any, as the root plane.
								PlanePN pln = new PlanePN(p);
								selPlanes.Add(pln);
							}
							TrimCutProperties trimProps=new TrimCutProperties(selectedBars, refPoints, selPlanes, true, true );
							

							CadTool3dUniversal.DeSelectObjects(true,document,selectedBars);
							TrimCutElement.CutObjectsFree(this, trimProps);

							// A fresh element selection restarts the loop for the next cut.
							cadToolSelectElements = new CadToolSelectElements(Document, Foil, this, undoText, null, null);
							cadToolSelectElements.statusText = statusText;
							Document.ToolStack.Push(cadToolSelectElements, true);
						}
						
						#endregion
					}
				}
			}
			catch (System.Exception ex)
			{
				// Any failure in a step ends with the selection cleared, the error shown and the
				// tool ended.
				CadTool3dUniversal.DeSelectObjects(true,document,selectedBars);
				System.Windows.Forms.MessageBox.Show(ex.Message, this.undoText, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
				this.Document.ToolStack.AbortAllTools();
			}
		}

	}
}
