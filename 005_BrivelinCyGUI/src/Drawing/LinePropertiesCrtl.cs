/*
 * A user control that edits one LineProperties object through a line style option set, a color
 * selector, pen style and pen width combo boxes, and a fill preview panel.
 * SetLinePropertiesReference stores the object and copies its values into the controls with
 * UpdateDialogData(false). Any later control change goes through OnLinePropertyChanged: that
 * writes the controls back into the object with UpdateDialogData(true), then raises
 * ValueAtControlChange. The ignoreValueChanges flag stops the control events set off by
 * UpdateDialogData's own writes from starting a nested update or a second event. UpdateGUIControls
 * enables only the controls that fit the selected line style.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Controls.ColorSelection;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyGUI.Controls;

namespace Brivelin.CyGUI.Drawing
{
    /// <summary>
    /// This class is a tab page for editing settings of LineProperties.
    /// </summary>
    public class LinePropertiesCrtl : UserControl
    {
        #region Construction
        /// <summary>
        /// Default Constructor.
        /// </summary>
        public LinePropertiesCrtl()
        {
            // The designer controls must exist before the handlers below can be attached to them.
            InitializeComponent();
            this.clrEditColor.ColorChanged += new EventHandler(this.OnLinePropertyChanged);
            this.cboPenType.SelectedIndexChanged += new EventHandler(this.OnLinePropertyChanged);
            // PenWidthChanged uses its own delegate type, so this binds to the overload taking
            // PenWidthChangedEventArgs, which wraps the arguments and passes them on.
            this.cboPenWidth.PenWidthChanged += new Brivelin.CyGUI.Controls.PenWidthChangedEventHandler(this.OnLinePropertyChanged);
            this.optLineStyle.ValueChanged += new EventHandler(this.OnLinePropertyChanged);
            // No object is assigned yet, so this call changes nothing during construction.
            this.OnInitDialog(null, null);
        }
        #endregion //Construction

        #region Member Variables
        /// <summary>
        /// Container, must be saved due to finite disposing of appearance
        /// containers used by framework.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Stays null until SetLinePropertiesReference is called. It is typed as object and cast to
        /// LineProperties wherever it is used.
        /// </summary>
        private object propertyObject = null;

        /// <summary>
        /// Set to true only while UpdateDialogData writes values. Any nested call during that time
        /// returns NoOperation.
        /// </summary>
        private bool ignoreValueChanges = false;
        #endregion

        #region IDisposable Members
        /// <summary>
        /// Garbage collector.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion IDispose Members
        #region event OnInitDialog
        protected void OnInitDialog(object sender, CyInitDialogEventArgs e)
        {
            // Only the fill properties are pushed into the preview here; every other value is set
            // through UpdateDialogData.
            LineProperties p = this.propertyObject as LineProperties;
            if (p != null)
            {
                this.pnlLinePreview.FillProperties = p.FillProperties;
            }
        }
        #endregion
        #region method UpdateDialogData
        protected UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            try
            {
                // This is reached when a control event fires because UpdateDialogData is itself
                // setting that control, so the half-written state is not copied back.
                if (this.ignoreValueChanges == true)
                {
                    return UpdateDialogDataResult.NoOperation;
                }
                // Retrieve Object
                LineProperties lineProps = this.propertyObject as LineProperties;
                if (lineProps == null)
                {
                    return UpdateDialogDataResult.DataTypeInvalid;
                }
                // LineStyleTable is a readonly static created with DrawUtil, so this branch is
                // reached only if that initializer gives null.
                if (DrawUtil.LineStyleTable == null)
                {
                    return UpdateDialogDataResult.DataTypeInvalid;
                }

                // From here on, setting any control below raises its change event, and this flag
                // turns that event into a no-op.
                this.ignoreValueChanges = true;
                UpdateDialogDataResult result;
                if (updateDialogData == true)
                {
                    lineProps.LineStyle = (LineStyle)this.optLineStyle.Value;
                    // The preview takes the object's fill properties only when it has none yet, so
                    // fill settings edited in the preview are not overwritten.
                    if (this.pnlLinePreview.FillProperties == null)
                    {
                        if (lineProps.FillProperties != null)
                        {
                            this.pnlLinePreview.FillProperties = lineProps.FillProperties;
                        }
                    }
                    lineProps.PenStyle = this.cboPenType.SelectedPenStyle;
                    lineProps.LineColor = this.clrEditColor.Color;
                    lineProps.Width = this.cboPenWidth.PenWidth;
                    result = UpdateDialogDataResult.DataValidated;
                }
                else
                {
                    // Writes each value from the object into its control, the reverse of the
                    // branch above.
                    this.optLineStyle.Value = (int)lineProps.LineStyle;
                    this.pnlLinePreview.FillProperties = lineProps.FillProperties;
                    this.cboPenType.SelectedPenStyle = lineProps.PenStyle;
                    this.clrEditColor.Color = lineProps.LineColor;
                    this.cboPenWidth.PenWidth = lineProps.Width;
                    result = UpdateDialogDataResult.DialogUpdated;
                }
                // Runs in both directions so that the enabled controls match the line style now
                // selected.
                this.UpdateGUIControls();
                // Also cleared in the catch block. OnLinePropertyChanged reads this flag after the
                // call to decide whether to fire the event.
                this.ignoreValueChanges = false;
                return result;
            }
            catch (Exception ex)
            {
                // Cleared here as well, so that an exception cannot leave the control stuck
                // ignoring every later change.
                this.ignoreValueChanges = false;
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
            return UpdateDialogDataResult.NoOperation;
        }
        #endregion


        /// <summary>
        /// Wraps the pen width arguments in CyDialogChangeEventArgs with reason Unknown and passes
        /// them to the common handler.
        /// </summary>
        private void OnLinePropertyChanged(object sender, PenWidthChangedEventArgs e)
        {
            this.OnLinePropertyChanged(sender, new CyDialogChangeEventArgs(DialogChangeReason.Unknown, e));
        }
        private void OnLinePropertyChanged(object sender, PropertiesPreviewEventArgs e)
        {
            this.OnLinePropertyChanged(sender, new CyDialogChangeEventArgs(DialogChangeReason.Unknown, e));
        }
        #region method OnLinePropertyChanged
        /// <summary>
        /// Common handler for every control change: copies the controls into the object, then
        /// notifies listeners.
        /// </summary>
        private void OnLinePropertyChanged(object sender, EventArgs e)
        {
            UpdateDialogDataResult result = this.UpdateDialogData(true);
            // The flag is still true only when this change came from an outer UpdateDialogData. In
            // that case no event is raised; the flag is false when no LineProperties is attached,
            // so the event is raised then too.
            if (this.ignoreValueChanges == false)
            {
                this.FireValueChanged(e);
            }
        }
        #endregion
        #region OnLinePropertyChange
        #region method UpdateGUIControls()

        private void UpdateGUIControls()
        {
            // Disables everything first, so each case below only has to list what it turns on.
            this.lblPenType.Enabled = false;
            this.clrEditColor.Enabled = false;
            this.cboPenType.Enabled = false;
            this.lblOption.Enabled = false;
            this.cboPenWidth.Enabled = false;
            this.lblPreview.Enabled = false;
            this.pnlLinePreview.Enabled = false;
            switch ((LineStyle)this.optLineStyle.Value)
            {
                // The stroke styles enable the color, pen type and width controls, but leave the
                // fill preview disabled.
                case LineStyle.Solid:
                case LineStyle.DIN_128_21:
                case LineStyle.CustomTemplate:
                    this.lblPenType.Enabled = true;
                    this.clrEditColor.Enabled = true;
                    this.cboPenType.Enabled = true;
                    this.lblOption.Enabled = true;
                    this.cboPenWidth.Enabled = true;
                    break;
                // Filled enables the preview panel but not the color selector or its label.
                case LineStyle.Filled:
                    this.cboPenType.Enabled = true;
                    this.lblOption.Enabled = true;
                    this.cboPenWidth.Enabled = true;
                    this.lblPreview.Enabled = true;
                    this.pnlLinePreview.Enabled = true;
                    break;
                // Empty leaves every control disabled except the pen type combo, which the line
                // after the switch turns on.
                case LineStyle.Empty:
                    break;
                default:
                    break;
            }
            // Overrides the switch, so the pen type combo is enabled for every style except Solid;
            // Solid enables it anyway.
            if ((LineStyle)this.optLineStyle.Value != LineStyle.Solid) cboPenType.Enabled = true;
        }
        #endregion //UpdateGUIControls
        #endregion //OnLinePropertyChange

        #region Designer generated code
        private GroupBox grpViewArea;
        private GroupBox grpLineTypes;
        /// <summary>
        /// Its item data values 0 to 4 (Solid, DIN_128_21, CustomTemplate, Filled, Empty) are cast
        /// straight to LineStyle throughout this control.
        /// </summary>
        private UltraOptionSet optLineStyle;
        private Label lblOption;
        private Label lblPreview;
        private FillPropertiesPreview pnlLinePreview;
        private Label lblPenType;
        private ColorSelector clrEditColor;
        private PenWidthComboBox cboPenWidth;
        private Label lblColor;
        private PenStyleComboBox cboPenType;
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LinePropertiesCrtl));
            Infragistics.Win.ValueListItem valueListSolid = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListDIN_128_21 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListCustomTemplate = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListFilled = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListEmpty = new Infragistics.Win.ValueListItem();
            this.grpViewArea = new System.Windows.Forms.GroupBox();
            this.lblColor = new System.Windows.Forms.Label();
            this.cboPenType = new PenStyleComboBox();
            this.cboPenWidth = new PenWidthComboBox();
            this.clrEditColor = new ColorSelector();
            this.pnlLinePreview = new FillPropertiesPreview();
            this.lblPreview = new System.Windows.Forms.Label();
            this.lblOption = new System.Windows.Forms.Label();
            this.lblPenType = new System.Windows.Forms.Label();
            this.grpLineTypes = new System.Windows.Forms.GroupBox();
            this.optLineStyle = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.grpViewArea.SuspendLayout();
            this.grpLineTypes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.optLineStyle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboPenType)).BeginInit();
            this.SuspendLayout();
            // 
            // grpViewArea
            // 
            this.grpViewArea.Controls.Add(this.lblColor);
            this.grpViewArea.Controls.Add(this.cboPenType);
            this.grpViewArea.Controls.Add(this.cboPenWidth);
            this.grpViewArea.Controls.Add(this.clrEditColor);
            this.grpViewArea.Controls.Add(this.pnlLinePreview);
            this.grpViewArea.Controls.Add(this.lblPreview);
            this.grpViewArea.Controls.Add(this.lblOption);
            this.grpViewArea.Controls.Add(this.lblPenType);
            resources.ApplyResources(this.grpViewArea, "grpViewArea");
            this.grpViewArea.Name = "grpViewArea";
            this.grpViewArea.TabStop = false;
            // 
            // lblColor
            // 
            resources.ApplyResources(this.lblColor, "lblColor");
            this.lblColor.Name = "lblColor";
            // 
            // lblPreview
            // 
            resources.ApplyResources(this.lblPreview, "lblPreview");
            this.lblPreview.Name = "lblPreview";
            // 
            // lblOption
            // 
            resources.ApplyResources(this.lblOption, "lblOption");
            this.lblOption.Name = "lblOption";
            // 
            // lblPenType
            // 
            resources.ApplyResources(this.lblPenType, "lblPenType");
            this.lblPenType.Name = "lblPenType";
            // 
            // grpLineTypes
            // 
            this.grpLineTypes.Controls.Add(this.optLineStyle);
            resources.ApplyResources(this.grpLineTypes, "grpLineTypes");
            this.grpLineTypes.Name = "grpLineTypes";
            this.grpLineTypes.TabStop = false;
            // 
            // optLineStyle
            // 
            this.optLineStyle.BackColor = System.Drawing.Color.Transparent;
            this.optLineStyle.BackColorInternal = System.Drawing.Color.Transparent;
            this.optLineStyle.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            valueListSolid.DataValue = 0;
            resources.ApplyResources(valueListSolid, "valueListSolid");
            valueListSolid.ForceApplyResources = "";
            valueListDIN_128_21.DataValue = 1;
            resources.ApplyResources(valueListDIN_128_21, "valueListDIN_128_21");
            valueListDIN_128_21.ForceApplyResources = "";
            valueListCustomTemplate.DataValue = 2;
            resources.ApplyResources(valueListCustomTemplate, "valueListCustomTemplate");
            valueListCustomTemplate.ForceApplyResources = "";
            valueListFilled.DataValue = 3;
            resources.ApplyResources(valueListFilled, "valueListFilled");
            valueListFilled.ForceApplyResources = "";
            valueListEmpty.DataValue = 4;
            resources.ApplyResources(valueListEmpty, "valueListEmpty");
            valueListEmpty.ForceApplyResources = "";
            this.optLineStyle.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListSolid,
            valueListDIN_128_21,
            valueListCustomTemplate,
            valueListFilled,
            valueListEmpty});
            this.optLineStyle.ItemSpacingHorizontal = 10;
            resources.ApplyResources(this.optLineStyle, "optLineStyle");
            this.optLineStyle.Name = "optLineStyle";
            this.optLineStyle.TextIndentation = 2;
            this.optLineStyle.ValueChanged += new System.EventHandler(this.OnValueChanged);
            // 
            // cboPenType
            // 
            this.cboPenType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
            this.cboPenType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboPenType, "cboPenType");
            this.cboPenType.Name = "cboPenType";
            this.cboPenType.StylePen = PenStyle.Solid;
            // 
            // cboPenWidth
            // 
            this.cboPenWidth.FormattingEnabled = true;
            resources.ApplyResources(this.cboPenWidth, "cboPenWidth");
            this.cboPenWidth.Name = "cboPenWidth";
            this.cboPenWidth.PenWidth = 0.01F;
            // 
            // clrEditColor
            // 
            this.clrEditColor.Color = System.Drawing.Color.White;
            resources.ApplyResources(this.clrEditColor, "clrEditColor");
            this.clrEditColor.Name = "clrEditColor";
            // 
            // pnlLinePreview
            // 
            this.pnlLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
            this.pnlLinePreview.FillProperties = null;
            resources.ApplyResources(this.pnlLinePreview, "pnlLinePreview");
            this.pnlLinePreview.Name = "pnlLinePreview";
            this.pnlLinePreview.PropertiesChanged += new PropertiesChangedEventHandler(this.OnLinePropertyChanged);
            // 
            // LinePropertiesCrtl
            // 
            this.Controls.Add(this.grpViewArea);
            this.Controls.Add(this.grpLineTypes);
            this.Name = "LinePropertiesCrtl";
            resources.ApplyResources(this, "$this");
            this.grpViewArea.ResumeLayout(false);
            this.grpViewArea.PerformLayout();
            this.grpLineTypes.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.optLineStyle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboPenType)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region Properties
        /// <summary>
        /// Get the assigned LineProperties object.
        /// </summary>
        public object LineProps
        {
            get
            {
                // Returns whatever object was last passed to SetLinePropertiesReference, which may
                // be null.
                return this.propertyObject;
            }
        }
        #endregion //Properties

        #region SetLinePropertiesReference
        /// <summary>
        /// Sets the LineProperties object to be used in the gui.
        /// </summary>
        /// <param name="lineProps">Pointer to the element of type
        /// LineProperties to be used in GUI</param>
        public void SetLinePropertiesReference(LineProperties lineProps)
        {
            try
            {
                // The reference is stored before the update, because UpdateDialogData reads it.
                // The object's values then replace whatever the controls showed.
                this.propertyObject = lineProps;
                this.UpdateDialogData(false);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        #endregion //SetLinePropertiesReference

        #region ValueChanged

        /// <summary>
        ///  The event to signal when a value changed
        /// </summary>
        public event EventHandler ValueAtControlChange;

        /// <summary>
        /// Calls the registered event handlers when a value was changed
        /// </summary>
        /// <param name="e">Event arguments</param>
        protected virtual void FireValueChanged(EventArgs e)
        {
            try
            {
                // The null check skips raising the event when no handler is subscribed. A
                // handler's exception is caught and logged, so it does not reach the control event
                // that caused it.
                if (this.ValueAtControlChange != null)
                {
                    this.ValueAtControlChange(this, e);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        #endregion
        #region OnValueChanged
        private void OnValueChanged(object sender, EventArgs e)
        {
            // Passes the selected line style to the pen type combo as soon as the option changes.
            this.cboPenType.SetLineStyle = (LineStyle)this.optLineStyle.Value;
        }
        #endregion
        #region Properties

        /// <summary>
        /// Get the LineStyle-option group
        /// </summary>
        public GroupBox GrpOptions
        {
            // Returns the group that holds the color, pen type, width and preview controls.
            get { return grpViewArea; }
        }

        /// <summary>
        /// Get the FillStyle-option group
        /// </summary>
        public GroupBox GrpFillStyle
        {
            get { return grpLineTypes; }
        }

        /// <summary>
        /// Gets the combo box containing the pen widths
        /// </summary>
        public PenWidthComboBox CboPenWidth
        {
            get
            {
                return this.cboPenWidth;
            }
        }

        /// <summary>
        /// Gets the combo box containing the pen styles
        /// </summary>
        public PenStyleComboBox CboPenStyle
        {
            get
            {
                return this.cboPenType;
            }
        }

        #endregion
        #region EnableFreeSamples
        public void EnableFreeSamples()
        {
            try
            {
                // Removes entry 4, the Empty option, whose position and data value are both 4. A
                // failure is logged, not thrown.
                this.optLineStyle.Items.Remove(4);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        #endregion
    }
}
