using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class FormTests : IDisposable
    {
        private readonly BoxCloser boxes = new BoxCloser();

        public FormTests(CoreFixture core) { }

        public void Dispose()
        {
            boxes.Dispose();
        }

        /// <summary>
        /// Made by the program with what their designer constructor lacks: the tool they belong to,
        /// the main window, the program's data files; or not disposable before they are shown.
        /// </summary>
        private static readonly HashSet<string> NotAlone = new HashSet<string>
        {
            "Brivelin.CyCore.Tools.ToolMoveOptionsControl", "Brivelin.CyCore.Tools.ToolPlaceOptionsControl",
            "Brivelin.CyCore.Tools.NextPointOptionsControl", "Brivelin.CyCore.Tools.ToolOptionsWindow",
            "Brivelin.CyCore.Licensing.TrialLicenseDialog", "Brivelin.CyCore.Settings.UnitSettingsPage",
        };

        /// <summary>Every form, page and control of the core that reads designer resources.</summary>
        public static IEnumerable<object[]> FormsWithResources()
        {
            var assembly = typeof(Application).Assembly;
            var names = new HashSet<string>(assembly.GetManifestResourceNames());
            return assembly.GetTypes()
                .Where(t => typeof(Control).IsAssignableFrom(t) && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null
                            && names.Contains(t.FullName + ".resources") && !NotAlone.Contains(t.FullName))
                .Select(t => new object[] { t.FullName });
        }

        [Theory]
        [MemberData(nameof(FormsWithResources))]
        public void FormsBuildFromTheirResources(string typeName)
        {
            Type type = typeof(Application).Assembly.GetType(typeName);
            using (var control = (Control)Activator.CreateInstance(type))
                Assert.NotNull(control);
        }
    }
}
