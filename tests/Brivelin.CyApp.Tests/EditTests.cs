/*
 * Exercises the edit, view-control and window tools on a fresh document. Tools are clicked by key,
 * resource guid or caption through AppFixture, and the results are read back from the model.
 * NewDocument and Line build each test's setup: an empty document with its first view, and lines
 * on that view's active foil. Message boxes are captured in app.Boxes: its Texts list is cleared
 * before a check, and its Answer sets the reply. Every test ends by asserting that closing its
 * document succeeds.
 */
using System;
using System.Linq;
using System.Reflection;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath;
using Xunit;

namespace Brivelin.CyApp.Tests
{
    /// <summary>The edit, view-control and window tools of a document, clicked by their keys.</summary>
    [Collection("app")]
    public class EditTests
    {
        private readonly AppFixture app;

        public EditTests(AppFixture app)
        {
            this.app = app;
        }

        /// <summary>
        /// Creates the document directly rather than by tool click. After a pump it takes the last
        /// entry of DocList and that document's first view.
        /// </summary>
        private static Document NewDocument(out IView view)
        {
            Application.DocManager.NewDocument(false, null);
            AppFixture.Pump();
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            view = doc.Views[0];
            return doc;
        }

        private static BaseLine Line(Document doc, IView view, double x)
        {
            // Each line runs from (x,0,0) to (x+3,4,0), so lines at x 0 and x 10 do not overlap;
            // for example, x = 10 gives (10,0,0) to (13,4,0).
            var line = new BaseLine(doc, false, new Vector3(x, 0, 0), new Vector3(x + 3, 4, 0), new Line2DProperties(typeof(BaseLine), 0));
            doc.Insert(line, view.ActiveFoil);
            return line;
        }

