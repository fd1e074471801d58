/*
 * Provides a rectangular print box built on BaseRect and defined by four corner points p1 to p4,
 * drawn in 2D with a semi-transparent fill and at drawing priority 20. GetPoly2D gives its outline
 * in view coordinates for section views, from the world corners for top views, and from the base
 * otherwise. The overloads without a view and the 3D overloads give the same four corners in a
 * fixed order. Resizing replaces the corners when the new geometry reduces to four points. The
 * static Find methods return the first print box in an object list or a foil.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;

using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;


using Brivelin.CyAEC;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
	[Serializable]
	[NineRays.Obfuscator.NotObfuscate]
	public class PsiPrintBoxElement : BaseRect, IPsiTherm3DElement, IResizableObject
	{
		#region Construction and Destruction
		public PsiPrintBoxElement(Document doc, bool viewSpecific, Vector3 pt1, Vector3 pt2, Vector3 pt3, Vector3 pt4, Filled2DProperties properties2D)
			: base(doc, viewSpecific, pt1, pt2, pt3, pt4, properties2D)
		{
			// Priority 20 is higher than the 7 used by the colour element.
			this.DrawingPriority = 20;
			this.p1 = new Vector3(pt1);
			this.p2 = new Vector3(pt2);
			this.p3 = new Vector3(pt3);
			this.p4 = new Vector3(pt4);
		}
		public PsiPrintBoxElement(PsiPrintBoxElement source)
			: base(source)
		{
			// Copies the subclass-specific values after the base copy; this class adds none.
			source.CopyValuesTo(this);
		}
		protected PsiPrintBoxElement(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{
		}
		#endregion

		#region ICloneable Implementation
		public virtual void CopyValuesTo(PsiPrintBoxElement des)
		{

		}
		#endregion

		public override void GetObjectData(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		public override bool SaveToSymbolFile
		{
			get { return false; }
		}

		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
		}

		public override bool IsMutableBy(Modifications modification)
		{
			if (CyUtil.FlagSet.AnyFlagsSet(modification, Modifications.MovedAlone | Modifications.Resized | Modifications.Rotated | Modifications.Mirrored | Modifications.SurfacesChanged))
			{
				return false;
			}
			return true;
		}

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			BaseObjectEventDescription description = eventArgs.Description;
		}

		#region Find methods
		/// <summary>
		/// Returns the first print box in the list, or null when the list is null or holds none;
		/// the loop variable ends up null when nothing matches.
		/// </summary>
		public static PsiPrintBoxElement Find(BaseObjectCollList list)
		{
			if (list == null)
				return null;

			PsiPrintBoxElement element = null;
			foreach (BaseObject baseObject in list)
			{
				element = baseObject as PsiPrintBoxElement;
				if (element != null)
					break;
			}
			return element;
		}
		/// <summary>
		/// Any exception, including the one thrown for a null foil, yields null.
		/// </summary>
		public static PsiPrintBoxElement Find(BFoil foil)
		{
			try
			{
				return Find(foil.BaseObjectList);
			}
			catch
			{
				return null;
			}
		}
		#endregion

		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			base.Move(translation, createUndoEntry);
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				// The fill alpha is forced to 75 before every 2D insert while the RGB channels are
				// kept, for example opaque red (255,255,0,0) becomes (75,255,0,0). The change is
				// written back into the element's 2D properties, not only used for drawing.
				if (this.Props2D.FillProps.FillColor.A != 75)
				{
					System.Drawing.Color col = System.Drawing.Color.FromArgb(75, this.Props2D.FillProps.FillColor);
					this.Props2D.FillProps.FillColor = col;
				}

				base.Insert2DRep(viewMan);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace);
			}
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		#region Poly methods
		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			// In a section view each world corner is mapped into view coordinates before it
			// becomes a 2D point.
			if (viewMan is ViewManSection)
			{
				Poly2 poly = new Poly2();
				int idx1 = poly.Points.Add(new Vector2(viewMan.WCtoViewManC(this.p1)));
				int idx2 = poly.Points.Add(new Vector2(viewMan.WCtoViewManC(this.p2)));
				int idx3 = poly.Points.Add(new Vector2(viewMan.WCtoViewManC(this.p3)));
				int idx4 = poly.Points.Add(new Vector2(viewMan.WCtoViewManC(this.p4)));
				poly.Closed = true;
				return poly;
			}
			else if (viewMan is ViewManTopView)
			{
				// In a top view the corners are turned into 2D points directly from their world
				// coordinates.
				Poly2 poly = new Poly2();
				int idx1 = poly.Points.Add(new Vector2(this.p1));
				int idx2 = poly.Points.Add(new Vector2(this.p2));
				int idx3 = poly.Points.Add(new Vector2(this.p3));
				int idx4 = poly.Points.Add(new Vector2(this.p4));
				poly.Closed = true;
				return poly;
			}

			// All other view types use the base rectangle's outline.
			return base.GetPoly2D(viewMan);
		}

		/// <summary>
		/// Gives the same closed outline as the top-view case, with the corners in the order p1,
		/// p2, p3, p4 and independent of any view.
		/// </summary>
		public Poly2 GetPoly2D()
		{
			Poly2 poly = new Poly2();
			int idx1 = poly.Points.Add(new Vector2(this.p1));
			int idx2 = poly.Points.Add(new Vector2(this.p2));
			int idx3 = poly.Points.Add(new Vector2(this.p3));
			int idx4 = poly.Points.Add(new Vector2(this.p4));
			poly.Closed = true;
			return poly;
		}

		public Poly3 GetPoly3D()
		{
			Poly3 poly = new Poly3();
			int idx1 = poly.Points.Add(new Vector3(this.p1));
			int idx2 = poly.Points.Add(new Vector3(this.p2));
			int idx3 = poly.Points.Add(new Vector3(this.p3));
			int idx4 = poly.Points.Add(new Vector3(this.p4));
			poly.Closed = true;
			return poly;
		}
		/// <summary>
		/// Keeps the view-coordinate corners as 3D points instead of reducing them to 2D.
		/// </summary>
		public Poly3 GetPoly3D(ViewMan2D viewMan)
		{
			Poly3 poly = new Poly3();
			int idx1 = poly.Points.Add(viewMan.WCtoViewManC(this.p1));
			int idx2 = poly.Points.Add(viewMan.WCtoViewManC(this.p2));
			int idx3 = poly.Points.Add(viewMan.WCtoViewManC(this.p3));
			int idx4 = poly.Points.Add(viewMan.WCtoViewManC(this.p4));
			poly.Closed = true;
			return poly;
		}
		#endregion

		#region ICloneable Members
		public override object Clone()
		{
			return new PsiPrintBoxElement(this) { objectGuid = Guid.NewGuid() };
		}

		public override object CloneUndo()
		{
			return new PsiPrintBoxElement(this);
		}
		#endregion

		#region IUINamedObject
		public override string GetTypeName(Brivelin.CyGUI.Base.TypeNameCase nameCase)
		{
			// Returns the localized full, long or short name; any other case falls back to the
			// base name.
			switch (nameCase)
			{
				case TypeNameCase.Full:
					return ResourceHelper.GetString("PsiTherm_3D.PsiPrintBoxElement.UI.FullName");

				case TypeNameCase.Long:
					return ResourceHelper.GetString("PsiTherm_3D.PsiPrintBoxElement.UI.LongName");

				case TypeNameCase.Short:
					return ResourceHelper.GetString("PsiTherm_3D.PsiPrintBoxElement.UI.ShortName");

				default:
					return base.GetTypeName(nameCase);
			}
		}
		#endregion

		public override global::System.Collections.IList GetDataFromObject(bool deepCopyDataObjects)
		{
			return base.GetDataFromObject(deepCopyDataObjects);
		}

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
		}

		#region IResizableObject
		/// <summary>
		/// Reports every resize modification as possible.
		/// </summary>
		public bool CanDoModification(ResizeModifications modification)
		{
			return true;
		}

		public IGeo3D ResizeData
		{
			// The resize geometry is the view-independent four-corner outline, turned into a
			// Poly3.
			get { return new Poly3(GetPoly2D()); }
		}

		public Plane ResizePlane
		{
			// Resizing takes place in a plane whose normal is the Z axis and which passes through
			// the element's transformation origin.
			get { return new Plane(Vector3.unitZ, this.transformation.Matrix.Origin); }
		}

		public override void Resize(BaseObjectEventDataResized resizeData, bool createUndoEntry)
		{
			// The base resize runs first; the corners are then taken from the new geometry only
			// when it is a Poly3.
			base.Resize(resizeData, createUndoEntry);

			try
			{
				Poly3 resizedPoly = resizeData.newGeo as Poly3;
				if (resizedPoly == null)
					return;

				// Removing duplicate and redundant points lets input such as a polygon whose
				// closing point repeats the first still reduce to four corners.
				resizedPoly.RemoveDuplicates();
				resizedPoly.RemoveUnnecessaryPoints();
				// Only exactly four remaining points replace p1 to p4, in that order; any other
				// count leaves the corners unchanged.
				if (resizedPoly.Points.Count == 4)
				{
					this.p1.CopyValuesFrom(resizedPoly.Points[0]);
					this.p2.CopyValuesFrom(resizedPoly.Points[1]);
					this.p3.CopyValuesFrom(resizedPoly.Points[2]);
					this.p4.CopyValuesFrom(resizedPoly.Points[3]);
				}
			}
			catch (Exception ex)
			{
				// The error is logged without a sender object.
				Logging.Log(null, ex.StackTrace);
			}
		}
		#endregion

		#region IPsiTherm3D Members
		public bool IsPartOfPsiTherm
		{
			get { return true; }
		}
		#endregion
	}
}
