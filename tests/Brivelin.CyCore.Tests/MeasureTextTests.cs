/*
 * Checks the measure text formatting of single measures: plain rounding to two decimal places,
 * rounding the last place to 0 or 5, and DIN 1356 texts in metres with a superscript half
 * centimetre, signed heights and the unit token.
 */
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
            // xUnit builds a new instance for each test, so every test starts from a clone of the
            // base properties for single measures, set here to two decimal places without DIN
            // rules, superscript or unit.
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
            // Expected texts use the current culture's f2 format, so the decimal separator
            // matches; for example 1.236 rounds up to 1.24 and 1.234 down to 1.23.
            Assert.Equal(shown.ToString("f2"), props.GetFormatedText(value));
        }

        [Theory]
        [InlineData(1.234, 1.25)]
        [InlineData(1.28, 1.30)]
        [InlineData(1.21, 1.20)]
        public void TheLastPlaceRoundsToZeroOrFive(double value, double shown)
        {
            // With last-place rounding, 1.234 goes to 1.25, 1.28 to 1.30 and 1.21 to 1.20, each
            // the nearest hundredth ending in 0 or 5.
            props.RoundLastPlace05 = true;
            Assert.Equal(shown.ToString("f2"), props.GetFormatedText(value));
        }

        /// <summary>Runs the check on DIN 1356 texts in metres, with the metre unit a units file defines.</summary>
        private void InDinMetres(System.Action check)
        {
            // The metre is added to the descriptions of Units[1] only for the check and removed in
            // finally, so later tests find the unit list as before.
            var metre = new Brivelin.PrilaZo.UnitDescription(1, "m", "m", 1.0, 2);
            Brivelin.PrilaZo.UnitDescriptionCollection lengths = Application.Settings.Unit.Units[1].Descriptions;
            lengths.Add(metre);
            try
            {
                props.ConformDIN1356 = true;
                props.MeterAndCentimeter = true;
                props.UseGlobalUnit = false;
                props.MeasureUnit = metre.ID;
                check();
            }
            finally
            {
                lengths.Remove(metre);
            }
        }

        [Fact]
        public void DinMetresShowAHalfCentimetreAsASuperscriptFive()
        {
            InDinMetres(() =>
            {
                Assert.Equal("1.235", props.GetFormatedText(1.234));
                Assert.NotNull(props.TextModifier);
            });
        }

        [Theory]
        [InlineData(1.238, "+1.24")]
        [InlineData(-1.238, "-1.24")]
        public void DinHeightsInMetresRoundAwayFromZero(double value, string shown)
        {
            props.MeasureType = MeasureType.Height1;
            InDinMetres(() => Assert.Equal(shown, props.GetFormatedText(value)));
        }

        [Fact]
        public void DinHeightsBelowOneMetreKeepTheMetreToken()
        {
            props.MeasureType = MeasureType.Height1;
            props.ShowMeasureUnit = true;
            InDinMetres(() => Assert.Equal("+0.45 m", props.GetFormatedText(0.45)));
        }
    }
}
