/*
 * Runs the two-point command that places a temperature label on a 2D plot view. TransferPoint
 * handles both clicks. On the first it finds the plot element in the view, records the start view
 * map, switches on the detail's labels, fills the label text and sizes the CursorTemperatureLabel
 * frame. On the second it checks that the view is the same 2D view, builds the TemperatureLabel,
 * inserts it and resets. Text and label properties come from one property list that the
 * constructor seeds when it is empty, and ToggleInputMode cycles the text alignment that the
 * cursor preview reads.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Text;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Text;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools
{
	public class ToolTemperatureLabel : ToolNPoints
	{
		/// <summary>
		/// Static, so one instance is shared by every tool of this type.
		/// </summary>
		public static ObjectDetectionArgs DetectionArgs = new ObjectDetectionArgs();

		private readonly BasePropertiesCollList m_PropertyCollList;

		/// <summary>
		/// Candidates for Menu_ItemSelect; TransferPoint sets this to null on each first point.
		/// </summary>
		private BaseObjectCollList m_PlanarLabelObjects;
		/// <summary>
		/// Plot element the label refers to. It is found on the first point and may be replaced on
		/// the second.
		/// </summary>
		private BaseObject m_PlanarLabelObject;
		/// <summary>
		/// First point in view-manager coordinates. It is set on the first point and passed to the
		/// label on the second.
		/// </summary>
		private Vector3 m_startPoint;

		/// <summary>
		/// Add AEC standard data here if necessary (not). TextProperties are added by the tool automatically.
		/// </summary>
		public ToolTemperatureLabel(Document doc, BFoil foil, string undoText) :
			base(doc, foil, undoText, null, Tool.ExclusiveMode.NoExclusion, 2) //n-points tool with 2 points
		{
			restrictToWorkingPlane = false;
			// The list is seeded only when empty, so entries already present are kept. TextProps
			// and TextLabelProps return null if their type is missing.
			m_PropertyCollList = Application.BaseProps.FindBasePropertiesList(typeof(TemperatureLabel), 0);

			if(m_PropertyCollList.Count == 0)
			{
				m_PropertyCollList.Add(new TemperatureLabelProperties());
				m_PropertyCollList.Add(new CyCore.Text.TextProperties(typeof(TemperatureLabel), 0));
			}

			// Each new tool starts at Left/Top, the first state of the ToggleInputMode cycle,
			// whatever alignment the list held.
			TextProps.TextData.HAlign = CyGUI.Drawing.HAlignment.Left;
			TextProps.TextData.VAlign = CyGUI.Drawing.VAlignment.Top;

			cursor = new CursorTemperatureLabel(this);
		}

		#region public properties

		public override BasePropertiesCollList Properties
		{
			get
			{
				return m_PropertyCollList;
			}
		}

		#endregion

		/// <summary>
		/// Cycles through nine states: Left/Top, Left/Center, Left/Bottom, Center/Bottom,
		/// Right/Bottom, Right/Center, Right/Top, Center/Top, Center/Center, then back to Left/Top.
		/// Any other pairing is left unchanged, but the views are still repainted so the preview
		/// reflects the current alignment.
		/// </summary>
		public override void ToggleInputMode()
		{
			TextProperties props = TextProps;

			if (props == null)
			{
				return;
			}

			if(props.TextData.HAlign == CyGUI.Drawing.HAlignment.Left && props.TextData.VAlign == CyGUI.Drawing.VAlignment.Top)
			{
				props.TextData.VAlign = CyGUI.Drawing.VAlignment.Center;
			}
			else if (props.TextData.HAlign == CyGUI.Drawing.HAlignment.Left && props.TextData.VAlign == CyGUI.Drawing.VAlignment.Center)
			{
				props.TextData.VAlign = CyGUI.Drawing.VAlignment.Bottom;
			}
			else if (props.TextData.HAlign == CyGUI.Drawing.HAlignment.Left && props.TextData.VAlign == CyGUI.Drawing.VAlignment.Bottom)
			{
				props.TextData.HAlign = CyGUI.Drawing.HAlignment.Center;
			}
			else if (props.TextData.HAlign == CyGUI.Drawing.HAlignment.Center && props.TextData.VAlign == CyGUI.Drawing.VAlignment.Bottom)
			{
				props.TextData.HAlign = CyGUI.Drawing.HAlignment.Right;
			}
			else if (props.TextData.HAlign == CyGUI.Drawing.HAlignment.Right && props.TextData.VAlign == CyGUI.Drawing.VAlignment.Bottom)
			{
				props.TextData.VAlign = CyGUI.Drawing.VAlignment.Center;
			}
			else if (props.TextData.HAlign == CyGUI.Drawing.HAlignment.Right && props.TextData.VAlign == CyGUI.Drawing.VAlignment.Center)
			{
				props.TextData.VAlign = CyGUI.Drawing.VAlignment.Top;
			}
			else if (props.TextData.HAlign == CyGUI.Drawing.HAlignment.Right && props.TextData.VAlign == CyGUI.Drawing.VAlignment.Top)
			{
				props.TextData.HAlign = CyGUI.Drawing.HAlignment.Center;
			}
			else if (props.TextData.HAlign == CyGUI.Drawing.HAlignment.Center && props.TextData.VAlign == CyGUI.Drawing.VAlignment.Top)
			{
				props.TextData.VAlign = CyGUI.Drawing.VAlignment.Center;
			}
			else if (props.TextData.HAlign == CyGUI.Drawing.HAlignment.Center && props.TextData.VAlign == CyGUI.Drawing.VAlignment.Center)
			{
				props.TextData.HAlign = CyGUI.Drawing.HAlignment.Left;
				props.TextData.VAlign = CyGUI.Drawing.VAlignment.Top;
			}

			UpdateAllViews(ViewUpdateReason.Repaint);
		}

		/// <summary>
		/// Clearing startViewMap also stops CursorTemperatureLabel from drawing a preview until a
		/// new first point is taken.
		/// </summary>
		private void ResetTool()
		{
			Points.Clear();
			Count = 0;
			startViewMap = null;
			m_PlanarLabelObject = null;
		}

		/// <summary>
		/// Every path returns OnlyDxPrio, except a caught exception, which returns Canceled.
		/// </summary>
		protected override Result TransferPoint(Vector3 point)
		{
			try
			{
				Result result = base.TransferPoint(point);
				if (result == Result.PointOK)
				{
					// The second point must come from the same view map as the first, and it must
					// be a ViewMap2D. Otherwise only the second point is dropped and the tool
					// waits for another.
					if(Count == 2)
					{
						if ( ! currentViewMap.Equals(startViewMap) || ! (currentViewMap is ViewMap2D) )
						{
							Count = 1;
							Points.RemoveAt(1);
							return Result.OnlyDxPrio;
						}

						// A plot element found on the current foil replaces the one from the first
						// point; if none is found, the earlier one is kept.
						Plot2DElement planarSectionObject = Plot2DElement.GetPlotData2DFromFoil(currentViewMap.ViewFoil);

						if(planarSectionObject != null)
						{
							m_PlanarLabelObject = planarSectionObject;
						}

						bool isViewSpecific = currentViewMap.ViewMan.PrefersViewSpecific;

						// Points[0] and m_startPoint are the first point in world and in
						// view-manager coordinates, and Points[1] is where the label is moved.
						// View-specific labels go only into the current view map; the others go
						// into the tool's foil.
						TemperatureLabel l = new TemperatureLabel(Document, m_PlanarLabelObject, currentViewMap.View, isViewSpecific, TextProps, TextLabelProps, Points[0], m_startPoint);
						l.Transformation.MoveTo(Points[1]);
						if (l.IsViewSpecific)
						{
							Document.InsertExclusively(l, currentViewMap, undoText);
						}
						else
						{
							Document.Insert(l, foil, undoText);
						}

						ResetTool();
					}
				}
				else if (result == Result.OnlyDxPrio)
				{
					// First point: if the view's foil holds no plot element, the tool resets and
					// the click is ignored.
					if (Count == 1)
					{
						m_PlanarLabelObjects = null;
						m_PlanarLabelObject = null;
						IViewMapGeo slicedViewMap = currentViewMap as IViewMapGeo;
						if(slicedViewMap != null)
						{
							m_PlanarLabelObject = Plot2DElement.GetPlotData2DFromList(slicedViewMap.ViewFoil.BaseObjectList);
						}

						if(m_PlanarLabelObject == null)
						{
							ResetTool();
							return Result.OnlyDxPrio;
						}
						else
						{
							startViewMap = currentViewMap;

							// switch ON the display the wall labels
							PsiDetail3DElement psiDetail3DElement = PsiTherm3D.GetActivePsiDetail3DElement();
							// If the active detail's labels are off, they are turned on and both
							// its control form and the start view's drawing are refreshed.
							if (psiDetail3DElement.DetailProps.DrawLabels == false)
							{
								psiDetail3DElement.DetailProps.DrawLabels = true;
								PsiTherm3D.UpdatePsiTherm3DCtrlForm();
								PsiDetail3DElement.UpdateDrawing(startViewMap.View, psiDetail3DElement.DetailProps);
							}

							ViewMap2D viewMap = currentViewMap as ViewMap2D;
							if ( viewMap != null)
							{
								// The world point goes to device pixels and then to view-manager
								// coordinates, so m_startPoint lands on whole pixel positions.
								System.Drawing.Point dcPoint = currentViewMap.WCtoDC(Points[0]);
								m_startPoint = new Vector3(viewMap.CoordinateTransformation.DCtoViewManC(dcPoint));
								// The label text is filled from the plot element at m_startPoint,
								// and the cursor frame is sized from the text properties before
								// the second point is picked.
								TemperatureLabel.UpdateItemText(m_PlanarLabelObject, m_startPoint, TextLabelProps, TextProps);

								CursorTemperatureLabel cursor = this.cursor as CursorTemperatureLabel;
								if(cursor != null)
								{
									cursor.UpdateParams(currentViewMap.View, TextProps);
								}
							}
							else
							{
								// Without a ViewMap2D the first point is discarded and the count
								// drops to zero.
								Count = 0;
								Points.Clear();
								return Result.OnlyDxPrio;
							}
						}
					}
				}
				return Result.OnlyDxPrio;
			}
			catch(Exception exc)
			{
				// Any exception logs its stack trace and resets the tool, so no half-collected
				// points remain.
				CyUtil.Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Error);
				ResetTool();
				return Result.Canceled;
			}
		}

		#region ITool implementation: overridable methods

		public override void SetStatusbarText()
		{
			if (Count == 0)
			{
				// Before the first point this asks for a point. Afterwards it shows the current
				// point with each coordinate rounded to two places, so 1.23456 shows as 1.23.
				Application.StatusbarText = string.Format(Msg.SelectPointN, ResourceHelper.GetString(Msg.WindowDormer), ResourceHelper.GetString(Msg.RightClickOptions));
			}
			else
			{
				Application.StatusbarText = string.Format(Msg.SelectPointPxPyPz, ResourceHelper.GetString(Msg.WindowDormer), ResourceHelper.GetString(Msg.PlacementPoint), Brivelin.CyMath.Util.Round(currentPoint.x, 2), Brivelin.CyMath.Util.Round(currentPoint.y, 2), Brivelin.CyMath.Util.Round(currentPoint.z, 2));
			}
		}

		public override void Menu_PropertiesClick(object sender, CyUtil.Windows.Forms.DialogEventArgs e)
		{
			base.Menu_PropertiesClick(sender, e);

			if (e.DialogResult == System.Windows.Forms.DialogResult.OK)
			{
				// After OK the font object is rebuilt from the edited text properties.
				TextProps.CreateFontObject();
			}
		}
		#endregion

		#region private methods

		private void Menu_ItemSelect(object sender, EventArgs e)
		{
			System.Windows.Forms.MenuItem menuitem = sender as System.Windows.Forms.MenuItem;

			if(menuitem != null)
			{
				// Takes the candidate at the clicked item's index, which assumes
				// m_PlanarLabelObjects is set and has that index.
				m_PlanarLabelObject = m_PlanarLabelObjects[menuitem.Index] as BaseObject;
			}
		}

		#endregion

		#region public properties

		public TextProperties TextProps
		{
			get
			{
				// Looked up by type on each access, so it returns whatever entry the list
				// currently holds.
				return m_PropertyCollList.GetTypedObject(typeof(TextProperties)) as TextProperties;
			}
		}

		public TemperatureLabelProperties TextLabelProps
		{
			get
			{
				return m_PropertyCollList.GetTypedObject(typeof(TemperatureLabelProperties)) as TemperatureLabelProperties;
			}
		}

		#endregion

		#region static methods

		public static void OnTextLabelHowLineClick(IView activeView)
		{
			if (activeView != null)
			{
				// A tool is created only for a graphic view that has a document, and is pushed
				// onto that document's tool stack.
				if (activeView.IsGraphicView == true && activeView.Document != null)
				{
					ToolTemperatureLabel tool = new ToolTemperatureLabel(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(Msg.Text));
					activeView.Document.ToolStack.Push(tool, true);
				}
			}
		}
		#endregion

	}
}
