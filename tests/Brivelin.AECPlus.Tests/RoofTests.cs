/*
 * Builds roofs through the application's document model and checks what their construction
 * produces. Each roof starts in a new document on the current storey's first building, from a
 * rectangular ground plan whose sections all share one pitch. It is then built either as a plain
 * shape or with free timber work, which also lays purlins and fits rafters. The tests then search
 * the roof's children (sections, creases, surfaces, purlins, rafters, ties) and compare counts,
 * slopes, lengths and placements with values worked out by hand. The later tests check divider,
 * tile, dormer, drilling and beam-separation property objects alone, and one reaches a non-public
 * surface method through reflection.
 */
using System;
using System.Reflection;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Drilling;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Tests;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo.Configuration;
using Xunit;

namespace Brivelin.AECPlus.Tests
{
    /// <summary>The roof jobs: a roof shape on a ground plan, rafters laid on one of its surfaces.</summary>
    [Collection("aec")]
    public class RoofTests
    {
        public RoofTests(AecFixture aec)
        {
        }

        /// <summary>
        /// Takes the last entry of DocList as the new document, so it relies on NewDocument
        /// appending the document it creates there.
        /// </summary>
        private static Document NewDocument()
        {
            Application.DocManager.NewDocument(false, null);
            return (Document)Application.DocList[Application.DocList.Count - 1];
        }

        /// <summary>A roof shape on a width x depth rectangle, every section at the given pitch.</summary>
        private static BaseRoofShape RectangleRoof(double width, double depth, double pitch)
        {
            return RectangleRoof(width, depth, pitch, false);
        }

        /// <summary>
        /// The corners run from the origin along x first, so the first edge is the eave at y = 0
        /// that EavesCrease looks for. With timber set, the roof is marked as free timber work and
        /// built through ConstructSolidGeometryEx, which lays the purlins and fits rafters;
        /// otherwise only the plain shape is built.
        /// </summary>
        private static BaseRoofShape RectangleRoof(double width, double depth, double pitch, bool timber)
        {
            Document doc = NewDocument();
            BStory story = AECManager.GetEnvironment(doc).CurrentBuilding.CurrentStory;
            Poly3 ground = new Poly3();
            ground.Points.Add(new Vector3(0, 0, 0));
            ground.Points.Add(new Vector3(width, 0, 0));
            ground.Points.Add(new Vector3(width, depth, 0));
            ground.Points.Add(new Vector3(0, depth, 0));
            RoofShapeProperties props = new RoofShapeProperties();
            props.DefaultCrease.Pitch = pitch;
            props.IsFreeTimberWork = timber;
            BaseRoofShape roof = new BaseRoofShape(doc, story, ground, props);
            if (timber)
                roof.ConstructSolidGeometryEx(true, false);
            else
                roof.ConstructSolidGeometry();
            return roof;
        }

        /// <summary>
        /// The angle between the plane's normal and the vertical equals the plane's angle to the
        /// horizontal. Abs on z makes the result the same whichever way the normal points. For
        /// example, a 30 degree face has a normal with z = cos 30, and acos(cos 30) gives back 30
        /// degrees.
        /// </summary>
        private static double Slope(Poly3 surface)
        {
            Vector3 normal = surface.GetPolygonPlane().Normal;
            return Math.Acos(Math.Abs(normal.z) / normal.Length);
        }

        [Fact]
        public void ARoofOnFourSectionsHasFourSurfacesSlopedAsTheirSections()
        {
            BaseRoofShape roof = RectangleRoof(10.0, 8.0, Math.PI / 6);

            // With false only direct children are found, one section per side of the rectangle;
            // surfaces sit deeper, so they are searched with true.
            Assert.Equal(4, roof.FindChildren(typeof(BaseRoofSection), false).Count);
            BaseObjectCollList surfaces = roof.FindChildren(typeof(BaseRoofSurface), true);
            Assert.Equal(4, surfaces.Count);
            foreach (BaseRoofSurface surface in surfaces)
            {
                // Each surface's pitch is read from the crease above it, so a surface whose parent
                // is not a crease would fail here with a null reference.
                BaseRoofCrease crease = surface.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                Assert.Equal(Math.PI / 6, crease.CreaseProperties.Data.Pitch, 9);
                Assert.Equal(crease.CreaseProperties.Data.Pitch, Slope((Poly3)surface.RoofSurface), 6);
            }
        }

