/*
 * Lets the user choose begin, end and height placement options and a support height for a bar,
 * working on the BarNcBaseProperties passed as Data. When the parent element carries a BarToolBase
 * as its universalTool3D, the page reads and writes the tool's options and redraws the tool's
 * cursor. Without such a tool it hides the option groups and buttons, and instead copies the
 * properties straight into the element and rebuilds the element's view object. OnInitDialogPage
 * clones the element's properties first, so that cancelling on the no-tool path can restore them.
 * Static fields keep the last chosen values across instances of the page.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Diagnostics;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.MeltaBex.Geometry;
using Brivelin.PrilaZo;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus;
using DortaRo.Elements.BarElements;
using DortaRo.Elements.BarTools;
using DortaRo;

namespace DortaRo.Elements.Pages
{
    /// <summary>
    /// Параметры
    /// </summary>
    public partial class BarElePositionPage : CyUserDialogPage
    {
        #region Properties
        /// <summary>
        /// Static, so shared by every instance of this page. UpdateDialogData(true) writes the
        /// three placement fields on OK. lastSuppHeight is written whenever ApplyKey runs with a
        /// reference plane, and it is read back into the editor when the dialog is filled.
        /// </summary>
        static ePlacePosTyp lastPlacePosEnd = ePlacePosTyp.center;
        static double lastSuppHeight = 0.0;
        static ePlacePosHeightTyp lastPlacePosHeight = ePlacePosHeightTyp.bottom;
        static ePlacePosTyp lastPlacePosBegin = ePlacePosTyp.center;
        /// <summary>
        /// Parent element of the edited properties, captured in OnInitDialogPage; it stays null
        /// when the parent of Data is not a BarNcBaseElement.
        /// </summary>
        BarNcBaseElement barElement;
        /// <summary>
        /// Clone of the element's properties taken at init; it is copied back on cancel when no
        /// tool is active.
        /// </summary>
        BarNcBaseProperties backupProperties;
        private System.ComponentModel.IContainer components;
        private NumericEditor numericEditor1;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBoxPlacePosBegin;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet ultraOptionSetPlacePosBegin;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBoxPlacePosEnd;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet ultraOptionSetPlacePosEnd;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBoxPlaceHeight;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet ultraOptionSetPlaceHeitht;
        private System.Windows.Forms.Label labelTopView;
        private Infragistics.Win.Misc.UltraButton buttonApply;
        private Infragistics.Win.Misc.UltraButton buttonLast;
        /// <summary>
        /// Follows Data to its parent BarNcBaseElement and then to that element's universalTool3D,
        /// returning null as soon as any step is missing or of another type; callers treat null as
        /// the no-tool case.
        /// </summary>
        private BarToolBase BarTool
        {
            get
            {
                BarNcBaseProperties properties = Data as BarNcBaseProperties;
                if (null == properties)
                    return null;

                if (!(properties.Parent is BarNcBaseElement element))
                    return null;

                if (!(element.universalTool3D is BarToolBase tool))
                    return null;
                return tool;
            }
        }
        #endregion
        /// <summary>
        /// Pushes the current dialog values into the tool, then acts on key. F5 only redraws the
        /// cursor in all views. Any other key goes to ChangeCursorStyle, and when that returns true
        /// the dialog is refilled from the tool before the redraw, so the option sets show the
        /// tool's new state. Without a tool the key is ignored: the properties are copied into the
        /// element and its view object is rebuilt.
        /// </summary>
        void ApplyKey(Keys key)
        {
            BarNcBaseProperties properties = Data as BarNcBaseProperties;
            if (null == properties)
                return;
            BarToolBase tool = this.BarTool;
            if (null != tool)
            {
                tool.CrossSectionWidth = properties.Width;
                tool.CrossSectionHeight = properties.Height;
                // The support height is taken over only when the tool has a reference plane, which
                // matches UpdateDialogData hiding the editor otherwise.
                if (null != tool.Referenceplane)
                {
                    lastSuppHeight = numericEditor1.Value;
                    tool.SuppHeight = numericEditor1.Value;
                }
                if (Keys.F5 == key)
                {
                    tool.ShowCursorInAllViews();
                    return;
                }
                if (tool.ChangeCursorStyle(key))
                {
                    UpdateDialogDataResult result = this.UpdateDialogData(false);
                    tool.ShowCursorInAllViews();
                }
            }
            else if (null != this.barElement)
            {
                this.barElement.NcBaseProperties.CopyValuesFrom(properties);
                this.barElement.CreateBarNcBaseElementViewObject();
            }
        }
        #region Constructors and Initialization
        public BarElePositionPage() : this(false)
        {
        }

        /// <summary>
        /// With preInitialize true only the size and text are read from the resources, and control
        /// creation is skipped; PostInitialize builds the controls later.
        /// </summary>
        public BarElePositionPage(bool preInitialize)
        {
            if (preInitialize)
            {
                preInitialized = true;
                System.Resources.ResourceManager resources = new System.Resources.ResourceManager(GetType());
                preInitSize = (Size)resources.GetObject("$this.Size");
                preInitText = resources.GetString("$this.Text");
                return;
            }
            InitializeComponent();
        }

        // Overrides
        public override void PostInitialize()
        {
            base.PostInitialize();
            InitializeComponent();
        }
        /// <summary>
        /// If Data is not BarNcBaseProperties the method returns from inside the try before
        /// base.OnInitDialogPage runs. An exception while cloning is swallowed, which leaves
        /// backupProperties null, so a later cancel restores nothing.
        /// </summary>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            try
            {
                BarNcBaseProperties properties = Data as BarNcBaseProperties;
                if (null == properties)
                    return;
                if (null != properties)
                {
                    this.barElement = properties.Parent as BarNcBaseElement;
                    if (null != this.barElement)
                    {
                        this.backupProperties = this.barElement.NcBaseProperties.Clone()
                            as BarNcBaseProperties;
                    }
                }
            }
            catch (Exception)
            {
            }
            base.OnInitDialogPage(sender, e);
        }

        protected override void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e)
        {
            // On cancel with an active tool nothing is restored here; only the no-tool path rolls
            // back. It copies the backup into Data, refreshes the controls, then copies Data into
            // the element and rebuilds its view object.
            if (e.Result != DialogResult.OK)
            {//Cancel
                if (null != barElement
                    && null != backupProperties)
                {
                    if (null == BarTool)
                    {
                        BarNcBaseProperties properties = Data as BarNcBaseProperties;
                        if (null != properties)
                        {
                            properties.CopyValuesFrom(backupProperties);
                            this.UpdateDialogData(false);
                            barElement.NcBaseProperties.CopyValuesFrom(properties);
                            barElement.CreateBarNcBaseElementViewObject();
                        }
                    }
                }
            }
            else //OK
                this.UpdateDialogData(true); //update last positions
            base.OnFinishingDialogPage(sender, e);
        }
        #endregion

        #region Implementation
        /// <summary>
        /// With false it fills the controls from the tool; with true it writes the controls into
        /// the tool and the static memory, then calls ApplyKey(F5). The updatingDialogData flag
        /// makes nested calls return NoOperation, and it is cleared at the end of both branches.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if (this.updatingDialogData)
                return UpdateDialogDataResult.NoOperation;
            if (!(Data is BarNcBaseProperties))
                return UpdateDialogDataResult.DataTypeInvalid;

            UpdateDialogDataResult result;
            if (!updateDialogData)
            {
                this.updatingDialogData = true;
                BarToolBase barTool = this.BarTool;
                if (null == barTool)
                {
                    this.ultraGroupBox1.Visible = false;
                    this.buttonApply.Visible = false;
                    this.buttonLast.Visible = false;
                }
                else
                {
                    BarToolBase tool = barTool;
                    // The enum value is used directly as CheckedIndex, so the order of the three
                    // items in each option set must match the enum values. For example, a
                    // PlacePosBegin with value 1 checks the second item.
                    this.ultraOptionSetPlacePosBegin.CheckedIndex = (int)tool.PlacePosBegin;
                    this.ultraOptionSetPlacePosEnd.CheckedIndex = (int)tool.PlacePosEnd;
                    this.ultraOptionSetPlaceHeitht.CheckedIndex = (int)tool.PlacePosHeight;
                    // The label text depends only on whether the active view manager is a
                    // ViewManTopView.
                    if (Brivelin.CyCore.Application.ActiveViewMan is ViewManTopView)
                        this.labelTopView.Text
                            = ResourceHelper.GetString("Querbalken.top_view");
                    else
                        this.labelTopView.Text
                            = ResourceHelper.GetString("Querbalken.under_view");
                    // Without a reference plane the support-height editor and its label are
                    // hidden. Otherwise the editor shows the last support height used by any
                    // instance, not a value read from the tool.
                    if (null == tool.Referenceplane)
                    {
                        this.labelTopView.Visible = false;
                        this.numericEditor1.Visible = false;
                    }
                    else
                        this.numericEditor1.Value = lastSuppHeight;
                }
                result = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                try
                {
                    BarToolBase barTool = this.BarTool;
                    if (null != barTool)
                    {
                        BarToolBase tool = barTool;
                        // CheckedIndex is cast straight back to the enum, and the same value goes
                        // both to the static memory and to the tool.
                        lastPlacePosBegin = (ePlacePosTyp)this.ultraOptionSetPlacePosBegin.CheckedIndex;
                        lastPlacePosEnd = (ePlacePosTyp)this.ultraOptionSetPlacePosEnd.CheckedIndex;
                        lastPlacePosHeight = (ePlacePosHeightTyp)this.ultraOptionSetPlaceHeitht.CheckedIndex;

                        tool.PlacePosBegin = (ePlacePosTyp)this.ultraOptionSetPlacePosBegin.CheckedIndex;
                        tool.PlacePosEnd = (ePlacePosTyp)this.ultraOptionSetPlacePosEnd.CheckedIndex;
                        tool.PlacePosHeight = (ePlacePosHeightTyp)this.ultraOptionSetPlaceHeitht.CheckedIndex;
                    }
                    // F5 pushes width, height and support height into the tool and redraws the
                    // cursor; without a tool it copies the properties into the element instead.
                    ApplyKey(Keys.F5);
                }
                catch (Exception ex)
                {
                    // Exceptions are only logged with their stack trace, and the result is still
                    // DataValidated.
                    Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
                }
                result = UpdateDialogDataResult.DataValidated;
            }

            this.updatingDialogData = false;
            return result;
        }

        /// <summary>
        /// Sends U to the tool's ChangeCursorStyle through ApplyKey; the Apply button sends W the
        /// same way.
        /// </summary>
        void buttonLast_Click(object sender, EventArgs e)
        {
            ApplyKey(Keys.U);
        }

        void buttonApply_Click(object sender, EventArgs e)
        {
            ApplyKey(Keys.W);
        }

        /// <summary>
        /// When dialog tabpage is activated.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="psea"></param>
        public override void OnPageActivating(CyDialogPageContainer sender, CyPageSelectionEventArgs psea)
        {
            base.OnPageActivating(sender, psea);
        }

        /// <summary>
        /// Writes the controls back the same way OK does, through UpdateDialogData(true).
        /// </summary>
        void ultraButtonDelete_Click(object sender, EventArgs e)
        {
            UpdateDialogDataResult result = this.UpdateDialogData(true);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BarElePositionPage));
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem5 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem6 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem7 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem8 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem9 = new Infragistics.Win.ValueListItem();
            this.numericEditor1 = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraGroupBoxPlacePosBegin = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraOptionSetPlacePosBegin = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.ultraGroupBoxPlacePosEnd = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraOptionSetPlacePosEnd = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.ultraGroupBoxPlaceHeight = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraOptionSetPlaceHeitht = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.labelTopView = new System.Windows.Forms.Label();
            this.buttonApply = new Infragistics.Win.Misc.UltraButton();
            this.buttonLast = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxPlacePosBegin)).BeginInit();
            this.ultraGroupBoxPlacePosBegin.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraOptionSetPlacePosBegin)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxPlacePosEnd)).BeginInit();
            this.ultraGroupBoxPlacePosEnd.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraOptionSetPlacePosEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxPlaceHeight)).BeginInit();
            this.ultraGroupBoxPlaceHeight.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraOptionSetPlaceHeitht)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // numericEditor1
            // 
            this.numericEditor1.BackColor = System.Drawing.Color.Transparent;
            this.numericEditor1.DecimalPlaces = -4;
            this.numericEditor1.LabelWidth = 40;
            resources.ApplyResources(this.numericEditor1, "numericEditor1");
            this.numericEditor1.MaxValue = 1000;
            this.numericEditor1.MinValue = -1000;
            this.numericEditor1.Name = "numericEditor1";
            this.numericEditor1.Value = 1;
            this.numericEditor1.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.ultraGroupBoxPlacePosBegin);
            this.ultraGroupBox1.Controls.Add(this.ultraGroupBoxPlacePosEnd);
            this.ultraGroupBox1.Controls.Add(this.ultraGroupBoxPlaceHeight);
            resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            // 
            // ultraGroupBoxPlacePosBegin
            // 
            this.ultraGroupBoxPlacePosBegin.Controls.Add(this.ultraOptionSetPlacePosBegin);
            resources.ApplyResources(this.ultraGroupBoxPlacePosBegin, "ultraGroupBoxPlacePosBegin");
            this.ultraGroupBoxPlacePosBegin.Name = "ultraGroupBoxPlacePosBegin";
            // 
            // ultraOptionSetPlacePosBegin
            // 
            this.ultraOptionSetPlacePosBegin.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            valueListItem1.DataValue = "ValueListItem0";
            resources.ApplyResources(valueListItem1, "valueListItem1");
            valueListItem1.ForceApplyResources = "";
            valueListItem2.DataValue = "ValueListItem1";
            resources.ApplyResources(valueListItem2, "valueListItem2");
            valueListItem2.ForceApplyResources = "";
            valueListItem3.DataValue = "ValueListItem2";
            resources.ApplyResources(valueListItem3, "valueListItem3");
            valueListItem3.ForceApplyResources = "";
            this.ultraOptionSetPlacePosBegin.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3});
            this.ultraOptionSetPlacePosBegin.ItemSpacingVertical = 3;
            resources.ApplyResources(this.ultraOptionSetPlacePosBegin, "ultraOptionSetPlacePosBegin");
            this.ultraOptionSetPlacePosBegin.Name = "ultraOptionSetPlacePosBegin";
            // 
            // ultraGroupBoxPlacePosEnd
            // 
            this.ultraGroupBoxPlacePosEnd.Controls.Add(this.ultraOptionSetPlacePosEnd);
            resources.ApplyResources(this.ultraGroupBoxPlacePosEnd, "ultraGroupBoxPlacePosEnd");
            this.ultraGroupBoxPlacePosEnd.Name = "ultraGroupBoxPlacePosEnd";
            // 
            // ultraOptionSetPlacePosEnd
            // 
            this.ultraOptionSetPlacePosEnd.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            valueListItem4.DataValue = "ValueListItem0";
            resources.ApplyResources(valueListItem4, "valueListItem4");
            valueListItem4.ForceApplyResources = "";
            valueListItem5.DataValue = "ValueListItem1";
            resources.ApplyResources(valueListItem5, "valueListItem5");
            valueListItem5.ForceApplyResources = "";
            valueListItem6.DataValue = "ValueListItem2";
            resources.ApplyResources(valueListItem6, "valueListItem6");
            valueListItem6.ForceApplyResources = "";
            this.ultraOptionSetPlacePosEnd.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem4,
            valueListItem5,
            valueListItem6});
            this.ultraOptionSetPlacePosEnd.ItemSpacingVertical = 3;
            resources.ApplyResources(this.ultraOptionSetPlacePosEnd, "ultraOptionSetPlacePosEnd");
            this.ultraOptionSetPlacePosEnd.Name = "ultraOptionSetPlacePosEnd";
            // 
            // ultraGroupBoxPlaceHeight
            // 
            this.ultraGroupBoxPlaceHeight.Controls.Add(this.ultraOptionSetPlaceHeitht);
            resources.ApplyResources(this.ultraGroupBoxPlaceHeight, "ultraGroupBoxPlaceHeight");
            this.ultraGroupBoxPlaceHeight.Name = "ultraGroupBoxPlaceHeight";
            // 
            // ultraOptionSetPlaceHeitht
            // 
            this.ultraOptionSetPlaceHeitht.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            valueListItem7.DataValue = "ValueListItem3";
            resources.ApplyResources(valueListItem7, "valueListItem7");
            valueListItem7.ForceApplyResources = "";
            valueListItem8.DataValue = "ValueListItem1";
            resources.ApplyResources(valueListItem8, "valueListItem8");
            valueListItem8.ForceApplyResources = "";
            valueListItem9.DataValue = "ValueListItem4";
            resources.ApplyResources(valueListItem9, "valueListItem9");
            valueListItem9.ForceApplyResources = "";
            this.ultraOptionSetPlaceHeitht.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem7,
            valueListItem8,
            valueListItem9});
            this.ultraOptionSetPlaceHeitht.ItemSpacingVertical = 3;
            resources.ApplyResources(this.ultraOptionSetPlaceHeitht, "ultraOptionSetPlaceHeitht");
            this.ultraOptionSetPlaceHeitht.Name = "ultraOptionSetPlaceHeitht";
            // 
            // labelTopView
            // 
            resources.ApplyResources(this.labelTopView, "labelTopView");
            this.labelTopView.Name = "labelTopView";
            // 
            // buttonApply
            // 
            resources.ApplyResources(this.buttonApply, "buttonApply");
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // buttonLast
            // 
            resources.ApplyResources(this.buttonLast, "buttonLast");
            this.buttonLast.Name = "buttonLast";
            this.buttonLast.Click += new System.EventHandler(this.buttonLast_Click);
            // 
            // BarElePositionPage
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.numericEditor1);
            this.Controls.Add(this.ultraGroupBox1);
            this.Controls.Add(this.labelTopView);
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.buttonLast);
            this.Name = "BarElePositionPage";
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxPlacePosBegin)).EndInit();
            this.ultraGroupBoxPlacePosBegin.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraOptionSetPlacePosBegin)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxPlacePosEnd)).EndInit();
            this.ultraGroupBoxPlacePosEnd.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraOptionSetPlacePosEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxPlaceHeight)).EndInit();
            this.ultraGroupBoxPlaceHeight.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraOptionSetPlaceHeitht)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
