using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// Handler signature for PropertiesPreview.PropertiesChanged.
	/// </summary>
	public delegate void PropertiesChangedEventHandler( object sender, PropertiesPreviewEventArgs e );
	/// <summary>
	/// Event data for the PropertiesChanged event.
	/// </summary>
	public class PropertiesPreviewEventArgs : EventArgs {
		/// <summary>
		/// Internal constructor, so these event args can only be created inside this assembly.
		/// </summary>
		internal PropertiesPreviewEventArgs( CyDialogData data ) {
			this.m_data = data;
		}

		public CyDialogData Data {
			get {
				return this.m_data;
			}
			set {
				this.m_data = value;
			}
		}

		private CyDialogData m_data;
	}

	/// <summary>
	/// Base class for preview classes.
	/// </summary>
	public abstract class PropertiesPreview : System.Windows.Forms.Control {
		//----------------------------------
		//  Constructors
		//----------------------------------
		public PropertiesPreview() {
			// Together with DoubleBuffer, all painting happens in WM_PAINT and nothing is erased
			// first, so redrawing does not flicker.
			this.SetStyle( ControlStyles.AllPaintingInWmPaint, true );
			this.SetStyle( ControlStyles.UserPaint, true );
			this.SetStyle( ControlStyles.DoubleBuffer, true );
			// ResizeRedraw repaints the whole control after a resize, so the border follows the
			// new edges.
			this.SetStyle( ControlStyles.ResizeRedraw, true );
			this.Cursor = Cursors.Hand;

			this.m_border3DStyle = Border3DStyle.Bump;
		}

		#region Events
		/// <summary>
		/// PropertiesChanged event.
		/// </summary>
		[Description( "Occurs when the attached properties have been changed." )]
		public event PropertiesChangedEventHandler PropertiesChanged;
		/// <summary>
		/// Called to raise the PropertiesChanged event.
		/// </summary>
		/// <param name="e"></param>
		protected virtual void OnPropertiesChanged( PropertiesPreviewEventArgs e ) {
			// Copies of this check can race with unsubscription; handlers are only called when at
			// least one is attached.
			if( this.PropertiesChanged != null ) {
				this.PropertiesChanged( this, e );
			}
		}
		#endregion

		//----------------------------------
		//  Properties
		//----------------------------------
		/// <summary>
		/// Gets or sets the border style of the control.
		/// </summary>
		/// <seealso cref="System.Windows.Forms.Border3DStyle"/>
		[DefaultValue( typeof( Border3DStyle ), "Bump" )]
		[Category( "Appearance" )]
		[Description( "BorderStyle" )]
		[Browsable( true )]
		public Border3DStyle BorderStyle {
			get {
				return this.m_border3DStyle;
			}
			set {
				this.m_border3DStyle = value;
				// The border is drawn only in OnPaint, so a new style appears only after
				// Invalidate.
				this.Invalidate();
			}
		}

		//----------------------------------
		//  Methods
		//----------------------------------
		protected override void OnPaint( PaintEventArgs e ) {
			// Draw border3d around the edges
			ControlPaint.DrawBorder3D( e.Graphics, this.ClientRectangle, this.m_border3DStyle );
		}

		#region Member Fields
		private Border3DStyle m_border3DStyle;

		protected CyDialogData data;
		#endregion
	}
}
