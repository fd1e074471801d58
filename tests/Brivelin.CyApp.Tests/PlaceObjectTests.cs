using System;
using System.IO;
using System.Reflection;
using Message = System.Windows.Forms.Message;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo.Win32;
using Xunit;

namespace Brivelin.CyApp.Tests
{
    /// <summary>Another program's object, handed over as a transfer file and the registered window message.</summary>
    [Collection("app")]
    public class PlaceObjectTests
    {
        private readonly AppFixture app;

        public PlaceObjectTests(AppFixture app)
        {
            this.app = app;
        }

        [Fact]
        public void TheRegisteredMessageStartsPlacingTheTransferFilesObject()
        {
            Application.DocManager.NewDocument(false, null);
            AppFixture.Pump();
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            string file = Path.Combine(app.Folder, "transfer.cyg");
            // written by the scene's object writer (".cygo"), read back by the ".cyg" loader WndProc's load finds
            using (FileStream stream = File.Create(file))
                Assert.True(SceneManager.WriteSceneNode(SceneManager.CreateGroupNode(), stream, ".cygo"));

            // the message id as Main registers it; the file name as the pipe listener keeps it
            Type monitor = typeof(MDIParent).Assembly.GetType("Brivelin.CyApp.ApplicationMessageMonitor");
            int id = User32Api.RegisterWindowMessage((string)monitor.GetField("cMESSAGE_NAME_UI_SYNC", BindingFlags.Static | BindingFlags.NonPublic).GetValue(null));
            int placeObject = (int)Enum.Parse(monitor.GetNestedType("UISynchronizeMessageType", BindingFlags.NonPublic), "PlaceObject");
            typeof(MDIParent).GetField("mUISyncronizationFromClient", BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, id);
            typeof(MDIParent).GetField("mEditedDocumentAuxFilename", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(app.Main, file);
            Message m = Message.Create(app.Main.Handle, id, (IntPtr)placeObject, IntPtr.Zero);
            typeof(MDIParent).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(app.Main, new object[] { m });

            Assert.IsType<ToolPlaceObject>(doc.ToolStack.Peek());
            doc.ToolStack.AbortAllTools();
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }
    }
}
