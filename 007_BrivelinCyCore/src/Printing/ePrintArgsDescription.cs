/*
 * Single-member enum; eBeforePrinting is zero and so the default.
 */
namespace Brivelin.CyCore.Printing
{
	public enum ePrintArgsDescription
	{
		eBeforePrinting,
	}
}
