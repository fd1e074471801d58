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

        // A gable roof on 10 x 8 whose ground plan starts with a gable (verge) side, on walls
        // 0.365 thick round the plan: each of its two 45 degree faces covers the outline over
        // 10 x (4 + half the wall), its inside area sqrt 2 times that.
        [Fact]
        public void TheSurfaceListGivesEachFaceOfAGableRoofItsOwnInsideArea()
        {
            Document doc = Aec.NewDocument();
            BStory story = Aec.FirstStorey(doc);
            Aec.InsertRectangle(doc, story, 10, 8);
            Poly3 ground = new Poly3();
            foreach (double[] corner in new[] { new[] { 0.0, 8.0 }, new[] { 0.0, 0.0 }, new[] { 10.0, 0.0 }, new[] { 10.0, 8.0 } })
                ground.Points.Add(new Vector3(corner[0], corner[1], 0));
            RoofShapeProperties props = new RoofShapeProperties();
            props.DefaultCrease.Pitch = Math.PI / 4;
            BaseRoofShape roof = new BaseRoofShape(doc, story, ground, props);
            foreach (BaseRoofCrease crease in roof.FindChildren(typeof(BaseRoofCrease), true))
            {
                if (Math.Abs(crease.GetGlobalMatrix().XAxis.x) < 1e-9)
                    crease.CreaseProperties.Data.Pitch = Math.PI / 2;
            }
            roof.RebuildSurfaces(true);
            roof.ConstructSolidGeometry();

            List<ValueSurStory> list = new RoofSurfaceListElements(new BaseObjectCollList { roof }).GetRoofSurfaceList();

            List<ValueSurCommon> surfaces = Assert.Single(Assert.Single(list).roofs).surfaces;
            Assert.Equal(2, surfaces.Count);
            foreach (ValueSurCommon surface in surfaces)
                Assert.Equal(10.0 * (4.0 + 0.365 / 2) * Math.Sqrt(2.0), surface.valInnrArea, 6);
        }
    }
}