        [Fact]
        public void AHippedRoofOnARectangleHasTwoTrapezoidsAndTwoTriangles()
        {
            // At 45 degrees the two short 8 m sides rise to a point and give triangles, while the
            // two long sides stop at the ridge and give trapezoids.
            BaseRoofShape roof = RectangleRoof(10.0, 8.0, Math.PI / 4);

            int triangles = 0, trapezoids = 0;
            foreach (BaseRoofSurface surface in roof.FindChildren(typeof(BaseRoofSurface), true))
            {
                int corners = ((Poly3)surface.RoofSurface).PointCount;
                if (corners == 3) triangles++;
                if (corners == 4) trapezoids++;
            }
            Assert.Equal(2, triangles);
            Assert.Equal(2, trapezoids);
        }

        [Fact]
        public void TheTimberStructureLaysAnEavesPurlinOnEachSectionAndARidgePurlinAsLongAsTheRidge()
        {
            // a hipped roof at 45 degrees on 10 x 8: its ridge runs 10 - 8 = 2 long, 4 high
            BaseRoofShape roof = RectangleRoof(10.0, 8.0, Math.PI / 4, true);

            BaseObjectCollList sections = roof.FindChildren(typeof(BaseRoofSection), false);
            int[] eaves = new int[sections.Count];
            int ridge = 0;
            foreach (BeamPurlin purlin in roof.FindChildren(typeof(BeamPurlin), true))
            {
                Matrix34 placement = purlin.Bough.ComputeGlobalMatrix();
                // An X axis with no z part means the purlin lies horizontal.
                Assert.Equal(0.0, placement.XAxis.z, 9);
                // Eaves purlins lie near z = 0 and the ridge purlin near z = 4, so 1.0 separates
                // the two kinds.
                if (placement.Origin.z < 1.0)
                {
                    eaves[sections.IndexOf((IBaseObject)purlin.FindParent(typeof(BaseRoofSection)))]++;
                }
                else
                {
                    ridge++;
                    // The first bough parameter is read as the purlin's length.
                    Assert.Equal(2.0, purlin.Bough.Parameter[0].mVal.dVal, 6);
                }
            }
            Assert.Equal(new int[] { 1, 1, 1, 1 }, eaves);
            Assert.True(ridge > 0);
        }

        [Fact]
        public void ARoofOnAFoilRaisedByOneMetreGoesUpOneMetreWithAllItsParts()
        {
            // what BFoilAEC.AdjustObjects asks of a roof when its storey's level changes
            BaseRoofShape roof = RectangleRoof(10.0, 8.0, Math.PI / 4);
            // The parts are kept in a list so each one's height after the move can be compared
            // with its own height before.
            var parts = new System.Collections.Generic.List<CyAEC.Elements.AECElement>();
            foreach (CyAEC.Elements.AECElement child in roof.FindChildren(null, true))
                parts.Add(child);
            double[] before = parts.ConvertAll(p => p.Transformation.ExtractTranslate().z).ToArray();

            // The level change is 1.0, so every part must rise by exactly 1.0.
            roof.OnFoilLevelChanged(roof.ParentStory, 1.0);

            for (int i = 0; i < parts.Count; i++)
                Assert.Equal(before[i] + 1.0, parts[i].Transformation.ExtractTranslate().z, 9);
        }

