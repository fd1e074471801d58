using System;
using System.Globalization;
using System.Threading;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Xunit;

namespace Brivelin.CyNcStruct.Tests
{
    public class NcTreeTests
    {
        // Global matrix = own movements, then each parent's, up to (not including) the top node:
        // move 1 along x, then the parent's frame turns 90 degrees about z, so the origin lands
        // on (0, -1, 0); the top node's move of 100 is left out.
        [Fact]
        public void GlobalMatrixChainsMovementsUpToTheTopNode()
        {
            NcNode top = new NcNode();
            top.Movements.Add(new NcMovementTranslation(new Vector3(100, 0, 0)));
            NcNode parent = new NcNode(top);
            parent.Movements.Add(new NcMovementRotation(new Vector3(0, 0, Math.PI / 2)));
            NcNode child = new NcNode(parent);
            child.Movements.Add(new NcMovementTranslation(new Vector3(1, 0, 0)));

            Vector3 origin = child.ComputeGlobalMatrix().Origin;

            Assert.Equal(0.0, origin.x, 9);
            Assert.Equal(-1.0, origin.y, 9);
            Assert.Equal(0.0, origin.z, 9);
        }

        // "&GETBreiteAussen" reads the parent's width slot by the part's reference side: left and
        // right read slot 2 (0.3), top reads slot 1 (0.2). Under an external component the two
        // sides add up as turns: right (3) + bottom (2) = 5, minus 4 gives left.
        [Fact]
        public void GetParameterFollowsTheReferenceSide()
        {
            CultureInfo before = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
            try
            {
                NcNode top = new NcNode();
                NcNode plank = new NcNode(top);
                plank.Parameter.Add(new NcPara("LenX", 5.0, null));
                plank.Parameter.Add(new NcPara("Width", 0.2, null));
                plank.Parameter.Add(new NcPara("Height", 0.3, null));
                NcNode part = new NcNode(plank);

                part.RefPageTyp = eRefPageTyp.eLeft;
                Assert.Equal(3.0, Evaluate(part, plank), 9);
                part.RefPageTyp = eRefPageTyp.eTop;
                Assert.Equal(2.0, Evaluate(part, plank), 9);

                plank.Typ = (int)NcTree.eNTyp.eExternalComponent;
                plank.RefPageTyp = eRefPageTyp.eRight;
                part.RefPageTyp = eRefPageTyp.eBottom;
                Assert.Equal(eRefPageTyp.eLeft, part.GetRefPage());
                Assert.Equal(3.0, Evaluate(part, plank), 9);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = before;
            }
        }

        // A node's comment set and then cleared (null) is stored as cleared: reading it finds no value.
        [Fact]
        public void AttributeSetAgainToNullIsCleared()
        {
            NcNode node = new NcNode();
            node.Attributes.SetValue("Comment", "old", false);
            node.Attributes.SetValue("Comment", (string)null, false);

            string comment = "";
            Assert.False(node.Attributes.GetValue("Comment", ref comment));
        }

        // Sorting by origin x returns the rays in a new order and leaves the input as it was.
        [Fact]
        public void SortXLeavesTheInputRaysUnchanged()
        {
            RayXYZArray rays = new RayXYZArray();
            RayXYZ far = new RayXYZ(5, 0, 1, 0);
            RayXYZ near = new RayXYZ(1, 0, 1, 0);
            rays.Add(far);
            rays.Add(near);

            RayXYZArray sorted = RayXYZArray.SortX(rays);

            Assert.Same(near, sorted.Item(0));
            Assert.Same(far, sorted.Item(1));
            Assert.Equal(5.0, rays.Item(0).Org.x);
        }

        private static double Evaluate(NcNode part, NcNode plank)
        {
            NcPara para = new NcPara("X", 0.0, "&GETBreiteAussen*10");
            para.ComputeValues(part, plank.Parameter);
            return para.mVal.dVal;
        }
    }
}
