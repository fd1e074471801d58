/*
 * Static sketch that places a Control at a Vector2 position with a text.
 */
using System.Windows.Forms;

using Brivelin.CyMath;

namespace Brivelin.CyGUI.Sketches
{
    public interface ISketchStatic : ISketch
    {
        void AddControl(Control control, Vector2 position, string text);
    }
}
