/*
 * Carries a sender and data to OnBeforePrintView handlers, along with two public flags,
 * returnValueAbort and isCalledDialog.
 */
namespace Brivelin.CyCore.Printing
{
	using System.Drawing.Printing;

	public class PrintViewEventArgs
	{
		public object sender;
		public object data;
		public bool returnValueAbort;
		public bool isCalledDialog;

		public PrintViewEventArgs(object sender, object data)
		{
			this.sender = sender;
			this.data	= data;
		}
	}
}
