/*
 * Holds two boolean wall display options, whether the wall axis is shown and whether wall clipping
 * runs automatically, and moves them between the settings dialog, copies and the configuration
 * store. AddDialogPages binds a DiverseSettingsPage to the instance so the page can edit both
 * values. ReadDefaults loads the values from a configuration category and WriteDefaults stores
 * them under the same keys. Clone and the copy constructor go through CopyValuesTo, which hands
 * the field copy to the static CopyTo.
 */
using System;

using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyAEC.Settings
{
	/// <summary>
	/// Summary description for DiverseSettings.
	/// </summary>
	public class DiverseSettings : CyDialogData,ICyDialogPageProvider,ICyDialogDefaultsProvider
	{
		/// <summary>
		/// These values apply until ReadDefaults finds stored ones: the axis is hidden and
		/// automatic clipping is on.
		/// </summary>
		bool	wallaxisshow = false;
		bool	autoWallClipping = true;

		public DiverseSettings()
		{
		}

		/// <summary>
		/// The base copies its own state first, then the source copies the two option values into
		/// the new instance.
		/// </summary>
		public DiverseSettings(CyDialogData source)
			: base(source)
		{
			source.CopyValuesTo(this);
		}

		/// <summary>
		/// Copies this instance to the specified object.
		/// </summary>
		/// <param name="destination"></param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			// Errors, including the null-destination exception thrown below, are logged here and
			// not passed on, so a failed copy leaves the destination unchanged.
			try
			{
				if(destination == null)
				{
					throw new BaseArgumentNullException("destination");
				}
				
				if(destination == this)
				{
				 return;
				}
				
				// A destination of another CyDialogData type is skipped without logging.
				DiverseSettings ArgumentDestination = destination as DiverseSettings;
  
				if(ArgumentDestination == null)
				{
					return;
				}

				CopyTo(ArgumentDestination, this);
			}
			
			catch(Exception exception)
			{
				CyUtil.Logging.Log(this, exception.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Copies the values of the source argument (<paramref name="source"/>) to
		/// the destination argument (<paramref name="destination"/>).
		/// </summary>
		/// <param name="destination"></param>
		/// <param name="source"></param>
		static private void CopyTo(DiverseSettings destination, DiverseSettings source)
		{
			try
			{
				destination.wallaxisshow = source.wallaxisshow;
				destination.autoWallClipping = source.autoWallClipping;

			}
			
			catch(Exception exception)
			{
				CyUtil.Logging.Log(null, exception.StackTrace, LoggingType.Error);
			}
		}
		
		#region IDialogPageProvider Member
		/// <summary>
		/// Returns false only for null args; otherwise the page goes under the parent node, or at
		/// the top level of the container when there is none.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if(args == null)
				return false;
			
			DiverseSettingsPage typeParamDialogPage = new DiverseSettingsPage();

			typeParamDialogPage.SetDataReference(this);
			typeParamDialogPage.ListImage	= CyCore.ResourceHelper.LoadBitmap("Resources.Oberflaeche.bmp");
			typeParamDialogPage.TreeImage	= CyCore.ResourceHelper.LoadBitmap("Resources.Buero.bmp");
			
			if(args.ParentPageNode != null)
				args.ParentPageNode.PageNodes.Add(typeParamDialogPage);
			else
				args.PageContainer.PageNodes.Add(typeParamDialogPage);
			
			return(true);
		}
		#endregion

		#region ICyDialogDefaultsProvider Member
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory	category = eventArgs.ConfigCategory;
				
				if(category == null)
				{
					return(false);
				}
					
				// A missing option or a null value keeps the current field. A non-bool value makes
				// the cast throw, so the method returns false. Any option read before that stays
				// applied, e.g. wallaxisshow is set while AutoWallClipping stays as it was.
				CyConfigOption	option = category.Options["wallaxisshow", false];
				if(option != null)
				{
					if(option.Value != null)
						this.wallaxisshow = (bool) option.Value;
				}
				
				option = category.Options["AutoWallClipping", false];
				if(option != null)
				{
					if (option.Value != null)
						this.autoWallClipping = (bool) option.Value;
				}
				
				return(true);
			}
			catch(Exception Exception)
			{
				CyUtil.Logging.Log(this, Exception.StackTrace, LoggingType.Error);
				return false;
			}
		}
		
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory	category = eventArgs.ConfigCategory;
				
				if(category == null)
				{
					return(false);
				}
					
				CyConfigOption	option = category.Options["wallaxisshow", true];
				if(option != null)
				{
					option.Value = this.wallaxisshow;
				}
				
				option = category.Options["AutoWallClipping", true];
				if(option != null)
				{
					option.Value = this.autoWallClipping;
				}
				
				return(true);
			}
			catch(Exception Exception)
			{
				CyUtil.Logging.Log(this, Exception.StackTrace, LoggingType.Error);
				return(false);
			}
		}
		#endregion

		public bool Wallaxisshow
		{
			get{ return this.wallaxisshow; }
			set{this.wallaxisshow = value;}
		}

		public bool AutoWallClipping
		{
			get{ return this.autoWallClipping; }
			set{this.autoWallClipping = value;}
		}

		#region ICloneable Member
		public override object Clone()
		{
		 return(new DiverseSettings(this));
		}
		#endregion
	}
}
