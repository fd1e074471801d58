/*
 * Each test builds a transformation for the same view and box, then checks pixel positions and, in
 * one case, the inverse mapping.
 */
using System.Drawing;
using Brivelin.CyGUI.Sketches;
using Brivelin.CyMath;
using Xunit;

namespace Brivelin.CyGUI.Tests
{
    /// <summary>The sketch maps metric points to pixels: fit to the view, Y flipped, zoom about the centre, pan.</summary>
    public class SketchTransformationTests
    {
        // A 100 x 100 box in a 400 x 200 view: the width would give 4 pixels a unit, the height limits it to 2.
        private static SketchTransformation Fitted()
        {
            return new SketchTransformation(new Rectangle(0, 0, 400, 200), new Vector2(0, 0), new Vector2(100, 100), false);
        }

        [Fact]
        public void FitCentresTheBoxAndFlipsY()
        {
            var t = Fitted();
            Assert.Equal(2.0, t.ScaleX, 9);
            // A scale of 2 makes the box 200 pixels wide, centred in 400, so x runs from 100 to
            // 300. Y is flipped, so y 0 lands on row 200 and y 100 on row 0.
            Assert.Equal(new Point(200, 100), t.ViewManCtoDC(new Vector2(50, 50)));
            Assert.Equal(new Point(100, 200), t.ViewManCtoDC(new Vector2(0, 0)));
            Assert.Equal(new Point(300, 0), t.ViewManCtoDC(new Vector2(100, 100)));
            var back = t.DCtoViewManC(new Point(300, 0));
            Assert.Equal(100.0, back.x, 9);
            Assert.Equal(100.0, back.y, 9);
        }

        [Fact]
        public void ZoomKeepsTheViewCentreAndPanMovesContent()
        {
            var t = Fitted();
            // Zooming by 2 gives 4 pixels a unit about the centre (200, 100). Point (0, 0) is 50
            // units left and below it, so it maps to 200 − 200 = 0 and 100 + 200 = 300.
            t.ZoomFactor(2.0, new Rectangle(0, 0, 400, 200));
            Assert.Equal(new Point(200, 100), t.ViewManCtoDC(new Vector2(50, 50)));
            Assert.Equal(new Point(0, 300), t.ViewManCtoDC(new Vector2(0, 0)));
            // Panning by 10 and 5 moves the content left and up by those pixels, so (200, 100)
            // becomes (190, 95).
            t.PanStepX(10);
            t.PanStepY(5);
            Assert.Equal(new Point(190, 95), t.ViewManCtoDC(new Vector2(50, 50)));
        }

        [Fact]
        public void ADistortedFitStretchesEachAxisToTheView()
        {
            // With true, each axis fits on its own: 400/100 gives 4 in x and 200/100 gives 2 in y,
            // so the box corners reach the view's corners.
            var t = new SketchTransformation(new Rectangle(0, 0, 400, 200), new Vector2(0, 0), new Vector2(100, 100), true);
            Assert.Equal(4.0, t.ScaleX, 9);
            Assert.Equal(new Point(400, 0), t.ViewManCtoDC(new Vector2(100, 100)));
            Assert.Equal(new Point(0, 200), t.ViewManCtoDC(new Vector2(0, 0)));
        }
    }
}
