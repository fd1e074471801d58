using System;
using System.Collections.Generic;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath.Geo3D;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.PlugIns.PsiTherm.Utils;
using Brivelin.PlugIns.PsiTherm.Printout;
using Brivelin.CyAEC.Materials;


namespace Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend
{
	/// <summary>
	/// ToolMaterialLegend.
	/// </summary>
	public class ToolMaterialLegend : ToolOnePoint
	{
		#region Fields
        /// <summary>
        /// This is a private clone of the remembered base properties. Every inserted legend gets
        /// its own clone of it, so the template object is never inserted itself.
        /// </summary>
        MaterialLegendProperties properties = null;
        private Poly3 cursorPolygon = null;
        #endregion // Fields

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the <see cref="ToolMaterialLegend"/> class.
        /// </summary>
        /// <param name="det">The detail.</param>
        /// <param name="doc">The document.</param>
        /// <param name="foil">The foil.</param>
        /// <param name="undoText">The undo text.</param>
        /// <param name="exclusiveMode">The exclusive mode.</param>
        public ToolMaterialLegend(PsiDetailElement det, Document doc, BFoil foil, string undoText, Brivelin.CyCore.Tools.Tool.ExclusiveMode exclusiveMode)
			: base(doc, foil, undoText, null, exclusiveMode)
        {
            // Retrieve properties memorized during the last insert operation,
            // create a copy, and pass it to the new BaseObject.
            this.properties = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(MaterialLegendElement), 0, typeof(MaterialLegendProperties)) as MaterialLegendProperties;
            // No remembered properties exist yet, so the field defaults are used.
            if (this.properties == null)
            {
                // no base properties valid, create a new one.
                this.properties = new MaterialLegendProperties(typeof(MaterialLegendProperties), 0);
            }
            else
            {
                // make a copy of the base properties.
                this.properties = this.properties.Clone() as MaterialLegendProperties;
            }
            // The list stays null when there is no detail or the search fails. The height then
            // keeps its stored value.
            List<MaterialItem> list = null;
            if(det != null)
            {
                try
                {
                    list = FindMaterials(det);
                }
                catch (System.Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Output);
                }
            }
            if(list != null)
            {
                if(  list.Count > 0)
                {
                    // Each row is TextSize high, with a gap of 0.2 × TextSize between rows. For
                    // example, 3 materials at 0.05 give 0.15 + 0.02 = 0.17, and adding the 0.08
                    // header gives 0.25.
                    double textheigth = (double)(this.properties.TextSize * list.Count) + (double)(this.properties.TextSize * 0.2 * (list.Count - 1));
                    this.properties.Height = textheigth + this.properties.ColumnHeaderSize;
                }
            }
            // This element is created only to size the tool's cursor and toggle offsets. It is
            // never inserted.
            MaterialLegendElement newBaseObject = new MaterialLegendElement(doc, this.properties);
            IToggleOffsetProvider interfaceIToggleOffsetProvider =
				            ((IToggleOffsetProvider)newBaseObject);
            if (interfaceIToggleOffsetProvider != null)
            {
                bool b = interfaceIToggleOffsetProvider.AddToggleOffsets(this.toggleOffsets, Modifications.GEO);
            }
            // find poly for mouse cursor
            cursorPolygon = newBaseObject.GetBoxPoly3();
            // Closing the box makes the cursor outline draw as a full rectangle.
            cursorPolygon.Closed = true;
        }

        #endregion
        #region Methods

		/// <summary>
        /// Called to update cursor if a new insert point is defined after delete of old point
		/// </summary>
		protected virtual void UpdateCursor()
		{
			CursorStandard cs = this.cursor as CursorStandard;
			if(cs != null)
			{
				cs.TypeOfCursor = CursorStandard.CursorType.Polygon;
				cs.Lines3DClear();
				cs.Lines3DAddPoly(this.cursorPolygon);
			}
		}

        /// <summary>
        /// Called when tool cursor was replaced by another cursor
        /// </summary>
        /// <param name="viewMap">The viewMap.</param>
        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            base.ModifyCursorOnReplace(viewMap);
            // The cursor is rebuilt only for the view the tool started in.
            if (viewMap != this.currentViewMap)
                return;

            UpdateCursor();
        }

        /// <summary>
        /// Toggles the input mode of the tool.
        /// </summary>
        public override void ToggleInputMode()
        {
            base.ToggleInputMode();
        }

        #endregion
        #region Methods


        private void InsertMaterialLegend(Vector3 point)
        {
            try
            {
                bool doExclusive = false;
                ViewMan2D vm2d = this.startViewMap.ViewMan as ViewMan2D;
                if (vm2d != null)
                {
                    // Per V2d design, there are two behaviors on insert -- a newly inserted obj is pushed
                    // into the V2d list and thus displays for that view only, or conversely,
                    // just inserted into document and the obj becomes visible in ALL V2ds.
                    // Both cases, you then have this checkbox available.
                    doExclusive = vm2d.PrefersViewSpecific;
                }
                // insert a copy of the properties obj, not the template's obj
                // may be changed by user in the page provider.

                BFoil foilP = this.startViewMap.ViewFoil;

                // Each view foil may hold only one legend. A second insert shows a message and
                // stops.
                MaterialLegendElement materialLegend = MaterialLegendElement.Find(foilP);
                if (materialLegend != null)
                {
                    DialogResult dr = MessageBox.Show(ResourceHelper.GetString(GUIMessages.MESSAGE_ANOTHER_EXISTS_ALREADY),
                                  materialLegend.GetTypeName(CyGUI.Base.TypeNameCase.UCFirst));

                    return;
                }

                PsiDetailElement psiT = PsiDetailElement.Find(foilP);
                // A legend needs a detail element as its parent. Without one, nothing is inserted.
                if (psiT == null) // In case of a direct insert without a default psiT
                    return;
                if (!psiT.PsiProps.DrawMateriallegend)
                {
                    // The detail's legend flag is switched on so the new legend is drawn.
                    psiT.PsiProps.DrawMateriallegend = true;
                }
                // The legend origin is the picked point shifted by the active toggle offset.
                Vector3 newOrg = point + ToggleOffset;

                // The element is given a clone, so later edits to the tool's properties do not
                // change legends already placed.
                MaterialLegendElement materialLegendElement = new MaterialLegendElement(document, this.properties.Clone() as MaterialLegendProperties);
               
                materialLegendElement.Transformation.Matrix.InitTranslated(newOrg.x, newOrg.y, newOrg.z);
                materialLegendElement.ParentObj = psiT;
                // The reference has to be registered with the parent as well as set on the child.
                materialLegendElement.ParentObj.AddReferenceToSuperelement(materialLegendElement);


                if (vm2d != null)
                    ((ViewMan)vm2d).ViewVisibilities.SetBaseObjectTypeVisible(typeof(MaterialLegendElement));

                if (doExclusive)
                {
                    // Insert the obj in the document, but it will only display
                    // in for the current V2d.
                    document.InsertExclusively(materialLegendElement, this.startViewMap, this.undoText);
                }
                else
                {
                    // Insert the obj in all V2ds, if the current view is the
                    // the ViewFoil of the V2d,
                    // it follows the Background foil only
                    document.Insert(materialLegendElement, this.foil, this.undoText);
                }
                PsiTherm.PsiModelModified();
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Output);
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// After each completed point the tool inserts a legend and returns Continue, so it stays
        /// active for further picks.
        /// </summary>
        protected override Tool.Result TransferPoint(Vector3 point)
        {
            Tool.Result res = base.TransferPoint(point);

            if (res == (Tool.Result.Complete))
            {
                InsertMaterialLegend(point);
                return Tool.Result.Continue;
            }
            return res;
        }

        #endregion
        #region Static Methods

        /// <summary>
        /// Collects one entry per material name from the non-hole superelements of the detail's
        /// foil. Entries keep their first-seen order.
        /// </summary>
        public static List<MaterialItem> FindMaterials(PsiDetailElement psiDet)
        {
            // Iterate all baseobject children of the PsiDetailElement
            // and collect the AecMaterials into the List  via traversing
            // over the overgiven basecollection.

            BaseObjectCollList myAECCollection = new BaseObjectCollList();
            BaseObjectCollList tempColl = new BaseObjectCollList();
            PsiDetailElement.SplitObjects(psiDet.Foil.BaseObjectList, myAECCollection, tempColl);

            List<MaterialItem> materialList = new List<MaterialItem>();

                // For now we are interested in Superelement material,
                // which are derived from AECMaterial, but we have to
                // loop over all
                foreach (ISuperElement superElement in  myAECCollection)
                {
                    // Only the first material of each element is read. Elements whose first
                    // material is not an AECMaterial are skipped.
                    AECMaterial mat = superElement.SuperProps.Materials[0] as AECMaterial;
                    if (mat != null)
                    {
                        if (superElement.SuperProps.IsHole == false)
                        {
                            MaterialItem item = null;
                            if (superElement.SuperProps.IsOrthotropic == true)
                            {
                                // Orthotropic elements take both lambda values from the element
                                // itself. Other elements use the material's single conductivity
                                // for both.
                                item = new MaterialItem(mat.Name, ((ISuperElement)superElement).SuperProps.Lambda, ((ISuperElement)superElement).SuperProps.LambdaY, ((ISuperElement)superElement).SuperProps.FillProps.CreateBrush());
                            }
                            else
                            {
                                item = new MaterialItem(mat.Name, mat.ThermalConductivity, mat.ThermalConductivity, ((ISuperElement)superElement).SuperProps.FillProps.CreateBrush());
                            }
                            // there are duplicate materials in the list, we want only appear them at once
                            // so we do a search
                            if (!ExistsItem(materialList, item))
                            {
                                // The picture is built only for entries that are kept, not for
                                // duplicates.
                                item.PictureMaterial = item.CreateMaterialPicture();
                                materialList.Add(item);
                            }
                            else if (item.GetBrush() != null)
                            {
                                // An empty fill style gives no brush.
                                item.GetBrush().Dispose();
                            }
                        }
                    }
                }
                return materialList;
        }
        /// <summary>
        /// Two items count as duplicates when their names match ignoring case. If the same name
        /// appears with a different lambda or fill, the first one found is kept.
        /// </summary>
        private static bool ExistsItem(List<MaterialItem> ci, MaterialItem MaterialItem)
        {
            bool res = false;

            foreach (var item in ci)
            {
                if (String.Compare(item.Name, MaterialItem.Name, true) == 0)
                {
                    res = true;
                    break;
                }
            }
            return res;
        }
            #endregion
    }
}
