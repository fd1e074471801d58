using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.OpeningConstruction;
using Brivelin.CyAEC.Elements.Openings;

namespace Brivelin.CyAEC.Model
{
  #region IAECModelNode
	/// <summary>
  /// Defines minimal properties for model nodes.
	/// </summary>
	public interface IAECModelNode
	{
    /// <summary>
    /// Gets the parent of this node.
    /// </summary>
    /// <value>The parent.</value>
    IAECModelNode Parent { get; }

    /// <summary>
    /// Gets true if this node is the root node of its tree 
    /// </summary>
    /// <value><c>true</c> if this instance is root; otherwise, <c>false</c>.</value>
    bool IsRoot { get; }
  }
  #endregion
}
