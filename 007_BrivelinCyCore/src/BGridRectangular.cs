using System;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	/// <summary >
	/// BGridRect
	/// </summary >
	[Serializable]
	public class BGridRectangular : BaseObject
	{
		#region Protected Objects
		/// <summary >
		/// Enabled
		/// </summary >
		protected bool enabled;
		/// <summary>
		/// Origin
		/// </summary>
		protected Vector3 origin;
		/// <summary>
		/// Distance x
		/// </summary>
		protected double distX;
		/// <summary>
		/// Distance y
		/// </summary>
		protected double distY;
		#endregion

		private bool disposed = false;
		#region Constructors & Destructor
		/// <summary>
		/// Create grid
		/// </summary>
		/// <param name="doc">Document</param>
		/// <param name="gridDistX">Grid dist x </param>
		/// <param name="gridDistY">Grid dist y </param>
		public BGridRectangular(Document doc, double gridDistX, double gridDistY)
			: this(doc, new Vector3(0, 0, 0), gridDistX, gridDistY)
		{
		}
		/// <summary>
		/// Create grid
		/// </summary>
		/// <param name="doc">Document</param>
		/// <param name="gridOrigin">Origin</param>
		/// <param name="gridDistX">Grid distance x</param>
		/// <param name="gridDistY">Grid distance y</param>
		public BGridRectangular(Document doc, Vector3 gridOrigin, double gridDistX, double gridDistY)
			: base(doc)
		{
			// Every constructor subscribes to the grid settings event, so each instance, clones
			// and undo copies included, must be disposed to drop its subscription.
			enabled = true;
			origin = new Vector3(gridOrigin);
			distX = gridDistX;
			distY = gridDistY;


			// The handler keeps this grid in sync with the grid settings dialog; it is removed
			// again only in Dispose(true).
			Application.Settings.Grid.AppliedToObject += new CyUpdateDialogEventHandler(Grid_AppliedToObject);
		}
		/// <summary >
		/// Copy constructor
		/// </summary >
		/// <param name="source">Source object</param >
		public BGridRectangular(BGridRectangular source)
			: base(source)
		{
			enabled = source.enabled;
			origin = new Vector3(source.origin);
			distX = source.distX;
			distY = source.distY;


			Application.Settings.Grid.AppliedToObject += new CyUpdateDialogEventHandler(Grid_AppliedToObject);
		}

		/// <summary >
		/// Constructor
		/// </summary >
		/// <param name="info"></param >
		/// <param name="context"></param >
		protected BGridRectangular(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Keys must match those written in GetObjectData; renaming either side breaks loading
			// of saved documents.
			enabled = (bool)info.GetValue("Enabled", typeof(bool));
			origin = (Vector3)info.GetValue("Origin", typeof(Vector3));
			distX = (double)info.GetValue("DistX", typeof(double));
			distY = (double)info.GetValue("DistY", typeof(double));


			Application.Settings.Grid.AppliedToObject += new CyUpdateDialogEventHandler(Grid_AppliedToObject);
		}

		/// <summary>
		/// Dispose
		/// </summary>
		/// <param name="disposing">true if disposing</param>
		protected override void Dispose(bool disposing)
		{
			try
			{
				// The disposed flag makes a second Dispose call a no-op, so the handler is not
				// removed twice.
				if (!this.disposed)
				{
					if (disposing)
					{
						Application.Settings.Grid.AppliedToObject -= new CyUpdateDialogEventHandler(Grid_AppliedToObject);
					}
					this.disposed = true;
				}
			}
			finally
			{
				// Runs in finally so the base class releases its resources even if unsubscribing
				// throws.
				base.Dispose(disposing);
			}
		}


		#endregion

		#region IModify Members
		/// <summary>
		/// Is object mutable by specified modification
		/// </summary>
		/// <param name="modifications"></param>
		/// <returns></returns>
		public override bool IsMutableBy(Modifications modifications)
		{
			// Grid is immutable per default
			return false;
		}
		/// <summary>
		/// UpdateModified
		/// </summary>
		/// <param name="eventArgs"></param>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}
		#endregion

		#region IRepresentation2D Members

		/// <summary>
		/// Insert 2D representation
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// A disabled grid inserts nothing, so it is neither drawn nor snappable.
			if (!enabled)
				//Not visible and not selectable
				return;

			// Section views never show the grid.
			if (viewMan is ViewManSection)
				return;

			// The grid is infinite, so it has no bounds and only its origin and spacing are
			// passed; the origin is mapped from world to view coordinates first.
			V2DGridRectangular gridRect = new V2DGridRectangular(new Vector2(viewMan.WCtoViewManC(origin)), distX, distY,
			new MarkerProperties(), V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable |
			  V2DObjectBehaviorFlags.Infinite | V2DObjectBehaviorFlags.SupportObject);

			viewMan.InsertV2DObject(this, gridRect);

		}
		#endregion

		#region IRepresentation3D Members
		/// <summary>
		/// Insert 3D representation
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			// not visible in 3D
		}
		#endregion

		#region ICloneable Members
		/// <summary>
		/// Clone this object
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			BGridRectangular cloneObject = new BGridRectangular(this);
			// Clone gets a new identity; CloneUndo keeps the guid so undo can match the copy to
			// the original.
			cloneObject.objectGuid = Guid.NewGuid();
			return cloneObject;
		}
		/// <summary>
		/// Clone this object (UndoRedo)
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			BGridRectangular cloneObject = new BGridRectangular(this);
			return cloneObject;
		}
		#endregion

		#region IIdentify Members

		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.UpperCase:
					return ResourceHelper.GetString("GridRect");
				case TypeNameCase.LowerCase:
				case TypeNameCase.Standard:
				default:
					return base.GetTypeName(nameCase);
			}
		}

		#endregion

		#region ISerializable Members
		///<summary >
		/// GetObjectData
		///</summary >
		///<param name="info"></param>
		///<param name="context"></param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("Enabled", enabled);
			info.AddValue("Origin", origin);
			info.AddValue("DistX", distX);
			info.AddValue("DistY", distY);

		}
		#endregion

		#region Event Handling
		private void Grid_AppliedToObject(object sender, CyUpdateDialogEventArgs e)
		{

			GridSettings settings = sender as GridSettings;
			if (settings != null)
			{
				// Rebuilding the 2D representation only when something changed avoids redrawing
				// every view on each apply.
				if (!SameProperties(settings))
				{
					// Remove old grid rect 2d representation
					objectDocument.ViewManRemove(this, true);

					enabled = settings.Enabled;
					// Settings carry one grid size, so the grid is always square after an apply;
					// for example a size of 0.5 gives distX = distY = 0.5.
					distX = Util.Round(settings.GridSize);
					distY = distX;

					// Add new grid rect 2d representation
					objectDocument.ViewManInsert(this, true);
				}
			}
		}

		private bool SameProperties(GridSettings settings)
		{
			double gridSize = Util.Round(settings.GridSize);
			// Only distX is compared, which is enough because an apply always sets distY equal to
			// it.
			return (enabled == settings.Enabled && Util.NearEqual(distX, gridSize));
		}
		#endregion
	}
}
