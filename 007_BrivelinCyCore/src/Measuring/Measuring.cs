using System;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Text;

namespace Brivelin.CyCore.Measuring
{
	/// <summary>
	/// Handles the measuring commands of the user interface: starts the
	/// measuring tools and shows the measuring options dialog.
	/// </summary>
	public class Measuring
	{
		public Measuring()
		{
		}

		/// <summary>
		/// MeasuringHow1 selected from menu
		/// </summary>
		/// <param name="activeView">The currently active view</param>
		public void OnMeasuringHow1Click(IView activeView)
		{
			if (activeView != null)
			{
				if (activeView.IsGraphicView && (activeView.Document != null))
				{
					// Both handlers start the same measuring tool and differ only in the measuring
					// type; nothing happens for a missing, non-graphic or documentless view.
					MeasuringTool tool = new
						MeasuringTool(activeView.Document, activeView.ActiveFoil,
						ResourceHelper.GetString("1020382"), null,
						Tools.Tool.ExclusiveMode.Exclusive, MeasuringType.Distance);
					if (tool != null)
					{
						// The tool is pushed on the document's tool stack so it takes the
						// following mouse and key input.
						activeView.Document.ToolStack.Push(tool, true);
					}
				}
			}
		}

		/// <summary>
		/// MeasuringHow2 selected from the menu
		/// </summary>
		/// <param name="activeView">The currently active view</param>
		public void OnMeasuringHow2Click(IView activeView)
		{
			if (activeView != null)
			{
				if (activeView.IsGraphicView && (activeView.Document != null))
				{
					MeasuringTool tool = new
						MeasuringTool(activeView.Document, activeView.ActiveFoil,
						ResourceHelper.GetString("1020382"), null,
						Tools.Tool.ExclusiveMode.Exclusive,
						MeasuringType.LinePoint);
					if (tool != null)
					{
						activeView.Document.ToolStack.Push(tool, true);
					}
				}
			}
		}

		/// <summary>
		/// MeasuringRightClick selected from the menu
		/// </summary>
		/// <param name="activeView">The currently active view</param>
		public void OnMeasuringRightClick(IView activeView)
		{
			// A new default set of properties is shown here, not the ones stored in the base
			// properties.
			MeasuringProperties MeasuringProps = new MeasuringProperties();
			if (MeasuringProps == null)
			{
				return;
			}

			DialogResult result = MeasuringProps.ShowDialog();
		}

		/// <summary>
		/// oneClickOnMeasure menu item selected: Allows config of measure how1
		/// </summary>
		public void OnMeasuringHow1RightClick(IView activeView)
		{
			showConfigDialog();
		}

		/// <summary>
		/// Both right click items edit the shared measuring properties stored in the application
		/// base properties; if none are stored the dialog is not shown.
		/// </summary>
		private void showConfigDialog()
		{
			try
			{
				MeasuringProperties ap =
					Application.BaseProps.GetTypedObject(typeof(MeasuringProperties))
					as MeasuringProperties;

				if (ap == null)
				{
					return;
				}

				ap.ShowDialog();
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}

	/// <summary>
	/// MeasuringHow2RightClick selected from the menu:
	/// Allows config of measure how2
	/// </summary>
		public void OnMeasuringHow2RightClick(IView activeView)
		{
			showConfigDialog();
		}
	}
}
