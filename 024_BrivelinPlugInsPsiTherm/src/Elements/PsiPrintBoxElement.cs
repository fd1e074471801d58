using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Resources;
using Brivelin.PlugIns.PsiTherm.Resources;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	[Serializable]
	[NineRays.Obfuscator.NotObfuscate]
	public class PsiPrintBoxElement: BaseRect, IPsiThermElement, IResizableObject
	{
		public PsiPrintBoxElement(Document doc, Boolean viewSpecific, Vector3 pt1, Vector3 pt2, Vector3 pt3, Vector3 pt4, Filled2DProperties properties2D)
			: base(doc, viewSpecific, pt1, pt2, pt3, pt4, properties2D)
		{
			this.DrawingPriority = 0;
		}
		
		public PsiPrintBoxElement(PsiPrintBoxElement source)
			: base(source)
		{
			source.CopyValuesTo(this);
		}
		
		protected PsiPrintBoxElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		public virtual void CopyValuesTo(PsiPrintBoxElement des)
		{
			
		}
		
		#region ISerializable Members
		
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}
		
		#endregion
		
		#region BaseObject Member
		
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
		}
		
		public override bool IsMutableBy(Modifications modification)
		{
			if (FlagSet.AnyFlagsSet(modification ,
			                        Modifications.AppliedDataModifiableDirect |
			                        Modifications.DrawingModifiableDirect) == true)
			{
				return false;
			}
			
			if (FlagSet.AnyFlagsSet(modification ,
			                        Modifications.BaseObjForceModifiableDirect |
			                        Modifications.Geometry3DModifiableDirect |
			                        Modifications.Geometry2DModifiableDirect |
			                        Modifications.CanBeMovedRotated) == true)
			{
				return false;
			}
			
			return true;
		}
		
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			BaseObjectEventDescription action = eventArgs.Description;
		}
		
		static public PsiPrintBoxElement Find(BaseObjectCollList list)
		{
			if (list == null)
			{
				return null;
			}
			PsiPrintBoxElement first = null;
			foreach (BaseObject bo in list)
			{
				first = bo as PsiPrintBoxElement;
				if (first != null)
				{
					break;
				}
			}
			return first;
		}
		
		static public PsiPrintBoxElement Find(BFoil foil)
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
				if (Props2D.FillProps.FillColor.A != 75)
				{
					Color fc = Color.FromArgb(75, Props2D.FillProps.FillColor);
					Props2D.FillProps.FillColor = fc;
				}
				base.Insert2DRep(viewMan);
			}
			catch (Exception Exc)
			{
				Logging.Log(this, Exc.StackTrace);
			}
		}
		
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}
		
		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			if (viewMan is ViewManTopView)
			{
				Poly2 ret = new Poly2();
				ret.Points.Add(new Vector2(p1));
				ret.Points.Add(new Vector2(p2));
				ret.Points.Add(new Vector2(p3));
				ret.Points.Add(new Vector2(p4));
				
				ret.Closed = true;
				return ret;
			}
			
			return base.GetPoly2D(viewMan);
		}
		
		
		public Poly2 GetPoly2D()
		{
			Poly2 ret = new Poly2();
			ret.Points.Add(new Vector2( p1));
			ret.Points.Add(new Vector2( p2));
			ret.Points.Add(new Vector2( p3));
			ret.Points.Add(new Vector2( p4));
			ret.Closed = true;
			return ret;
		}
		
		public override object Clone()
		{
			PsiPrintBoxElement ret = new PsiPrintBoxElement(this);
			ret.objectGuid = System.Guid.NewGuid();
			return ret;
		}
		
		public override object CloneUndo()
		{
			return new PsiPrintBoxElement(this);
		}
		
		public override String GetTypeName(TypeNameCase nameCase)
		{
#if DEBUG
			switch (nameCase)
			{
				case TypeNameCase.TypePlural:
					return ResourceHelper.GetString(@"TypeName_AECElementScopes_Plural3");
				case TypeNameCase.TypeSingular:
					return ResourceHelper.GetString(@"TypeName_AECElementScopes_Singular3");
				case TypeNameCase.TypeSingularMix:
					return ResourceHelper.GetString(@"TypeName_AECElementScopes_SingularMix3");
			}
#else
			{
				switch (nameCase)
				{
					case TypeNameCase.TypePlural:
						return ResourceHelper.GetString(@"TypeName_PortScope_Plural4");
					case TypeNameCase.TypeSingular:
						return ResourceHelper.GetString(@"TypeName_PortScope_Singular4");
					case TypeNameCase.TypeSingularMix:
						return ResourceHelper.GetString(@"TypeName_PortScope_SingularMix4");
				}
			}
#endif
			return base.GetTypeName(nameCase);
		}
		
		public override System.Collections.IList GetDataFromObject(bool deepCopyDataObjects)
		{
			return base.GetDataFromObject(deepCopyDataObjects);
		}
		
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
		}
		
		#endregion
		
		#region IResizableObject Member
		
		public bool CanDoModification(ResizeModifications modification)
		{
			return true;
		}
		
		public IGeo3D ResizeData
		{
			get
			{
				return new Poly3(GetPoly2D());
			}
		}
		
		public Plane ResizePlane
		{
			get
			{
				return new Plane(
					Vector3.unitZ, transformation.Matrix.Origin
				);
			}
		}
		
		public override void Resize(BaseObjectEventDataResized resizeData, bool createUndoEntry)
		{
			base.Resize(resizeData, createUndoEntry);
			try
			{
				Poly3 poly3 = resizeData.newGeo as Poly3;
				if (poly3 == null)
				{
					return;
				}
				
				poly3.RemoveDuplicates();
				poly3.RemoveUnnecessaryPoints();
				
				if (poly3.Points.Count == 4)
				{
					p1.CopyValuesFrom(poly3.Points[0]);
					p2.CopyValuesFrom(poly3.Points[1]);
					p3.CopyValuesFrom(poly3.Points[2]);
					p4.CopyValuesFrom(poly3.Points[3]);
				}
			}
			catch (Exception Exc)
			{
				Logging.Log(null, Exc.StackTrace);
			}
		}
		#endregion
		
		#region IPsiTherm Member
		
		public bool IsPartOfPsiTherm
		{
			get
			{
				return true;
			}
		}

		public Boolean NewCalculationIsNecessary
		{
			get
			{
				return false;
			}
		}
		
		#endregion
	}
}
