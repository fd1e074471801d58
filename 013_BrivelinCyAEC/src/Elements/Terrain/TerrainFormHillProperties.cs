/*
 * Holds the editable settings of a hill terrain element (height, ground rectangle, grid density,
 * line and fill styles, combine mode and a dialog-edit flag) and moves them between the element,
 * dialogs, saved defaults and serialized data. The copy constructor and Clone produce independent
 * copies, while CopyValuesTo pushes values into an existing instance. ReadDefaults and
 * WriteDefaults map a subset of the fields to configuration options. The preview members build a
 * TerrainFormHill that reads this very instance and refresh a preview scene when the dialog
 * changes geometry.
 */
namespace Brivelin.CyAEC.Elements.Terrain {
	using System;
	using System.Runtime.Serialization;

	using System.Windows.Forms;
	using System.Drawing;

	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Configuration;
	using Brivelin.PrilaZo.Collections;
	using Brivelin.PrilaZo.Serialization;
	using Util = Brivelin.PrilaZo.Serialization.Util;
	using Brivelin.CyCore;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo2D;

	using Brivelin.Preview;
	using static Brivelin.CyAEC.Model.BTerrain;

	[Serializable]
	public class TerrainFormHillProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{				
		public TerrainFormHillProperties() : base(typeof(TerrainFormHill), 0)
		{			
			this.height = 1.0;			

			// Rect2 takes the left-bottom corner plus width and height, so the default rectangle
			// spans -3 to 3 on both axes, centred on the origin.
			this.rect = new Rect2(-3.0, -3.0, 6, 6);						
			this.segments = 13;
			// No preview is attached until a dialog sets Preview3D.
			this.preview3D = null;
			this.previewObject = null;
			
			this.lineProps = new LineProperties(LineProperties.Default);
			this.fillProps = new FillProperties(FillProperties.Empty);
			this.combineMode = TerrainOp.Add;
			this.editInDialog = false;
		}

		public TerrainFormHillProperties(TerrainFormHillProperties source) : base(source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source", "TerrainFormHillProperties copyconstructor");

			this.height = source.height;

			// The rectangle and styles are copied into new objects so the copy shares no mutable
			// state with the source; the preview fields are not copied and stay null.
			this.rect = new Rect2(source.rect);
			this.segments = source.segments;
			this.lineProps = new LineProperties(source.lineProps);
			this.fillProps = new FillProperties(source.fillProps);
			this.combineMode = source.CombineMode;
			this.editInDialog = source.editInDialog;
		}

		#region Serialization
		
		/// <summary>
		/// editInDialog is not read from the serialized data, so a loaded instance starts with it
		/// false.
		/// </summary>
		protected TerrainFormHillProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{				
			this.height = (double)info.GetValue("height", typeof(double)); 
			
			Rectangle rect = (Rectangle)info.GetValue("rect", typeof(Rectangle));
			// The integer rectangle entry is turned into a Rect2 and passed to Util.Deserialize
			// with the rectDouble key, as the value to use in its place.
			this.rect = Util.Deserialize(info, "rectDouble", new Rect2(rect.X, rect.Y, rect.Width, rect.Height));
			this.segments = (int)info.GetValue("segments", typeof(int));
			this.lineProps = (LineProperties)info.GetValue("lineprops", typeof(LineProperties));
			this.fillProps = (FillProperties)info.GetValue("fillprops", typeof(FillProperties));
			this.combineMode = (TerrainOp) info.GetValue("combinemode", typeof(TerrainOp));
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);

			// add elements
			info.AddValue("height", this.height);
			info.AddValue("segments", this.segments);
			info.AddValue("lineprops", this.lineProps);
			info.AddValue("fillprops", this.fillProps);
			info.AddValue("combinemode", this.combineMode);

			// The rectangle is stored twice: as an integer Rectangle, where casting truncates each
			// value (a left edge of -2.7 becomes -2), and at full precision as rectDouble.
			Rectangle rect = new Rectangle((int)this.rect.leftBottom.x, (int)this.rect.leftBottom.y, (int)this.rect.Width, (int)this.rect.Height);
			info.AddValue("rect", rect);
			info.AddValue("rectDouble", this.rect);			
		}				
		#endregion
		#region CopyValuesTo
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			// Copying onto itself does nothing.
			if (destination == this)
				return;

			// A destination of a different type yields null and is rejected by the null check.
			TerrainFormHillProperties dest = destination as TerrainFormHillProperties;

			if (dest == null)
				 throw new BaseArgumentException("regExecutable must of type ToboBaseRegularSolid", "destination");
				
			// Base values go first; rect, line and fill values are then written into the
			// destination's existing objects rather than replacing them, so anything holding those
			// objects sees the new values.
			base.CopyValuesTo (destination);			
			