        [Fact]
        public void GroupAndUngroupTheSelectedLines()
        {
            IView view;
            Document doc = NewDocument(out view);
            BaseLine a = Line(doc, view, 0), b = Line(doc, view, 10);
            // The first call passes true and the second false, and both lines must end up in one
            // group, so the second call adds b to the selection started with a.
            doc.SelectObject(a, true);
            doc.SelectObject(b, false);

            app.Click(AppFixture.Key(7301));
            Assert.NotNull(a.Group);
            Assert.Same(a.Group, b.Group);

            // Ungrouping acts on the group object itself, so the group is selected instead of the
            // lines.
            doc.SelectObject((BaseObject)a.Group, true);
            app.Click(AppFixture.Key(7326));
            Assert.Null(a.Group);
            Assert.Null(b.Group);
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        [Fact]
        public void DrawOrderForwardAddsOneAndToFrontSetsTwenty()
        {
            IView view;
            Document doc = NewDocument(out view);
            BaseLine line = Line(doc, view, 0);
            int before = line.DrawingPriority;
            doc.SelectObject(line, true);

            app.Click(AppFixture.Key(7227));
            // The three clicks give one more than before, then 20, then 0; for example, a start of
            // 0 runs 1, 20, 0.
            Assert.Equal(before + 1, line.DrawingPriority);
            app.Click(AppFixture.Key(7153));
            Assert.Equal(20, line.DrawingPriority);
            app.Click(AppFixture.Key(7190));
            Assert.Equal(0, line.DrawingPriority);
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        [Fact]
        public void TheGridToggleSwitchesTheDocumentsGrid()
        {
            IView view;
            Document doc = NewDocument(out view);
            var top = doc.DocumentGroup.BaseObjectList.Cast<object>().ToList();
            // The grid is looked for among the document group's top objects first, then one level
            // down inside foils. First throws if none is found, which fails the test.
            BGridRectangular grid = top.OfType<BGridRectangular>().Concat(top.OfType<BFoil>()
                .SelectMany(f => f.BaseObjectList.Cast<object>()).OfType<BGridRectangular>()).First();
            // The private enabled field is read because the toggle must reach the grid object
            // itself, not only the settings.
            FieldInfo enabled = typeof(BGridRectangular).GetField("enabled", BindingFlags.Instance | BindingFlags.NonPublic);
            bool before = Application.Settings.Grid.Enabled;

            app.Click(AppFixture.Key(5954));
            Assert.Equal(!before, Application.Settings.Grid.Enabled);
            Assert.Equal(!before, (bool)enabled.GetValue(grid));
            // The second click flips the setting back, so the shared grid setting ends where it
            // started.
            app.Click(AppFixture.Key(5954));
            Assert.Equal(before, (bool)enabled.GetValue(grid));
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        [Fact]
        public void TheGraphicsViewToolOnTheWindowToolbarOpensAView()
        {
            IView view;
            Document doc = NewDocument(out view);
            int views = doc.Views.Count;
            string key = Brivelin.CyCore.ResourceHelper.GetGuid("IDM_NEW_GRAPHICS_VIEW").ToString();
            // The tool key is a resource guid turned into a string; the assert first makes sure
            // some toolbar carries that tool before clicking it.
            Assert.True(app.Toolbars.Toolbars.Cast<UltraToolbar>().Any(t => t.Tools[key] != null));

            app.Click(key);
            Assert.Equal(views + 1, doc.Views.Count);
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        [Fact]
        public void CutTakesTheSelectionAndPasteInsertsACopy()
        {
            IView view;
            Document doc = NewDocument(out view);
            BaseLine line = Line(doc, view, 0);
            doc.SelectObject(line, true);

            app.Click(AppFixture.Key(9405));
            // Cut must remove the line from the document and leave exactly one entry in the copy
            // buffer.
            Assert.Null(doc.FindBaseObjectByGuid(line.ObjectGuid));
            Assert.Equal(1, Application.CopyBuffer.Count);
            app.Click(AppFixture.Key(9421));
            // Only lines one level down inside foils are counted, so a count of one means paste
            // put back a single copy.
            Assert.Equal(1, doc.DocumentGroup.BaseObjectList.Cast<object>().OfType<BFoil>()
                .SelectMany(f => f.BaseObjectList.Cast<object>()).OfType<BaseLine>().Count());
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        [Fact]
        public void TheModificationCategoryShowsItsWizardsAndTheSelectWizardOpens()
        {
            IView view;
            Document doc = NewDocument(out view);
            string select = Brivelin.CyCore.ResourceHelper.GetGuid("IDM_SELECT_WIZARD").ToString();
            app.Boxes.Texts.Clear();

            // Clicking the category by its caption must show no message box and must make the
            // select wizard's tool visible on the toolbar under that key.
            app.Click(Brivelin.CyCore.ResourceHelper.GetString("StringModification"));
            Assert.Empty(app.Boxes.Texts);
            Assert.Equal(Infragistics.Win.DefaultableBoolean.True, app.Toolbars.Toolbars[AppFixture.Key(9112)].Tools[select].InstanceProps.Visible);
            app.Click(select);
            Assert.Contains(Brivelin.CyCore.ResourceHelper.GetString("String.CyCore.Editing.Wizards.SelectWizard.SelectObject"), app.Boxes.Texts);
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        [Fact]
        public void TheSelectWizardFinishedAgainAfterAnEmptyScopeSelectsTheObjects()
        {
            IView view;
            Document doc = NewDocument(out view);
            BaseLine line = Line(doc, view, 0);
            // The modification category is opened so the select wizard's tool can be reached.
            // Captured texts are then cleared, so only the wizard's refusal is found afterwards.
            app.Click(Brivelin.CyCore.ResourceHelper.GetString("StringModification"));
            app.Boxes.Texts.Clear();

            // The callback steps through the wizard that the click below opens: one Next, then a
            // refused Next, then a Next that finishes with the active foil.
            using (app.Drive<Brivelin.CyGUI.Base.CyWizard>(wizard =>
            {
                AppFixture.Find<System.Windows.Forms.Button>(wizard, "btnNext").PerformClick();
                // chosen foils, none chosen: the page refuses with its message
                AppFixture.Find<Infragistics.Win.UltraWinEditors.UltraOptionSet>(wizard, "usopScope").Value = 2;
                AppFixture.Find<FoilSelectionListBox>(wizard, "fsLbxFoils").SelectNone();
                AppFixture.Find<System.Windows.Forms.Button>(wizard, "btnNext").PerformClick();
                // the active foil, which holds the line
                AppFixture.Find<Infragistics.Win.UltraWinEditors.UltraOptionSet>(wizard, "usopScope").Value = 0;
                AppFixture.Find<System.Windows.Forms.Button>(wizard, "btnNext").PerformClick();
            }))
                app.Click(Brivelin.CyCore.ResourceHelper.GetGuid("IDM_SELECT_WIZARD").ToString());
            // the refusal's message box, captioned with the wizard's title
            Assert.Contains(Brivelin.CyCore.ResourceHelper.GetString("String.CyCore.Editing.Wizards.SelectWizard.SelectObject"), app.Boxes.Texts);
            // The line lies on the view's active foil, so finishing with that scope selects it,
            // even after the refused attempt.
            Assert.True(line.IsSelected);
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        /// <summary>The undo and redo lists open with their first entry chosen: a click on the list undoes or
        /// redoes that one step, not one more.</summary>
        [Fact]
        public void TheUndoAndRedoListsStepOncePerChosenEntry()
        {
            IView view;
            Document doc = NewDocument(out view);
            BaseLine a = Line(doc, view, 0), b = Line(doc, view, 10);
            // A single left-button click at (0,0), passed to both mouse handlers below.
            var click = new System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0);

            AppFixture.Call(app.Main, "OnTabGroupActivate", null, EventArgs.Empty);
            AppFixture.Call(app.Main, "OnMouseDown", null, click);
            // After these two calls b, the line inserted last, is gone and a remains: exactly one
            // step was taken back.
            Assert.Null(doc.FindBaseObjectByGuid(b.ObjectGuid));
            Assert.NotNull(doc.FindBaseObjectByGuid(a.ObjectGuid));

            app.Click(AppFixture.Key(6278));
            AppFixture.Call(app.Main, "WaveWindowList_ValueChanged", null, EventArgs.Empty);
            AppFixture.Call(app.Main, "WaveWindowList_MouseUp", null, click);
            // The state must be the same as above after this second sequence: a is still there and
            // b is still gone.
            Assert.NotNull(doc.FindBaseObjectByGuid(a.ObjectGuid));
            Assert.Null(doc.FindBaseObjectByGuid(b.ObjectGuid));
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        [Fact]
        public void AssignPropertiesWithNothingSelectedDoesNothing()
        {
            IView view;
            Document doc = NewDocument(out view);
            Line(doc, view, 0);
            app.Boxes.Texts.Clear();

            // The document holds a line but nothing is selected, and the click must show no
            // message box.
            app.Click(AppFixture.Key(7355));
            Assert.Empty(app.Boxes.Texts);
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }

        [Fact]
        public void MirrorIsNoMoveForAHandlerThatTakesMoves()
        {
            IView view;
            Document doc = NewDocument(out view);
            BaseLine line = Line(doc, view, 0);
            doc.SelectObject(line, true);
            // a plug-in's transform handler that takes the moves over, as 010's does
            TransformEventHandler takesMoves = (sender, e) => e.Type == TransformEventArgs.eTransformtype.Move;
            Document.CallTransformTool += takesMoves;
            try
            {
                app.Click(AppFixture.Key(7421));
            }
            finally
            {
                // Detaching in finally keeps the static event from reaching later tests, even if
                // the click throws.
                Document.CallTransformTool -= takesMoves;
            }
            // The click leaves a mirror tool on top of the tool stack, and the test then drives
            // that tool directly.
            var mirror = Assert.IsType<Brivelin.CyCore.Tools.ToolMirrow>(doc.ToolStack.Peek());
            // Any message box shown from here on is answered No.
            app.Boxes.Answer = System.Windows.Forms.DialogResult.No;
            // A transfer point at y 10 turns each y into 20 - y: the start moves from 0 to 20 and
            // the end from 4 to 16, checked to six places. This shows the line was mirrored even
            // though moves are claimed.
            mirror.CurrentTransferPoint = new Vector3(0, 10, 0);
            mirror.TransferPoint();
            Assert.Equal(20, line.StartPoint.y, 6);
            Assert.Equal(16, line.EndPoint.y, 6);
            doc.ToolStack.AbortAllTools();
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }
    }
}
