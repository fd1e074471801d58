using System;
using System.Collections.Generic;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Tests;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Xunit;

namespace Brivelin.AECPlus.Tests
{
    /// <summary>The roof edge list of a roof shape (the list its preview and export show).</summary>
    [Collection("aec")]
    public class RoofListTests
    {
        public RoofListTests(AecFixture aec)
        {
        }

        // A hipped roof on a 10 x 8 rectangle: its eaves run round the ground plan widened by the
        // overhang on every side (2 x (10 + 8) + 8 x overhang), and the list holds the roof once,
        // under its storey.
        [Fact]
        public void TheEdgeListCountsTheEavesOfAHippedRoofAsItsPerimeter()
        {
            Application.DocManager.NewDocument(false, null);
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];
            BStory story = AECManager.GetEnvironment(doc).CurrentBuilding.CurrentStory;
            Poly3 ground = new Poly3();
            ground.Points.Add(new Vector3(0, 0, 0));
            ground.Points.Add(new Vector3(10, 0, 0));
            ground.Points.Add(new Vector3(10, 8, 0));
            ground.Points.Add(new Vector3(0, 8, 0));
            RoofShapeProperties props = new RoofShapeProperties();
            props.DefaultCrease.Pitch = Math.PI / 4;
            BaseRoofShape roof = new BaseRoofShape(doc, story, ground, props);
            roof.ConstructSolidGeometry();

            List<StoryWithRoofElements> list = new RoofEdgeListElements(new BaseObjectCollList { roof }).GetRoofEdgeList();

            Assert.Single(list);
            Assert.Single(list[0].objects);
            double overhang = props.DefaultCrease.Overhang;
            Assert.Equal(36.0 + 8.0 * overhang, list[0].objects[0].eaves, 6);
            Assert.Equal(0.0, list[0].objects[0].vergeLeft + list[0].objects[0].vergeRight, 6);
        }
    }
}
