/*
 * COM-visible int enum with explicit odd values from 1 to 7, so the zero default matches no named
 * member.
 */
using System.Runtime.InteropServices;

namespace Brivelin.Preview
{ 
  [ComVisible(true)]
  public enum AntialiasMode: int
  {
    None = 1,
    Light = 3,
    Middle = 5,
    Strong = 7
	};
}