        private static BaseRoofCrease EavesCrease(BaseRoofShape roof)
        {
            foreach (BaseRoofCrease crease in roof.FindChildren(typeof(BaseRoofCrease), true))
            {
                // An X axis with no y part picks a crease running along x, and an origin at y = 0
                // picks the front eave rather than the one at y = 8. If no crease matches, null is
                // returned.
                Matrix34 frame = crease.GetGlobalMatrix();
                if (Math.Abs(frame.XAxis.y) < 1e-9 && Math.Abs(frame.Origin.y) < 1e-9)
                    return crease;
            }
            return null;
        }

        [Fact]
        public void ASurfaceCutAtAHeightSplitsIntoTwoPartsThatMakeItUpInPlan()
        {
            // a hall roof, 120 x 40: the cut's clip rectangles must reach its long eaves
            BaseRoofShape roof = RectangleRoof(120.0, 40.0, Math.PI / 6);
            foreach (BaseRoofSurface surface in roof.FindChildren(typeof(BaseRoofSurface), true))
            {
                Poly3 whole = (Poly3)surface.RoofSurface;
                // The lowest and highest z of the face set the range that the cut heights are
                // taken from.
                double low = 1e99, high = -1e99;
                foreach (Vector3 v in whole.Points)
                {
                    low = Math.Min(low, v.z);
                    high = Math.Max(high, v.z);
                }
                foreach (double share in new double[] { 0.1, 0.9 })
                {
                    // The cut lies at 10% and then 90% of the face's height. InterVertical is
                    // non-public and takes its two results as out parameters, so Invoke writes
                    // them back into args[1] (the part below) and args[2] (the part above).
                    object[] args = { low + share * (high - low), null, null };
                    Assert.True((bool)typeof(BaseRoofSurface).GetMethod("InterVertical", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(surface, args));
                    double below = PlanArea((Poly3ExList)args[1]), above = PlanArea((Poly3ExList)args[2]);
                    Assert.True(below > 0 && above > 0);
                    // Cutting must neither lose nor overlap any area: the two parts' plan areas
                    // must add up to the whole face's plan area.
                    Assert.Equal(new Poly2(whole).Area, below + above, 6);
                }
            }
        }

        /// <summary>
        /// Only the first contour of each part is summed, so the area inside any further contour of
        /// a part is not counted.
        /// </summary>
        private static double PlanArea(Poly3ExList parts)
        {
            double area = 0;
            foreach (Poly3Ex part in parts)
                area += new Poly2(part.Contours[0]).Area;
            return area;
        }

        [Fact]
        public void ANormalPointingDownGivesTheAngleFrom180Degrees()
        {
            // For a normal pointing down, the result is pi minus the angle for the upward case.
            // For (1, 0, -1) that is pi - atan2(1, 1) = pi - pi/4 = 3pi/4; for (1, 0, -0.2) it is
            // pi - atan2(1, 0.2).
            Assert.Equal(Math.PI * 3 / 4, GeoTools.GeoMath.GetAngleToXYPlaneFromNormalVector(new Vector3(1, 0, -1)), 9);
            Assert.Equal(Math.PI - Math.Atan2(1, 0.2), GeoTools.GeoMath.GetAngleToXYPlaneFromNormalVector(new Vector3(1, 0, -0.2)), 9);
        }

        [Fact]
        public void AnAxisWhollyInsideAnOpeningIsDropped()
        {
            Poly3 opening = new Poly3();
            foreach (double[] corner in new[] { new[] { 0.0, 0.0 }, new[] { 4.0, 0.0 }, new[] { 4.0, 4.0 }, new[] { 0.0, 4.0 } })
                opening.Points.Add(new Vector3(corner[0], corner[1], 0));
            RayXYZArray axes = new RayXYZArray();
            axes.Add(new RayXYZ(1, 2, 0, 2, 0, 0));

            // The single axis lies inside the 4 x 4 square, so clipping against that square leaves
            // an empty list.
            Assert.Equal(0, GeoTools.AxisClipping.ClippAxisList(axes, new Poly3List { opening }, true).Count);
        }

        [Fact]
        public void ARafterOnTheEavesSectionIsFittedFromTheEavesEdgeToTheRidgeAndCutAtBothEnds()
        {
            // hipped, 45 degrees, 10 x 8: from the eave (y = 0) the ridge is 4 away in plan
            BaseRoofShape roof = RectangleRoof(10.0, 8.0, Math.PI / 4, true);
            BaseRoofCrease eaves = EavesCrease(roof);
            double overhang = eaves.CreaseProperties.Data.Overhang;
            BaseNcBeamProperties props = new BaseNcBeamProperties(typeof(BeamRafter), eNcBeamTypes.FreeTimber, true);
            // laid by hand a bit too long at both ends, up the slope at x = 5
            Matrix34 laid = Matrix34.FromTwoPoints(new Vector3(5, -1.0, -1.0), new Vector3(5, 5.0, 5.0));
            eaves.AddChildElement(new BeamRafter(roof.Document, laid, 6.0 * Math.Sqrt(2.0), props), false);

            roof.ConstructSolidGeometryEx(true, false);

            BeamRafter rafter = (BeamRafter)Assert.Single(eaves.FindChildren(typeof(BeamRafter), true));
            Matrix34 placed = rafter.Bough.ComputeGlobalMatrix();
            Assert.Equal(5.0, placed.Origin.x, 6);
            Assert.Equal(-overhang, placed.Origin.y, 6);
            Assert.Equal((4.0 + overhang) * Math.Sqrt(2.0), rafter.Bough.Parameter[0].mVal.dVal, 6);
            // its ends are cut where it meets the eaves edge and the ridge: two saw cuts on its node
            Assert.Equal(2, rafter.Bough.Clients.Count);
        }

        [Fact]
        public void TwoRaftersLaidOnOneLineLeaveOneRafter()
        {
            BaseRoofShape roof = RectangleRoof(10.0, 8.0, Math.PI / 4, true);
            BaseRoofCrease eaves = EavesCrease(roof);
            // Both rafters end at (5, 3, 3) and start at y = -1 and y = 0.5, with lengths (3 -
            // start) x sqrt 2: 4 x sqrt 2 and 2.5 x sqrt 2. They overlap on one line, so
            // construction must keep only one of them.
            foreach (double start in new double[] { -1.0, 0.5 })
            {
                BaseNcBeamProperties props = new BaseNcBeamProperties(typeof(BeamRafter), eNcBeamTypes.FreeTimber, true);
                Matrix34 laid = Matrix34.FromTwoPoints(new Vector3(5, start, start), new Vector3(5, 3.0, 3.0));
                eaves.AddChildElement(new BeamRafter(roof.Document, laid, (3.0 - start) * Math.Sqrt(2.0), props), false);
            }

            roof.ConstructSolidGeometryEx(true, false);

            Assert.Single(eaves.FindChildren(typeof(BeamRafter), true));
        }

        [Fact]
        public void CollarTiesJoinOppositeRaftersAtTheirSupportHeight()
        {
            BaseRoofShape roof = RectangleRoof(10.0, 8.0, Math.PI / 4, true);
            double top = 0.0, eavesZ = 0.0;
            foreach (BaseRoofCrease crease in roof.FindChildren(typeof(BaseRoofCrease), true))
            {
                Matrix34 frame = crease.GetGlobalMatrix();
                // A crease whose X axis has a y part runs along a short side, so it is skipped;
                // only the two 10 m sides get ties and rafters.
                if (Math.Abs(frame.XAxis.y) > 1e-9)
                    continue;
                // the two long sections: a collar tie 2.0 up, rafters at x = 3 .. 7 facing each other
                bool south = frame.Origin.y < 1e-9;
                Crease data = crease.CreaseProperties.Data;
                TiePiece tie = new TiePiece(data, eTiePieceType.eCollarBeam);
                tie.SupportHeight = 2.0;
                data.TiePieces.Add(tie);
                // Support height plus tie height gives the tie's top face, which is where the ties
                // are expected to sit. The eave height is taken from the crease frame's origin.
                top = tie.SupportHeight + tie.Height;
                eavesZ = frame.Origin.z;
                BaseRoofSurface surface = (BaseRoofSurface)crease.FindChildren(typeof(BaseRoofSurface), false)[0];
                for (int x = 3; x <= 7; x++)
                {
                    Matrix34 laid = south ? Matrix34.FromTwoPoints(new Vector3(x, -1, -1), new Vector3(x, 5, 5))
                                          : Matrix34.FromTwoPoints(new Vector3(x, 9, -1), new Vector3(x, 3, 5));
                    BaseNcBeamProperties props = new BaseNcBeamProperties(typeof(BeamRafter), eNcBeamTypes.FreeTimber, true);
                    surface.AddChildElement(new BeamRafter(roof.Document, laid, 6.0 * Math.Sqrt(2.0), props), false);
                }
            }
            roof.ConstructSolidGeometryEx(true, false);

            RoofStaticalStructure structure = new RoofStaticalStructure(roof);
            RayXYZArray axes, trimmers;
            // The call gives both axes and trimmers, but only the axes are inserted into the roof.
            Assert.True(structure.TiePiecesCreateAxisArray(out axes, out trimmers));
            structure.TiePiecesInsertIntoRoof(axes);

            // double-sided: a pair of ties at each of the five rafter pairs, each from the rafters' top
            // on one side to the other at the tie's top face (the surface rises 1:1 from the eaves)
            BaseObjectCollList ties = roof.FindChildren(typeof(BeamTiePiece), true);
            Assert.Equal(10, ties.Count);
            double reach = top - eavesZ;
            foreach (BeamTiePiece piece in ties)
            {
                // Each face rises 1:1 from its eave line at y = 0 or y = 8, so at reach above the
                // eaves it lies reach inward on each side. For example, with a tie top 2.2 above
                // the eaves, the tie is 8 - 4.4 = 3.6 long.
                Assert.Equal(8.0 - 2.0 * reach, piece.Bough.Parameter[0].mVal.dVal, 6);
                Assert.Equal(top, piece.Bough.ComputeGlobalMatrix().Origin.z, 6);
            }
        }

        [Fact]
        public void RaftersOnASurfaceComeAsManyAsTheirSpacingAllows()
        {
            BaseRoofShape roof = RectangleRoof(10.0, 8.0, Math.PI / 4);
            BaseRoofCrease eaves = EavesCrease(roof);
            Assert.NotNull(eaves);

            // a 10 m eave, rafters 0.1 wide at most 0.75 apart, the first and last flush with the ends:
            // 9.9 m between the outer axes need 14 gaps, so 15 rafters 9.9 / 14 apart
            BeamDivideProperties props = new BeamDivideProperties(eDivideType.between_variable, typeof(BaseBeamArea), 0);
            ParamDivideVariable divider = (ParamDivideVariable)props.Divider;
            divider.mStartPos = 0.0;
            divider.mEndPos = 10.0;
            // Half a beam at each end leaves 10 - 0.1 = 9.9 between the outer axes. 9.9 / 0.75 =
            // 13.2 rounds up to 14 gaps, which gives 15 beams 0.7071 apart.
            divider.mBeamWidth = divider.mBeamWidthLeft = divider.mBeamWidthRight = 0.1;
            divider.mAboutAxisMeasure = 0.75;
            BaseBeamArea area = new BaseBeamArea(roof.Document, props, eaves.GetGlobalMatrix());
            area.ConstructSolidGeometry();

            Assert.Equal(15, area.GetBeams().Count);
            Assert.Equal(9.9 / 14, divider.AxisMeasure, 9);
        }

        [Fact]
        public void AFieldNarrowerThanOneRafterTakesOnlyTheFixedFirstOne()
        {
            BeamDivideProperties props = new BeamDivideProperties(eDivideType.between_variable, typeof(BaseBeamArea), 0);
            ParamFieldDivider divider = props.Divider;
            divider.mStartPos = 0.0;
            // A 0.15 field takes one 0.1 beam, but the 0.05 left over cannot hold a second.
            divider.mEndPos = 0.15;
            divider.mBeamWidth = divider.mBeamWidthLeft = divider.mBeamWidthRight = 0.1;

            Assert.Single(divider.GetAxisDists());
        }

        [Fact]
        public void FixedOuterBeamsAtAFixedSpacingStayOnTheLimits()
        {
            // 4 m between the limits, beams 0.1 wide 0.75 apart, centred (the defaults): the fixed
            // first and last axes stay half a beam inside the limits; only the inner beams take the
            // 0.15 left over
            DoubleCollection dists = new ParamDivideInvariable().GetAxisDists();

            Assert.Equal(0.05, dists[0].Value, 9);
            Assert.Equal(0.875, dists[1].Value, 9);
            Assert.Equal(3.95, dists[dists.Count - 1].Value, 9);
        }

        [Fact]
        public void ARequestedCountOfIntermediateBeamsComesBetweenTheFixedOuterBeams()
        {
            // 4 m, both outer beams fixed (the defaults), three beams asked for between them
            ParamDivideVariable divider = new ParamDivideVariable();
            // Three inner beams plus the two fixed outer beams give five axes.
            divider.mCntSep = 3;

            Assert.Equal(5, divider.GetAxisDists().Count);
        }

        [Fact]
        public void AJointsWidthIsKeptAsItsDefault()
        {
            // The Guid gives each run its own config file in the temp path, so a stored default
            // cannot come from another run. The file is deleted at the end.
            CyConfig config = new CyConfig("aecplus-defaults-" + Guid.NewGuid().ToString("N"), false, CyConfigStorageType.TempPath);
            CyDialogDefaultsEventArgs defaults = new CyDialogDefaultsEventArgs { ConfigCategory = config.Categories["Drilling", true] };
            DrillingBaseElementProperties stored = new DrillingBaseElementProperties(typeof(DrillingBaseElement), 0, false);
            stored.Width = 0.3;
            Assert.True(stored.WriteDefaults(defaults));

            // A new properties object is used for reading, so the 0.3 can only have come back
            // through the stored default.
            DrillingBaseElementProperties read = new DrillingBaseElementProperties(typeof(DrillingBaseElement), 0, false);
            Assert.True(read.ReadDefaults(defaults));
            Assert.Equal(0.3, read.Width, 9);
            System.IO.File.Delete(config.Path);
        }

        [Fact]
        public void AHalfTileOnTheRightEndsTheTileAxesAtTheRightFixedEdge()
        {
            // a 5 m area with the default fixed edges 0.26 and 0.29: the half tile's outer edge is
            // the last axis, half a tile beyond the last full tile's
            RoofTileSeperateProperties props = new RoofTileSeperateProperties();
            props.AreaLength = 5.0;
            props.HalfTile = true;
            // The right fixed edge lies at 5 - 0.29 = 4.71, and that becomes the last axis.
            DoubleCollection dists = props.GetAxisDists();

            Assert.Equal(4.71, dists[dists.Count - 1].Value, 9);
            Assert.Equal(4.71 - props.WidthHalf, dists[dists.Count - 2].Value, 9);
        }

        [Fact]
        public void ADormerWithoutSectionsOfItsOwnGivesItsTemplateSections()
        {
            DormerShapeProperties props = new DormerShapeProperties(CyAEC.Elements.Roof.eDormerTypes.Gable);

            // Same checks that the same object is returned, not a copy of it.
            Assert.Same(props.TemplateRoofSections, props.RoofSections);
        }

        [Fact]
        public void BeamSeparationDataCopiesBeforeAnySeparation()
        {
            BeamSeperateProperties copy = new BeamSeperateProperties();
            // The source has not separated anything yet, so the copy must still have no objects
            // buffer.
            copy.CopyValuesFrom(new BeamSeperateProperties());

            Assert.Null(copy.ObjectsBuffer);
        }
    }
}
