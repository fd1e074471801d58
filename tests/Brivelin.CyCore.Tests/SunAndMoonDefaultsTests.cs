/*
 * Checks that sun and moon settings written to a category of a temporary configuration are read
 * back unchanged into a new object: city, latitude to nine places and time.
 */
using System;
using System.IO;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class SunAndMoonDefaultsTests : IDisposable
    {
        private readonly BoxCloser boxes = new BoxCloser();
        /// <summary>
        /// A GUID in the name gives each test its own configuration file, deleted again in Dispose.
        /// </summary>
        private readonly CyConfig config = new CyConfig("cycore-defaults-" + Guid.NewGuid().ToString("N"), false, CyConfigStorageType.TempPath);

        public SunAndMoonDefaultsTests(CoreFixture core) { }

        public void Dispose()
        {
            File.Delete(config.Path);
            boxes.Dispose();
        }

        private CyDialogDefaultsEventArgs Defaults(string category)
        {
            // Each call builds fresh event data around the named category, so writing and reading
            // go through separate arguments.
            return new CyDialogDefaultsEventArgs { ConfigCategory = config.Categories[category, true] };
        }

        [Fact]
        public void StoredSunAndMoonSettingsAreApplied()
        {
            var stored = new SunAndMoonData { City = "Berlin", Latitude = 0.916, Time = new DateTime(2020, 6, 21, 12, 0, 0) };
            Assert.True(stored.WriteDefaults(Defaults("Sun")));

            var read = new SunAndMoonData();
            Assert.True(read.ReadDefaults(Defaults("Sun")));
            Assert.Equal("Berlin", read.City);
            Assert.Equal(0.916, read.Latitude, 9);
            Assert.Equal(new DateTime(2020, 6, 21, 12, 0, 0), read.Time);
        }
    }
}
