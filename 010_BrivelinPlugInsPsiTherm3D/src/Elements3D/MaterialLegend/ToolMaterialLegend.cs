/*
 * Provides the one-point tool that places a material legend for the active psi detail. The
 * constructor clones the legend properties and sizes the legend height from the detail's distinct
 * materials. It then builds a temporary element only to get its outline and toggle offsets, which
 * the cursor draws as the preview. When the base tool reports the point finished,
 * InsertMaterialLegend3D converts the point back to world coordinates and refuses a second legend
 * on the same view foil. Otherwise it inserts a new element with its own copy of the properties.
 * FindMaterials collects one entry per case-insensitive material name and skips holes.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PlugIns.PsiTherm3D.Printout;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Materials;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.MaterialLegend
{
    public class ToolMaterialLegend : ToolOnePoint
    {
        /// <summary>
        /// The tool's own working copy of the legend properties, either cloned or newly created, so
        /// sizing it here does not change the registered base properties.
        /// </summary>
        private MaterialLegend3DProperties L;
        /// <summary>
        /// Outline of the legend box drawn by the cursor preview; in a 2D view it is held in that
        /// view's transformed coordinates.
        /// </summary>
        private Poly3 boxPoly;
        
        #region construction methods

        public ToolMaterialLegend( BFoil foil, IView view, string undoText, Tool.ExclusiveMode exclusiveMode )
            : base( view.Document, view.ActiveFoil, undoText, null, exclusiveMode )
        {
            restrictToWorkingPlane = false;

            L = CyCore.Application.BaseProps.FindBaseProperties( typeof( MaterialLegend3DElement ), 0, typeof( MaterialLegend3DProperties ) ) as MaterialLegend3DProperties;
            if( L == null )
                L = new MaterialLegend3DProperties( typeof( MaterialLegend3DProperties ), 0 );
            else
                L = L.Clone() as MaterialLegend3DProperties;

            // Get material data
            PsiDetail3DElement psi = PsiTherm3D.GetActivePsiDetail3DElement();
            // load materials to images
            List<MaterialItem> list = null;
            if( psi != null )
            {
                try
                {
                    list = ToolMaterialLegend.FindMaterials( psi );
                }
                catch( System.Exception e )
                {
                    Logging.Log( this, e.StackTrace, LoggingType.Fatal );
                }
            }
            

            // set properties for materiallegend
            if( list != null )
            {
                if( list.Count > 0 )
                {
                    // Stacks one row of TextSize per material with a gap of 20% of TextSize
                    // between adjacent rows, plus two header sizes. With defaults 0.05 and 0.08
                    // and three materials: 0.15 + 0.02 = 0.17, so Height becomes 0.33. With no
                    // materials, or when the search fails, Height keeps its previous value.
                    double height = ( L.TextSize * list.Count ) + ( L.TextSize * 0.2 * ( list.Count - 1 ) );
                    L.Height = height + L.ColumnHeaderSize*2;
                }
            }

            // This element is never inserted into the document; it only supplies the outline and
            // the toggle offsets for the preview.
            MaterialLegend3DElement materialLegend = new MaterialLegend3DElement( view.Document, L );

            IToggleOffsetProvider togo = materialLegend;
            if( togo != null )
                togo.AddToggleOffsets( toggleOffsets, Modifications.Translate );

            boxPoly = materialLegend.GetBoxPoly3();
            boxPoly.Closed = true;

            // Check for ViewMan2D:
            ViewMan2D viewMap2D = view.ViewMap.ViewMan as ViewMan2D;
            // The outline and offsets are moved into the 2D view's coordinates;
            // InsertMaterialLegend3D applies the inverse transform to the picked point to get back
            // to world coordinates.
            if( viewMap2D != null )
            {
                // apply current 2D ViewMap-Transformation to symbol offset
                boxPoly.Transform( viewMap2D.Transform );

                foreach( Vector3 offs in base.ToggleOffsets )
                    offs.Transform( viewMap2D.Transform );
            }
          
            cursor = new MaterialLegendCursor3D( this );
        }

        #endregion

        #region public properties

        public Poly3 Rect
        {
            get { return boxPoly; }
        }

        #endregion

        #region public methods

        public override void ToggleInputMode()
        {
            base.ToggleInputMode();
        }

        #endregion

        #region private methods

        /// <summary>
        /// Places the legend at the picked point plus the active toggle offset. At most one legend
        /// is allowed per view foil: if one exists, a message is shown and nothing is inserted. A
        /// plot element with properties is required, and its material legend flag is switched on
        /// before insertion. Any exception is logged rather than thrown.
        /// </summary>
        private void InsertMaterialLegend3D( Vector3 point )
        {
            try
            {
                bool prefersViewSpecific = false;

                ViewMan2D viewMap = startViewMap.ViewMan as ViewMan2D;
                if( viewMap != null )
                    prefersViewSpecific = viewMap.PrefersViewSpecific;

                BFoil viewFoil = startViewMap.ViewFoil;

                MaterialLegend3DElement mll = MaterialLegend3DElement.Find( viewFoil );
                if( mll != null )
                {
                    DialogResult res = MessageBox.Show( ResourceHelper.GetString( "MaterialLegend" ), mll.GetTypeName(TypeNameCase.Singular) );
                    return;
                }

                Plot2DElement plotEle = Plot2DElement.GetPlotData2DFromFoil( viewFoil );
                if( plotEle == null || plotEle.Plot2DProps == null )
                    return;

                //set flag notification
                if( !plotEle.Plot2DProps.DrawMaterialLegend )
                    plotEle.Plot2DProps.DrawMaterialLegend = true;

                Vector3 offset = point + ToggleOffset;

                // Check for ViewMan2D:
                ViewMan2D viewMap2D = startViewMap.ViewMan as ViewMan2D;
                if( viewMap2D != null )
                {
                    // as the OffsetElements is set in ViewMap2D coordinate system we have to transform
                    // the table into WC using the invert of ViewMap2D.ZeroMatrix
                    Matrix4 transform = viewMap2D.Transform.Inverse();
                    offset.Transform( transform );
                }

                // A fresh clone for each inserted element keeps that element's properties separate
                // from the tool's L.
                MaterialLegend3DElement materialLegend3DElement = new MaterialLegend3DElement( document, L.Clone() as MaterialLegend3DProperties );
                materialLegend3DElement.Transformation.Matrix.InitTranslated( offset.x, offset.y, offset.z );

                // This line uses viewMap from the ViewMan2D cast only when the cast succeeded.
                if( viewMap != null )
                    viewMap.ViewVisibilities.SetBaseObjectTypeVisible( typeof( MaterialLegend3DElement ) );

                // When the 2D view prefers view-specific content, the element is inserted only for
                // the start view; otherwise it goes onto the tool's foil.
                if( prefersViewSpecific )
                    document.InsertExclusively( materialLegend3DElement, startViewMap, undoText );
                else
                    document.Insert( materialLegend3DElement, foil, undoText );

                PsiTherm3D.UpdatePsiTherm3DCtrlForm();
            }
            catch( System.Exception e )
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal );
            }
        }

        #endregion

        #region ToolOnePoint Overrides

        /// <summary>
        /// Once the base tool reports Finish, the legend is inserted and the tool asks to close, so
        /// each use places at most one legend; any other result passes through unchanged.
        /// </summary>
        protected override Tool.Result TransferPoint( Vector3 point )
        {
            Tool.Result ret = base.TransferPoint( point );
            if( ret == Tool.Result.Finish )
            {
                InsertMaterialLegend3D( point );
                return Tool.Result.CloseTool;
            }

            return ret;
        }

        #endregion

        #region MaterialLegend - Methods

        /// <summary>
        /// Retrieves list of materials used in detail.
        /// </summary>
        /// <returns>List of MaterialItem objects containing material information</returns>
        public static List<MaterialItem> FindMaterials( PsiDetail3DElement psiDet )
        {            
                // Exceptions from the detail or material data are not caught here; the tool's
                // constructor logs them and leaves the legend height unchanged.
                List<ISuperElement3D> list = psiDet.GetSuperElements3D();
                List<MaterialItem> materialList = new List<MaterialItem>();

            foreach( ISuperElement3D superElement in list )
            {
                // Only the first material of each super element counts; elements whose first
                // material is not an AECMaterial are skipped, as are holes.
                AECMaterial material = superElement.SuperProps.Materials[0] as AECMaterial;
                if( material != null )
                {
                    if( !superElement.SuperProps.IsHole )
                    {
                        MaterialItem item = null;
                        var brush = superElement.SuperProps.FillProps.CreateBrush();
                        // Orthotropic elements take their three conductivities from the element
                        // properties; other elements repeat the material's single conductivity on
                        // all three axes.
                        if( superElement.SuperProps.IsOrthotropic )
                        {
                            item = new MaterialItem( material.Name,
                                                     superElement.SuperProps.Lambda,
                                                     superElement.SuperProps.LambdaY,
                                                     superElement.SuperProps.LambdaZ,
                                                     brush );
                        }
                        else
                        {
                            item = new MaterialItem( material.Name,
                                                     material.ThermalConductivity,
                                                     material.ThermalConductivity,
                                                     material.ThermalConductivity,
                                                     brush );
                        }

                        // add only materials with unique names
                        if( !ContainsMaterialItem( materialList, item ) )
                        {
                            // The first element with a given name decides the conductivities and
                            // fill shown, and only kept items get a picture.
                            item.PictureMaterial = item.CreateMaterialPicture();


                            materialList.Add( item );
                        }
                        else if( brush != null )
                        {
                            // A duplicate's brush is not held by any item, so it is released here.
                            brush.Dispose();
                        }
                    }
                    
                }
            }
                return materialList;
           
        }

        /// <summary>
        /// Checks if a list materials contains the given material item.
        /// </summary>
        /// <param name="materialList"></param>
        /// <param name="materialItem"></param>
        /// <returns></returns>
        private static bool ContainsMaterialItem( List<MaterialItem> materialList, MaterialItem materialItem )
        {
            // Linear scan using a case-insensitive current-culture comparison, so "Brick" and
            // "BRICK" count as the same material; across FindMaterials this makes the collection
            // quadratic in the number of kept items.
            bool b = false;
            foreach( MaterialItem mi in materialList )
                if( string.Compare( mi.Name, materialItem.Name, true ) == 0 )
                {
                    b = true;
                    break;
                }

            return b;
        }

        #endregion
    }
}
