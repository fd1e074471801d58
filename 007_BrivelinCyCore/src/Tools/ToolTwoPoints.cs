using System;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Cursors;
using Cursor = Brivelin.CyCore.Cursors.Cursor;

namespace Brivelin.CyCore.Tools
{
	/// <summary>
	/// A specialised <c>Tool</c> derivate that defines the nessesary methods for tools using two points for to define an object.
	/// </summary>
	/// <example>
	/// <code>
	/// class MyTool : ToolTwoPoints
	/// {
	///		(1) public MyTool() : base( exclusiveMode )
	///		(2) {
	///			(3) description
	/// 	}
	///		(4) protected override bool IsValid()
	///		(5) {
	///			(6) if ( startPoint != null && currentPoint != null
	///			(7) {
	///				(8) return currentPoint.GetDistanceTo( startPoint ) > 0.00001;
	///			(9) }
	///			(10) return false;
	///		(11) }
	///		(12) protected override void Transfer()
	///		(13) {
	///			(14) Application.MessageBox( "Start: " + startPoint + ", Current: " + currentPoint );
	///		(15) }
	/// }
	/// </code>
	/// </example>
	/// <seealso cref="Tool"/>
	public class ToolTwoPoints : Tool, INextPointTool
	{
   #region Members
		protected int count;
		protected Vector3 startPoint;
   #endregion
   #region Constructor
		/// <summary>
		/// Creates a new <c>ToolTwoPoints</c> instance.
		/// </summary>
		/// <param name="doc">The <c>Document</c>.</param>
		/// <param name="foil">The <c>BFoil</c> object under construction. <c>null</c> means no <c>BFoil</c> teken pan.</param>
		/// <param name="undoText">The text shown in <b>Edit</b> menue's <b>Undo</b> menu item.</param>
		/// <param name="cursor">The <c>Cursor</c> object associated with the tool.</param>
		/// <param name="exclusiveMode">The exclusiveMode that determines wheter the tool can be used as consecutive tool or not.</param>
		public ToolTwoPoints( Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode )
				: base( doc, foil, undoText, cursor, exclusiveMode )
		{
			this.cursor.Tool = this;
			count = 0;
		}
   #endregion
   #region Properties
		/// <summary>
		/// Zero until the first point is set.
		/// </summary>
		public double CurrentDistance
		{
			get
			{
				if ( startPoint != null )
				{
					return currentPoint.GetDistanceTo( startPoint );
				}
				return 0;
			}
		}
		/// <summary>
		/// In 2D the angle is taken in ViewMan coordinates to match the drawn view; in 3D only x
		/// and y of the world points are used. For any other view type it is 0.
		/// </summary>
		public double CurrentAngle
		{
			get
			{
				if ( startPoint != null )
				{
					Vector2 a = null;
					Vector2 b = null;
					ViewMap2D viewMap2D = currentViewMap as ViewMap2D;
					if ( viewMap2D != null )
					{
						a = new Vector2( viewMap2D.ViewMan2D.WCtoViewManC( startPoint ) );
						b = new Vector2( viewMap2D.ViewMan2D.WCtoViewManC( currentPoint ) );
					}
					if ( currentViewMap is ViewMap3D )
					{
						a = new Vector2( startPoint );
						b = new Vector2( currentPoint );
					}
					if ( a != null )
					{
						return (b - a).Angle;
					}
				}
				return 0;
			}
		}
		public Vector3 PreviousPoint
		{
			get
			{
				return startPoint;
			}
		}
		public virtual Vector3 StartPoint
		{
			get
			{
				return startPoint;
			}
			set
			{
				startPoint = value;
			}
		}
		public virtual int Count
		{
			get
			{
				return count;
			}
			set
			{
				count = value;
			}
		}
   #endregion
   #region Methods
		/// <summary>
		/// Aborting after the first point only withdraws that point and keeps the tool running; any
		/// other abort stays as the base decided.
		/// </summary>
		public override Tool.Result Finish( bool aborted )
		{
			Tool.Result result = base.Finish( aborted );
			if ( aborted )
			{
				if ( count == 1 )
				{//  in diesem Fall gibt es doch ein UpdateAllViews fuer das Eintragen des 1. Punktes
					count = 0;
					result = Tool.Result.GoOn;
				}
			}
			return result;
		}
		/// <summary>
		/// Overwritten method from <see cref="Tool.TransferPoint"/>.
		/// </summary>
		/// <param name="point">A <c>Vector3</c> object containing the current cooordinates</param>
		/// <returns>A <c>Tool.Result</c> object that informs whether to continue the tool or to cancel it.</returns>
		protected override Tool.Result TransferPoint( Vector3 point )
		{
			base.TransferPoint( point );
			count++;
			// A second point nearly equal to the start is discarded and the tool waits again for a
			// second point, so zero-length input never finishes the tool.
			if ( count >= 2 )
			{
				if ( startPoint.NearEqual( point ) )
				{
					count = 1;
					return Tool.Result.GoOn;
				}
				else
				{
					if ( ShouldCloseToolOptionsWindow )
					{
						Application.CloseToolOptionsWindow();
					}
				}
				return Tool.Result.Done;
			}
			else
			{
				// A copy is stored so later changes to CurrentPoint do not move the start.
				startPoint = new Vector3( CurrentPoint );
				CreateOptionsControl();
			}
			return Tool.Result.GoOn;
		}
		public override void SetStatusbarText()
		{
			if ( Count == 0 )
			{
				Application.StatusbarText = string.Format( A.UA.L(25200)/* {0} erste Koordinate {1} */,
														   ResourceHelper.GetString( A.UA.L(25219)/* Punkt setzen */ ) ,
														   ResourceHelper.GetString( A.UA.L(40430)/* Esc = Abbruch */ ) );
			}
			else
			{
				double distance = StartPoint.GetDistanceTo( CurrentPoint );
				Unit unit = Application.DefaultLengthUnit;
				Application.StatusbarText = String.Format( A.UA.L(39100)/* {0} {1} {2} : {3}  {4}  {5}   {6} : {7} */,
														   ResourceHelper.GetString( A.UA.L(25219)/* Punkt setzen */ ),
														   ResourceHelper.GetString( A.UA.L(40477)/* Esc wieder freigeben */ ),
														   ResourceHelper.GetString( A.UA.L(39679)/* Letzte */ ),
														   unit.FormatValue( startPoint.x, false ),
														   unit.FormatValue( startPoint.y, false ),
														   unit.FormatValue( startPoint.z, false ),
														   ResourceHelper.GetString( A.UA.L(40520)/* Länge */ ),
														   unit.FormatValue( distance, false ) );
			}
		}
		protected override void CreateOptionsControl()
		{
			if ( Application.Settings.Tool.ShowOptionsControl( GetType() ) )
			{
				// The options control is replaced only when absent or of another type; an existing
				// one keeps its state.
				if ( optionsControl == null ||
					 ! ( optionsControl is NextPointOptionsControl ) )
				{
					optionsControl = new NextPointOptionsControl( (INextPointTool)this );
				}
			}
		}
		public override Tool.Result OnKeyDown( object sender, KeyEventArgs e, IViewMapGeo viewMap )
		{
			Tool.Result result = base.OnKeyDown( sender, e, viewMap );
			if ( result == Tool.Result.Abort )
			{
				// Esc after the first point returns to waiting for a first point instead of
				// leaving the tool.
				if ( count == 1 )
				{
					count = 0;
					if ( ShouldCloseToolOptionsWindow )
					{
						Application.CloseToolOptionsWindow();
					}
					return Tool.Result.GoOn;
				}
			}
			return result;
		}
		public override Tool.Result OnMouseMove( object sender, MouseEventArgs e, IViewMapGeo viewMap )
		{
			Tool.Result result = base.OnMouseMove( sender, e, viewMap );
			NextPointOptionsControl nextPointOptionsControl = optionsControl as NextPointOptionsControl;
			if ( nextPointOptionsControl != null )
			{
				nextPointOptionsControl.CurrentDistance = CurrentDistance;
				nextPointOptionsControl.CurrentAngle = CurrentAngle;
			}
			return result;
		}
  #endregion
	}
}
