using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Tests;
using Xunit;
using Core = Brivelin.CyCore;

namespace Brivelin.CyApp.Tests
{
    /// <summary>
    /// Starts the program as its Main does, in the test's output folder (the program's config,
    /// its plug-in list and the catalog lie there as in the run folder): the config, IOManager,
    /// the core, the plug-ins of the list, the scene, then the main window (MDIParent,
    /// PostInitialize) shown, so its Load (HandleLoaded) runs. The core keeps its state in
    /// statics, so all tests share one start. The program's folders that follow its start path
    /// (the plug-in list, the version resources) are read beside the test host: the program's
    /// list is put there for the start, and what is made there goes again at the end.
    /// </summary>
    public class AppFixture : IDisposable
    {
        public readonly MDIParent Main;
        public readonly BoxCloser Boxes;
        public readonly string Folder = Path.Combine(Path.GetTempPath(), "cyapp-tests-" + Guid.NewGuid().ToString("N"));
        public readonly string ShippedList = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dalraVelPath", "PlugInLoadList");
        private readonly System.Collections.Generic.List<string> made = new System.Collections.Generic.List<string>();

        public AppFixture()
        {
            Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
            Directory.CreateDirectory(Folder);
            Boxes = new BoxCloser();
            Place(ShippedList, GlobalConfig.AppPlugInPath, "PlugInLoadList");
            Place(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "CyUtilResources.dat"), Path.Combine(System.Windows.Forms.Application.StartupPath, "Data"), "CyUtilResources.dat");
            // The program's config keeps the user configuration below the program's folder (User/).
            string user = Path.Combine(System.Windows.Forms.Application.StartupPath, "User");
            if (!Directory.Exists(user))
                made.Add(user);
            GlobalConfig.PreReadExeConfigFile();
            VersionResources.Initialize();
            IOManager.Initialize();
            GlobalConfig.ReadExeConfigFile();
            Core.Application.Initialize();
            Core.Application.CollectPlugIns();
            Core.Application.RegisterCoreBaseObjectTypes();
            Core.Application.RegisterCoreBaseProperties();
            SceneManager.StartupInitialize();
            Main = new MDIParent();
            Call(Main, "PostInitialize");
            Main.Show();
            Pump();
        }

        private void Place(string file, string folder, string name)
        {
            if (!Directory.Exists(folder))
                made.Add(Directory.CreateDirectory(folder).FullName);
            string target = Path.Combine(folder, name);
            if (!File.Exists(target))
            {
                File.Copy(file, target);
                made.Insert(0, target);
            }
        }

        /// <summary>Runs the messages waiting for the window (and the timers that close boxes).</summary>
        public static void Pump(int milliseconds = 200)
        {
            DateTime end = DateTime.Now.AddMilliseconds(milliseconds);
            do
            {
                System.Windows.Forms.Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            } while (DateTime.Now < end);
        }

        public static object Call(object owner, string name, params object[] args)
        {
            foreach (MethodInfo method in owner.GetType().GetMethods(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public))
                if (method.Name == name && method.GetParameters().Length == args.Length)
                    return method.Invoke(owner, args);
            throw new MissingMethodException(owner.GetType().Name, name);
        }

        public UltraToolbarsManager Toolbars
        {
            get { return (UltraToolbarsManager)typeof(MDIParent).GetField("MainToolbarsManager", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(Main); }
        }

        /// <summary>A tool key through the program's own table (the call ExecuteToolCommand compares with).</summary>
        public static string Key(int id)
        {
            return (string)typeof(MDIParent).Assembly.GetType("A.MR").GetMethod("L", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { id });
        }

        /// <summary>A click on the tool of the key, as the toolbars manager reports it.</summary>
        public void Click(string key)
        {
            ToolBase tool = Toolbars.Tools[key];
            Assert.NotNull(tool);
            Call(Main, "OnToolbarToolClick", Toolbars, new ToolClickEventArgs(tool, null));
            Pump();
        }

        /// <summary>
        /// While the returned object lives, the first modal form of type T the program shows is
        /// handed to the act (the boxes it shows meanwhile are closed as before); the act is to close it.
        /// </summary>
        public IDisposable Drive<T>(Action<T> act) where T : Form
        {
            Boxes.Spare = f => f is T;
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += delegate
            {
                foreach (Form form in System.Windows.Forms.Application.OpenForms)
                    if (form is T && form.Visible)
                    {
                        timer.Stop();
                        act((T)form);
                        // a form the act left open is hidden, which ends its ShowDialog
                        form.Hide();
                        return;
                    }
            };
            timer.Start();
            return new Driven(timer, Boxes);
        }

        private class Driven : IDisposable
        {
            private readonly Timer timer;
            private readonly BoxCloser boxes;
            public Driven(Timer timer, BoxCloser boxes) { this.timer = timer; this.boxes = boxes; }
            public void Dispose() { timer.Dispose(); boxes.Spare = null; }
        }

        /// <summary>The control of the name on the form (its pages included).</summary>
        public static T Find<T>(Control form, string name) where T : Control
        {
            return (T)form.Controls.Find(name, true)[0];
        }

        public void Dispose()
        {
            Main.Close();
            Pump();
            Core.Application.FinalizePlugIns();
            Boxes.Dispose();
            try
            {
                Directory.Delete(Folder, true);
                foreach (string path in made)
                {
                    if (File.Exists(path))
                        File.Delete(path);
                    else if (Directory.Exists(path))
                        Directory.Delete(path, true);
                }
            }
            catch (IOException) { }
        }
    }

    [CollectionDefinition("app")]
    public class AppCollection : ICollectionFixture<AppFixture>
    {
    }
}
