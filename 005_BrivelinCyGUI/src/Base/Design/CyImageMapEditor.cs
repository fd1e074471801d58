using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel;
using System.Drawing.Design;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Base.Design
{
	/// <summary>
	/// An image map editor is a UITypeEditor that helps with getting and setting images
	/// and their indexes from image lists.
	/// </summary>
	public class CyImageMapEditor : UITypeEditor
	{
		#region " Member Variables "

		/// <summary>
		/// An <see cref="IWindowsFormsEditorService"/> to assist with the editor.
		/// </summary>
		private IWindowsFormsEditorService		_svc;

		/// <summary>
		/// A <see cref="CyImageListPanel"/> to edit the images in the image list.
		/// </summary>
		private CyImageListPanel				_panel;

		/// <summary>
		/// The image index of the currently selected image.
		/// </summary>
		private int								_selectedValue = -1;
		

		#endregion

		#region " Constructor/Initialisation "

		/// <summary>
		/// A default contructor.
		/// </summary>
		public CyImageMapEditor()
		{
		}
	
		#endregion

		#region " Methods "
		
		/// <summary>
		/// Gets an image list from the passed object. The object must support the collection
		/// of images in an <see cref="System.Windows.Forms.ImageList"/>.
		/// </summary>
		/// <param name="instance">The object for the image list.</param>
		/// <returns>An <see cref="System.Windows.Forms.ImageList"/> for the passed object.</returns>
		private ImageList ImageMapOwner( object instance )
		{
			// Only ImageCollection instances supply a list. Anything else yields null, and then
			// the editor shows no drop-down and paints nothing.
			if( instance is CyListBarItem.ImageCollection )
			{
				CyListBarItem.ImageCollection	coll;
				coll = (CyListBarItem.ImageCollection)instance;
				return coll.GetImageList();
			}

			return null;
		}

		/// <summary>
		/// Shows the drop-down image list and returns the selected image index.
		/// </summary>
		/// <param name="context"></param>
		/// <param name="provider"></param>
		/// <param name="value"></param>
		/// <returns></returns>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			// First check that the data passed is valid for the operation requested.
			_svc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
			// Without an editor service or context, the result is null rather than the incoming
			// value.
			if (_svc == null || context == null)
			{
				return null;
			}

			ImageList	imageList = ImageMapOwner(context.Instance);
			// A missing or empty list sets the value to -1.
			if (imageList == null || imageList.Images.Count == 0)
			{
				return -1;
			}
			
			// Create an instance of the image map editor
			_panel = new CyImageListPanel();
			_panel.BackgroundColor = System.Drawing.Color.FromArgb(241,241,241);
			_panel.BackgroundOverColor = System.Drawing.Color.FromArgb(102,154,204);
			_panel.HLinesColor = System.Drawing.Color.FromArgb(182,189,210);
			_panel.VLinesColor = System.Drawing.Color.FromArgb(182,189,210);
			_panel.BorderColor = System.Drawing.Color.FromArgb(0,0,0);
			_panel.EnableDragDrop = true;
			// The value must be a boxed int here, because the casts on this line and in the return
			// throw otherwise.
			_panel.Init(imageList, 12, 12, 6, (int)value);

			_panel.ItemClick += new CyImageListPanelEventHandler(OnItemClicked);

			// DropDownControl blocks until the drop-down closes. Only a click in OnItemClicked
			// changes _selectedValue, so -1 afterwards means nothing was picked.
			_selectedValue = -1;
			_svc.DropDownControl(_panel);

			if (_panel != null)
			{
				_panel.ItemClick -= new CyImageListPanelEventHandler(this.OnItemClicked);
				_panel.Dispose();
				_panel = null;
			}

			return (_selectedValue != -1) ? ((int)_selectedValue) : ((int)value);
		}

		/// <summary>
		/// Gets the edit style of this type editor which should be <see cref="UITypeEditorEditStyle.DropDown"/>
		/// to show the drop-down editor.
		/// </summary>
		/// <param name="context"></param>
		/// <returns></returns>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context )
		{
			if( context != null )
			{
				if( context.Instance != null )
				{
					return UITypeEditorEditStyle.DropDown;
				}
			}
			// Without an instance, the base style is used and no drop-down is offered.
			return base.GetEditStyle( context );
		}

		/// <summary>
		/// Checks to see if the image map is capable of drawing the image.
		/// </summary>
		/// <param name="context"></param>
		/// <returns></returns>
		public override bool GetPaintValueSupported(ITypeDescriptorContext context )
		{
			return true;
		}

		/// <summary>
		/// Paints an image in the properties grid.
		/// </summary>
		/// <param name="pe"></param>
		public override void PaintValue(PaintValueEventArgs pe)
		{
			int		imageIndex = -1;

			// First, check that the value itself is useable.
			if( pe.Value != null )
			{
				try
				{
					// Convert.ToUInt16 throws for negative or non-numeric text. For example, "-1"
					// is logged, imageIndex stays -1, and nothing is painted.
					imageIndex = Convert.ToUInt16( pe.Value.ToString() );
				}
				catch( Exception e )
				{
					CyUtil.Logging.Log( this, "Paint Value", e.Message, LoggingType.Information );
				}
			}

			// Check that the context instance is legitimate.
			if (pe.Context.Instance == null || imageIndex < 0)
			{
				return;
			}
			
			ImageList imageList = ImageMapOwner(pe.Context.Instance);

			if (imageList == null || imageList.Images.Count == 0 || imageIndex >= imageList.Images.Count)
			{
				return;
			}

			pe.Graphics.DrawImage(imageList.Images[imageIndex], pe.Bounds );
		}
		
		/// <summary>
		/// Handles the <see cref="CyImageListPanel.ItemClick"/> event.
		/// </summary>
		/// <param name="sender">The sender of the event.</param>
		/// <param name="e">The passed <see cref="CyImageListPanelEventArgs"/> arguments.</param>
		public void OnItemClicked(object sender, CyImageListPanelEventArgs e)
		{
			_selectedValue = e.SelectedItem;
			// Detaches the handler before closing and disposing the panel. EditValue creates a
			// fresh panel on every edit.
			_panel.ItemClick -= new CyImageListPanelEventHandler(this.OnItemClicked);

			// Close the image sample list box that appears from the button.
			_svc.CloseDropDown();

			_panel.Dispose();
			_panel = null;
		}
		#endregion


	}
}
