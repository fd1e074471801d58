using System.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyMath;

namespace Brivelin.CyAEC.Tests
{
    /// <summary>What the tests do as the program's tools do: a new document, walls on the current storey.</summary>
    internal static class Aec
    {
        internal static Document NewDocument()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            // its view is activated, as the main window does when the view's window opens
            Application.OnMdiChildActivate(doc.Views[0]);
            return doc;
        }

        internal static BStory FirstStorey(Document doc)
        {
            return AECManager.GetEnvironment(doc).CurrentBuilding.CurrentStory;
        }

        /// <summary>An outer wall (0.365 thick unless told, its layout's one layer) from p1 to p2, inserted on the storey's foil.</summary>
        internal static BaseWall InsertWall(Document doc, BStory story, double x1, double y1, double x2, double y2, double thickness = 0.365)
        {
            ArrayList props = new ArrayList();
            props.Add(new BaseWallProperties(typeof(BaseWall), 0, true));
            BaseLayoutProperties layout = new BaseLayoutProperties(typeof(BaseWall), 0, true);
            layout.AdjustLayout(thickness);
            props.Add(layout);
            BaseWall wall = new BaseWall(doc, story, new Vector3(x1, y1, 0), new Vector3(x2, y2, 0), 0, 0, props);
            doc.Insert(wall, story.CurrentFoil, Document.UndoMode.CreateItem);
            return wall;
        }

        /// <summary>Four walls whose centre lines run round the rectangle (0,0)-(w,h).</summary>
        internal static BaseWall[] InsertRectangle(Document doc, BStory story, double w, double h)
        {
            return new[]
            {
                InsertWall(doc, story, 0, 0, w, 0),
                InsertWall(doc, story, w, 0, w, h),
                InsertWall(doc, story, w, h, 0, h),
                InsertWall(doc, story, 0, h, 0, 0),
            };
        }
    }
}
