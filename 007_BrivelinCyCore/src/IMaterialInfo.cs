/*
 * Exposes an object's two fill styles: the regular FillProperties and a schematic-representation
 * variant.
 */
using Brivelin.CyGUI.Drawing;

namespace Brivelin.CyCore
{

   public interface IMaterialInfo
   {
      #region ---------- properties ----------

      FillProperties FillStyle { get; }

      FillPropertiesSchematicRep FillStyleSchematicRep { get; }

      #endregion ----- properties -----

   }

}
