using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;
using Xunit;

namespace Brivelin.PlugIns.PsiTherm.Tests
{
    /// <summary>The multi-room L2D matrix: psi values from the rooms' coupling coefficients and the U-values.</summary>
    public class L2DMatrixTests
    {
        private static L2DRoomMatrix Rooms(params double[][] heatFlows)
        {
            var matrix = new L2DRoomMatrix();
            for (int r = 0; r < heatFlows.Length; r++)
            {
                var room = new L2DRoomData { RoomID = r };
                foreach (double q in heatFlows[r])
                {
                    room.NeigIdList.Add(-1);
                    room.HeatFlowList.Add(q);
                }
                matrix.RoomList.Add(room);
            }
            return matrix;
        }

        [Fact]
        public void CornerPsiIsTheCouplingLessTheWallsULength()
        {
            // Outer corner: L2D 0.72 W/(m K) (the flow leaves the room, stored negative); two walls
            // U 0.3 W/(m² K), 1.2 m and 1.0 m outside dimension: psi = 0.72 - 0.36 - 0.30 = 0.06.
            L2DRoomMatrix matrix = Rooms(new[] { -0.72 });
            L2DPsi psi = matrix.PsiValueList[0];
            psi.L2dList.Add(new L2Dij(0, 0, 25.0));
            psi.L2dUValueList.Add(new L2DUValue("wall 1", 0.3, 1.2, 1.0));
            psi.L2dUValueList.Add(new L2DUValue("wall 2", 0.3, 1.0, 1.0));
            Assert.Equal(0.06, psi.CalcPsi(matrix), 10);
        }

        [Fact]
        public void FactorsWeighTheRoomsFlowsAndTheSections()
        {
            // An intermediate floor between two heated rooms: half of each room's coupling, less the
            // wall above and below at half their factor: 0.5 * 0.40 + 0.5 * 0.44 - 0.5 * 0.25 * 2.5 * 2.
            L2DRoomMatrix matrix = Rooms(new[] { -0.40 }, new[] { -0.44 });
            L2DPsi psi = matrix.PsiValueList[1];
            psi.L2dList.Add(new L2Dij(0, 0, 20.0) { factor = 0.5 });
            psi.L2dList.Add(new L2Dij(1, 0, 20.0) { factor = 0.5 });
            psi.L2dUValueList.Add(new L2DUValue("wall", 0.25, 2.5, 0.5));
            psi.L2dUValueList.Add(new L2DUValue("wall", 0.25, 2.5, 0.5));
            Assert.Equal(0.42 - 0.625, psi.CalcPsi(matrix), 10);
            // A room pair index that names no flow is an error, not a zero.
            psi.L2dList.Add(new L2Dij(1, 3, 20.0));
            Assert.ThrowsAny<System.Exception>(() => psi.CalcPsi(matrix));
        }

        [Fact]
        public void FlowsThatBalanceBetweenTwoRoomsAreStillHeatFlows()
        {
            // The flow 0.4 leaves the one room (stored negative) and enters the other.
            Assert.False(Rooms(new[] { -0.4 }, new[] { 0.4 }).IsEmptyHeatflow);
            Assert.True(Rooms(new[] { 0.0 }, new[] { 0.0 }).IsEmptyHeatflow);
        }

        [Fact]
        public void AMatrixSavedWithFewerThanFourPsiEntriesReadsBackWithFourEmptyOnes()
        {
            L2DRoomMatrix matrix = Rooms(new[] { -0.5, 0.1 });
            matrix.PsiValueList.RemoveAt(3);
            matrix.PsiValueList[0].Remark = "kept?";
            var formatter = new BinaryFormatter();
            using (var stream = new MemoryStream())
            {
                formatter.Serialize(stream, matrix);
                stream.Position = 0;
                var back = (L2DRoomMatrix)formatter.Deserialize(stream);
                Assert.Equal(4, back.PsiValueList.Count);
                Assert.Equal("", back.PsiValueList[0].Remark);
                Assert.Equal(new[] { -0.5, 0.1 }, back.RoomList[0].HeatFlowList.ToArray());
                Assert.False(back.IsEmptyHeatflow);
                Assert.True(back.IsEmptyRoomPairs);
            }
        }
    }
}
