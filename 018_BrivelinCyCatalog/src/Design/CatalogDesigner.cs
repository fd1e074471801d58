/*
 * Supplies a designer that removes the Location property from the properties the Windows Forms
 * designer offers for the control, before the base designer filters the rest.
 */
using System.Collections;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Design.Behavior;

namespace Brivelin.CyCatalog.Design
{
    /// <summary>
    /// Designer to enable custom setting of draging behaviour. 
    /// </summary>
    public class CatalogDesigner : ControlDesigner
    {
        #region -- Constructors --

        public CatalogDesigner()
            : base()
        {
        }

        #endregion

        #region -- Public Methods --

        protected override void PreFilterProperties( IDictionary properties )
        {
            properties.Remove( "Location" );
            base.PreFilterProperties( properties );
        }

        #endregion
    }
}
