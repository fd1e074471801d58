using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyGUI.Drawing;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.Collections;


namespace Brivelin.CyCore
{
    /// <summary>
    /// Provides a collection of special points for orientation and movement. 
    /// This 'InterfaceList' is provided to identify objects, which behave different
    /// on specific points.
    ///
    /// BExit/GetAnchorPoint()/Exit01, Exit02, Exit03.. -GetAnchorPoint(i)
    /// Window/GetLedgerPoint()/W1, W2 ... W4
    /// </summary>

    public interface IAnchorPointsProvider
    {
       /// <summary>
       /// Anchor points of the object; how they are ordered is left to the implementation.
       /// </summary>
       Vector3List AnchorPoints { get; }
    }
}
