using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

using Brivelin.PrilaZo.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CySolid;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;

using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Brivelin.PlugIns.PsiTherm3D.Forms;
using Brivelin.PlugIns.PsiTherm3D.Mesh;
using Brivelin.PlugIns.PsiTherm3D.Printout;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
	/// <summary>
	/// The 3D thermal-bridge detail: the element that holds a detail's super elements, boundaries
	/// and plots as its children, its settings (PsiDetail3DProperties), its macro mesh and the
	/// results of its calculation.
	/// </summary>
	[Serializable]
	public partial class PsiDetail3DElement : AECElement, ICloneable, ISerializable, IPsiTherm3DElement
	{
		[NonSerialized]
		private MacroMesh dataMacroMesh;
		[NonSerialized]
		private MeshCreatorControl meshProto;
		[NonSerialized]
		internal MeshGenerator3D mesh3D;
		[NonSerialized]
		private BaseList<Solid> collisionSolids = new BaseList<Solid>();
		private ResultPsi3DValuesClass resultsPsiCalc = new ResultPsi3DValuesClass();
		private ResultF3DValuesClass resultsFValCalc = new ResultF3DValuesClass();

		#region Construction and Destruction
		public PsiDetail3DElement(Document doc, PsiDetail3DProperties properties)
			: base(doc)
		{
			if (properties != null)
			{
				PsiDetail3DProperties localProps = properties.Clone() as PsiDetail3DProperties;
				this.objectProps.Add(localProps);
				localProps.Materials.CloneOrInstantiateVisuMaterials();
				localProps.Materials.UpdateVisuMaterials(this.visualizationMaterials);
			}
		}
		public PsiDetail3DElement(PsiDetail3DElement source)
			: base(source)
		{
		}
		protected PsiDetail3DElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			try
			{
				resultsPsiCalc = (ResultPsi3DValuesClass)info.GetValue("ResultsPsiCalc", typeof(ResultPsi3DValuesClass));
				resultsFValCalc = (ResultF3DValuesClass)info.GetValue("ResultsFValCalc", typeof(ResultF3DValuesClass));
			}
			catch
			{
				resultsPsiCalc = new ResultPsi3DValuesClass();
				resultsFValCalc = new ResultF3DValuesClass();
			}
			collisionSolids = new BaseList<Solid>();
		}
		#endregion

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("ResultsPsiCalc", resultsPsiCalc);
			info.AddValue("ResultsFValCalc", resultsFValCalc);
		}

		public override object Clone()
		{
			return new PsiDetail3DElement(this) { objectGuid = Guid.NewGuid() };
		}

		public override object CloneUndo()
		{
			return new PsiDetail3DElement(this);
		}

		public override bool SaveToSymbolFile
		{
			get { return false; }
		}

		public bool IsPartOfPsiTherm
		{
			get { return true; }
		}

		#region Data
		/// <summary>
		/// The detail's settings: its first PsiDetail3DProperties, or a new unattached one.
		/// </summary>
		public PsiDetail3DProperties DetailProps
		{
			get
			{
				foreach (BaseProperties prop in this.Properties)
				{
					if (prop is PsiDetail3DProperties)
						return prop as PsiDetail3DProperties;
				}
				return new PsiDetail3DProperties();
			}
		}

		public MacroMesh DataMacroMesh
		{
			get { return dataMacroMesh; }
			set { dataMacroMesh = value; }
		}

		/// <summary>The mesh creator window while a mesh is made.</summary>
		public MeshCreatorControl MeshProto
		{
			get { return meshProto; }
			set { meshProto = value; }
		}

		/// <summary>Solids where super elements of the detail overlap (from the mesh generator).</summary>
		public BaseList<Solid> CollisionSolids
		{
			get { return collisionSolids; }
		}

		internal ResultPsi3DValuesClass ResultsPsiCalc
		{
			get { return resultsPsiCalc; }
		}

		internal ResultF3DValuesClass ResultsFValCalc
		{
			get { return resultsFValCalc; }
		}
		#endregion

		#region Finding
		/// <summary>The first detail among the objects, null when there is none.</summary>
		public static PsiDetail3DElement Find(BaseObjectCollList list)
		{
			if (list == null)
				return null;
			foreach (BaseObject baseObject in list)
			{
				PsiDetail3DElement element = baseObject as PsiDetail3DElement;
				if (element != null)
					return element;
			}
			return null;
		}

		/// <summary>The detail on the foil; null for no foil or no detail.</summary>
		public static PsiDetail3DElement Find(BFoil foil)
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

		/// <summary>The detail a plot element belongs to (its parent).</summary>
		public static PsiDetail3DElement GetParentFromPlotElement(AECElement plotElement)
		{
			return plotElement == null ? null : plotElement.Parent as PsiDetail3DElement;
		}

		/// <summary>The super elements (slabs, bars, roofs) among the detail's children.</summary>
		public List<ISuperElement3D> GetISuperElement3DCollection()
		{
			List<ISuperElement3D> list = new List<ISuperElement3D>();
			foreach (AECElement child in this.Children)
			{
				ISuperElement3D superElement = child as ISuperElement3D;
				if (superElement != null)
					list.Add(superElement);
			}
			return list;
		}

		public List<ISuperElement3D> GetSuperElems()
		{
			return GetISuperElement3DCollection();
		}

		public List<ISuperElement3D> GetSuperElements3D()
		{
			return GetISuperElement3DCollection();
		}

		public List<ISuperElement3D> AllSuperElements()
		{
			return GetISuperElement3DCollection();
		}

		/// <summary>The detail's collision element, null when it has none.</summary>
		public PsiCollisionElement GetPsiCollisionElement()
		{
			foreach (AECElement child in this.Children)
			{
				PsiCollisionElement collision = child as PsiCollisionElement;
				if (collision != null)
					return collision;
			}
			return null;
		}

		/// <summary>
		/// The type and table entries of each boundary area and boundary slab of the detail, for
		/// the protocol's psi sums.
		/// </summary>
		internal List<BoundaryTypesTemp> GetBoundaryDefinitions()
		{
			List<BoundaryTypesTemp> list = new List<BoundaryTypesTemp>();
			foreach (AECElement child in this.Children)
			{
				BoundaryAreaElement area = child as BoundaryAreaElement;
				if (area != null)
				{
					list.Add(new BoundaryTypesTemp(area.BoundType, area.GetBoundaryEntries()));
					continue;
				}
				BoundarySlabElement slab = child as BoundarySlabElement;
				if (slab != null)
					list.Add(new BoundaryTypesTemp(slab.BoundType, slab.GetBoundaryEntries()));
			}
			return list;
		}
		#endregion

		#region Mesh and calculation state
		/// <summary>A detail is calculated when its mesh holds the heat flows of a calculation.</summary>
		public bool IsCalculated()
		{
			return dataMacroMesh != null && dataMacroMesh.heatFlows.Count > 0;
		}

		/// <summary>Drops the heat flows of the last calculation.</summary>
		public void NotCalculated()
		{
			if (dataMacroMesh != null)
				dataMacroMesh.heatFlows.Clear();
		}

		public void ClearCalculation()
		{
			NotCalculated();
			resultsPsiCalc = new ResultPsi3DValuesClass();
			resultsFValCalc = new ResultF3DValuesClass();
		}

		/// <summary>Drops the mesh (and with it the calculation).</summary>
		public void ClearMesh()
		{
			ClearCalculation();
			dataMacroMesh = null;
			mesh3D = null;
		}

		/// <summary>
		/// Makes the macro mesh in the mesh creator window (its worker runs the mesh generator);
		/// true when the detail then has a mesh with nodes.
		/// </summary>
		public bool GenerateMacroMesh()
		{
			using (MeshCreatorControl dlg = new MeshCreatorControl(this))
			{
				dlg.ShowDialog();
			}
			return dataMacroMesh != null && dataMacroMesh.coords.Count > 0;
		}

		/// <summary>
		/// Runs the heat-flow calculation in the calculation protocol window; true when the
		/// detail then holds the heat flows.
		/// </summary>
		public bool CalculateHeatFlow(bool showProtocol = true)
		{
			using (PsiTherm3DCalcProtocol dlg = new PsiTherm3DCalcProtocol(this))
			{
				dlg.ShowDialog();
				protocolLines = dlg.GetProtoLines();
			}
			return IsCalculated();
		}

		/// <summary>A change of the detail's geometry makes its mesh invalid.</summary>
		public void DirtyMacroMesh(bool update)
		{
			ClearMesh();
		}
		#endregion
	}
}
