/*
 * Extends the plug-in class with two helpers that work from the application's active foil. One
 * finds the PsiDetail3DElement of that foil. The other returns that element's collision child, or
 * creates one, attaches it and inserts it. Both return null when the foil has no detail element.
 */
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Views;
using Brivelin.CyCore.Licensing;

using Brivelin.DalraVel;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Tools;



using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;



namespace Brivelin.PlugIns.PsiTherm3D
{ 
    public partial class PsiTherm3D : IPlugIn, ILicenseComponent, ILicenseComponentDialog
    {
        /// <summary>
        /// Retourne le volet psidétail3d actif
        /// </summary>
        internal static PsiDetail3DElement GetActivePsiDetail3DElement()
        {
            // The as-cast yields null when the active foil is not a BFoilInternal, and in that
            // case the method returns null.
            CyCore.BFoilInternal actif = Brivelin.CyCore.Application.ActiveDocument.ActiveFoil as CyCore.BFoilInternal;
            if (actif != null)
            {
                return PsiDetail3DElement.Find(actif);
            }
            return null;
        }


        internal static PsiCollisionElement GetOrCreatePsiCollisionElement()
        {
            try
            {
                PsiDetail3DElement psi3d = GetActivePsiDetail3DElement();
                if (psi3d != null)
                {

                    PsiCollisionElement oldcol = psi3d.GetPsiCollisionElement();
                    if (oldcol != null)
                    {
                        return oldcol;
                    }
                    // Reuses the registered base properties for the collision type at index 0 when
                    // they exist, and otherwise builds new ones with the same type and index.
                    PsiCollisionProperties colProps = (PsiCollisionProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(PsiCollisionElement), 0, typeof(PsiCollisionProperties));
                    if (colProps == null)
                    {
                        colProps = new PsiCollisionProperties(typeof(PsiCollisionElement), 0);
                    }
                    PsiCollisionElement col = new PsiCollisionElement(psi3d.Document, colProps);
                    // The new element is first made a child of the detail element and then
                    // inserted into the document on that element's foil.
                    psi3d.AddChildElement(col, false);
                    psi3d.Document.Insert(col, psi3d.Foil);                    
                    return col;
                }
                return null;
            }
            catch
            {
                // Any exception during lookup or creation is swallowed and reported as null, the
                // same result as having no detail element.
                return null;
            }
        }       

       
    }
}
