/*
 * Checks plug-in loading from XML list files: a type that cannot be found is skipped, a plug-in
 * whose constructor throws is left out and reported as a PlugInLoadException, the application's
 * own list is collected and initialized with its host, and a missing list file throws.
 */
using System;
using System.IO;
using System.Linq;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.PlugIn;
using Brivelin.DalraVel;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    public class GoodPlugIn : IPlugIn
    {
        /// <summary>
        /// Static so a test can see which host Initialize was given after the application starts
        /// its plug-ins.
        /// </summary>
        public static IPlugInHost Host;
        public string Name { get { return "good"; } }
        public string Description { get { return ""; } }
        public string Author { get { return ""; } }
        public string Version { get { return "1"; } }
        public void Initialize(IPlugInHost plugInHost) { Host = plugInHost; }
        public void Dispose() { }
    }

    public class BrokenPlugIn : GoodPlugIn
    {
        /// <summary>
        /// Throwing here makes creating the plug-in fail, which the test expects the provider to
        /// report on the load exception stack.
        /// </summary>
        public BrokenPlugIn()
        {
            throw new InvalidOperationException("broken plug-in");
        }
    }

    [Collection("core")]
    public class PlugInTests
    {
        private readonly CoreFixture core;

        public PlugInTests(CoreFixture core)
        {
            this.core = core;
        }

        private PlugInDataList Collect(params string[] types)
        {
            // A new GUID per call keeps each list file apart inside the fixture folder.
            string list = Path.Combine(core.Folder, Guid.NewGuid().ToString("N") + ".xml");
            File.WriteAllText(list, "<plugins>" + string.Concat(types.Select(t => "<plugin type=\"" + t + "\" displayName=\"x\"/>")) + "</plugins>");
            var provider = new XmlFilePlugInProvider(list);
            provider.LoadPlugIns();
            return provider.LoadedPlugIns;
        }

        [Fact]
        public void ListWithAGoodAndAMissingTypeKeepsTheGoodOne()
        {
            // The second entry names an assembly that does not exist; only the good entry must
            // remain.
            PlugInDataList loaded = Collect(typeof(GoodPlugIn).AssemblyQualifiedName, "No.Such.PlugIn, NoSuchAssembly");
            Assert.Single(loaded);
            Assert.IsType<GoodPlugIn>(loaded[0].PlugIn);
        }

        [Fact]
        public void APlugInThatFailsToStartIsReportedOnTheLoadExceptionStack()
        {
            // Counting first keeps the check valid when earlier tests left exceptions on the
            // shared stack.
            int before = DalraVelHost.LoadExceptionStack.Exceptions.Count;
            PlugInDataList loaded = Collect(typeof(BrokenPlugIn).AssemblyQualifiedName);
            Assert.Empty(loaded);
            Assert.Equal(before + 1, DalraVelHost.LoadExceptionStack.Exceptions.Count);
            Assert.IsType<PlugInLoadException>(DalraVelHost.LoadExceptionStack.Exceptions.Peek());
        }

        [Fact]
        public void TheApplicationCollectsAndStartsThePlugInsOfItsList()
        {
            string list = Path.Combine(Brivelin.PrilaZo.GlobalConfig.AppPlugInPath, ResourceHelper.GetString("PlugInLoadList"));
            // The shipped list is kept and written back in finally, then collected again so later
            // tests see the application's usual plug-ins.
            string shipped = File.ReadAllText(list);
            try
            {
                File.WriteAllText(list, "<plugins><plugin type=\"" + typeof(GoodPlugIn).AssemblyQualifiedName + "\" displayName=\"good\"/></plugins>");
                Application.CollectPlugIns();
                Assert.Contains(DalraVelHost.PlugIns.Cast<PlugInData>(), d => d.PlugIn is GoodPlugIn);
                Application.InitializePlugIns();
                Assert.Same(Application.PlugInHost, GoodPlugIn.Host);
            }
            finally
            {
                File.WriteAllText(list, shipped);
                Application.CollectPlugIns();
            }
        }

        [Fact]
        public void AMissingListFileIsAnError()
        {
            // The provider constructor already fails, before LoadPlugIns is ever called.
            Assert.Throws<FileNotFoundException>(() => new XmlFilePlugInProvider(Path.Combine(core.Folder, "none.xml")));
        }
    }
}
