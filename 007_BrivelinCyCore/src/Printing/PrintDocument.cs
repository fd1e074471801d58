/*
 * Extends the framework print document so it prints a view map. PrintView attaches the view map's
 * OnPrintPage to PrintPage, raises IsPrinting and calls Print. It then detaches the handler,
 * clears the flag, invalidates the view and drops the reference. PrintViewArea holds PrintArea for
 * the length of one PrintView call, so page handlers can read the requested box. ShowPrintDialog
 * and ShowPageSetup bind the standard dialogs to this document and report whether OK was chosen.
 */
namespace Brivelin.CyCore.Printing
{
	using System;
	using System.Drawing.Printing;
	using System.Threading;
	using System.Windows.Forms;
	using A;
	using Brivelin.PrilaZo;
	using Brivelin.CyMath.Geo2D;


	public class PrintDocument : System.Drawing.Printing.PrintDocument
	{
		private IViewMap viewMap;
		private bool printing;
		private BBox2 printArea;
		private OnPrintViewEventHandler onBeforePrintView;

		public delegate void OnPrintViewEventHandler(PrintViewEventArgs args);


		public PrintDocument()
		{
			// New documents start with zero margins on every side.
			DefaultPageSettings.Margins = new Margins(0, 0, 0, 0);
		}

		
		public event OnPrintViewEventHandler OnBeforePrintView
		{
			add
			{
				// This is a compare-exchange loop: it builds the combined delegate and swaps it in
				// only if the field is unchanged. If another thread changed the field in between,
				// it retries, so a concurrent subscription is not lost.
				OnPrintViewEventHandler handler2 = this.onBeforePrintView;
				OnPrintViewEventHandler handler;
				do
				{
					handler = handler2;
					OnPrintViewEventHandler handler3 = (OnPrintViewEventHandler) Delegate.Combine(handler, value);
					handler2 = Interlocked.CompareExchange(ref this.onBeforePrintView, handler3, handler);
				}
				while ((object) handler2 != (object) handler);
			}
			remove
			{
				// Same retry loop as add, using Delegate.Remove.
				OnPrintViewEventHandler handler2 = this.onBeforePrintView;
				OnPrintViewEventHandler handler;
				do
				{
					handler = handler2;
					OnPrintViewEventHandler handler3 = (OnPrintViewEventHandler) Delegate.Remove(handler, value);
					handler2 = Interlocked.CompareExchange(ref this.onBeforePrintView, handler3, handler);
				}
				while ((object) handler2 != (object) handler);
			}
		}

		internal void FireOnBeforePrintview(PrintViewEventArgs args)
		{
			// Does nothing when no handler is subscribed.
			if (onBeforePrintView != null)
			{
				onBeforePrintView(args);
			}
		}

		public void PrintView(IViewMap viewMap)
		{
			if (viewMap == null)
			{
				throw new BaseArgumentNullException(UA.L(7146));
			}

			// Errors from Print are logged and not rethrown. The finally block below runs on
			// success and on failure alike.
			try
			{
				this.viewMap = viewMap;
				this.PrintPage += new PrintPageEventHandler(this.viewMap.OnPrintPage);
				this.printing = true;
				this.Print();
			}
			catch (Exception exception)
			{
				Logging.Log(this, exception.Message + exception.StackTrace);
			}
			finally
			{
				// A new delegate for the same target and method compares equal, so this removes
				// the one added above. It stops handlers from piling up across calls.
				this.PrintPage -= new PrintPageEventHandler(this.viewMap.OnPrintPage);
				this.printing = false;
				// Asks the view to redraw once printing has ended.
				this.viewMap.UpdateView(ViewUpdateReason.InvalidateView, this.viewMap);
				this.viewMap = null;
			}
		}


		public void PrintViewArea(IViewMap viewMap, BBox2 printArea)
		{
			if (viewMap == null)
			{
				throw new BaseArgumentNullException(UA.L(7146));
			}
			if (printArea == null)
			{
				throw new BaseArgumentNullException(UA.L(16469));
			}

			try
			{
				// The area is stored before PrintView so that page handlers see it during
				// printing. It is cleared in finally, so a later PrintView prints without an area.
				this.printArea = printArea;
				PrintView(viewMap);
			}
			catch (Exception exception)
			{
				Logging.Log(this, exception.Message + exception.StackTrace);
			}
			finally
			{
				this.printArea = null;
			}
		}

		public bool ShowPrintDialog()
		{
			PrintDialog dlg = new PrintDialog();
			dlg.Document = this;
			DialogResult dr = dlg.ShowDialog();
			// Only OK counts as accepted; Cancel or closing the dialog returns false.
			return dr == DialogResult.OK;
		}

		public bool ShowPageSetup(bool allowMargins)
		{
			PageSetupDialog dlg		= new PageSetupDialog();
			dlg.AllowMargins		= allowMargins;
			// EnableMetric lets the page setup dialog show metric units.
			dlg.EnableMetric		= true;
			dlg.Document			= this;
			dlg.ShowHelp			= true;
			DialogResult dr = dlg.ShowDialog();
			return dr == DialogResult.OK;
		}


		public bool IsPrinting
		{
			get
			{
				return printing;
			}
		}

		public BBox2 PrintArea
		{
			get
			{
				return printArea;
			}
		}
	}
}
