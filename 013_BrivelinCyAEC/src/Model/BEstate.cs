/*
 * Model node for an estate contour lying on the terrain, with its editable values kept in an
 * EstateProperties entry of the node's property collection. It draws the contour in top views,
 * gives a polygon for hit tests, feeds a property dialog and copies the edited values back.
 * Serialization stores only the contour here, and once loading finishes the estate adds itself to
 * the terrain's estate list. Clone gives the copy a new guid, while CloneUndo keeps the original
 * one.
 */
using System;
using System.Runtime.Serialization;
using System.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

using Brivelin.CyAEC.Model;

namespace Brivelin.CyAEC.Model
{
	/// <summary>
	/// Model object for an estate contour on the terrain
	/// </summary>
	[Serializable]
	public class BEstate : AECModelNode
	{
		protected Poly2		contour;

		// constructor
		public BEstate(Document doc, IAECModelNode parentNode, Poly2 poly) : base(doc, parentNode) 
		{ 
			if (poly == null) throw new CyUtil.BaseArgumentNullException("poly");

			EstateProperties	estateProps	= new EstateProperties();
			// Props later finds this entry by its type, so it must be added here for Props to
			// return a value.
			int					index		= base.Properties.Add(new EstateProperties());

			this.contour		= poly;
		}

		// copy constructor
		public BEstate(BEstate source) : base(source)
		{
			this.contour		= (Poly2)source.contour.Clone();
		}

		// deserialization constructor
		protected BEstate(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			contour	= (Poly2)info.GetValue("contour", typeof(Poly2));
		}

		#region IBaseObject Members

		public override void Move(Vector3 translation, bool createUndoEntry)
		{
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
		}

		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
		}

		public override void Mirror(Plane plane, bool createUndoEntry)
		{
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
		}

		/// <summary>
		/// Move is the only modification reported as allowed; every other value answers false.
		/// </summary>
		public override bool IsMutableBy(Modifications modification)
		{
			if (modification == Modifications.Move)
			{
				return true;
			}
			return false;
		}


		// CloneUndo
		public override Object CloneUndo()
		{
			// Unlike Clone, the object guid is kept, so the undo copy has the same identity as
			// this node.
			return new BEstate(this);
		}
		#endregion

		#region IBaseObject Members

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// Only top views get a representation; other view managers get nothing drawn.
			if (viewMan as ViewManTopView != null)
			{
				Poly2		poly2d	= new Poly2(this.Contour);

                // The full transformation matrix is applied here, whereas GetPoly2D applies only
                // its translation.
                poly2d.Transform(this.transformation.Matrix);

				viewMan.InsertPoly2(this, poly2d, this.Props.LineProps, FillProperties.Empty, V2DObjectBehaviorFlags.CanHover | V2DObjectBehaviorFlags.CanSelect);
		
			}
		}

		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			if (viewMan as ViewManTopView != null)
			{
				Poly2	poly = new Poly2(contour);

				// Only x and y of the translation are used: a translation of (5, 2, 3) shifts
				// every point by 5 in x and 2 in y, and z is dropped.
				Vector3 translation = transformation.ExtractTranslate();
				poly.Translate(translation.x, translation.y);

				// return coordinates
				return poly;
			}
			else
			{
				return base.GetPoly2D(viewMan);
			}
		}
		#endregion
 
		#region IDialogObject Members

		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			// Without a page dialog the caller gets null instead of a list of data objects.
			if (args.PageDialog == null)
			{
				// no dialog pages available by now!
				return null;
			}

			args.PageDialog.Text = this.Props.ObjectName;
			IList	dataObjects	= AddDialogPages(args);
			// ValueChanged and Closing events send edited data back through OnAppliedData.
			args.PageDialog.DataEventHandling = PageEventHandlingType.ValueChanged | PageEventHandlingType.Closing;

			return dataObjects;
		}


		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData (eventArgs);

			if (eventArgs != null)
			{
				// expecting a list of style items of a certain page here
				if (eventArgs.DataObjects != null)
				{
					// Only the first EstateProperties item found is copied into Props; any later
					// ones are ignored.
					foreach (Object item in eventArgs.DataObjects)
					{
						if (item as EstateProperties != null)
						{
							((EstateProperties)(item as EstateProperties)).CopyValuesTo(this.Props);
							break;
						}
					}
				}
			}
		}

		#endregion

		public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished ();
			
			// Runs after loading so the environment is reachable; its Terrain must already be set,
			// or this line throws.
			int idx = AECManager.GetEnvironment(Document).Terrain.Estates.Add(this);
		}

		public override double Level 
		{
			get { return 0.0; }
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("contour", contour);
		}

		public override Object Clone()
		{
			BEstate clone	= new BEstate(this);
			// A new guid makes the clone a distinct object in the document.
			clone.objectGuid	= Guid.NewGuid();
			return clone;
		}

		public EstateProperties Props
		{
			get { return (EstateProperties)this.Properties.GetTypedObject(typeof(EstateProperties)); }
		}

		public Poly2 Contour 
		{
			get { return contour; }
		}
	}
}
