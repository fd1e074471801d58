using System.Drawing;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Drawing.CustomHatches;
using Xunit;

namespace Brivelin.CyGUI.Tests
{
    /// <summary>The drawing settings: text heights in millimetres, equal empty styles, the used hatch history.</summary>
    public class DrawingDataTests
    {
        [Fact]
        public void TextDataFromAPointFontKeepsItsHeightInMillimetres()
        {
            using (Font font = new Font(FontFamily.GenericSansSerif, 72f, FontStyle.Regular, GraphicsUnit.Point))
            {
                TextData text = new TextData(font, Color.Black, false, 0.1, HAlignment.Left, VAlignment.Top);
                Assert.Equal(25.4f, text.Height, 3);
            }
        }

        [Fact]
        public void EmptyAndFilledStylesCompareAndHash()
        {
            Assert.True(new FillProperties().Equals(new FillProperties()));
            Assert.True(new LineProperties(LineStyle.Empty).Equals(new LineProperties(LineStyle.Empty)));
            LineProperties filled = new LineProperties(LineStyle.Filled);
            Assert.Equal(filled.GetHashCode(), new LineProperties(LineStyle.Filled).GetHashCode());
        }

        /// <summary>At 20 entries a new hatch takes the place of the least used one, wherever it stands.</summary>
        [Fact]
        public void TheLeastUsedHatchLeavesAFullHistory()
        {
            UsedCustomHatches used = new UsedCustomHatches();
            System.Guid[] ids = new System.Guid[20];
            for (int i = 0; i < 20; i++)
                used.AddCustomHatchName(ids[i] = System.Guid.NewGuid());
            // The 15 newest are used again; the 5 oldest (at the end of the list) stay unused.
            for (int i = 5; i < 20; i++)
                used.AddCustomHatchName(ids[i]);
            used.AddCustomHatchName(System.Guid.NewGuid());
            for (int i = 5; i < 20; i++)
                Assert.Contains(used.UserCustomHatches, item => item.HatchID == ids[i]);
        }
    }
}
