using System;
using System.Collections;

using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyAEC.Settings
{
	/// <summary>
	/// Summary description for AECSettings.
	/// </summary>
	public class AECSettings : CyDialogObject
	{
		/// <summary>
		/// Position of the DiverseSettings object in dataObjects, kept so Diverse can find it again
		/// without a type search.
		/// </summary>
		private int	diverseSettingsIndex;
		
		public AECSettings()
		{
			DiverseSettings	diverseSettings	= new DiverseSettings();

			this.diverseSettingsIndex = dataObjects.Add(diverseSettings);
		}

		/// <summary>
		/// Returns null if the slot at diverseSettingsIndex holds something other than
		/// DiverseSettings.
		/// </summary>
		public DiverseSettings	Diverse
		{
			get { return this.dataObjects[this.diverseSettingsIndex] as DiverseSettings; }
		}

		/// <summary>
		/// Liest die Default-Agrumente aus der Arguments-Section.
		/// </summary>
		public void ReadDefaults()
		{
			// Any failure while loading defaults is swallowed, so the settings keep their field
			// initialisers (axis lines off, clipping on).
			try
			{
				CyDialogDefaultsEventArgs	eventArgs	= new CyDialogDefaultsEventArgs();
				
				// The category name comes from the data object itself, so the same lookup key
				// serves reading and writing.
				string	categoryName = this.Diverse.GetCategoryName(CyConfigCategoryType.DefaultData);
				eventArgs.ConfigCategory = GlobalConfig.Categories[categoryName];
	
				// The result is not checked; a missing category leaves the current values
				// unchanged.
				bool	result	= this.Diverse.ReadDefaults(eventArgs);
			}
			catch
			{}
		}
		
		/// <summary>
		/// Called when all Data Change Events have been processed for this object.
		/// </summary>
		/// <param name="initializeResult">The result from the initialize call.</param>
		public override void FinalizeUpdate(bool initializeResult)
		{
			base.FinalizeUpdate (initializeResult);
		}
		
		/// <summary>
		/// The dialog in which the individual pages are inserted is initialized and
		/// the pages are prepared.
		/// </summary>
		/// <param name="args">Arguments. Use args.PageDialog as dialog page dialog.</param>
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			args.PageDialog.Text = ResourceHelper.GetString("All.Setup");
			// Data and defaults events are only handled for the page that is currently active.
			args.PageDialog.DataEventHandling		= PageEventHandlingType.WhenActive;
			args.PageDialog.DefaultsEventHandling	= PageEventHandlingType.WhenActive;

			return base.PreparePageDialog (args);
		}

		/// <summary>
		/// Uebertraegt Werte aus dem Data-Objekt ins Ausgangs-Objekt.
		/// </summary>
		/// <param name="modifiedData">Geaenderte Daten.</param>
		public override bool ApplyDataToObject(CyDialogData modifiedData, CyDialogChangeEventArgs eventArgs)
		{
			return base.ApplyDataToObject (modifiedData, eventArgs);
		}

		/// <summary>
		/// Verarbeitet die Liste der modifizierteten Dialoge und ruft die entsprechende
		/// DataChanged-Methode auf.
		/// </summary>
		/// <param name="modifiedDataObjects">Ein Array vom Typ <see cref="CyDialogData"/> mit geaenderten Daten.</param>
		/// <param name="eventArgs">Targets and Changes</param>
		public override bool ApplyDataToObject(IList modifiedDataObjects, CyDialogChangeEventArgs eventArgs)
		{
			return base.ApplyDataToObject (modifiedDataObjects, eventArgs);
		}
	}
}