			dest.height = this.height;
			this.rect.CopyValuesTo(dest.rect);
			dest.segments = this.segments;
			this.lineProps.CopyValuesTo(dest.lineProps);
			this.fillProps.CopyValuesTo(dest.fillProps);
			dest.combineMode = this.combineMode;
			dest.editInDialog = this.editInDialog;
		}
		#endregion
		#region ICyDialogPageProvider

		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			// Both events fire back to back with the same arguments, and the result is always
			// true.
			this.FireAddingDialogPages(eventArgs);			
			this.FireAddedDialogPages(eventArgs);
			return true;
		}
		
		#endregion
		#region ICyDialogDefaultsProvider Methods

		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool result = true;
			CyConfigCategory category = eventArgs.ConfigCategory;
			// A null category returns false and leaves every field untouched; a missing option
			// resets its field to a fixed value (height 1.0, segments 12, combine mode Add)
			// instead of keeping the current one.
			if (category != null)
			{
				CyConfigOption option = category.Options["height"];
				if (option != null && option.Value != null)
					this.height = (double)option.Value;
				else
					this.height = 1.0;

				option = category.Options["segments"];
				if (option != null && option.Value != null)
					this.segments = (int)option.Value;
				else
					this.segments = 12;

				bool lprops = this.lineProps.ReadDefaults(eventArgs);
				bool fprops = this.fillProps.ReadDefaults(eventArgs);

				option = category.Options["combinemode"];
				if (option != null && option.Value != null)
					this.combineMode = (TerrainOp)option.Value;
				else
					this.combineMode = TerrainOp.Add;																
			}
			else
			{
				result = false;
			}
			return result;
		}

		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;		
 
			if (category == null)
				return false;

			// Each option is looked up with a second argument of true before its value is stored,
			// and a null result skips that field; the return value is whatever PersistChanges
			// reports.
			CyConfigOption option = category.Options["height", true];
			if (option != null)
				option.Value = this.height;

			option = category.Options["segments", true];
			if (option != null)
				option.Value = this.segments;
														
			bool lprops = this.lineProps.WriteDefaults(eventArgs);
			bool fprops = this.fillProps.WriteDefaults(eventArgs);			

			option = category.Options["combinemode", true];
			if (option != null)
				option.Value = this.combineMode;

			return category.Configuration.PersistChanges();			
		}
		
		#endregion
		#region ICyDialogPreviewProvider

		public BrivelinPreview Preview3D
		{
			get
			{
				return this.preview3D;
			}
			set
			{
				this.preview3D = value;
			}
		}
				
		public object PreviewObject
		{
			get
			{
				return this.previewObject;
			}
		}

		public void CreatePreviewObject()
		{
			// Nothing happens until a preview is attached. The preview element is created once
			// with this instance as its properties, so it reflects the current dialog values; each
			// call refills the scene from a newly created visualization object.
			if (this.preview3D != null)
			{
				if (this.previewObject == null)
				{
					this.previewObject = new TerrainFormHill(this);
				}					
				this.preview3D.Scene.ClearScene();
				this.preview3D.Scene.AddObject(this.previewObject.CreateVisualizationObject());
				this.preview3D.ShowAll();
			}
		}

		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if (this.preview3D != null)
			{
				if (this.previewObject == null)
				{
					this.previewObject = new TerrainFormHill(this);
				}					
				else
				{
					bool applied = this.previewObject.ApplyDataToObject(this, eventArgs);
				}

                // The scene is replaced only for solid-geometry changes; GetVisualizationObject
                // returns null unless EditInDialog is set.
                if (eventArgs.Reason == DialogChangeReason.SolidGeometry)
				{
					this.preview3D.Scene.ClearScene();
					this.preview3D.Scene.AddObject(this.previewObject.GetVisualizationObject());
					this.preview3D.ShowAll();
					this.preview3D.Refresh();
				}
			}
		}

		#endregion
		#region Object interface

		public override object Clone()
		{
			// Returns an independent copy through the copy constructor, without any preview
			// attached.
			return new TerrainFormHillProperties(this);
		}

		#endregion
		#region Public Properties

		public double Height
		{
			get
			{
				return this.height;
			}
			set
			{
				this.height = value;
			}
		}

		public Rect2 Rect
		{
			get
			{
				return this.rect;
			}
			set
			{
				this.rect = value;
			}
		}

		public int Segments
		{
			get
			{
				return this.segments;
			}
			set
			{
				this.segments = value;
			}
		}

		public LineProperties LineProps 
		{ 
			get
			{
				return this.lineProps;
			}

		}

		public FillProperties FillProps
		{
			get
			{
				return this.fillProps;
			}
		}

		public TerrainOp CombineMode
		{
			get
			{
				return this.combineMode;
			}
			set
			{
				this.combineMode = value;
			}
		}

		public bool EditInDialog
		{
			get
			{
				return this.editInDialog;
			}
			set
			{
				this.editInDialog = value;
			}
		}

		#endregion
		#region Private Variables

		private double height;
		private Rect2 rect;
		private int segments;    // the number of segments in x and in y direction when generating the geometry

		#endregion
		#region Private Variables for interactin with dialogs

		private Brivelin.Preview.BrivelinPreview preview3D;
		private TerrainFormHill previewObject; // used for control dialog preview		

		LineProperties lineProps;
		FillProperties fillProps;		
		TerrainOp combineMode;

		/// <summary>
		/// Neither serialized nor written to the dialog defaults;
		/// TerrainFormHill.GetVisualizationObject produces output only while it is true.
		/// </summary>
		bool editInDialog;

		#endregion
	}
}
