using System;
using System.Windows.Forms;
using Brivelin.AECPlus.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Measurement;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PlugIns;
using Brivelin.PlugIns.PsiTherm.Elements.Tools;


namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
	#region ToolUValueLength ////////////////////////////////////////////////////
	/// <summary>
	/// Class contains the Tool(code) for user input during the creation of UValues.
	/// It is a modified <see cref="ToolMeasureDistance"/>
	/// </summary>
	public class ToolUValueLength : Brivelin.CyCore.Tools.ToolNPoints
	{
		#region fields //////////////////////////////////////////////////////////

		private int m_steps;
		private int m_nPoints;
		private Vector3 m_p1, m_p2;
		private Brivelin.CyCore.Measurement.MeasureType m_type;
		private Brivelin.CyMath.Collections.Vector3List m_measurePoints;
		private Brivelin.CyCore.Measurement.MeasureProperties m_props;
		private bool m_lineMoving;
		private System.Windows.Forms.Form m_dialog;
		private readonly System.Windows.Forms.FormWindowState m_dialogWindowState;

		#endregion //////////////////////////////////////////////////////////////


		#region constructor /////////////////////////////////////////////////////
		public ToolUValueLength(Brivelin.CyCore.Document doc, Brivelin.CyCore.BFoil foil, string undoText,
                                    Brivelin.CyCore.Cursors.Cursor cursor, int nPoints, Brivelin.CyCore.Measurement.MeasureType measureType,
                                                Tool.ExclusiveMode mode, System.Windows.Forms.Form dialogHideAndShow)
			:base(doc, foil, undoText, cursor, mode, nPoints)
		{
            // The tool reports itself as its own result object.
            resultingObject = this;
			m_dialog = dialogHideAndShow;
			// The dialog's window state is saved so it can be restored when the dialog is shown
			// again in OnDeactivate.
			m_dialogWindowState = (m_dialog != null) ? m_dialog.WindowState : FormWindowState.Normal;
               
			restrictToWorkingPlane = false;

			m_props = (Brivelin.CyCore.Measurement.MeasureProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(Brivelin.CyCore.Measurement.BMeasure), (int)measureType);

			if (m_props == null)
			{
				m_props = new Brivelin.CyCore.Measurement.MeasureProperties(measureType);
			}

			m_steps = 0;
			// A chain measure needs one point per step; every other measure type needs two.
			m_nPoints = 1;
            m_type = measureType;
			if (m_type != Brivelin.CyCore.Measurement.MeasureType.Chain)
			{
                m_nPoints = 2;
			}
			m_measurePoints = new Brivelin.CyMath.Collections.Vector3List();

			CreateCursor();

            Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("P2.PickP1.Txt");

			// if Tool has been started, ensure that things visibile (id they are invisible, user cannot interact)
			Tool.EnsureVisibiliy(Brivelin.CyCore.Application.ActiveView, typeof(Brivelin.CyCore.Measurement.BMeasure));
			Tool.EnsureVisibiliy(Brivelin.CyCore.Application.ActiveView, typeof(Brivelin.CyCore.Measurement.BMeasureText));

		}

		#endregion //////////////////////////////////////////////////////////////


		#region events //////////////////////////////////////////////////////////

		/// <summary>
		/// Tool can be notified after it has finsihed operation
		/// </summary>
		public event EventHandler<ObjectEventArgs> OnToolFinished;

		#endregion //////////////////////////////////////////////////////////////


		#region properties //////////////////////////////////////////////////////

		/// <summary>
		/// Tool returns a list of available property sets to choose from.
		/// Return null if no property is available or there are not supposed to be changed by user.
		/// </summary>
		public override Brivelin.CyCore.Collections.BasePropertiesCollList Properties
		{
			get
			{
				Brivelin.CyCore.Collections.BasePropertiesCollList bpcl = new Brivelin.CyCore.Collections.BasePropertiesCollList();
				bpcl.Add(this.m_props);
				return bpcl;
			}
		}

		public Vector3 P1
		{
			get { return m_p1; }
			set { m_p1 = value; }
		}


		public Vector3 P2
		{
			get { return m_p2; }
			set { m_p2 = value; }
		}


		public Brivelin.CyCore.Measurement.MeasureType Type
		{
			get { return m_type; }
			set { m_type = value; }
		}


		public Brivelin.CyMath.Collections.Vector3List MeasurePoints
		{
			get { return m_measurePoints; }
		}


		public Brivelin.CyCore.Measurement.MeasureProperties Props
		{
			get { return m_props; }
		}


		public int NSteps
		{
			get
			{
				return m_nPoints;
			}
		}

		public int Steps
		{
			get
			{
				return m_steps;
			}
		}

		public bool LineMoving
		{
			get { return m_lineMoving; }
		}

		#endregion //////////////////////////////////////////////////////////////


		#region methods /////////////////////////////////////////////////////////

		public virtual void CreateCursor()
		{
			//Set the Cursor
			cursor = new ToolsCursorMeasure(this);
		}

		/// <summary>
		/// Hide specific dialog, that an other one may be opened.
		/// </summary>
		public override void OnActivate()
		{
			base.OnActivate();

			if (m_dialog != null)
			{
				// The dialog is hidden while points are being picked. When the tool deactivates it
				// is shown again and gets the measured length.
				m_dialog.Hide();
			}
		}

		/// <summary>
		/// Show Dialog again and disable tool.
		/// </summary>
		public override void OnDeactivate()
		{
			base.OnDeactivate();

			if (m_dialog != null)
			{
				// The distance is read before the points are cleared below; the listener then
				// receives it as the ObjectEventArgs value.
				double length = GetDistance();

				m_dialog.Show();
				m_dialog.WindowState = m_dialogWindowState;
				m_dialog.BringToFront();

				// Reset only when a dialog was given; without a dialog the points and the count
				// are kept.
				Count = 0;
				Points.Clear();

				if (OnToolFinished != null)
				{
					ObjectEventArgs e = new ObjectEventArgs(length);
					OnToolFinished(this, e);
				}
			}

		}

        /// <summary>
        /// Returns the result of the tool without calling the base class.
        /// </summary>
        /// <param name="aborted">aborted is true if the current execution is being aborted by 
        /// something or someone.</param>
        public override Result Finish(bool aborted)
		{
			if (aborted)
			{
				// Skips the base Finish: an abort throws the result away, and everything else
				// counts as finished.
				return Result.DisregardResult;
			}
            return Result.Finished;
		}

		/// <summary>
		/// Getting the distance between the points of the measure
		/// </summary>
		/// <returns></returns>
		private double GetDistance()
		{
			if (Points != null)
			{
				// Fewer than two points, a null point or a failing clone all give a length of 0.
				if (Points.Count >= 2)
				{
					if (Points[0] != null)
					{
						if (Points[1] != null)
						{
							try
							{
								Vector3 p1 = Points[0].Clone() as Vector3;
								Vector3 p2 = Points[1].Clone() as Vector3;

								// The clones are stored so that P1 and P2 do not share the tool's
								// live point list.
								m_p1 = p1;
								m_p2 = p2;

								return Math.Abs(p1.GetDistanceTo(p2));
							}
							catch
							{
								return 0.0;
							}
						}
					}
				}
			}
			return 0;
		}


		public override Result OnMouseDown(object sender, MouseEventArgs e, IViewMapGeo viewMap)
		{
			Tool.Result retVal = base.OnMouseDown (sender,e,viewMap);
			

			// A third click means the text position has been picked and the measure is done, so
			// the mouse handling stops here.
			if (Count == 3)
			{
				return Result.Abort;
			}
			
			return Tool.Result.Continue;
		}

		/// <summary>
		/// Called at the MouseMove event of view map
		/// </summary>
		/// <param name="point">current Selection point</param>
		/// <returns>ToolMeasureDistance.Result</returns>
		protected override Result TransferPoint(Vector3 point)
		{
			Tool.Result retVal = base.TransferPoint(point);
			
			ViewMap2D viewMap = this.currentViewMap as ViewMap2D;
            if (viewMap == null)
                return Tool.Result.Continue;

			SetStatusbarText();
			Tool.Result properRetVal = Tool.Result.Continue;

			switch (Count)
			{
				case 0:
				case 1:
					break;
				case 2:
					// A second point equal to the first is dropped, so the tool waits again for a
					// real second point and a zero-length measure is never created.
					if(Points[0].NearEqual(Points[1]))
					{
						Points.RemoveAt(1);
						Count--;
					}
                    break;
                case 3:
                    Vector2 firstPos  =  viewMap.WorldCtoViewManC(Points[0]);
                    // The text angle comes from the direction from the first to the second point
                    // in view coordinates, so the text lines up with the line as drawn.
                    Vector2 secondPos =  viewMap.WorldCtoViewManC(Points[1]).SubtractNormalized(firstPos);

					// Set the angle of the text to the line
					m_props.TextProps.Angle = secondPos.Angle;
                	
					// calculate result
					CalculateResult();
                	
					// In Mutually mode the tool reports NotChangedFinished instead of Finished.
					if (ExclusivityMode == Tool.ExclusiveMode.Mutually)
					{
						return Result.NotChangedFinished;
					}
					return Result.Finished;
		
				default:
					return Tool.Result.Continue;
			}

			return properRetVal;
		}

		/// <summary>
		/// Key Down will be processed by base class, removing the points after the Delete Key was found.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		/// <param name="viewMap"></param>
		/// <returns></returns>
		public override Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
		{
			Tool.Result retVal = base.OnKeyDown(sender, e, viewMap);

			// After an abort or a discarded result, all picked points and steps are cleared so the
			// next pick starts from the first point.
			if (retVal == Result.Abort || retVal == Result.DisregardResult)
			{
				Points.Clear();
				m_measurePoints.Clear();
				m_steps = 0;
				Count = 0;
			}

			return retVal;
		}

		/// <summary>
		/// Set the Statusbar after each step, showing the correct text.
		/// </summary>
		public override void SetStatusbarText()
		{
			switch (Count)
			{
				case 0:
					Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("P2.PickP1.Txt");
					break;
				case 1:
					Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("P2.PickP2.Txt");
					break;
				case 2:
					Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("P2.PickTextPos.Txt");
					break;
			}
		}

        /// <summary>
		/// After a point has been alocated, determine the length and angle of the measured length
        /// and insert the resulting measure into the document.
        /// </summary>
		private void CalculateResult()
		{
			this.UpdateAllViews(ViewUpdateReason.Decoration);

            ViewMap2D viewMap = startViewMap as ViewMap2D;
            if (viewMap == null || viewMap.ViewMan == null)
			{
				return;
			}
			bool viewSpecific = viewMap.ViewMan.PrefersViewSpecific;
            
			SetStatusbarText();

			double defLength = 0;
			bool fwSpecified = false;

			// m_measurePoints is only cleared in this class, never filled, so as shown the default
			// length stays 0 and the side flag stays false.
			if (m_measurePoints.Count > 0)
			{
				defLength = this.m_measurePoints[0].GetDistanceTo(this.Points[0]);

                Vector2 m1 = viewMap.WorldCtoViewManC(m_measurePoints[0]);
                Vector2 m2 = viewMap.WorldCtoViewManC(Points[0]);
                Vector2 m3 = viewMap.WorldCtoViewManC(Points[1]);

				fwSpecified = m1.OnLeftSide(m2,m3);
			}

			// The measure is created and inserted inside one undo entry. The entry is closed on
			// both the failure path and the success path.
			bool inUndo = document.DocUndoManager.OpenEntry(Brivelin.CyCore.UndoRedo.UndoManager.UndoType.DoCommit, undoText);
            			
			Brivelin.CyCore.Measurement.BMeasure m = null;
			
			try
			{
                m = new Brivelin.CyCore.Measurement.BMeasure(document, startViewMap.View, viewSpecific, Points[0], Points[1], defLength, fwSpecified, m_type, m_props);
			}
			catch (Exception ex)
			{
                Brivelin.PrilaZo.Logging.Log(this, "LMG_OBJECT_FAILED_TO_BE_CREATED", ex, Brivelin.PrilaZo.LoggingType.Error);
				document.DocUndoManager.CloseEntry();
				return;
			}

			// A view-specific measure goes only into the start view; otherwise it goes onto the
			// tool's foil.
			if (m.IsViewSpecific)
			{
                document.InsertExclusively(m, startViewMap, Document.UndoMode._NoMode);
			}
			else
			{
				document.Insert(m, foil, Document.UndoMode._NoMode);
			}

			document.DocUndoManager.CloseEntry();
		}
		#endregion //////////////////////////////////////////////////////////////
	}
	#endregion //////////////////////////////////////////////////////////////////
}
