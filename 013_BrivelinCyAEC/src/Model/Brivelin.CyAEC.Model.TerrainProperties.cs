/*
 * Holds a terrain's base height as dialog data. It supports copy construction, cloning, copying
 * into another instance, serialization under the key "BaseHeight", and reading and writing that
 * value as a configuration default. AddDialogPages adds no pages itself but raises the base adding
 * and added events so handlers can.
 */
#region Using Directives

using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
#endregion

namespace Brivelin.CyAEC.Model
{
	[Serializable]
	public class TerrainProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{

		#region Constructors
		/// <summary>
		/// A new instance has base height 0, the default for double.
		/// </summary>
		public TerrainProperties()
			: base(typeof(BTerrain), 0)
		{
		}

		/// <summary>
		/// Copies the base height and throws for a null source.
		/// </summary>
		public TerrainProperties(TerrainProperties source)
			: base(source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source", "TerrainProperties");

			baseHeight = source.baseHeight;
		}

		/// <summary>
		/// Reads back the key that GetObjectData writes.
		/// </summary>
		protected TerrainProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			baseHeight = (double)info.GetValue("BaseHeight", typeof(double));
		}
		#endregion

		#region Public
		/// <summary>
		/// Copying onto itself does nothing, and a destination of another type throws. Only
		/// baseHeight is copied.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");
			if (destination == this)
				return;

			// A destination of a different type yields null and is rejected by the null check.
			TerrainProperties tgt = destination as TerrainProperties;
			if (tgt == null)
				throw new BaseArgumentException("destination should be of type TerrainProperties", "destination");

			tgt.baseHeight = baseHeight;
		}

		/// <summary>
		/// Raises the adding and added events in order and always returns true.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);

			base.FireAddingDialogPages(eventArgs);

			base.FireAddedDialogPages(eventArgs);

			return true;
		}

		/// <summary>
		/// Reads the height only when a category exists; a missing option or null value resets it
		/// to 0. Without a category the height is left as is. The result is always true.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool result = true;
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category != null)
			{
				CyConfigOption option = category.Options["BaseHeight"];
				if (option != null && option.Value != null)
					baseHeight = (double)option.Value;
				else
					baseHeight = 0;
			}
			return result;
		}

		/// <summary>
		/// Returns false when there is no category; otherwise it returns whatever PersistChanges
		/// reports.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
				return false;
			CyConfigOption option = category.Options["BaseHeight", true];
			if (option != null)
				option.Value = baseHeight;

			return category.Configuration.PersistChanges();
		}

		#region Public - Overrides
		public override object Clone()
		{
			return new TerrainProperties(this);
		}
		#endregion

		#region Public - Data Members
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			
			info.AddValue("BaseHeight", baseHeight);
		}
		#endregion

		#region Public - Properties
		public double BaseHeight
		{
			get { return baseHeight; }
			set { baseHeight = value; }
		}
		#endregion
		#endregion


		#region Private

		#region Private - Variables
		private double baseHeight;
		#endregion

		#endregion

	}
}
