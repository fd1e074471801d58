namespace Brivelin.CyAEC.Elements.Terrain {
using Util = Brivelin.PrilaZo.Serialization.Util;
	using System;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using System.Runtime.Serialization;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
	using System.Windows.Forms;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using System.Drawing;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.PrilaZo;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.PrilaZo.Configuration;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.PrilaZo.Collections;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.PrilaZo.Serialization;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.CyCore;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.CyGUI.Base;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.CyGUI.Drawing;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.CyMath;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.CyMath.Geo2D;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.Preview;
using Util = Brivelin.PrilaZo.Serialization.Util;
	using static Brivelin.CyAEC.Model.BTerrain;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
	/// <summary>
using Util = Brivelin.PrilaZo.Serialization.Util;
	/// Settings for TerrainFormHill. They are also the dialog data source, the defaults store and
using Util = Brivelin.PrilaZo.Serialization.Util;
	/// the owner of the 3D preview.
using Util = Brivelin.PrilaZo.Serialization.Util;
	/// </summary>
using Util = Brivelin.PrilaZo.Serialization.Util;
	[Serializable]
using Util = Brivelin.PrilaZo.Serialization.Util;
	public class TerrainFormHillProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
using Util = Brivelin.PrilaZo.Serialization.Util;
	{				
using Util = Brivelin.PrilaZo.Serialization.Util;
		public TerrainFormHillProperties() : base(typeof(TerrainFormHill), 0)
using Util = Brivelin.PrilaZo.Serialization.Util;
		{			
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.height = 1.0;			
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			// The default rectangle is 6 x 6. Segments starts at 13 here, but ReadDefaults falls
using Util = Brivelin.PrilaZo.Serialization.Util;
			// back to 12 when no value is stored.
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.rect = new Rect2(-3.0, 3.0, 6, 6);						
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.segments = 13;
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.preview3D = null;
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.previewObject = null;
using Util = Brivelin.PrilaZo.Serialization.Util;
			
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.lineProps = new LineProperties(LineProperties.Default);
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.fillProps = new FillProperties(FillProperties.Empty);
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.combineMode = TerrainOp.Add;
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.editInDialog = false;
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		/// <summary>
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// Preview state is not copied, so a copy starts with no preview. editInDialog is copied
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// here but is never serialized.
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// </summary>
using Util = Brivelin.PrilaZo.Serialization.Util;
		public TerrainFormHillProperties(TerrainFormHillProperties source) : base(source)
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			if (source == null)
using Util = Brivelin.PrilaZo.Serialization.Util;
				throw new BaseArgumentNullException("source", "TerrainFormHillProperties copyconstructor");
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			this.height = source.height;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			this.rect = new Rect2(source.rect);
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.segments = source.segments;
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.lineProps = new LineProperties(source.lineProps);
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.fillProps = new FillProperties(source.fillProps);
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.combineMode = source.CombineMode;
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.editInDialog = source.editInDialog;
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		#region Serialization
using Util = Brivelin.PrilaZo.Serialization.Util;
		
using Util = Brivelin.PrilaZo.Serialization.Util;
		protected TerrainFormHillProperties(SerializationInfo info, StreamingContext context) : base(info, context)
using Util = Brivelin.PrilaZo.Serialization.Util;
		{				
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.height = (double)info.GetValue("height", typeof(double)); 
using Util = Brivelin.PrilaZo.Serialization.Util;
			
using Util = Brivelin.PrilaZo.Serialization.Util;
			// The integer "rect" is read first and only serves as the fallback when "rectDouble"
using Util = Brivelin.PrilaZo.Serialization.Util;
			// is missing from the file. That keeps files that have only "rect" loadable.
using Util = Brivelin.PrilaZo.Serialization.Util;
			Rectangle rect = (Rectangle)info.GetValue("rect", typeof(Rectangle));
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.rect = Util.Deserialize(info, "rectDouble", new Rect2(rect.X, rect.Y, rect.Width, rect.Height));
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.segments = (int)info.GetValue("segments", typeof(int));
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.lineProps = (LineProperties)info.GetValue("lineprops", typeof(LineProperties));
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.fillProps = (FillProperties)info.GetValue("fillprops", typeof(FillProperties));
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.combineMode = (TerrainOp) info.GetValue("combinemode", typeof(TerrainOp));
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			base.GetObjectData (info, context);
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			// add elements
using Util = Brivelin.PrilaZo.Serialization.Util;
			info.AddValue("height", this.height);
using Util = Brivelin.PrilaZo.Serialization.Util;
			info.AddValue("segments", this.segments);
using Util = Brivelin.PrilaZo.Serialization.Util;
			info.AddValue("lineprops", this.lineProps);
using Util = Brivelin.PrilaZo.Serialization.Util;
			info.AddValue("fillprops", this.fillProps);
using Util = Brivelin.PrilaZo.Serialization.Util;
			info.AddValue("combinemode", this.combineMode);
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			// Both forms are written: the truncated integer rectangle for readers that only know
using Util = Brivelin.PrilaZo.Serialization.Util;
			// "rect", and the full-precision "rectDouble".
using Util = Brivelin.PrilaZo.Serialization.Util;
			Rectangle rect = new Rectangle((int)this.rect.leftBottom.x, (int)this.rect.leftBottom.y, (int)this.rect.Width, (int)this.rect.Height);
using Util = Brivelin.PrilaZo.Serialization.Util;
			info.AddValue("rect", rect);
using Util = Brivelin.PrilaZo.Serialization.Util;
			info.AddValue("rectDouble", this.rect);			
using Util = Brivelin.PrilaZo.Serialization.Util;
		}				
using Util = Brivelin.PrilaZo.Serialization.Util;
		#endregion
using Util = Brivelin.PrilaZo.Serialization.Util;
		#region CopyValuesTo
using Util = Brivelin.PrilaZo.Serialization.Util;
		public override void CopyValuesTo(CyDialogData destination)
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			if (destination == null)
using Util = Brivelin.PrilaZo.Serialization.Util;
				throw new BaseArgumentNullException("destination");
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			// Copying onto itself does nothing, and the base copy is skipped as well.
using Util = Brivelin.PrilaZo.Serialization.Util;
			if (destination == this)
using Util = Brivelin.PrilaZo.Serialization.Util;
				return;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			// This is a direct cast, so a destination of another type throws InvalidCastException
using Util = Brivelin.PrilaZo.Serialization.Util;
			// here; the null check below only meets values that are already null.
using Util = Brivelin.PrilaZo.Serialization.Util;
			TerrainFormHillProperties dest = (TerrainFormHillProperties) destination;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			if (dest == null)
using Util = Brivelin.PrilaZo.Serialization.Util;
				 throw new BaseArgumentException("regExecutable must of type ToboBaseRegularSolid", "destination");
using Util = Brivelin.PrilaZo.Serialization.Util;
				
using Util = Brivelin.PrilaZo.Serialization.Util;
			base.CopyValuesTo (destination);			
using Util = Brivelin.PrilaZo.Serialization.Util;
			
using Util = Brivelin.PrilaZo.Serialization.Util;
			dest.height = this.height;
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.rect.CopyValuesTo(dest.rect);
using Util = Brivelin.PrilaZo.Serialization.Util;
			dest.segments = this.segments;
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.lineProps.CopyValuesTo(dest.lineProps);
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.fillProps.CopyValuesTo(dest.fillProps);
using Util = Brivelin.PrilaZo.Serialization.Util;
			dest.combineMode = this.combineMode;
using Util = Brivelin.PrilaZo.Serialization.Util;
			dest.editInDialog = this.editInDialog;
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;
		#endregion
using Util = Brivelin.PrilaZo.Serialization.Util;
		#region ICyDialogPageProvider
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public bool AddDialogPages(CyDialogPageArgs args)
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.FireAddingDialogPages(eventArgs);			
using Util = Brivelin.PrilaZo.Serialization.Util;
			this.FireAddedDialogPages(eventArgs);
using Util = Brivelin.PrilaZo.Serialization.Util;
			return true;
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;
		
using Util = Brivelin.PrilaZo.Serialization.Util;
		#endregion
using Util = Brivelin.PrilaZo.Serialization.Util;
		#region ICyDialogDefaultsProvider Methods
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		/// <summary>
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// Values that are missing or null fall back to fixed values. Rect and editInDialog are not
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// read from the defaults.
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// </summary>
using Util = Brivelin.PrilaZo.Serialization.Util;
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			bool result = true;
using Util = Brivelin.PrilaZo.Serialization.Util;
			CyConfigCategory category = eventArgs.ConfigCategory;
using Util = Brivelin.PrilaZo.Serialization.Util;
			if (category != null)
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				CyConfigOption option = category.Options["height"];
using Util = Brivelin.PrilaZo.Serialization.Util;
				if (option != null && option.Value != null)
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.height = (double)option.Value;
using Util = Brivelin.PrilaZo.Serialization.Util;
				else
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.height = 1.0;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
				option = category.Options["segments"];
using Util = Brivelin.PrilaZo.Serialization.Util;
				if (option != null && option.Value != null)
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.segments = (int)option.Value;
using Util = Brivelin.PrilaZo.Serialization.Util;
				else
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.segments = 12;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
				bool lprops = this.lineProps.ReadDefaults(eventArgs);
using Util = Brivelin.PrilaZo.Serialization.Util;
				bool fprops = this.fillProps.ReadDefaults(eventArgs);
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
				option = category.Options["combinemode"];
using Util = Brivelin.PrilaZo.Serialization.Util;
				if (option != null && option.Value != null)
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.combineMode = (TerrainOp)option.Value;
using Util = Brivelin.PrilaZo.Serialization.Util;
				else
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.combineMode = TerrainOp.Add;																
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
			else
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				result = false;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
			return result;
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			CyConfigCategory category = eventArgs.ConfigCategory;		
using Util = Brivelin.PrilaZo.Serialization.Util;
 
using Util = Brivelin.PrilaZo.Serialization.Util;
			if (category == null)
using Util = Brivelin.PrilaZo.Serialization.Util;
				return false;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			CyConfigOption option = category.Options["height", true];
using Util = Brivelin.PrilaZo.Serialization.Util;
			if (option != null)
using Util = Brivelin.PrilaZo.Serialization.Util;
				option.Value = this.height;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			option = category.Options["segments", true];
using Util = Brivelin.PrilaZo.Serialization.Util;
			if (option != null)
using Util = Brivelin.PrilaZo.Serialization.Util;
				option.Value = this.segments;
using Util = Brivelin.PrilaZo.Serialization.Util;
														
using Util = Brivelin.PrilaZo.Serialization.Util;
			bool lprops = this.lineProps.WriteDefaults(eventArgs);
using Util = Brivelin.PrilaZo.Serialization.Util;
			bool fprops = this.fillProps.WriteDefaults(eventArgs);			
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			option = category.Options["combinemode", true];
using Util = Brivelin.PrilaZo.Serialization.Util;
			if (option != null)
using Util = Brivelin.PrilaZo.Serialization.Util;
				option.Value = this.combineMode;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
			// Only this call writes the changed options to the store, and its result is what this
using Util = Brivelin.PrilaZo.Serialization.Util;
			// method returns.
using Util = Brivelin.PrilaZo.Serialization.Util;
			return category.Configuration.PersistChanges();			
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;
		
using Util = Brivelin.PrilaZo.Serialization.Util;
		#endregion
using Util = Brivelin.PrilaZo.Serialization.Util;
		#region ICyDialogPreviewProvider
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public BrivelinPreview Preview3D
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			get
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				return this.preview3D;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
			set
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				this.preview3D = value;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;
				
using Util = Brivelin.PrilaZo.Serialization.Util;
		public object PreviewObject
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			get
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				return this.previewObject;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		/// <summary>
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// Builds the preview element once and shares this properties object with it. The scene is
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// then rebuilt from scratch.
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// </summary>
using Util = Brivelin.PrilaZo.Serialization.Util;
		public void CreatePreviewObject()
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			if (this.preview3D != null)
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				if (this.previewObject == null)
using Util = Brivelin.PrilaZo.Serialization.Util;
				{
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.previewObject = new TerrainFormHill(this);
using Util = Brivelin.PrilaZo.Serialization.Util;
				}					
using Util = Brivelin.PrilaZo.Serialization.Util;
				this.preview3D.Scene.ClearScene();
using Util = Brivelin.PrilaZo.Serialization.Util;
				this.preview3D.Scene.AddObject(this.previewObject.CreateVisualizationObject());
using Util = Brivelin.PrilaZo.Serialization.Util;
				this.preview3D.ShowAll();
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			if (this.preview3D != null)
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				if (this.previewObject == null)
using Util = Brivelin.PrilaZo.Serialization.Util;
				{
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.previewObject = new TerrainFormHill(this);
using Util = Brivelin.PrilaZo.Serialization.Util;
				}					
using Util = Brivelin.PrilaZo.Serialization.Util;
				else
using Util = Brivelin.PrilaZo.Serialization.Util;
				{
using Util = Brivelin.PrilaZo.Serialization.Util;
					// The preview element already shares this object, so applying the data mainly
using Util = Brivelin.PrilaZo.Serialization.Util;
					// triggers OnAppliedData to rebuild it.
using Util = Brivelin.PrilaZo.Serialization.Util;
					bool applied = this.previewObject.ApplyDataToObject(this, eventArgs);
using Util = Brivelin.PrilaZo.Serialization.Util;
				}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
                // The scene is only rebuilt on a solid geometry change; other changes are left to
using Util = Brivelin.PrilaZo.Serialization.Util;
                // the element's own handling.
using Util = Brivelin.PrilaZo.Serialization.Util;
                if (eventArgs.Reason == DialogChangeReason.SolidGeometry)
using Util = Brivelin.PrilaZo.Serialization.Util;
				{
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.preview3D.Scene.ClearScene();
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.preview3D.Scene.AddObject(this.previewObject.GetVisualizationObject());
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.preview3D.ShowAll();
using Util = Brivelin.PrilaZo.Serialization.Util;
					this.preview3D.Refresh();
using Util = Brivelin.PrilaZo.Serialization.Util;
				}
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		#endregion
using Util = Brivelin.PrilaZo.Serialization.Util;
		#region Object interface
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public override object Clone()
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			return new TerrainFormHillProperties(this);
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		#endregion
using Util = Brivelin.PrilaZo.Serialization.Util;
		#region Public Properties
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public double Height
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			get
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				return this.height;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
			set
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				this.height = value;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public Rect2 Rect
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			get
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				return this.rect;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
			set
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				this.rect = value;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public int Segments
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			get
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				return this.segments;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
			set
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				this.segments = value;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public LineProperties LineProps 
using Util = Brivelin.PrilaZo.Serialization.Util;
		{ 
using Util = Brivelin.PrilaZo.Serialization.Util;
			get
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				return this.lineProps;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public FillProperties FillProps
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			get
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				return this.fillProps;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public TerrainOp CombineMode
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			get
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				return this.combineMode;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
			set
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				this.combineMode = value;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		public bool EditInDialog
using Util = Brivelin.PrilaZo.Serialization.Util;
		{
using Util = Brivelin.PrilaZo.Serialization.Util;
			get
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				return this.editInDialog;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
			set
using Util = Brivelin.PrilaZo.Serialization.Util;
			{
using Util = Brivelin.PrilaZo.Serialization.Util;
				this.editInDialog = value;
using Util = Brivelin.PrilaZo.Serialization.Util;
			}
using Util = Brivelin.PrilaZo.Serialization.Util;
		}
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		#endregion
using Util = Brivelin.PrilaZo.Serialization.Util;
		#region Private Variables
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		private double height;
using Util = Brivelin.PrilaZo.Serialization.Util;
		private Rect2 rect;
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// <summary>
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// Points per axis, so the grid holds segments squared vertices. Values below 2 break the
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// geometry construction.
using Util = Brivelin.PrilaZo.Serialization.Util;
		/// </summary>
using Util = Brivelin.PrilaZo.Serialization.Util;
		private int segments;    // the number of segments in x and in y direction when generating the geometry
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		#endregion
using Util = Brivelin.PrilaZo.Serialization.Util;
		#region Private Variables for interactin with dialogs
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		private Brivelin.Preview.BrivelinPreview preview3D;
using Util = Brivelin.PrilaZo.Serialization.Util;
		private TerrainFormHill previewObject; // used for control dialog preview		
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		LineProperties lineProps;
using Util = Brivelin.PrilaZo.Serialization.Util;
		FillProperties fillProps;		
using Util = Brivelin.PrilaZo.Serialization.Util;
		TerrainOp combineMode;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		bool editInDialog;
using Util = Brivelin.PrilaZo.Serialization.Util;

using Util = Brivelin.PrilaZo.Serialization.Util;
		#endregion
using Util = Brivelin.PrilaZo.Serialization.Util;
	}
using Util = Brivelin.PrilaZo.Serialization.Util;
}
using Util = Brivelin.PrilaZo.Serialization.Util;
