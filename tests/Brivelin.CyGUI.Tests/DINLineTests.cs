using Brivelin.CyGUI.Drawing;
using Xunit;

namespace Brivelin.CyGUI.Tests
{
    /// <summary>The dashed DIN line: 12w dashes and 3w gaps, the dashes stretched so the line ends on a dash.</summary>
    public class DINLineTests
    {
        [Fact]
        public void DashesFitTheLineLength()
        {
            var line = new DashDINLine();
            // w 2, length 209: round((209 - 24) / 30) = 6 gaps of 6; (209 - 36) / 7 = 24.714... a dash.
            float[] pattern = line.ComputeDINLinePattern(209f, 2f);
            Assert.Equal(2, pattern.Length);
            Assert.Equal(173f / 7f, pattern[0], 4);
            Assert.Equal(6f, pattern[1], 4);
            Assert.Equal(6, line.CountLineSegments);
            Assert.Equal(54f, line.MinLength, 4);
            // Shorter than 27w: the dash stays 12w.
            Assert.Equal(24f, line.ComputeDINLinePattern(40f, 2f)[0], 4);
            // No width, no pattern.
            Assert.Empty(line.ComputeDINLinePattern(100f, 0f));
        }

        [Fact]
        public void LongDashShortDashRepeatsEvery36Widths()
        {
            var line = new DashDashDINLine();
            // w 1, length 180: round((180 - 24) / 36) = 4 repeats, (180 - 48) / 5 = 26.4 a long dash.
            float[] pattern = line.ComputeDINLinePattern(180f, 1f);
            Assert.Equal(4, line.CountLineSegments);
            Assert.Equal(26.4f, pattern[0], 4);
        }

        [Fact]
        public void ADeviationLineEndsOnItsLengthAlongItsLastStep()
        {
            var style = new GDIDeviationLineStyle();
            style.Deviations.Add(new System.Drawing.PointF(50, 20));
            style.Deviations.Add(new System.Drawing.PointF(50, -20));
            // (0,0), (0.5,0.2), (1,0): cut at 0.75 halfway down the second step.
            var points = style.CreateLinePoints(0.75);
            Assert.Equal(0.75f, points[points.Count - 1].X, 4);
            Assert.Equal(0.1f, points[points.Count - 1].Y, 4);
        }
    }
}
