using System;
using System.Threading;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Measurement;
using Brivelin.CyMath;
using Xunit;

namespace Brivelin.CyAEC.Tests
{
    /// <summary>Dimensions split at the walls they cross, as the measure tool places them.</summary>
    [Collection("aec")]
    public class MeasureTests
    {
        private const double Half = 0.365 / 2;

        public MeasureTests(AecFixture aec)
        {
        }

        /// <summary>Runs the step on its own thread and tells whether it ended within 20 seconds.</summary>
        private static bool Ends(Action step)
        {
            Exception error = null;
            var thread = new Thread(() => { try { step(); } catch (Exception e) { error = e; } }) { IsBackground = true };
            thread.Start();
            bool ended = thread.Join(TimeSpan.FromSeconds(20));
            if (error != null)
                throw new Exception("the step failed", error);
            return ended;
        }

        [Fact]
        public void AMeasureEndingInsideAWallIsSplitAtTheNearFace()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            Aec.InsertWall(doc, story, -2, 0, 2, 0);
            var props = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), (int)MeasureType.MultiAuto);
            BMeasure measure = null;

            // from below the wall to a point inside it: the far face lies beyond the end point
            Assert.True(Ends(() => measure = new BMeasure(doc, doc.Views[0], false, new Vector3(0, -2, 0), new Vector3(0, 0.1, 0), 0.5, true, MeasureType.MultiAuto, props)));

            Assert.Equal(2, measure.Lines.Count);
            Assert.Equal(-Half, measure.Lines[0].P2.y, 6);
            Assert.Equal(0.1, measure.Lines[1].P2.y, 6);
        }

        [Fact]
        public void ACumulativeMeasureEndingInsideAWallEndsWithItsLength()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            Aec.InsertWall(doc, story, -2, 0, 2, 0);
            // lengths written with three decimals (not DIN 1356)
            var props = new MeasureCumulativeProperties(MeasureType.CumulativeAuto) { ConformDIN1356 = false, SuperscriptLastPlace = false, RoundLastPlace05 = false, DecimalPlaces = 3 };
            BMeasureCumulative measure = null;

            Assert.True(Ends(() =>
            {
                measure = new BMeasureCumulative(doc, doc.Views[0], false, new Vector3(0, -2, 0), new Vector3(0, 0.1, 0), 0.5, true, props, null);
                doc.Insert(measure, story.CurrentFoil, Document.UndoMode.CreateItem);
            }));

            // running lengths: the start, the wall's near face, the end point
            Assert.Equal("0.000", measure.GetAutoText(0));
            Assert.Equal(measure.Props.GetFormatedText(2 - Half), measure.GetAutoText(1));
            Assert.Equal("2.100", measure.GetAutoText(2));
        }
    }
}
