using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CySolid;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.V2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	/// <summary>
	/// Origin
	/// </summary>
	[Serializable]
	public class BOrigin : BVisuObject
	{
		#region private variables

		/// <summary>
		/// The arrow heads are drawn filled in solid black.
		/// </summary>
		private FillProperties arrowFillProps = new FillProperties(FillStyle.Solid, System.Drawing.Color.Black);

		private ISceneNode originObject;

		private const string OriginFileName = "Origin.c1obj";

		#endregion

		/// <summary>
		/// Standard Konstruktor
		/// </summary>
		/// <param name="doc"></param>
		public BOrigin(Document doc)
			: base(doc, false)
		{
			
			// Set filename (resource-folder)
			fileName = System.IO.Path.Combine(GlobalConfig.AppDataPath, "Origin.c1obj");
			
			// create visu object
			LoadVisuObject();

			// Internal: the model cannot be edited and gives no snaps.
			if (visualizationObject != null)
			{
				//Not modifiable, no snaps, 2D representation only
				visualizationObject.IsInternal = true;
			}
		}

		/// <summary>
		/// Kopierkonstruktor
		/// </summary>
		/// <param name="source"></param>
		public BOrigin(BOrigin source)
			: base(source)
		{
			// The copy shares the same scene node as the source.
			originObject = source.originObject;
		}

		/// <summary>
		/// Deserialisierungskonstruktor.
		/// Instanton wird anhand der gespeicherten Informationen erstellt und reinitialisiert.
		/// </summary>
		/// <param name="info">Serialisierungsinformation</param>
		/// <param name="context">Serialisierungskontext</param>
		protected BOrigin(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		///<summary>
		/// <see cref="IModify.IsMutableBy"/>
		///</summary>
		public override bool IsMutableBy(Modifications modifications)
		{
			return false;
		}
		#region IModify Members

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		#endregion

		#region IRepresentation2D Members

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// The marker is always drawn at the world origin, not at any stored position of the
			// object.
			Vector2 zero = new Vector2(viewMan.WCtoViewManC(new Vector3(0, 0, 0)));
			// Circle radius 0.075; the axis lines run from -0.2 to +0.3 around the origin.
			Circle2 c2 = new Circle2(zero, 0.075);
			Poly2 circle = c2.Discretize();

			// Draw origin circle
			viewMan.InsertPoly2(this, circle, LineProperties.Default, FillProperties.Empty, V2DObjectBehaviorFlags.Visible, 0);

			// Draw origin cross
			viewMan.InsertLineSegment(this, new Vector2(zero.x, zero.y - 0.2), new Vector2(zero.x, zero.y + 0.3), LineProperties.Default,
								V2DObjectBehaviorFlags.Visible, 0);
			viewMan.InsertLineSegment(this, new Vector2(zero.x - 0.2, zero.y), new Vector2(zero.x + 0.3, zero.y), LineProperties.Default,
								V2DObjectBehaviorFlags.Visible, 0);

			// Draw Y-axis arrow
			Poly2 arrow1 = new Poly2();
			// The Y arrow head is a triangle with its base at y = 0.3 and its tip at y = 0.35, so
			// it sits on the end of the 0.3 line.
			int ind = arrow1.Points.Add(new Vector2(0.05, 0.3));
			ind = arrow1.Points.Add(new Vector2(-0.05, 0.3));
			ind = arrow1.Points.Add(new Vector2(0.0, 0.35));
			arrow1.Closed = true;
			arrow1.Translate(zero);
			viewMan.InsertPoly2(this, arrow1, LineProperties.Default, arrowFillProps, V2DObjectBehaviorFlags.Visible, 0);

			// Draw X-axis arrow
			arrow1.Points.Clear();
			ind = arrow1.Points.Add(new Vector2(0.3, 0.05));
			ind = arrow1.Points.Add(new Vector2(0.3, -0.05));
			ind = arrow1.Points.Add(new Vector2(0.35, 0.0));
			arrow1.Closed = true;
			arrow1.Translate(zero);
			viewMan.InsertPoly2(this, arrow1, LineProperties.Default, arrowFillProps, V2DObjectBehaviorFlags.Visible, 0);
		}

		#endregion

		#region IRepresentation3D Members
		/// <summary>
		/// Insert 3D representation
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			if (originObject != null)
			{
				// Nothing is drawn in 3D while originObject is null.
				viewMan.InsertVisualizationObject(this, originObject);
			}
		}
		#endregion

		#region ICloneable Members
		/// <summary>
		/// Clone this object
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			BOrigin cloneObject = new BOrigin(this);
			cloneObject.objectGuid = Guid.NewGuid();
			return cloneObject;
		}
		/// <summary>
		/// Clone this object (UndoRedo)
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			BOrigin cloneObject = new BOrigin(this);
			return cloneObject;
		}
		#endregion

		#region IIdentify Members

		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
			// Set filename (resource-folder)
			fileName = System.IO.Path.Combine(GlobalConfig.AppDataPath, "Origin.c1obj");
			
			// create visu object
			LoadVisuObject();
		}

		#endregion

	}
}
