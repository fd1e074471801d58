using System;
using Brivelin.CyCore.Sections;
using Brivelin.CyMath;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class BSectionTests : IDisposable
    {
        private readonly BoxCloser boxes = new BoxCloser();
        private readonly Document doc;
        private readonly IViewMap viewMap;

        public BSectionTests(CoreFixture core)
        {
            doc = DocumentTests.NewDocument();
            viewMap = doc.Views[0].ViewMap;
        }

        public void Dispose()
        {
            Application.DocManager.CloseDocument(null, doc);
            boxes.Dispose();
        }

        private BSection AddSection()
        {
            var data = new SectionData(new SectionBox(new Vector3(0, 0, 0), new Vector3(1, 0, 0), new Vector3(0, 1, 0)));
            var section = new BSection(doc, data, null, (BFoil)viewMap.ViewFoil);
            doc.InsertExclusively(section, viewMap, "section");
            return section;
        }

        [Fact]
        public void ANewSectionSkipsEveryNameOnTheFoilWhateverTheirOrder()
        {
            BSection first = AddSection();
            BSection second = AddSection();
            // renamed by the user: the foil now lists B before A
            first.Props.ObjectName = "B";
            second.Props.ObjectName = "A";

            Assert.Equal("C", AddSection().Props.ObjectName);
        }
    }
}
