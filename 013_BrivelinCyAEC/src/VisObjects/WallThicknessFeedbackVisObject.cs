namespace Brivelin.CyAEC.VisObjects
{
    /// <summary>
    /// The wall thickness feedback shown while a wall is drawn; only the side its thickness is
    /// measured from is used here (the wall's RelatedWallSide: 0 and 2 a face, 1 the centre).
    /// </summary>
    public class WallThicknessFeedbackVisObject
    {
        public enum RelatedWallSideType
        {
            Centre = 1
        }
    }
}
