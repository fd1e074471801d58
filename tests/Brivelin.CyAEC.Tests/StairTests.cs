/*
 * Checks a straight stair built from a two-point input line. Its step height is the stair height
 * shared evenly over the steps, and its tread solids stack one rise apart. Its label reports
 * resource keys as type names, and a clone of its settings keeps the handrail values.
 */
using System.Linq;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Stair;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    [Collection("aec")]
    public class StairTests
    {
        private readonly AecFixture aec;

        public StairTests(AecFixture aec)
        {
            this.aec = aec;
        }

        /// <summary>
        /// Builds a stair along a 4 m line on the x axis without inserting it; the settings come
        /// back through props so the caller can read the step count and heights.
        /// </summary>
        private static BaseStair StraightStair(Document doc, BStory story, out BaseStairProperties props)
        {
            props = new BaseStairProperties(typeof(BaseStair), 0);
            props.InputPolygon = new Poly3();
            props.InputPolygon.Points.Add(new Vector3(0, 0, 0));
            props.InputPolygon.Points.Add(new Vector3(4, 0, 0));
            return new BaseStair(doc, story, props);
        }

        [Fact]
        public void AStraightFlightClimbsTheStoreyInEvenSteps()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            BaseStairProperties props;
            BaseStair stair = StraightStair(doc, story, out props);
            doc.Insert(stair, story.CurrentFoil, Document.UndoMode.CreateItem);

            // With, say, 2.8 over 16 steps the rise would be 0.175.
            double rise = props.StairHeight / props.StairSteps;
            Assert.Equal(props.StairHeight / props.StairSteps, props.StepHeight, 9);
            // the treads: thin solids of the step thickness, one above the other by the rise
            double[] tops = stair.Solids.Cast<Solid>().Select(s => s.FacesPolys().GetBBox())
                .Where(b => b != null && b.max.z - b.min.z > 0 && System.Math.Abs(b.max.z - b.min.z - props.StepThickness) < 1e-6)
                .Select(b => b.max.z).OrderBy(z => z).ToArray();
            // Only solids exactly one step thickness tall count as treads. The test expects one
            // fewer of them than there are steps, so 16 steps give 15 tops, each one rise above
            // the previous.
            Assert.Equal(props.StairSteps - 1, tops.Length);
            for (int i = 1; i < tops.Length; i++)
                Assert.Equal(rise, tops[i] - tops[i - 1], 6);
        }

        [Fact]
        public void AStairsLabelIsNamedAsAStairText()
        {
            Document doc = Aec.NewDocument();
            BaseStair stair = StraightStair(doc, Aec.FirstStorey(doc), out _);
            // as the stair labels itself when its document is loaded
            BStairText text = new BStairText(doc, stair, Application.ActiveView, new Brivelin.CyCore.Text.TextProperties(typeof(BStairText), 0));

            // The names come back as resource keys, not as translated text.
            Assert.Equal("strStairTextSingular", text.GetTypeName(Brivelin.CyGUI.Base.TypeNameCase.Singular));
            Assert.Equal("strStairTextPlural", text.GetTypeName(Brivelin.CyGUI.Base.TypeNameCase.PluralLast));
        }

        /// <summary>The copy of a stair's settings the stair dialog edits keeps the handrail's wooden flag and staves spacing.</summary>
        [Fact]
        public void ACopyOfTheStairSettingsKeepsTheHandrailsStaves()
        {
            BaseStairProperties props = new BaseStairProperties(typeof(BaseStair), 0);
            props.HandrailLeft.WoodenHandrail = true;
            props.HandrailLeft.StavesDistance = 0.2;

            BaseStairProperties copy = (BaseStairProperties)props.Clone();

            Assert.True(copy.HandrailLeft.WoodenHandrail);
            Assert.Equal(0.2, copy.HandrailLeft.StavesDistance);
        }
    }
}
