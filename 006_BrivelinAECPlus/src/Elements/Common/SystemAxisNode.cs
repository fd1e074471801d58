using Brivelin.CyNcStruct.Lib3D;

namespace Brivelin.AECPlus.Elements.Common
{
	/// <summary>
	/// Summary description for SystemAxisNode , description: represents one node in a list of system axis nodes
    /// two pieces of data are contained:
    /// 1. nodeVector is the 3d coordinate of the node;
    /// 2. beamAxList is the list of system axis paired with this node
	/// </summary>
	public class SystemAxisNode
    {
        public CyMath.Vector3 nodeVector;
        /// <summary>
        /// The constructor always adds exactly two axes, so index 0 and index 1 are the pair that
        /// meet at nodeVector.
        /// </summary>
        public System.Collections.Generic.List<RayXYZ> beamAxList = new System.Collections.Generic.List<RayXYZ>();   //will only have two list members in it
		
		public SystemAxisNode (CyMath.Vector3 vec, RayXYZ ax1, RayXYZ ax2)
        {
			nodeVector = vec;
			beamAxList.Add(ax1);
            beamAxList.Add(ax2);	
		}
	}
}
