/*
 * Holds the editable parameters of a terrain drain (line, depth, slope, segment count, drawing
 * styles, combine mode) and moves them between the dialog, the configuration store, the
 * serialization stream and the drain object. The copy constructor and CopyValuesTo clone the
 * Line2, so copies do not share it, while ReadDefaults and WriteDefaults map a subset of the
 * fields to configuration options. For the 3D dialog preview it builds a TerrainFormDrain over
 * this very instance and pushes edits into it through ApplyDataToObject. Preview state and
 * EditInDialog are not written to the stream.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.Preview;

namespace Brivelin.CyAEC.Elements.Terrain
{
	[Serializable]
	public class TerrainFormDrainProperties : AECProperties,
		ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		#region Properties
		
		/// <summary>
		/// Depth of the drain below the terrain top, read as Height by the drain's geometry.
		/// </summary>
		double height;
		/// <summary>
		/// Center line of the level middle part; its length, angle and start point place the grid.
		/// </summary>
		Line2 line;
		/// <summary>
		/// Points per run; the drain's grid has three runs, so each row holds 3*segments points.
		/// </summary>
		int segments;
		/// <summary>
		/// Slope angle in radians; the sloped ends reach Height*tan(slope) beyond each end of the
		/// line.
		/// </summary>
		double slope;
		
		#endregion
		
		/// <summary>
		/// The preview host and the drain built over this instance are neither copied nor
		/// serialized.
		/// </summary>
		BrivelinPreview preview3D;
		TerrainFormDrain previewObject;
		LineProperties lineProps;
		FillProperties fillProps;
		BTerrain.TerrainOp combineMode;
		/// <summary>
		/// Gates the drain's 3D scene node: when false, GetVisualizationObject returns null.
		/// </summary>
		bool editInDialog;

		#region Constructors

		public TerrainFormDrainProperties() : base(typeof(TerrainFormDrain),0)
		{
			this.height=1.0;
			this.line=new Line2(-2.5, 0.0, 2.5, 0.0);
			
			this.segments=13;
			this.slope=Math.PI/3.0;
			
			this.preview3D=null;
			this.previewObject=null;
			
			this.lineProps=new LineProperties(LineProperties.Default);
			this.fillProps=new FillProperties(FillProperties.Empty);
			
			this.combineMode=BTerrain.TerrainOp.Add;
			
			this.editInDialog=false;
		}

		public TerrainFormDrainProperties(TerrainFormDrainProperties source) : base(source)
		{
			if( source == null )
				throw new BaseArgumentNullException("source","TerrainFormDrainProperties(TerrainFormDrainProperties)");

			this.height=source.height;
			// The line is cloned and the style objects are rebuilt from the source so the copy
			// shares none of them; the preview fields stay null.
			this.line=(Line2)source.line.Clone();
			
			this.segments=source.segments;
			this.slope=source.slope;
			
			this.lineProps=new LineProperties(source.lineProps);
			this.fillProps=new FillProperties(source.fillProps);
			
			this.combineMode=source.CombineMode;
			
			this.editInDialog=source.editInDialog;
		}

		protected TerrainFormDrainProperties(
			SerializationInfo info,
			StreamingContext context) : base(	info, context)
		{
			// Reads the keys written by GetObjectData; editInDialog is not stored, so a loaded
			// instance starts with it false.
			this.height=(double)info.GetValue("height", typeof(Double));
			this.line=(Line2)info.GetValue("line", typeof(Line2));
			
			this.segments=(int)info.GetValue("segments", typeof(Int32));
			this.slope=(double)info.GetValue("slope", typeof(Double));
			
			this.lineProps=(LineProperties)info.GetValue("lineProperties", typeof(LineProperties));
			this.fillProps=(FillProperties)info.GetValue("fillProperties", typeof(FillProperties));
			
			this.combineMode=(BTerrain.TerrainOp)info.GetValue("combineMode", typeof(BTerrain.TerrainOp));
		}

		#endregion
		
		#region CyDialogData Members
		/// <summary>
		/// Reads this property set and copies all values from this object 
		/// to the provided destination.
		/// </summary>
		/// <param name="destination">Object to copy values to. Must not be null 
		/// and needs to be the same or derived type.</param>
		public override void CopyValuesTo( CyDialogData destination )
		{
			if( destination == null )
				throw new BaseArgumentNullException("destination");
			// Copying onto itself does nothing.
			if( destination == this )
				return;
			// A destination of a different type yields null and is rejected by the null check.
			TerrainFormDrainProperties d = destination as TerrainFormDrainProperties;
			if( d == null )
				throw new BaseArgumentException("Unexpected type.", "destination");
			base.CopyValuesTo (destination);
			
			d.height=this.height;
			d.line=(Line2)this.line.Clone();
			d.segments=this.segments;
			d.slope=this.slope;
			
			// Styles are copied into the destination's own objects instead of replacing them.
			this.lineProps.CopyValuesTo(d.lineProps);
			this.fillProps.CopyValuesTo(d.fillProps);
			
			d.combineMode=this.combineMode;
			
			d.editInDialog=this.editInDialog;
		}
		#endregion
		
		#region ICyDialogPageProvider and ICyPageEventHandler implementation

		/// <summary>
		/// Adds dialog pages to the passed CyPropertyPageCollection.
		/// </summary>
		/// <param name="args">The tab dialog.</param>
		/// <returns>True if successful.</returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs addDialogPagesEventArgs = new AddDialogPagesEventArgs(args);
			base.FireAddingDialogPages(addDialogPagesEventArgs);
			base.FireAddedDialogPages(addDialogPagesEventArgs);

			return true;
		}

		#endregion
		
		#region ICyDialogDefaultsProvider Members

		/// <summary>
		/// Reads properties from your config object.
		/// </summary>
		/// <param name="eventArgs">Event data.</param>
		/// <returns>True if successful.</returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// A missing or null option falls back to a fixed value: height 1, segments 12, slope
			// pi/3, combine mode Add. Line and editInDialog are not read, and without a category
			// nothing changes and false is returned.
			bool success = true;
			CyConfigCategory category = eventArgs.ConfigCategory;
			if( category != null )
			{
				CyConfigOption option;

				option = category.Options["height"];
				if( option != null && option.Value != null )
					this.height=(double)option.Value;
				else
					this.height=1.0;

				option = category.Options["segments"];
				if( option != null && option.Value != null )
					this.segments=(int)option.Value;
				else
					this.segments=12;

				option = category.Options["slope"];
				if( option != null && option.Value != null )
					this.slope=(double)option.Value;
				else
					this.slope=Math.PI/3.0;
				
				// The style objects read their own defaults from the same event data.
				this.lineProps.ReadDefaults(eventArgs);
				this.fillProps.ReadDefaults(eventArgs);

				option = category.Options["combineMode"];
				if( option != null && option.Value != null )
					this.combineMode=(BTerrain.TerrainOp)option.Value;
				else
					this.combineMode=BTerrain.TerrainOp.Add;
			}
			else
				success = false;

			return success;
		}

		/// <summary>
		/// Writes properties to your config object.
		/// </summary>
		/// <param name="eventArgs">Event data.</param>
		/// <returns>True if successful.</returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if( category == null )
				return false;

			CyConfigOption option;

			// Each value is written only when the category returns an option for its name; line
			// and editInDialog are not written.
			option = category.Options["height", true];
			if( option != null )
				option.Value = this.height;
			
			option = category.Options["segments", true];
			if( option != null )
				option.Value = this.segments;

			option = category.Options["slope", true];
			if( option != null )
				option.Value = this.slope;
				
			this.lineProps.WriteDefaults(eventArgs);
			this.fillProps.WriteDefaults(eventArgs);
		
			option = category.Options["combineMode", true];
			if( option != null )
				option.Value = this.combineMode;

			// The result is whatever the configuration reports for persisting the changes.
			return category.Configuration.PersistChanges();
		}

		#endregion

		#region ICyDialogPreviewProvider

		public BrivelinPreview Preview3D
		{
			get
			{
				return preview3D;
			}
			set
			{
				preview3D = value;
			}
		}

		public object PreviewObject
		{
			get
			{
				return previewObject;
			}
		}

		/// <summary>
		/// Needs a preview host. The drain is created once through its internal constructor, which
		/// uses this instance directly, and the scene is refilled from CreateVisualizationObject.
		/// </summary>
		public void CreatePreviewObject()
		{
			if( preview3D == null )
				return;

			if( previewObject == null )
				previewObject = new TerrainFormDrain(this);

			preview3D.Scene.ClearScene();
			preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
			preview3D.ShowAll();
		}

		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if( preview3D == null )
				return;

			if (previewObject == null)
				previewObject = new TerrainFormDrain(this);
			else
			{
				// An existing preview drain gets the dialog data pushed through ApplyDataToObject,
				// and the returned flag is not used.
				bool rstTmp = previewObject.ApplyDataToObject((CyDialogData) this, eventArgs);
			}

			// Only data property changes redraw the scene, and the node comes from
			// GetVisualizationObject, which returns null unless EditInDialog is set.
			if (eventArgs.Reason != DialogChangeReason.DataPropertyValueChanged)
				return;

			preview3D.Scene.ClearScene();
			preview3D.Scene.AddObject(previewObject.GetVisualizationObject());
			preview3D.ShowAll();
			preview3D.Refresh();
		}
		#endregion
	
		#region Clone and serialization members
		
		/// <summary>
		/// Returns a clone of this item.
		/// </summary>
		/// <returns>Clone of this item.</returns>
		public override object Clone()
		{
			// Goes through the copy constructor, so the clone has its own line and styles and no
			// preview.
			TerrainFormDrainProperties p=new TerrainFormDrainProperties(this);
			return p;
		}
		
		/// <summary>
		/// This member needs to be overridden to handle references to BaseObjects
		/// during the serialization/deserialization process.
		/// </summary>
		/// <param name="info">Serialization parameters.</param>
		/// <param name="context">Context for streaming.</param>
		public override void GetObjectData(
			SerializationInfo info,
			StreamingContext context)
		{
			base.GetObjectData (info, context);
			
			// These keys must match those read by the deserialization constructor; the line and
			// the style objects are stored as serialized objects.
			info.AddValue("height", this.height);
			info.AddValue("line", this.line);
			
			info.AddValue("segments", this.segments);
			info.AddValue("slope", this.slope);
			
			info.AddValue("lineProperties", this.lineProps);
			info.AddValue("fillProperties", this.fillProps);
			
			info.AddValue("combineMode", this.combineMode);
		}

		#endregion

		#region Properties

		public double Height
		{
			get
			{
				return height;
			}
			set
			{
				height = value;
			}
		}
		
		/// <summary>
		/// Returns the stored instance itself; the drain's Move calls Translate on it.
		/// </summary>
		public Line2 Line
		{
			get
			{
				return line;
			}
			set
			{
				line = value;
			}
		}
		
		public int Segments
		{
			get
			{
				return segments;
			}
			set
			{
				segments = value;
			}
		}

		public double Slope
		{
			get
			{
				return this.slope;
			}
			set
			{
				this.slope = value;
			}
		}
		
		public LineProperties LineProps
		{
			get
			{
				return lineProps;
			}
		}

		public FillProperties FillProps
		{
			get
			{
				return fillProps;
			}
		}

		public BTerrain.TerrainOp CombineMode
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
	}
}
