/*
 * COM-visible int enum with two members: Frame is 0 and Material is 1.
 */
using System.Runtime.InteropServices;

namespace Brivelin.MeltaBex.Public
{
  [ComVisible(true)]
  public enum SelectionMode : int
	{
    Frame,
    Material
	};

}
