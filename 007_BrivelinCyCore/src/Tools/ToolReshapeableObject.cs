/*
 * Declares a Tool subclass whose constructor passes all its arguments unchanged to the base Tool.
 */
using Brivelin.CyCore.Cursors;

namespace Brivelin.CyCore.Tools
{
    public class ToolReshapeableObject : Tool
    {
        public ToolReshapeableObject(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        { }
    }
}
