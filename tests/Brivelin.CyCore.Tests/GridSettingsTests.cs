/*
 * Checks that reading grid defaults from a configuration category holding no saved radial division
 * still succeeds and leaves the radial division at π/12 radians, that is 15 degrees, to nine
 * decimal places.
 */
using System;
using Brivelin.CyCore.Settings;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class GridSettingsTests
    {
        [Fact]
        public void ReadingDefaultsWithoutASavedDivisionKeepsFifteenDegrees()
        {
            var config = new CyConfig("GridSettingsTests" + Guid.NewGuid().ToString("N"), false, CyConfigStorageType.TempPath);
            var args = new CyDialogDefaultsEventArgs { ConfigCategory = config.Categories["Grid", true] };
            var settings = new GridSettings();

            Assert.True(settings.ReadDefaults(args));
            Assert.Equal(Math.PI / 12, settings.RadialDivision, 9);
        }
    }
}
