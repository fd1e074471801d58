namespace Brivelin.CyAEC.Model
{
    /// <summary>
    /// The tag of a room area face (BRoom's area slices): the factor the face counts with and the
    /// kind of area it belongs to.
    /// </summary>
    public class RoomAreaPolyInfo
    {
        public RoomAreaPolyInfo(double factor, BRoom.AreaPolyType type)
        {
            Factor = factor;
            Type = type;
        }

        public double Factor { get; private set; }

        public BRoom.AreaPolyType Type { get; private set; }
    }
}
