using System;
using System.ComponentModel;
using System.Resources;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;


namespace Brivelin.CyGUI
{
	public class
	EditPointDialog : CyDialog
	{
		public enum eEventType
		{
			nothing,
			init,
			changeCoordinate,
			finished
		}

		public class EventHandlerArgs
		{
			public EventHandlerArgs( eEventType t, object o,
															 Vector2 v2, Vector3 v3, CyFinishDialogEventArgs e )
			{
				type = t;
				objectTool = o;
				orig2D = v2;
				orig3D = v3;
				this.e = e;
			}

			public eEventType					type;
			public object							objectTool;
			public Vector2						orig2D;
			public Vector3						orig3D;
			public CyFinishDialogEventArgs e;
		}
		public delegate void	OnEditPointDialogEventHandler( object sender, EventHandlerArgs args );
		public static event		OnEditPointDialogEventHandler	OnEditPointDialogEvent;

		private Vector2 orig2D;
		private Vector2 dialogPoint2D;
		private Vector3 orig3D;
		private Vector3 dialogPoint3D;
		private object objectTool;
		private Infragistics.Win.Misc.UltraGroupBox groupBox;
		private Brivelin.CyGUI.Controls.NumericEditor numEditX;
		private System.Windows.Forms.Label labelX;
		private Brivelin.CyGUI.Controls.NumericEditor numEditY;
		private Brivelin.CyGUI.Controls.NumericEditor numEditZ;
		private System.Windows.Forms.Label labelY;
		private System.Windows.Forms.Label labelZ;
		private System.ComponentModel.IContainer components;

		public
		EditPointDialog() : base( DialogCreateFlags.HelpButton )
		{
			InitializeComponent();
			initiallyFocusedControl = numEditX;
		}

		public
		EditPointDialog( Vector2 point ) : this()
		{
			orig2D = point;
			dialogPoint2D = (Vector2) point.Clone();
		}

		public
		EditPointDialog( Vector3 point ) : this()
		{
			orig3D = point;
			dialogPoint3D = (Vector3) point.Clone();
		}

		public
		EditPointDialog( Vector3 point, object objectTool ) : this()
		{
			this.objectTool = objectTool;
			orig3D = point;
			if ( OnEditPointDialogEvent != null )
			{
				OnEditPointDialogEvent( this,
																new EventHandlerArgs(
																	eEventType.init,
																	this.objectTool,
																	orig2D, orig3D,
																	null ) );
			}
			dialogPoint3D = (Vector3) point.Clone();
		}

		protected override void
		Dispose( bool disposing )
		{
			if ( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		public string Title
		{
			set
			{
				this.Text = value;
			}
		}

		public Vector2 Point2D
		{
			get
			{
				return dialogPoint2D;
			}
			set
			{
				dialogPoint2D = value;
				if ( dialogPoint2D != null )
				{
					dialogPoint3D = null;
				}
			}
		}

		public Vector3 Point3D
		{
			get
			{
				return dialogPoint3D;
			}
			set
			{
				dialogPoint3D = value;
				if ( dialogPoint3D != null )
				{
					dialogPoint2D = null;
				}
			}
		}

		/*-----------------------------------------------------
			CyDialog interface
		-----------------------------------------------------*/
		protected override UpdateDialogDataResult
		UpdateDialogData( bool updateDialogData )
		{
			if ( updatingDialogData || ( dialogPoint2D == null && dialogPoint3D == null ) )
			{
				return UpdateDialogDataResult.NoOperation;
			}

			updatingDialogData = true;

			UpdateDialogDataResult result;
			if ( updateDialogData )
			{
				if ( dialogPoint2D != null )
				{
					dialogPoint2D.x = numEditX.Value;
					dialogPoint2D.y = numEditY.Value;
				}
				else if ( dialogPoint3D != null )
				{
					dialogPoint3D.x = numEditX.Value;
					dialogPoint3D.y = numEditY.Value;
					dialogPoint3D.z = numEditZ.Value;
				}
				result = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				if ( dialogPoint2D != null )
				{
					numEditX.Value = dialogPoint2D.x;
					numEditY.Value = dialogPoint2D.y;
				}
				else if ( dialogPoint3D != null )
				{
					numEditX.Value = dialogPoint3D.x;
					numEditY.Value = dialogPoint3D.y;
					numEditZ.Value = dialogPoint3D.z;
				}
				UpdateEnable();
				result = UpdateDialogDataResult.DialogUpdated;
			}
			
			updatingDialogData = false;
			return result;
		}

		/*-----------------------------------------------------
			CyDialog events
		-----------------------------------------------------*/
		protected override void
		OnFinishingDialog( object sender, CyFinishDialogEventArgs e )
		{
			base.OnFinishingDialog( sender, e );
			if ( e.Result != DialogResult.OK )
			{
				if ( OnEditPointDialogEvent != null )
				{
					OnEditPointDialogEvent( this,
																	new EventHandlerArgs(
																		eEventType.finished,
																		null, null, null, null ) );
				}
				return;
			}

			if ( UpdateDialogData( true ) == UpdateDialogDataResult.DataValidated )
			{
				if ( orig2D != null )
				{
					if ( dialogPoint2D != null )
					{
						orig2D.CopyValuesFrom( dialogPoint2D );
					}
				}
				if ( orig3D != null )
				{
					if ( dialogPoint3D != null )
					{
						orig3D.CopyValuesFrom( dialogPoint3D );
					}
				}
			}
			else
			{
				e.Cancel = true;
			}
			if ( OnEditPointDialogEvent != null )
			{
				OnEditPointDialogEvent( this,
																new EventHandlerArgs(
																	eEventType.finished,
																	this.objectTool,
																	orig2D, orig3D,
																	e ) );
			}
		}

		/*
		 * ---------------------------------------------------------------
		 *	event handlers
		 * ---------------------------------------------------------------
		 */
		private void
		numEditX_ValueChanged( object sender, System.EventArgs e )
		{
			UpdateDialogDataResult	results
				= UpdateDialogData( true );
			if ( OnEditPointDialogEvent != null )
			{
				OnEditPointDialogEvent( this,
																new EventHandlerArgs(
																	eEventType.changeCoordinate,
																	this.objectTool,
																	orig2D, orig3D,
																	null ) );
			}
		}

		private void
		UpdateEnable()
		{
			numEditZ.Enabled = false;
			if ( dialogPoint3D != null )
			{
				numEditZ.Enabled = true;
			}
		}

		/*#####################################################
			Windows Form Designer generated code
		#####################################################*/
		private void
		InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(EditPointDialog));
			this.groupBox = new Infragistics.Win.Misc.UltraGroupBox();
			this.labelZ = new System.Windows.Forms.Label();
			this.labelY = new System.Windows.Forms.Label();
			this.numEditZ = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numEditY = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numEditX = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelX = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.groupBox)).BeginInit();
			this.groupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numEditZ)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numEditY)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numEditX)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBox
			// 
			this.groupBox.AccessibleDescription = resources.GetString("groupBox.AccessibleDescription");
			this.groupBox.AccessibleName = resources.GetString("groupBox.AccessibleName");
			this.groupBox.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("groupBox.Anchor")));
			this.groupBox.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("groupBox.BackgroundImage")));
			this.groupBox.Controls.Add(this.labelZ);
			this.groupBox.Controls.Add(this.labelY);
			this.groupBox.Controls.Add(this.numEditZ);
			this.groupBox.Controls.Add(this.numEditY);
			this.groupBox.Controls.Add(this.numEditX);
			this.groupBox.Controls.Add(this.labelX);
			this.groupBox.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("groupBox.Dock")));
			this.groupBox.Enabled = ((bool)(resources.GetObject("groupBox.Enabled")));
			this.groupBox.Font = ((System.Drawing.Font)(resources.GetObject("groupBox.Font")));
			this.groupBox.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("groupBox.ImeMode")));
			this.groupBox.Location = ((System.Drawing.Point)(resources.GetObject("groupBox.Location")));
			this.groupBox.Name = "groupBox";
			this.groupBox.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("groupBox.RightToLeft")));
			this.groupBox.Size = ((System.Drawing.Size)(resources.GetObject("groupBox.Size")));
			this.groupBox.SupportThemes = false;
			this.groupBox.TabIndex = ((int)(resources.GetObject("groupBox.TabIndex")));
			this.groupBox.Text = resources.GetString("groupBox.Text");
			this.groupBox.Visible = ((bool)(resources.GetObject("groupBox.Visible")));
			// 
			// labelZ
			// 
			this.labelZ.AccessibleDescription = resources.GetString("labelZ.AccessibleDescription");
			this.labelZ.AccessibleName = resources.GetString("labelZ.AccessibleName");
			this.labelZ.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelZ.Anchor")));
			this.labelZ.AutoSize = ((bool)(resources.GetObject("labelZ.AutoSize")));
			this.labelZ.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelZ.Dock")));
			this.labelZ.Enabled = ((bool)(resources.GetObject("labelZ.Enabled")));
			this.labelZ.Font = ((System.Drawing.Font)(resources.GetObject("labelZ.Font")));
			this.labelZ.Image = ((System.Drawing.Image)(resources.GetObject("labelZ.Image")));
			this.labelZ.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelZ.ImageAlign")));
			this.labelZ.ImageIndex = ((int)(resources.GetObject("labelZ.ImageIndex")));
			this.labelZ.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelZ.ImeMode")));
			this.labelZ.Location = ((System.Drawing.Point)(resources.GetObject("labelZ.Location")));
			this.labelZ.Name = "labelZ";
			this.labelZ.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelZ.RightToLeft")));
			this.labelZ.Size = ((System.Drawing.Size)(resources.GetObject("labelZ.Size")));
			this.labelZ.TabIndex = ((int)(resources.GetObject("labelZ.TabIndex")));
			this.labelZ.Text = resources.GetString("labelZ.Text");
			this.labelZ.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelZ.TextAlign")));
			this.labelZ.Visible = ((bool)(resources.GetObject("labelZ.Visible")));
			// 
			// labelY
			// 
			this.labelY.AccessibleDescription = resources.GetString("labelY.AccessibleDescription");
			this.labelY.AccessibleName = resources.GetString("labelY.AccessibleName");
			this.labelY.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelY.Anchor")));
			this.labelY.AutoSize = ((bool)(resources.GetObject("labelY.AutoSize")));
			this.labelY.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelY.Dock")));
			this.labelY.Enabled = ((bool)(resources.GetObject("labelY.Enabled")));
			this.labelY.Font = ((System.Drawing.Font)(resources.GetObject("labelY.Font")));
			this.labelY.Image = ((System.Drawing.Image)(resources.GetObject("labelY.Image")));
			this.labelY.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelY.ImageAlign")));
			this.labelY.ImageIndex = ((int)(resources.GetObject("labelY.ImageIndex")));
			this.labelY.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelY.ImeMode")));
			this.labelY.Location = ((System.Drawing.Point)(resources.GetObject("labelY.Location")));
			this.labelY.Name = "labelY";
			this.labelY.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelY.RightToLeft")));
			this.labelY.Size = ((System.Drawing.Size)(resources.GetObject("labelY.Size")));
			this.labelY.TabIndex = ((int)(resources.GetObject("labelY.TabIndex")));
			this.labelY.Text = resources.GetString("labelY.Text");
			this.labelY.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelY.TextAlign")));
			this.labelY.Visible = ((bool)(resources.GetObject("labelY.Visible")));
			// 
			// numEditZ
			// 
			this.numEditZ.AccessibleDescription = resources.GetString("numEditZ.AccessibleDescription");
			this.numEditZ.AccessibleName = resources.GetString("numEditZ.AccessibleName");
			this.numEditZ.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("numEditZ.Anchor")));
			this.numEditZ.AutoScroll = ((bool)(resources.GetObject("numEditZ.AutoScroll")));
			this.numEditZ.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("numEditZ.AutoScrollMargin")));
			this.numEditZ.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("numEditZ.AutoScrollMinSize")));
			this.numEditZ.BackColor = System.Drawing.Color.Transparent;
			this.numEditZ.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("numEditZ.BackgroundImage")));
			this.numEditZ.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("numEditZ.Dock")));
			this.numEditZ.Enabled = ((bool)(resources.GetObject("numEditZ.Enabled")));
			this.numEditZ.Font = ((System.Drawing.Font)(resources.GetObject("numEditZ.Font")));
			this.numEditZ.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("numEditZ.ImeMode")));
			this.numEditZ.Location = ((System.Drawing.Point)(resources.GetObject("numEditZ.Location")));
			this.numEditZ.MaxValue = 1000;
			this.numEditZ.MinValue = -1000;
			this.numEditZ.Name = "numEditZ";
			this.numEditZ.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("numEditZ.RightToLeft")));
			this.numEditZ.Size = ((System.Drawing.Size)(resources.GetObject("numEditZ.Size")));
			this.numEditZ.TabIndex = ((int)(resources.GetObject("numEditZ.TabIndex")));
			this.numEditZ.Value = 1;
			this.numEditZ.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.numEditZ.Visible = ((bool)(resources.GetObject("numEditZ.Visible")));
			this.numEditZ.ValueChanged += new System.EventHandler(this.numEditX_ValueChanged);
			// 
			// numEditY
			// 
			this.numEditY.AccessibleDescription = resources.GetString("numEditY.AccessibleDescription");
			this.numEditY.AccessibleName = resources.GetString("numEditY.AccessibleName");
			this.numEditY.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("numEditY.Anchor")));
			this.numEditY.AutoScroll = ((bool)(resources.GetObject("numEditY.AutoScroll")));
			this.numEditY.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("numEditY.AutoScrollMargin")));
			this.numEditY.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("numEditY.AutoScrollMinSize")));
			this.numEditY.BackColor = System.Drawing.Color.Transparent;
			this.numEditY.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("numEditY.BackgroundImage")));
			this.numEditY.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("numEditY.Dock")));
			this.numEditY.Enabled = ((bool)(resources.GetObject("numEditY.Enabled")));
			this.numEditY.Font = ((System.Drawing.Font)(resources.GetObject("numEditY.Font")));
			this.numEditY.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("numEditY.ImeMode")));
			this.numEditY.Location = ((System.Drawing.Point)(resources.GetObject("numEditY.Location")));
			this.numEditY.MaxValue = 1000;
			this.numEditY.MinValue = -1000;
			this.numEditY.Name = "numEditY";
			this.numEditY.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("numEditY.RightToLeft")));
			this.numEditY.Size = ((System.Drawing.Size)(resources.GetObject("numEditY.Size")));
			this.numEditY.TabIndex = ((int)(resources.GetObject("numEditY.TabIndex")));
			this.numEditY.Value = 1;
			this.numEditY.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.numEditY.Visible = ((bool)(resources.GetObject("numEditY.Visible")));
			this.numEditY.ValueChanged += new System.EventHandler(this.numEditX_ValueChanged);
			// 
			// numEditX
			// 
			this.numEditX.AccessibleDescription = resources.GetString("numEditX.AccessibleDescription");
			this.numEditX.AccessibleName = resources.GetString("numEditX.AccessibleName");
			this.numEditX.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("numEditX.Anchor")));
			this.numEditX.AutoScroll = ((bool)(resources.GetObject("numEditX.AutoScroll")));
			this.numEditX.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("numEditX.AutoScrollMargin")));
			this.numEditX.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("numEditX.AutoScrollMinSize")));
			this.numEditX.BackColor = System.Drawing.Color.Transparent;
			this.numEditX.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("numEditX.BackgroundImage")));
			this.numEditX.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("numEditX.Dock")));
			this.numEditX.Enabled = ((bool)(resources.GetObject("numEditX.Enabled")));
			this.numEditX.Font = ((System.Drawing.Font)(resources.GetObject("numEditX.Font")));
			this.numEditX.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("numEditX.ImeMode")));
			this.numEditX.Location = ((System.Drawing.Point)(resources.GetObject("numEditX.Location")));
			this.numEditX.MaxValue = 1000;
			this.numEditX.MinValue = -1000;
			this.numEditX.Name = "numEditX";
			this.numEditX.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("numEditX.RightToLeft")));
			this.numEditX.Size = ((System.Drawing.Size)(resources.GetObject("numEditX.Size")));
			this.numEditX.TabIndex = ((int)(resources.GetObject("numEditX.TabIndex")));
			this.numEditX.Value = 1;
			this.numEditX.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.numEditX.Visible = ((bool)(resources.GetObject("numEditX.Visible")));
			this.numEditX.ValueChanged += new System.EventHandler(this.numEditX_ValueChanged);
			// 
			// labelX
			// 
			this.labelX.AccessibleDescription = resources.GetString("labelX.AccessibleDescription");
			this.labelX.AccessibleName = resources.GetString("labelX.AccessibleName");
			this.labelX.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelX.Anchor")));
			this.labelX.AutoSize = ((bool)(resources.GetObject("labelX.AutoSize")));
			this.labelX.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelX.Dock")));
			this.labelX.Enabled = ((bool)(resources.GetObject("labelX.Enabled")));
			this.labelX.Font = ((System.Drawing.Font)(resources.GetObject("labelX.Font")));
			this.labelX.Image = ((System.Drawing.Image)(resources.GetObject("labelX.Image")));
			this.labelX.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelX.ImageAlign")));
			this.labelX.ImageIndex = ((int)(resources.GetObject("labelX.ImageIndex")));
			this.labelX.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelX.ImeMode")));
			this.labelX.Location = ((System.Drawing.Point)(resources.GetObject("labelX.Location")));
			this.labelX.Name = "labelX";
			this.labelX.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelX.RightToLeft")));
			this.labelX.Size = ((System.Drawing.Size)(resources.GetObject("labelX.Size")));
			this.labelX.TabIndex = ((int)(resources.GetObject("labelX.TabIndex")));
			this.labelX.Text = resources.GetString("labelX.Text");
			this.labelX.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelX.TextAlign")));
			this.labelX.Visible = ((bool)(resources.GetObject("labelX.Visible")));
			// 
			// EditPointDialog
			// 
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
			this.Controls.Add(this.groupBox);
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
			this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
			this.Name = "EditPointDialog";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
			this.Text = resources.GetString("$this.Text");
			this.Controls.SetChildIndex(this.groupBox, 0);
			((System.ComponentModel.ISupportInitialize)(this.groupBox)).EndInit();
			this.groupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.numEditZ)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numEditY)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numEditX)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
