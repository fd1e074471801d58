/*
 * Holds one matrix table as a header line kept apart from its data lines; both start as empty
 * objects, so callers can fill them without assigning anything first.
 */
using System.Collections.Generic;

namespace Brivelin.PlugIns.PsiTherm.Printout
{
    /// <summary>
    /// Item für die Matrixtabelle
    /// </summary>
    public class L2DMatrixItem
    {
        /// <summary>
        /// The header row is stored apart from the data rows and is not counted in the row list.
        /// </summary>
        private L2DMatrixLine l2dMatrixHeader = new L2DMatrixLine();
        private List<L2DMatrixLine> l2dMatrixLineList = new List<L2DMatrixLine>();

        /// <summary>
        /// Konstruktor
        /// </summary>
        public L2DMatrixItem()
        {

        }

        /// <summary>
        /// Titelzeile
        /// </summary>
        public L2DMatrixLine L2dMatrixHeader
        {
            get { return l2dMatrixHeader; }
            set { l2dMatrixHeader = value; }
        }

        /// <summary>
        /// Zeilen der Matrixtabelle
        /// </summary>
        public List<L2DMatrixLine> L2dMatrixLineList
        {
            get { return l2dMatrixLineList; }
            // Assigning replaces the whole list without a null check, so a null assigned here
            // reaches any caller of the getter.
            set { l2dMatrixLineList = value;  }
        }
    }
}
