/*
 * Internal list entry that pairs a CustomHatch with display text. ToString returns that text, so
 * list controls show the text rather than the type name.
 */
namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    internal class CustomHatchListItem
    {
        public Brivelin.CyGUI.Drawing.CustomHatches.CustomHatch Hatch;
        public string Text;
        public CustomHatchListItem(Brivelin.CyGUI.Drawing.CustomHatches.CustomHatch hatch, string text)
        {
            this.Hatch = hatch;
            this.Text = text;
        }
        public override string ToString()
        {
            return Text;
        }
    }
}
