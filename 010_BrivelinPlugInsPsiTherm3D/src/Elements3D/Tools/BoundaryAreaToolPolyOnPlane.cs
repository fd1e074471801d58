/*
 * Places boundary area elements drawn as a polygon on a plane. The constructor looks up the
 * registered base properties for BoundaryAreaElement under the boundary type's numeric id. If none
 * are registered, it builds a new set, adds it to DefaultProps and clears the drawing state.
 * Through its overrides, the slab tool base turns the drawn polygon into a BoundaryAreaElement and
 * attaches the other default property sets. The element becomes a child of the active Psi detail
 * before insertion, and its area values go into the first default set afterwards.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using DortaRo.Common.Tools;
using DortaRo.Elements.SlabElements;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Brivelin.CyCore.Collections;


namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools
{
	public class BoundaryAreaToolPolyOnPlane : SlabToolBase
	{
        public BoundaryAreaToolPolyOnPlane(Document doc, BFoil foil, BoundaryType boundType, String undoText) : base(doc, foil, undoText)
		{
		    // The enum value is used as the subtype id, so each boundary type looks up its own
		    // property set.
		    int TypeID = (int)boundType;
            SlabNcBaseProperties param = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(BoundaryAreaElement), TypeID,
                typeof(BoundaryAreaProperties)) as SlabNcBaseProperties;
            if (param == null)
            {
                param = new BoundaryAreaProperties(typeof(BoundaryAreaElement), TypeID, true);
            }
            // OnAfterInsertToDocument reads DefaultProps[0] as BoundaryAreaProperties, so it
            // expects a set of that type at the front of the list.
            int index = DefaultProps.Add(param);

            ResetTool();



        }
        public override void CreateCursor()
        {
            cursor = new Cursor3dArea(this);
        }
        /// <summary>
        /// Clones every default property set except the one equal to slabProps onto the element, so
        /// the element holds copies rather than the tool's instances. BoundaryPropertries3D sets go
        /// to the front of element.Properties and all others to the end; a null or empty list adds
        /// nothing. Example: defaults [S, B, C], with S equal to slabProps and B a
        /// BoundaryPropertries3D, leave B at index 0 and C appended.
        /// </summary>
        static internal void AddExtProperties(BasePropertiesCollList defaultProps, SlabNcBaseElement element, SlabNcBaseProperties slabProps)
        {
         
            if (defaultProps != null)
            {
                if (defaultProps.Count > 0)
                {
                    for (int i = 0; i < defaultProps.Count; i++)
                    {
                        if (!slabProps.Equals(defaultProps[i]))
                        {
                            if (defaultProps[i] is BoundaryPropertries3D)
                            {
                                element.Properties.Insert(0, defaultProps[i].Clone() as BaseProperties);
                            }
                            else
                            {
                                int index = element.Properties.Add(defaultProps[i].Clone() as BaseProperties);
                            }
                        }
                    }
                }
            }
          
        }
        protected override void AddDefaultExtProperties(SlabNcBaseElement slabEle, SlabNcBaseProperties slabProps)
        {
            AddExtProperties(this.DefaultProps, slabEle, slabProps);
        }
		protected override SlabNcBaseElement NewSlabElement(Matrix34 slapEleMat, SlabNcBaseProperties slabProps)
		{
			// A thickness under 1e-4 is raised to 0.01 on the passed properties themselves, before
			// they are cloned for the element.
			if (slabProps.Thickness < 1e-4)
				slabProps.Thickness = 0.01;
		    // Passing the inverted element matrix yields the drawn polygon in the element's local
		    // frame.
		    return new BoundaryAreaElement(this.Document, slapEleMat, GetLocalPoly2(Matrix34.Invert(slapEleMat)),
                slabProps.Clone() as BoundaryAreaProperties);
		}

  
		/// <summary>
		/// Implementation of base class method in child class.
		/// Called before insertion into document if element is created.
		/// Implements insertion into proper parent element.
		/// </summary>
		/// <param name="aec">AEC element to insert and initalize.</param>
		protected override void OnBeforeInsertToDocument(AECElement aec)
		{
			//  Get active Psi detail
			PsiDetail3DElement detail = PsiTherm3D.GetActivePsiDetail3DElement() as PsiDetail3DElement;

			//  Add to this detail as child element
			if (detail != null)
			{
                // Without an active detail the element is inserted with no parent detail.
                int guid = detail.AddChildElement(aec, false);
			}
		}

		protected override void OnAfterInsertToDocument(AECElement aec)
		{
            CopyAreaProps(aec, DefaultProps[0] as BoundaryAreaProperties);
		}
        /// <summary>
        /// Copies the values of a BoundaryAreaElement's AreaProps into props. Any other element
        /// type is ignored, and any exception is swallowed.
        /// </summary>
        static internal void CopyAreaProps(AECElement element, BoundaryAreaProperties props)
        {
            try
            {
                var item = element as BoundaryAreaElement;
                if (item != null)
                {
                    item.AreaProps.CopyValuesTo(props);
                }
            }
            catch { }
         
        }

		protected override Tool.Result ResetTool()
		{
			P1 = null;
			P2 = null;
			P3 = null;
			TargetPoint = null;
			Poly.Points.Clear();
			// Clearing the flags before setting ProjectToPlane leaves that flag as the only one
			// set.
			UniversalCursor3D.CursorFlags = 0;
            UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.ProjectToPlane;
			Referenceplane = null;
			RefEdge = null;

			return Tool.Result.OK;
		}
	}
}
