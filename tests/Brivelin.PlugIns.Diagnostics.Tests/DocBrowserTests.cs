using System.Linq;
using System.Reflection;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Tests;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.MeltaBex.Public;
using Infragistics.Win.UltraWinTree;
using Xunit;

namespace Brivelin.PlugIns.Diagnostics.Tests
{
    /// <summary>The document browser, with document information and materials in use shown, lists under each
    /// material of the library the objects of the open documents that use it.</summary>
    public class DocBrowserTests
    {
        private static T Field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
        }

        /// <summary>The browser lists the materials whose reference count is above zero, and only a geometry node counts a
        /// material in: the room solid's node is made here as a 3D view makes it.</summary>
        [Fact]
        public void TheMaterialsInUseInADocumentAreListedWithTheirUsers()
        {
            // the core and the AEC library started as the program starts them (here, not as a collection fixture: the
            // other tests of this assembly set the main window and read the log file themselves)
            ClearMainWindow();
            using (AecFixture aec = new AecFixture())
            using (aec.Boxes)
                ListsTheMaterialsInUse();
        }

        /// <summary>The core takes its main window once; the tests of this assembly each set their own (in any order).</summary>
        internal static void ClearMainWindow()
        {
            typeof(Application).GetField("s_mdiParent", BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, null);
        }

        private static void ListsTheMaterialsInUse()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            BStory story = AECManager.GetEnvironment(doc).CurrentBuilding.CurrentStory;
            Vector2List corners = new Vector2List();
            corners.Add(new Vector2(0, 0));
            corners.Add(new Vector2(4, 0));
            corners.Add(new Vector2(4, 3));
            corners.Add(new Vector2(0, 3));
            BRoom room = new BRoom(doc, story, new Poly2(corners, true), new WallSegmentList());
            RoomSolid solid = new RoomSolid(doc, room);
            // its solid built as the story builds its elements', and its scene node as a 3D view builds it
            solid.ConstructSolidGeometry();
            doc.Insert(solid, doc.Views[0].ActiveFoil, Document.UndoMode.CreateItem);
            solid.GetVisualizationObject();
            IMaterial used = solid.VisualizationMaterials[0];

            using (DocBrowser browser = new DocBrowser())
            {
                browser.Show();
                Field<System.Windows.Forms.CheckBox>(browser, "_cbShowDocInformation").Checked = true;
                Field<Infragistics.Win.UltraWinEditors.UltraCheckEditor>(browser, "_cbShowMaterialsInUse").Checked = true;
                Field<Infragistics.Win.Misc.UltraButton>(browser, "_btnRefresh").PerformClick();

                UltraTree tree = Field<UltraTree>(browser, "_trv");
                UltraTreeNode library = tree.Nodes["Materials"].Nodes["ntmatsLibrary"];
                UltraTreeNode material = library.Nodes[used.GUID.ToString()];
                Assert.Same(used, material.Tag);
                Assert.Equal(new[] { "RoomSolid: " + solid.ObjectGuid }, material.Nodes.Cast<UltraTreeNode>().Select(n => n.Text).ToArray());
            }
        }
    }
}
