using Brivelin.CyCore.V2D;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	/// Summary description for IGraphics2DWriter.
	/// </summary>
	public interface IGraphics2DWriter : IWriter
	{
		/// <summary>
		/// Writes the 2D objects to fileName; the bool reports whether writing succeeded.
		/// </summary>
		bool Write( V2DObjectList v2dObjects, string fileName);
	}
}
