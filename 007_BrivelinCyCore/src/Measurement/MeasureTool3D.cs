using System.Windows.Forms;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;

namespace Brivelin.CyCore.Measurement
{
	/// <summary>
	/// Measures distances in 3D views, either between two picked points or along highlighted body
	/// edges, once or as a chain.
	/// </summary>
	public class MeasureTool3D : ToolNPoints
	{
      #region Members

	   private Vector3 _p1 = new Vector3();
	   private Vector3 _p2 = new Vector3();

	   /// <summary>
	   /// A chain of selected points or a single selection. <para></para>
	   ///
	   /// In chain mode, it keeps going, with the last select point being 
	   /// the first for the next selection. Escape to quit. <para></para>
	   /// 
	   /// Default value: False
	   /// </summary>
	   private bool _chainMode;

	   /// <summary>
	   /// Use the edges of the body. If you highlight some edge,
	   /// <para></para>
	   /// 
	   /// it will be used for measurement instead of the selected point.
	   /// </summary>
	   private bool _edgeMode;

		private readonly ViewMan3D _backViewMan;

      #endregion

      #region Construction

	   public MeasureTool3D(Document  doc, BFoil  foil, string  undoText,
	                        bool      chainMode, bool  edgeMode)
			: base( doc, foil, undoText, null, ExclusiveMode.Exclusive, 3)
		{
			restrictToWorkingPlane = false;

			_chainMode = chainMode;
         _edgeMode = edgeMode;
		    _backViewMan = StartViewMap.ViewMan as ViewMan3D;
		    cursor = new CursorMeasure3D(this);
		    EnsureVisibiliy(Application.ActiveView, typeof(BMeasure3D));
	   }
      #endregion

      #region Mouse Actions

      protected override Result TransferPoint(Vector3 point)
		{
			// Only 3D views take part; picks in any other view are dropped without ending the
			// tool.
			if (CurrentViewMap as ViewMap3D == null)
				return Result.GoOn;

			if (startViewMap == null)
				startViewMap = CurrentViewMap as ViewMap3D;

			// All picks must come from the view the first pick was made in, because the measure is
			// inserted into that view.
			if (startViewMap == null || startViewMap != CurrentViewMap)
				return Result.GoOn;

			// The first pick is already stored, so a second pick within 0.001 of it is ignored
			// rather than turned into a zero-length measure.
			if (Count == 1)
			{
				if (Points[0].NearEqual(point, 0.001))
					return Result.GoOn;
			}

		   var result = base.TransferPoint(point);

			if (_edgeMode)
			{
				if (lastSnapInfo != null)
				{
					if (lastSnapInfo.Count > 0)
					{
						// Each highlighted line snap becomes its own measure, and the point count
						// is reset so no picked point carries over between edges.
						for (var i = 0; i < lastSnapInfo.Count; i++)
						{
							if (lastSnapInfo[i].Type == SnapData.SnapType.Line)
							{
								_p1.CopyValuesFrom(lastSnapInfo[i].SnapLineWC.p1);
								_p2.CopyValuesFrom(lastSnapInfo[i].SnapLineWC.p2);
								CreateMeasure();
								Count = 0;
							}
						}
					}
				}
				return Result.GoOn;
			}

			// After the first pick both ends hold the same point, so the measure can be previewed
			// from it.
			if (Count == 1)
			{
				_p1.CopyValuesFrom(point);
				_p2.CopyValuesFrom(point);
				return Result.GoOn;
			}

			_p2.CopyValuesFrom(point);
			CreateMeasure();

			if (_chainMode)
			{
				// In chain mode the end of this measure becomes the start of the next, leaving one
				// point pending.
				Points[0] = Points[1];
				_p1.CopyValuesFrom(_p2);
				Count = 1;
			}
			else
			{
				Points.Clear();
				Count = 0;
			}
			return Result.GoOn;

		}

      public override Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
      {
         var res = base.OnKeyDown(sender, e, viewMap);

         if (!_chainMode)
            return res;

         // A chain never finishes on its own, so Escape ends it; single mode keeps the base
         // result.
         return e.KeyCode == Keys.Escape ? Result.Done : res;
      }

		#endregion

		#region Context Menu
      public override void Menu_CancelClick(object sender, System.EventArgs e)
		{
			UpdateAllViews(ViewUpdateReason.ClearCursor);
			document.ToolStack.Pop(Result.Abort);
		}

      #endregion
      #region Public API

		/// <summary>
		/// Returns the start point in length units (e.g. millimeters)
		/// </summary>
		public Vector3 P1
		{
			get
			{
				return _p1;
			}
			set
			{
				_p1 = value;
			}
		}

		/// <summary>
		/// Returns the end point in length units (e.g. millimeters)
		/// </summary>
		public Vector3 P2
		{
			get
			{
				return _p2;
			}
			set
			{
				_p2 = value;
			}
		}

		public bool ChainMode
		{
			get
			{
				return _chainMode;
			}
			set
			{
				_chainMode = value;
			}
		}

		public bool EdgeMode
		{
			get
			{
				return _edgeMode;
			}
			set
			{
				_edgeMode = value;
			}
		}
      #endregion

      #region ViewMap Changes

      public ViewMan3D StartViewMan
		{
			get
			{
				return _backViewMan;
			}
		}


      #endregion

      #region Impl.

      private void CreateMeasure()
		{
			UpdateAllViews(ViewUpdateReason.ClearCursor);

			// Ends closer than 0.001 produce no measure, though the cursor is still cleared.
			if (_p1.NearEqual(_p2, 0.001))
				return;

         var measure = new BMeasure3D(document, startViewMap as ViewMap3D, _p1, _p2);
         document.InsertExclusively(measure, startViewMap, undoText);
      }

      #endregion
   }
}
