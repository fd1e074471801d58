/*
 * Checks that dropping an object file's path on a document's view map starts the place-object
 * tool. The test writes a group holding one scene node to a temporary .c1obj with CYGObjectWriter
 * and builds drag arguments that carry the path as a string. It calls OnDragEnter and then
 * OnDragDrop as a drag would. The started tool is popped with Abort, and the document is closed
 * and the file deleted in finally.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Brivelin.CyCore.Tools;
using Brivelin.MeltaBex.Files;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo.IO;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class DropTests
    {
        public DropTests(CoreFixture core) { }

        [Fact]
        public void AnObjectFileDroppedOnAViewStartsThePlaceObjectTool()
        {
            // The fixture does not start the scene manager, so it is started here together with
            // the supported file types.
            SceneManager.StartupInitialize();
            IOManager.UpdateSupportedFileTypes();
            // an object file as the catalog ships them: a group with a box, by 025's writer
            IGroupNode group = (IGroupNode)SceneManager.CreateSceneNode("GroupNode");
            group.AddChild(SceneManager.CreateSceneNode("#241340"));
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".c1obj");
            Assert.True(((ISceneNodeWriter)new CYGObjectWriter()).Write(group, path));
            Document doc = DocumentTests.NewDocument();
            try
            {
                ViewMapGeo viewMap = (ViewMapGeo)doc.Views[0].ViewMap;
                // The drag carries no key state and position 0,0, allows every effect and starts
                // with None, so a Copy effect can only come from OnDragEnter.
                var drag = new DragEventArgs(new DataObject(DataFormats.StringFormat, path), 0, 0, 0, DragDropEffects.All, DragDropEffects.None);
                viewMap.OnDragEnter(null, drag);
                Assert.Equal(DragDropEffects.Copy, drag.Effect);
                viewMap.OnDragDrop(null, drag);
                Assert.IsType<ToolPlaceObject>(doc.ToolStack.Peek());
                // Popping with Abort ends the tool before the document is closed.
                doc.ToolStack.Pop(Tool.Result.Abort);
            }
            finally
            {
                Application.DocManager.CloseDocument(null, doc);
                File.Delete(path);
            }
        }
    }
}
