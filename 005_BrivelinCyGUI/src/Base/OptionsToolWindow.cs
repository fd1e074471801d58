/*
 * Hosts a PropertyGrid in a slide dialog and turns edits made in the grid into OptionChanged
 * events. A grid change is passed on only when the changed property's descriptor is a
 * PropertyDefinitionDescriptor, with that descriptor's item key as the option name plus the old
 * and new values. OptionsEventArgs is the read-only record those events carry.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
    public delegate void OptionsEventHandler(object sender, OptionsEventArgs e);
    /// <summary>
    /// The default and only argument-class for the <see cref="OptionsEventHandler"/> delegate.
    /// </summary>
    public class OptionsEventArgs : EventArgs
    {
        
        private string key;
        private object oldValue;
        private object newValue;

        /// <summary>
        /// Class-constructor;
        /// </summary>
        /// <param name="key">The key, i.e. the name</param>
        /// <param name="oldVal">The old value.</param>
        /// <param name="newVal">The new value.</param>
        public OptionsEventArgs(string key, object oldVal, object newVal)
        {
            this.key = key;
            this.oldValue = oldVal;
            this.newValue = newVal;
        }

        /// <summary>
        /// The changed-value's key, i.e. the unique name associated with the value.
        /// </summary>
        public string Key
        {
            get { return this.key; }
        }

        /// <summary>
        /// The changed-value's old value
        /// </summary>
        public object OldValue
        {
            get { return this.oldValue; }
        }

        /// <summary>
        /// The changed-value's new value.
        /// </summary>
        public object NewValue
        {
            get { return this.newValue; }
        }
    }

    public class OptionsToolWindow : Brivelin.CyGUI.Base.CySlideDialog
    {
        private PropertyGrid propertyGrid1;
        private IContainer components;

        
        #region Initialization
        /// <summary>
        /// Delegates to the owner constructor with a null owner.
        /// </summary>
        public OptionsToolWindow()
            :this(null)
        {
            
        }

        public OptionsToolWindow(Form owner)
            : base(owner, .1f)
		{
			InitializeComponent();
        }

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
        }
        #endregion

        /// <summary>
        /// Gets the propertygrid-component associated with this tool-dialog.
        /// </summary>
        public PropertyGrid PropertyGrid
        {
            get { return this.propertyGrid1; }
        }

        #region Events:

        public event OptionsEventHandler OptionChanged;

        /// <summary>
        /// Public, so outside code can raise OptionChanged too; with no subscribers it does
        /// nothing.
        /// </summary>
        public void OnOptionChanged(OptionsEventArgs e)
        {
            if (this.OptionChanged != null)
                this.OptionChanged(this, e);
        }
        #endregion
        #region Windows Form Designer generated code
        /// <summary>
        /// Edits of properties with any other descriptor type are dropped, and the new value is
        /// read back from the grid item after the change.
        /// </summary>
        void propertyGrid1_PropertyValueChanged(object sender, PropertyValueChangedEventArgs e)
        {
            Brivelin.PrilaZo.Windows.Forms.PropertyDefinitionDescriptor propDesc = e.ChangedItem.PropertyDescriptor as Brivelin.PrilaZo.Windows.Forms.PropertyDefinitionDescriptor;
            if (propDesc == null)
                return;
            
            this.OnOptionChanged(new OptionsEventArgs(propDesc.Item.Key, e.OldValue, e.ChangedItem.Value));
        }
		/// <summary>
		/// Every GetObject result is cast to a fixed type, so each key read here must be present in
		/// the resources with that type; the grid's change handler is attached after its properties
		/// are set.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(OptionsToolWindow));
			this.propertyGrid1 = new System.Windows.Forms.PropertyGrid();
			this.SuspendLayout();
			// 
			// propertyGrid1
			// 
			this.propertyGrid1.AccessibleDescription = resources.GetString("propertyGrid1.AccessibleDescription");
			this.propertyGrid1.AccessibleName = resources.GetString("propertyGrid1.AccessibleName");
			this.propertyGrid1.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("propertyGrid1.Anchor")));
			this.propertyGrid1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("propertyGrid1.BackgroundImage")));
			this.propertyGrid1.CommandsVisibleIfAvailable = true;
			this.propertyGrid1.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("propertyGrid1.Dock")));
			this.propertyGrid1.Enabled = ((bool)(resources.GetObject("propertyGrid1.Enabled")));
			this.propertyGrid1.Font = ((System.Drawing.Font)(resources.GetObject("propertyGrid1.Font")));
			this.propertyGrid1.HelpVisible = ((bool)(resources.GetObject("propertyGrid1.HelpVisible")));
			this.propertyGrid1.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("propertyGrid1.ImeMode")));
			this.propertyGrid1.LargeButtons = false;
			this.propertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.propertyGrid1.Location = ((System.Drawing.Point)(resources.GetObject("propertyGrid1.Location")));
			this.propertyGrid1.Name = "propertyGrid1";
			this.propertyGrid1.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("propertyGrid1.RightToLeft")));
			this.propertyGrid1.Size = ((System.Drawing.Size)(resources.GetObject("propertyGrid1.Size")));
			this.propertyGrid1.TabIndex = ((int)(resources.GetObject("propertyGrid1.TabIndex")));
			this.propertyGrid1.Text = resources.GetString("propertyGrid1.Text");
			this.propertyGrid1.ViewBackColor = System.Drawing.SystemColors.Window;
			this.propertyGrid1.ViewForeColor = System.Drawing.SystemColors.WindowText;
			this.propertyGrid1.Visible = ((bool)(resources.GetObject("propertyGrid1.Visible")));
            this.propertyGrid1.PropertyValueChanged += new PropertyValueChangedEventHandler(propertyGrid1_PropertyValueChanged);
			// 
			// OptionsToolWindow
			// 
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
			this.Controls.Add(this.propertyGrid1);
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
			this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
			this.Name = "OptionsToolWindow";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
			this.Text = resources.GetString("$this.Text");
			this.ResumeLayout(false);
		}
		#endregion
	}
}
