/*
 * Wraps a BaseLine so selection lists can tell it from plain base lines.
 */
using Brivelin.CyCore.Graphics2D;

namespace Brivelin.PlugIns.Graphics2D.Cursors
{
    public class TargetLine
    {
        internal BaseLine Line;

        public TargetLine(BaseLine baseLine)
        {
            Line = baseLine;
        }
    }
}
