using System;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.ObjectsProperties;

namespace Brivelin.PlugIns.PsiTherm.L2DMatrix
{
	/// <summary>
	/// The detail and the view a dialog's pages work on (the room matrix dialog's and the detail
	/// dialog's data managers derive from it), with the detail's elements by kind.
	/// </summary>
	internal class PsiDetailView
	{
		private PsiDetailElement psiDetailElement;
		private IView view;

		public PsiDetailView(PsiDetailElement psiDetailElement, IView view)
		{
			this.psiDetailElement = psiDetailElement;
			this.view = view;
		}

		public PsiDetailElement PsiDetailElement { get { return psiDetailElement; } }

		public IView View { get { return view; } }

		/// <summary>
		/// The data of the first dialog among the control's parents, null when it is on none.
		/// </summary>
		public static PsiDetailView FromControl(Control control)
		{
			for (Control c = control; c != null; c = c.Parent)
			{
				FormModL2L roomMatrixForm = c as FormModL2L;
				if (roomMatrixForm != null)
					return roomMatrixForm.PsiMLEManager;
				PsiThermDialog detailDialog = c as PsiThermDialog;
				if (detailDialog != null)
					return detailDialog.ElementViewController;
			}
			return null;
		}

		public BaseObjectCollList BoundaryElementList { get { return GetElements(typeof(BoundaryElement)); } }

		public BaseObjectCollList UValueSectionElementList { get { return GetElements(typeof(UValueSectionElement)); } }

		public BaseObjectCollList SuperElements { get { return GetElements(typeof(ISuperElement)); } }

		/// <summary>
		/// The lowest and highest temperature of the boundaries of one room (kind 0: their psi
		/// temperature, the only kind asked for); false when the room has no boundary.
		/// </summary>
		public bool GetMinMaxTemperature(int roomId, int kind, out double minT, out double maxT)
		{
			minT = double.MaxValue;
			maxT = double.MinValue;
			foreach (BoundaryElement bound in BoundaryElementList)
			{
				if (bound.BoundProps.RoomNumber != roomId)
					continue;
				minT = Math.Min(minT, bound.BoundProps.Data.psiTemp);
				maxT = Math.Max(maxT, bound.BoundProps.Data.psiTemp);
			}
			return minT <= maxT;
		}

		private BaseObjectCollList GetElements(Type type)
		{
			BaseObjectCollList list = new BaseObjectCollList();
			foreach (BaseObject obj in psiDetailElement.Foil.BaseObjectList)
			{
				if (type.IsInstanceOfType(obj))
					list.Add(obj);
			}
			return list;
		}
	}
}
