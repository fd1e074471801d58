/*
 * Builds a U-value area element from a polygon picked on a reference plane, with point collection
 * supplied by the slab tool base. NewSlabElement, AddDefaultExtProperties and the before- and
 * after-insert hooks are the overrides that shape the element. They attach cloned extra
 * properties, register the element with the active detail and hand its area properties to the
 * tool's first default entry. The two static helpers are shared with UValueAreaToolRectOnPlane.
 */
using System;
using DortaRo.Elements.SlabElements;
using DortaRo.Common.Tools;
using DortaRo.Elements;

using Brivelin.CyMath;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Elements;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue
{
	/// <summary>
	/// tool for the creation of the UValueAreaElement
	/// </summary>
	public class UValueAreaToolPolyOnPlane : SlabToolBase
	{
		/// <summary>
		/// constructor
		/// </summary>
		public UValueAreaToolPolyOnPlane(Document doc, BFoil foil, string undoText) : base(doc, foil, undoText)
		{
			// Uses the registered U-value area properties if any, else a fresh set, and adds them
			// to DefaultProps before the first reset.
			SlabNcBaseProperties noProps = Application.BaseProps.FindBaseProperties(typeof(UValueAreaElement), 0, typeof(UValueAreaProperties)) as SlabNcBaseProperties;
			if(noProps == null)
			{
				noProps = new UValueAreaProperties(typeof(UValueAreaElement), 0, true);
			}
			DefaultProps.Add(noProps);
			ResetTool();
		}

		#region implementation of abstract methods

		public override void CreateCursor()
		{
			cursor = new Cursor3dArea(this);
		}

		protected override void AddDefaultExtProperties(SlabNcBaseElement slabEle, SlabNcBaseProperties slabProps)
		{
			AddDefaultExtPropertiesProtected(DefaultProps, slabEle, slabProps);
		}

		/// <summary>
		/// Clones every default entry except the slab's own properties object. UValueAreaProperties
		/// clones go to index 0 and others are appended, so defaults [A, U, B] with slabProps A
		/// give U at the front and B at the end. A null or empty list adds nothing.
		/// </summary>
		internal static void AddDefaultExtPropertiesProtected(BasePropertiesCollList defaultProps, SlabNcBaseElement slabEle, SlabNcBaseProperties slabProps)
		{
			if (defaultProps != null && defaultProps.Count > 0)
			{
				for (int i = 0; i < defaultProps.Count; i++)
				{
					if (!slabProps.Equals(defaultProps[i]))
					{
                        if (defaultProps[i] is UValueAreaProperties)
						{
                            slabEle.Properties.Insert(0, (defaultProps[i] as CyGUI.Base.CyDialogData).Clone() as BaseProperties);
						}
						else
						{
							int num = slabEle.Properties.Add((defaultProps[i] as CyGUI.Base.CyDialogData).Clone() as BaseProperties);
                        }
					}
				}
			}
		}

		/// <summary>
		/// Thickness under 0.0001 is raised to 0.01 on the passed properties themselves: 0 or
		/// 0.00005 becomes 0.01, while 0.0002 stays. The polygon is mapped to element-local
		/// coordinates through the inverted placement matrix, and the element gets its own clone of
		/// the properties.
		/// </summary>
		protected override SlabNcBaseElement NewSlabElement(Matrix34 slapEleMat, SlabNcBaseProperties slabProps)
		{
			if(slabProps.Thickness < 0.0001)
			{
				slabProps.Thickness = 0.01;
			}
			return new UValueAreaElement(Document, slapEleMat, GetLocalPoly2(Matrix34.Invert(slapEleMat)), (slabProps as CyGUI.Base.CyDialogData).Clone() as UValueAreaProperties);
		}

		protected override void OnBeforeInsertToDocument(AECElement aec)
		{
			// Without an active detail element nothing is registered and insertion goes on.
			PsiDetail3DElement psiDetail3DElement = PsiTherm3D.GetActivePsiDetail3DElement();
			if (psiDetail3DElement != null)
			{
				int addResult = psiDetail3DElement.AddChildElement(aec, false);
			}
		}

		protected override void OnAfterInsertToDocument(AECElement aec)
		{
			AddUValuePpropertiesToElement(aec, DefaultProps[0] as UValueAreaProperties);
		}

		/// <summary>
		/// Only UValueAreaElement instances are handled, and any exception from the copy is
		/// swallowed so the insert is not interrupted.
		/// </summary>
		internal static void AddUValuePpropertiesToElement(AECElement newElement, UValueAreaProperties curProps)
		{
			try
			{
				UValueAreaElement labelArea = newElement as UValueAreaElement;
				if(labelArea != null)
				{
					labelArea.AreaProps.CopyValuesTo(curProps);
				}
			}
			catch
			{
			}
		}

		#endregion

		/// <summary>
		/// method for reseting the start values for / during an run through a tool
		/// </summary>
		protected override Tool.Result ResetTool()
		{
			// Clears picked points, target, polygon, reference plane and edge so a new area starts
			// empty; the cursor flags pass through SnapOff and end at None.
			P1 = null;
			P2 = null;
			P3 = null;
			TargetPoint = null;
			this.Poly.Points.Clear();
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.SnapOff;
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.None;
			Referenceplane = null;
			RefEdge = null;
			return Result.OnlyDxPrio;
		}
	}
}
