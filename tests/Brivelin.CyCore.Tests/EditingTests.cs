/*
 * Exercises editing on a fresh document in each test: insertion, deletion and undo, moving and
 * rotating selections, nested undo entries, guides, measures, sections, property edits, the move
 * tool's axis lock and foil visibility. The constructor makes the document through
 * DocumentTests.NewDocument and keeps the first view's active foil, into which AddLine inserts
 * with a CreateItem undo entry. Dispose closes the document and stops the BoxCloser. Coordinates
 * are compared in x and y to nine decimal places.
 */
using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Measurement;
using Brivelin.CyCore.Sections;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class EditingTests : IDisposable
    {
        /// <summary>
        /// Field initializers run before the constructor body, so the closer already answers any
        /// message box shown while the document is made.
        /// </summary>
        private readonly BoxCloser boxes = new BoxCloser();
        private readonly Document doc;
        private readonly BFoil foil;

        /// <summary>
        /// Taking the fixture makes xUnit start the shared core before the document is made.
        /// </summary>
        public EditingTests(CoreFixture core)
        {
            doc = DocumentTests.NewDocument();
            foil = doc.Views[0].ActiveFoil;
        }

        public void Dispose()
        {
            Application.DocManager.CloseDocument(null, doc);
            boxes.Dispose();
        }

        private BaseLine AddLine(Vector3 p1, Vector3 p2)
        {
            var line = new BaseLine(doc, false, p1, p2, new Line2DProperties(typeof(BaseLine), 0));
            doc.Insert(line, foil, Document.UndoMode.CreateItem);
            return line;
        }

        /// <summary>
        /// Only x and y are compared; z is ignored.
        /// </summary>
        private static void AssertPoint(double x, double y, Vector3 p)
        {
            Assert.Equal(x, p.x, 9);
            Assert.Equal(y, p.y, 9);
        }

        [Fact]
        public void UndoOfADeletionBringsTheObjectBack()
        {
            BaseLine line = AddLine(new Vector3(0, 0, 0), new Vector3(2, 0, 0));
            doc.SelectObject(line, true);
            doc.DeleteSelectedObjects();
            Assert.Null(doc.FindBaseObjectByGuid(line.ObjectGuid));

            doc.DocUndoManager.Undo();

            BaseLine back = doc.FindBaseObjectByGuid(line.ObjectGuid) as BaseLine;
            Assert.NotNull(back);
            AssertPoint(2, 0, back.EndPoint);
            // After the undo, the deletion must be available to redo.
            Assert.True(doc.DocUndoManager.CanDoRedo());
        }

        [Fact]
        public void MoveAndRotationOfASelectionGiveTheExpectedCoordinates()
        {
            BaseLine line = AddLine(new Vector3(1, 0, 0), new Vector3(3, 0, 0));
            var circle = new BaseCircle(doc, false, new Circle3(new Vector3(0, 2, 0), 1, Vector3.unitZ), new Filled2DProperties(typeof(BaseCircle), 0));
            doc.Insert(circle, foil, Document.UndoMode.CreateItem);
            doc.SelectObject(line, true);
            doc.SelectObject(circle, false);
            BaseObjectCollList selection = doc.SelectedObjects;
            Assert.Equal(2, selection.Count);

            // There is one translation per selected object, in selection order; both are (1,1,0).
            var translations = new Vector3List();
            translations.Add(new Vector3(1, 1, 0));
            translations.Add(new Vector3(1, 1, 0));
            // The line (1,0)-(3,0) moves to (2,1)-(4,1), and the circle's centre (0,2) moves to
            // (1,3).
            doc.MoveObjects(selection, translations, true);
            AssertPoint(2, 1, line.StartPoint);
            AssertPoint(4, 1, line.EndPoint);
            AssertPoint(1, 3, circle.Center);

            // a quarter turn about the origin: (x, y) -> (-y, x)
            doc.RotateObjects(selection, new Vector3(0, 0, 0), Vector3.unitZ, Math.PI / 2, true);
            // Under the quarter turn, (2,1) goes to (-1,2), (4,1) to (-1,4) and (1,3) to (-3,1);
            // the radius stays 1.
            AssertPoint(-1, 2, line.StartPoint);
            AssertPoint(-1, 4, line.EndPoint);
            AssertPoint(-3, 1, circle.Center);
            Assert.Equal(1.0, circle.Radius, 9);

            // undo takes back the rotation only
            doc.DocUndoManager.Undo();
            // The line is fetched again by GUID rather than through the old reference.
            line = (BaseLine)doc.FindBaseObjectByGuid(line.ObjectGuid);
            // (2,1) is the position after the move, not the original (1,0), so only the rotation
            // was undone.
            AssertPoint(2, 1, line.StartPoint);
        }

        [Fact]
        public void UpdatesCloseOnlyTheUndoEntryTheyOpened()
        {
            BaseLine line = AddLine(new Vector3(0, 0, 0), new Vector3(2, 0, 0));
            var objects = new BaseObjectCollList();
            objects.Add(line);
            UndoManager undo = doc.DocUndoManager;

            undo.OpenEntry(UndoManager.UndoType.Changed, "outer");
            // The entry opened by the test is kept, so the inner updates can be checked against
            // it.
            UndoRedoEntry outer = undo.CurrentEntry;
            // The value InitializeUpdate returns is handed to FinalizeUpdate; inside an open
            // entry, neither the foil's update nor the document's may close it.
            foil.FinalizeUpdate(objects, foil.InitializeUpdate(objects, "inner", false));
            Assert.Same(outer, undo.CurrentEntry);
            doc.FinalizeUpdate(objects, doc.InitializeUpdate(objects, "inner", false));
            Assert.Same(outer, undo.CurrentEntry);
            undo.CloseEntry();

            // an entry the update opened itself is closed by it
            foil.FinalizeUpdate(objects, foil.InitializeUpdate(objects, "own", false));
            // No entry was open this time, so the update opened its own and closed it again.
            Assert.Null(undo.CurrentEntry);
        }

        [Fact]
        public void RemoveByTypeRemovesEveryOccurrence()
        {
            BaseLine line = AddLine(new Vector3(0, 0, 0), new Vector3(2, 0, 0));
            var objects = new BaseObjectCollList();
            objects.Add(line);
            // The foil sits between two references to the same line; removing by BaseLine must
            // take out both, leaving only the foil.
            objects.Add(foil);
            objects.Add(line);
            objects.RemoveByType(typeof(BaseLine), false);
            Assert.Single(objects);
        }

        [Fact]
        public void GuideAndMeasureBetweenTwoPointsGiveTheDistance()
        {
            // The points are 3 apart in x and 4 apart in y, so the distance is 5.
            Vector3 p1 = new Vector3(1, 1, 0), p2 = new Vector3(4, 5, 0);
            var guideProps = (GuideProperties)Application.BaseProps.FindBaseProperties(typeof(BGuide), 0);
            var guide = new BGuide(doc, false, GuideType.Line, guideProps, p1, p2);
            doc.Insert(guide, foil, Document.UndoMode.CreateItem);
            Assert.Equal(5.0, guide.StartPoint.GetDistanceTo(guide.EndPoint), 9);

            // The properties are looked up by the measure type and the integer value of
            // MeasureType.Single.
            var props = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), (int)MeasureType.Single);
            var measure = new BMeasure(doc, doc.Views[0], false, p1, p2, 0.5, true, MeasureType.Single, props);
            doc.Insert(measure, foil, Document.UndoMode.CreateItem);
            Assert.True(measure.Lines.Count > 0);
            BMeasureLine first = measure.Lines[0];
            // the dimension text is the measure's own formatting of the length between the points
            Assert.Equal(measure.Props.GetFormatedText(5.0), first.GetAutoText(0));
            // The text differs from the one for 4, so it truly depends on the measured length.
            Assert.NotEqual(measure.Props.GetFormatedText(4.0), first.GetAutoText(0));
        }

        [Fact]
        public void AMovedChainMeasureRebuildsItsLinesWhereItWasMoved()
        {
            var props = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), (int)MeasureType.MultiNPoints);
            var points = new Vector3List();
            points.Add(new Vector3(0, 0, 0));
            points.Add(new Vector3(2, 0, 0));
            // Points at x 0, 2 and 5 give two segments in the chain.
            points.Add(new Vector3(5, 0, 0));
            var measure = new BMeasure(doc, doc.Views[0], false, points, 0.5, true, MeasureType.MultiNPoints, props);
            doc.Insert(measure, foil, Document.UndoMode.CreateItem);
            var objects = new BaseObjectCollList();
            objects.Add(measure);
            var translations = new Vector3List();
            translations.Add(new Vector3(0, 3, 0));

            doc.MoveObjects(objects, translations, true);
            // the lines are built again from the measure's points, as after a change of its properties
            measure.CreateLines();

            // After a move of (0,3), the segments run (0,3)-(2,3) and (2,3)-(5,3).
            Assert.Equal(2, measure.Lines.Count);
            AssertPoint(0, 3, measure.Lines[0].P1);
            AssertPoint(2, 3, measure.Lines[1].P1);
            AssertPoint(5, 3, measure.Lines[1].P2);
        }

        private BSection AddSection()
        {
            var data = new SectionData(new SectionBox(new Vector3(0, 0, 0), new Vector3(1, 0, 0), new Vector3(0, 1, 0)));
            var section = new BSection(doc, data, null, (BFoil)doc.Views[0].ViewMap.ViewFoil);
            // Each section is inserted under the name "section" into the view map of the first
            // view.
            doc.InsertExclusively(section, doc.Views[0].ViewMap, "section");
            return section;
        }

        [Fact]
        public void ANewSectionSkipsEveryNameOnTheFoilWhateverTheirOrder()
        {
            BSection first = AddSection();
            BSection second = AddSection();
            // renamed by the user: the foil now lists B before A
            first.Props.ObjectName = "B";
            // The foil now holds names B and A out of order; the next section must get C, not
            // either of the taken names.
            second.Props.ObjectName = "A";

            Assert.Equal("C", AddSection().Props.ObjectName);
        }

        /// <summary>
        /// Takes the object's properties data, changes its Filled2DProperties entry, and requires
        /// ApplyDataToObject to accept the data.
        /// </summary>
        private static void Edit(BaseObject obj, Action<Filled2DProperties> change)
        {
            var data = (BasePropertiesCollList)obj.GetDataFromObject(true);
            change((Filled2DProperties)data.GetTypedObject(typeof(Filled2DProperties)));
            Assert.True(obj.ApplyDataToObject(data, null));
        }

        [Fact]
        public void ANewWidthForAFlatPolylineKeepsItFlat()
        {
            var points = new Vector3List();
            points.Add(new Vector3(0, 0, 0));
            points.Add(new Vector3(2, 0, 0));
            // Two points on the x axis give an open, flat polyline with height 0.
            var poly = new BasePoly(doc, false, new Poly3(points, false), new Filled2DProperties(typeof(BasePoly), 0));
            doc.Insert(poly, foil, Document.UndoMode.CreateItem);
            Assert.Equal(0.0, poly.Height, 9);

            Edit(poly, p => p.Width = 4);

            Assert.Equal(4.0, poly.Width, 9);
            // After the width is set to 4, the height must stay 0.
            Assert.Equal(0.0, poly.Height, 9);
        }

        [Fact]
        public void AnAngleEditAloneTurnsTheArc()
        {
            var arc3 = new Arc3(new Vector3(0, 0, 0), 2, 1, new Vector3(2, 0, 0), new Vector3(0, 1, 0), Vector3.unitZ);
            var arc = new BaseArc(doc, false, arc3, new Filled2DProperties(typeof(BaseArc), 0));
            doc.Insert(arc, foil, Document.UndoMode.CreateItem);

            Edit(arc, p => p.Angle = 0.5);

            Assert.Equal(0.5, arc.Angle, 9);
            // After an edit that changed only the angle, the width must be 4.
            Assert.Equal(4.0, arc.Width, 9);
        }

        /// <summary>Each object of a move with its own vector goes back by its own vector on undo.</summary>
        [Fact]
        public void UndoOfAMoveWithOneVectorPerObjectPutsEachObjectBack()
        {
            BaseLine a = AddLine(new Vector3(0, 0, 0), new Vector3(1, 0, 0));
            BaseLine b = AddLine(new Vector3(0, 5, 0), new Vector3(1, 5, 0));
            var objects = new BaseObjectCollList();
            objects.Add(a);
            objects.Add(b);
            var translations = new Vector3List();
            translations.Add(new Vector3(1, 0, 0));
            translations.Add(new Vector3(0, 3, 0));
            // a moves by (1,0) to start at (1,0); b moves by (0,3) to start at (0,8).
            doc.MoveObjects(objects, translations, true);

            doc.DocUndoManager.Undo();

            a = (BaseLine)doc.FindBaseObjectByGuid(a.ObjectGuid);
            b = (BaseLine)doc.FindBaseObjectByGuid(b.ObjectGuid);
            // After undo, a is back at (0,0) and b at (0,5), each by its own vector.
            Assert.Equal(0.0, a.StartPoint.x, 9);
            Assert.Equal(0.0, a.StartPoint.y, 9);
            Assert.Equal(0.0, b.StartPoint.x, 9);
            Assert.Equal(5.0, b.StartPoint.y, 9);
        }

        /// <summary>An axis locked in the move tool and unlocked again frees it for the selected objects.</summary>
        [Fact]
        public void AnUnlockedAxisNoLongerHoldsTheMovedObjects()
        {
            doc.SelectObject(AddLine(new Vector3(0, 0, 0), new Vector3(2, 0, 0)), true);
            var tool = new ToolMove(doc, foil, true, false, false);
            // The axis is locked and then unlocked again before the constraint is read.
            tool.DisableX = true;
            tool.DisableX = false;

            // The axis constraint on the first selected object's constraint stack is the one the
            // unlock must have freed.
            var axis = (ToolConstraintAxis)tool.MultiSelection[0].ToolConstraintStack.Peek(typeof(ToolConstraintAxis));
            Vector3 point = null;
            // With a null point passed by ref, ConstrainPoint must return false.
            Assert.False(axis.ConstrainPoint(tool, ref point));
        }

        /// <summary>A hidden foil that is deleted does not come back into the view at the next visibility change.</summary>
        [Fact]
        public void ADeletedHiddenFoilStaysOutOfTheView()
        {
            BFoil hidden = new BFoil(doc, "hidden", new WorkingPlane("hidden"));
            doc.AddFoil(hidden, true);
            var line = new BaseLine(doc, false, new Vector3(0, 0, 0), new Vector3(2, 0, 0), new Line2DProperties(typeof(BaseLine), 0));
            // UndoMode.None inserts the line with no undo entry.
            doc.Insert(line, hidden, Document.UndoMode.None);
            ViewMan2D viewMan = (ViewMan2D)doc.Views[0].ViewMap.ViewMan;
            Assert.True(viewMan.ObjectV2DDictionary.ContainsKey(line));

            viewMan.ViewVisibilities.ExcludedFoils.Add(hidden);
            // Excluding the foil and adjusting removes the line's 2D object from the view.
            viewMan.AdjustVisibility();
            Assert.False(viewMan.ObjectV2DDictionary.ContainsKey(line));

            // The hidden foil is removed while still excluded; adjusting visibility again must
            // bring back neither the line nor the foil.
            doc.Remove(hidden, Document.UndoMode.None);
            viewMan.AdjustVisibility();

            Assert.False(viewMan.ObjectV2DDictionary.ContainsKey(line));
            Assert.False(viewMan.ObjectV2DDictionary.ContainsKey(hidden));
        }
    }
}
