using Brivelin.CyCore.Measurement;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    /// <summary>
    /// The measure text's decimal rules (not DIN 1356): the value is rounded to the decimal places,
    /// or its last place to 0 or 5.
    /// </summary>
    [Collection("core")]
    public class MeasureTextTests
    {
        private readonly MeasureProperties props;

        public MeasureTextTests(CoreFixture core)
        {
            props = (MeasureProperties)((MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), (int)MeasureType.Single)).Clone();
            props.ConformDIN1356 = false;
            props.SuperscriptLastPlace = false;
            props.DecimalPlaces = 2;
            if (props.ShowMeasureUnit)
                props.MeasureFlags &= ~MeasureFlags.ShowMeasureUnit;
        }

        [Theory]
        [InlineData(1.234, 1.23)]
        [InlineData(1.236, 1.24)]
        [InlineData(0.0, 0.0)]
        public void ValuesAreRoundedToTheDecimalPlaces(double value, double shown)
        {
            props.RoundLastPlace05 = false;
            Assert.Equal(shown.ToString("f2"), props.GetFormatedText(value));
        }

        [Theory]
        [InlineData(1.234, 1.25)]
        [InlineData(1.28, 1.30)]
        [InlineData(1.21, 1.20)]
        public void TheLastPlaceRoundsToZeroOrFive(double value, double shown)
        {
            props.RoundLastPlace05 = true;
            Assert.Equal(shown.ToString("f2"), props.GetFormatedText(value));
        }
    }
}
