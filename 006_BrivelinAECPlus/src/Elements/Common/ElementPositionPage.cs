/*
 * Shows and edits where a beam being placed sits relative to the beam tool's cursor: where it
 * starts, where it ends, its height, and horizontal and vertical offsets. The page reaches the
 * tool by casting its Data to AECNcNodeElementProperties, that object's Parent to
 * AECNcNodeElement, and that element's multiTool3D to ToolBeamBase. UpdateDialogData(false) fills
 * the controls from the tool, and UpdateDialogData(true) writes the option choices back and
 * refreshes the cursor. Button clicks and distance edits go through UpdateCursor, which pushes
 * cross-section and support height to the tool before redrawing. Static fields keep the last
 * choices and the vertical offset across page instances.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyNcStruct.Lib3D;

using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.BeamTools;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

namespace Brivelin.AECPlus.Elements.Common
{
    /// <summary>
    /// Summary description for ElementPositionPage.
    /// </summary>
    public partial class ElementPositionPage : CyUserDialogPage
    {
        Infragistics.Win.UltraWinEditors.UltraOptionSet optionSetPlacePosBegin;
        Infragistics.Win.UltraWinEditors.UltraOptionSet optionSetPlacePosEnd;
        Infragistics.Win.Misc.UltraButton buttonLiveDimension;
        Infragistics.Win.UltraWinEditors.UltraOptionSet optionSetPlacePosHeight;
        Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
        Infragistics.Win.Misc.UltraGroupBox ultraGroupBox3;
        Infragistics.Win.Misc.UltraGroupBox ultraGroupBox4;
        Infragistics.Win.Misc.UltraButton buttonDoOffsetHorizontal;
        Brivelin.CyGUI.Controls.NumericEditor numericEditorOffsetHorizontalDistance;
        System.Windows.Forms.Label labelOffsetHorizontalDistance;
        private System.ComponentModel.Container components;
        Brivelin.CyGUI.Controls.NumericEditor numericEditorOffsetVerticalDistance;
        System.Windows.Forms.Label labelOffsetVerticalDistance;


        #region Constructor, Destructor, Intialization
        public ElementPositionPage()
            : this(false)
        {
        }

        /// <summary>
        /// With preInitialize true no controls are built; only the client size and caption are read
        /// from resources, and InitializeComponent runs later in PostInitialize.
        /// </summary>
        public ElementPositionPage(bool preInitialize)
        {
            if (preInitialize)
            {
                this.preInitialized = true;

                // GetType() is the runtime type, so a derived page reads its own resource set
                // rather than this class's.
                System.Resources.ResourceManager rm = new System.Resources.ResourceManager(this.GetType());
                preInitSize = (System.Drawing.Size)rm.GetObject("$this.ClientSize");
                preInitText = rm.GetString("$this.Text");
            }
            else
            {
                InitializeComponent();
            }
        }
        

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        /// <summary>
        /// Finishes the deferred construction of the preInitialize path by building the controls
        /// after the base post-initialization.
        /// </summary>
        public override void PostInitialize()
        {
            base.PostInitialize ();
            InitializeComponent();
        }
        /// <summary>
        /// Shared by all instances and starting at 0. UpdateCursor writes it when the tool has a
        /// reference plane, and UpdateDialogData restores it into the vertical editor, so the
        /// offset carries over to the next page.
        /// </summary>
        static double lastSuppHeight = 0;
        /// <summary>
        /// Returns null if any of the three casts fails, and callers treat null as a tool that
        /// cannot be edited.
        /// </summary>
        private BeamTools.ToolBeamBase ToolBeam
        {
            get
            {
                AECNcNodeElementProperties beam = this.Data as AECNcNodeElementProperties;
                if (beam == null)
                    return null;
                AECNcNodeElement beamElement = beam.Parent as AECNcNodeElement;             // really kind of stupid, but we need to turn this 
                if (beamElement == null)                                                    // thing around to get to the tool creating the beam
                    return null;
                return beamElement.multiTool3D as BeamTools.ToolBeamBase;
            }
        }


        /// <summary>
        /// Set from the option sets each time control data is written back to the tool, and shared
        /// across instances.
        /// </summary>
        static ePlacePosHeightTyp lastPlacePosHeight = ePlacePosHeightTyp.bottom;
        static ePlacePosTyp lastBegin = ePlacePosTyp.center;
        static ePlacePosTyp lastEnd = ePlacePosTyp.center;


        #region Dialog Data
        /// <summary>
        /// Does nothing without both a tool and properties. Otherwise it copies width and height
        /// every time, so the cursor follows the current cross-section. F5 always redraws, while
        /// any other key redraws only when ChangeCursorStyle reports a change.
        /// </summary>
        private void UpdateCursor (System.Windows.Forms.Keys keyCode)
        {
            ToolBeamBase tb = this.ToolBeam;
            if (tb == null)
            {
                return;
            }
            AECNcNodeElementProperties beamProp = this.Data as AECNcNodeElementProperties;
            if (beamProp == null)
            {
                return;
            }

            tb.CrossSectionWidth = beamProp.Width;
            tb.CrossSectionHeight = beamProp.Height;

            // Support height only applies with a reference plane, and the same value is saved in
            // lastSuppHeight for the next fill.
            if (tb.Referenceplane != null)
            {
                lastSuppHeight = numericEditorOffsetVerticalDistance.Value;
                tb.SuppHeight = numericEditorOffsetVerticalDistance.Value;           //take care if cursor obj is consistend if suppheight
            }

            if (keyCode == Keys.F5)
            {                                                                        // update the cursor current position
                tb.ShowCursorInAllViews();
            }
            else
            {                                                                        // enforce update
                if (tb.ChangeCursorStyle(keyCode))
                    tb.ShowCursorInAllViews();
            }
        }



        /// <summary>
        /// The updatingDialogData flag returns NoOperation while a fill is running. The write-back
        /// branch never sets the flag but clears it on exit.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if (updatingDialogData)
                return UpdateDialogDataResult.NoOperation;

            // are we handling the right data?
            if (!(this.Data is AECNcNodeElementProperties))
                return UpdateDialogDataResult.DataTypeInvalid;

            // With no tool, the placement group and both buttons are hidden, and the offset
            // editors keep their designer values.
            if (!updateDialogData)
            {
                // update the control with cape data
                updatingDialogData = true;

                // if there's data in the cape ccurently...

                if (this.ToolBeam == null)
                {
                    // not editable 
                    this.ultraGroupBox3.Visible = false;
                    this.buttonLiveDimension.Visible = false;
                    this.buttonDoOffsetHorizontal.Visible = false;
                }
                else
                {
                    ToolBeamBase tr = this.ToolBeam;
                    // CheckedIndex is the enum's integer value, so the item order in each option
                    // set must match the enum order; the write-back casts the index back the same
                    // way.
                    this.optionSetPlacePosBegin.CheckedIndex = (int)tr.PlacePosBegin;
                    this.optionSetPlacePosEnd.CheckedIndex = (int)tr.PlacePosEnd;
                    this.optionSetPlacePosHeight.CheckedIndex = (int)tr.PlacePosHeight;

                    // A top view gets the right-view label text and every other active view gets
                    // the front-view text.
                    if (Brivelin.CyCore.Application.ActiveViewMan is ViewManTopView)
                        this.labelOffsetVerticalDistance.Text = ResourceHelper.GetString("$Brivelin_AECPlus__ElementPositionPage.Label_OffsetVeticalDistance.Text_RightView");
                    else
                        this.labelOffsetVerticalDistance.Text = ResourceHelper.GetString("$Brivelin_AECPlus__ElementPositionPage.Label_OffsetVeticalDistance.Text_FrontView");

                    double distance = 0;
                    // Without a reference plane the vertical offset cannot apply, so its editor
                    // and label are hidden.
                    if (tr.Referenceplane == null)
                    {
                        this.labelOffsetVerticalDistance.Visible = false;
                        this.numericEditorOffsetVerticalDistance.Visible = false;
                    }
                    else
                    {                   
                        // we need to store this in case user is using dimension-in-cursor
                        this.numericEditorOffsetVerticalDistance.Value = lastSuppHeight;
                    }

                    distance = 0;
                    // When GetDistance fails, the horizontal controls are hidden, yet the editor
                    // still receives whatever GetDistance returned.
                    if (!tr.GetDistance(out distance))
                    {
                        this.numericEditorOffsetHorizontalDistance.Visible = false;
                        this.labelOffsetHorizontalDistance.Visible = false;
                    }
                    this.numericEditorOffsetHorizontalDistance.Value = distance;
                }
                this.updatingDialogData = false;
                return UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                //update the cape with the control data
                try
                {
                    // Choices are stored in the static fields and on the tool, and then an F5
                    // refresh redraws the cursor at its current position.
                    if (this.ToolBeam != null)
                    {
                        ToolBeamBase tr = this.ToolBeam;
                        lastBegin = (ePlacePosTyp)this.optionSetPlacePosBegin.CheckedIndex;
                        lastEnd = (ePlacePosTyp)this.optionSetPlacePosEnd.CheckedIndex;
                        lastPlacePosHeight = (ePlacePosHeightTyp)this.optionSetPlacePosHeight.CheckedIndex;
                        tr.PlacePosBegin = (ePlacePosTyp)this.optionSetPlacePosBegin.CheckedIndex;
                        tr.PlacePosEnd = (ePlacePosTyp)this.optionSetPlacePosEnd.CheckedIndex;
                        tr.PlacePosHeight = (ePlacePosHeightTyp)this.optionSetPlacePosHeight.CheckedIndex;

                        // update cape cursor representation
                        UpdateCursor(System.Windows.Forms.Keys.F5);
                    }
                }
                catch (Exception ex2)
                {
                    // Only the stack trace is logged, at debug level, and the method still returns
                    // DialogUpdated.
                    Brivelin.PrilaZo.Logging.Log(this, ex2.StackTrace, Brivelin.PrilaZo.LoggingType.Debug);
                }
                this.updatingDialogData = false;
                return UpdateDialogDataResult.DialogUpdated;
            }
        }
        #endregion 

     



        
        #region Designer
        /// <summary>
        /// Each option set gets three items, so valid indices are 0 to 2. Both offset editors are
        /// limited to the range -1000 to 1000 and start at 1.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ElementPositionPage));
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem5 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem6 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem7 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem8 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem9 = new Infragistics.Win.ValueListItem();
            this.optionSetPlacePosBegin = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.optionSetPlacePosEnd = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraGroupBox3 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraGroupBox4 = new Infragistics.Win.Misc.UltraGroupBox();
            this.optionSetPlacePosHeight = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.buttonLiveDimension = new Infragistics.Win.Misc.UltraButton();
            this.buttonDoOffsetHorizontal = new Infragistics.Win.Misc.UltraButton();
            this.numericEditorOffsetHorizontalDistance = new Brivelin.CyGUI.Controls.NumericEditor();
            this.labelOffsetHorizontalDistance = new System.Windows.Forms.Label();
            this.numericEditorOffsetVerticalDistance = new Brivelin.CyGUI.Controls.NumericEditor();
            this.labelOffsetVerticalDistance = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.optionSetPlacePosBegin)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.optionSetPlacePosEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).BeginInit();
            this.ultraGroupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox4)).BeginInit();
            this.ultraGroupBox4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.optionSetPlacePosHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorOffsetHorizontalDistance)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorOffsetVerticalDistance)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // optionSetPlacePosBegin
            // 
            this.optionSetPlacePosBegin.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            valueListItem1.DataValue = "Default Item";
            resources.ApplyResources(valueListItem1, "valueListItem1");
            valueListItem2.DataValue = "Center";
            resources.ApplyResources(valueListItem2, "valueListItem2");
            valueListItem3.DataValue = "Outer";
            resources.ApplyResources(valueListItem3, "valueListItem3");
            this.optionSetPlacePosBegin.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3});
            this.optionSetPlacePosBegin.ItemSpacingVertical = 3;
            resources.ApplyResources(this.optionSetPlacePosBegin, "optionSetPlacePosBegin");
            this.optionSetPlacePosBegin.Name = "optionSetPlacePosBegin";
            // 
            // optionSetPlacePosEnd
            // 
            this.optionSetPlacePosEnd.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            valueListItem4.DataValue = "Default Item";
            resources.ApplyResources(valueListItem4, "valueListItem4");
            valueListItem5.DataValue = "Center";
            resources.ApplyResources(valueListItem5, "valueListItem5");
            valueListItem6.DataValue = "Outer";
            resources.ApplyResources(valueListItem6, "valueListItem6");
            this.optionSetPlacePosEnd.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem4,
            valueListItem5,
            valueListItem6});
            this.optionSetPlacePosEnd.ItemSpacingVertical = 3;
            resources.ApplyResources(this.optionSetPlacePosEnd, "optionSetPlacePosEnd");
            this.optionSetPlacePosEnd.Name = "optionSetPlacePosEnd";
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.optionSetPlacePosBegin);
            resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.Controls.Add(this.optionSetPlacePosEnd);
            resources.ApplyResources(this.ultraGroupBox2, "ultraGroupBox2");
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            // 
            // ultraGroupBox3
            // 
            this.ultraGroupBox3.Controls.Add(this.ultraGroupBox1);
            this.ultraGroupBox3.Controls.Add(this.ultraGroupBox2);
            this.ultraGroupBox3.Controls.Add(this.ultraGroupBox4);
            resources.ApplyResources(this.ultraGroupBox3, "ultraGroupBox3");
            this.ultraGroupBox3.Name = "ultraGroupBox3";
            // 
            // ultraGroupBox4
            // 
            this.ultraGroupBox4.Controls.Add(this.optionSetPlacePosHeight);
            resources.ApplyResources(this.ultraGroupBox4, "ultraGroupBox4");
            this.ultraGroupBox4.Name = "ultraGroupBox4";
            // 
            // optionSetPlacePosHeight
            // 
            this.optionSetPlacePosHeight.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            valueListItem7.DataValue = "Default Item";
            resources.ApplyResources(valueListItem7, "valueListItem7");
            valueListItem8.DataValue = "Center";
            resources.ApplyResources(valueListItem8, "valueListItem8");
            valueListItem9.DataValue = "Outer";
            resources.ApplyResources(valueListItem9, "valueListItem9");
            this.optionSetPlacePosHeight.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem7,
            valueListItem8,
            valueListItem9});
            this.optionSetPlacePosHeight.ItemSpacingVertical = 3;
            resources.ApplyResources(this.optionSetPlacePosHeight, "optionSetPlacePosHeight");
            this.optionSetPlacePosHeight.Name = "optionSetPlacePosHeight";
            // 
            // buttonLiveDimension
            // 
            resources.ApplyResources(this.buttonLiveDimension, "buttonLiveDimension");
            this.buttonLiveDimension.Name = "buttonLiveDimension";
            this.buttonLiveDimension.Click += new System.EventHandler(this.OnLiveDimension);
            // 
            // buttonDoOffsetHorizontal
            // 
            resources.ApplyResources(this.buttonDoOffsetHorizontal, "buttonDoOffsetHorizontal");
            this.buttonDoOffsetHorizontal.Name = "buttonDoOffsetHorizontal";
            this.buttonDoOffsetHorizontal.Click += new System.EventHandler(this.OnDoHorizontalOffset);
            // 
            // numericEditorOffsetHorizontalDistance
            // 
            this.numericEditorOffsetHorizontalDistance.BackColor = System.Drawing.Color.Transparent;
            this.numericEditorOffsetHorizontalDistance.DecimalPlaces = -4;
            resources.ApplyResources(this.numericEditorOffsetHorizontalDistance, "numericEditorOffsetHorizontalDistance");
            this.numericEditorOffsetHorizontalDistance.MaxValue = 1000;
            this.numericEditorOffsetHorizontalDistance.MinValue = -1000;
            this.numericEditorOffsetHorizontalDistance.Name = "numericEditorOffsetHorizontalDistance";
            this.numericEditorOffsetHorizontalDistance.Value = 1;
            this.numericEditorOffsetHorizontalDistance.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            this.numericEditorOffsetHorizontalDistance.ValueChanged += new System.EventHandler(this.OnOffsetHorizontalDistanceChanged);
            // 
            // labelOffsetHorizontalDistance
            // 
            resources.ApplyResources(this.labelOffsetHorizontalDistance, "labelOffsetHorizontalDistance");
            this.labelOffsetHorizontalDistance.Name = "labelOffsetHorizontalDistance";
            // 
            // numericEditorOffsetVerticalDistance
            // 
            this.numericEditorOffsetVerticalDistance.BackColor = System.Drawing.Color.Transparent;
            this.numericEditorOffsetVerticalDistance.DecimalPlaces = -4;
            resources.ApplyResources(this.numericEditorOffsetVerticalDistance, "numericEditorOffsetVerticalDistance");
            this.numericEditorOffsetVerticalDistance.MaxValue = 1000;
            this.numericEditorOffsetVerticalDistance.MinValue = -1000;
            this.numericEditorOffsetVerticalDistance.Name = "numericEditorOffsetVerticalDistance";
            this.numericEditorOffsetVerticalDistance.Value = 1;
            this.numericEditorOffsetVerticalDistance.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // labelOffsetVerticalDistance
            // 
            resources.ApplyResources(this.labelOffsetVerticalDistance, "labelOffsetVerticalDistance");
            this.labelOffsetVerticalDistance.Name = "labelOffsetVerticalDistance";
            // 
            // ElementPositionPage
            // 
            this.Controls.Add(this.numericEditorOffsetVerticalDistance);
            this.Controls.Add(this.labelOffsetVerticalDistance);
            this.Controls.Add(this.numericEditorOffsetHorizontalDistance);
            this.Controls.Add(this.labelOffsetHorizontalDistance);
            this.Controls.Add(this.buttonDoOffsetHorizontal);
            this.Controls.Add(this.buttonLiveDimension);
            this.Controls.Add(this.ultraGroupBox3);
            resources.ApplyResources(this, "$this");
            this.Name = "BasePosPage";
            this.Load += new System.EventHandler(this.OnLoad);
            ((System.ComponentModel.ISupportInitialize)(this.optionSetPlacePosBegin)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.optionSetPlacePosEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).EndInit();
            this.ultraGroupBox3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox4)).EndInit();
            this.ultraGroupBox4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.optionSetPlacePosHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorOffsetHorizontalDistance)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorOffsetVerticalDistance)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// U and W go to ChangeCursorStyle through UpdateCursor, and the cursor redraws only when
        /// the tool accepts the key.
        /// </summary>
        private void OnLiveDimension(object sender, EventArgs e)
        {
            UpdateCursor(Keys.U);
        }

        private void OnDoHorizontalOffset(object sender, EventArgs e)
        {
            UpdateCursor(Keys.W);
        }

        /// <summary>
        /// The cursor is refreshed only when SetDistance accepts the new value.
        /// </summary>
        private void OnOffsetHorizontalDistanceChanged(object sender, EventArgs e)
        {
            ToolBeamBase tb = ToolBeam;
            if (tb != null)
            {
                if (tb.SetDistance(numericEditorOffsetHorizontalDistance.Value))
                    UpdateCursor(Keys.F5);
            }
        }

        /// <summary>
        /// Selecting the horizontal distance text on activation means a typed number replaces the
        /// old value.
        /// </summary>
        public override void OnPageActivating(CyDialogPageContainer sender, CyPageSelectionEventArgs psea)
        {
            base.OnPageActivating (sender, psea);

            this.numericEditorOffsetHorizontalDistance.Select();
            this.numericEditorOffsetHorizontalDistance.SelectText();
        }
        /// <summary>
        /// On load, the current control choices are written into the tool.
        /// </summary>
        private void OnLoad(object sender, EventArgs e)
        {
            UpdateDialogDataResult ud = this.UpdateDialogData(true);
        }
        /// <summary>
        /// Applies the horizontal distance first, then writes the option choices, and only then
        /// lets the base class finish the page.
        /// </summary>
        protected override void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e)
        {
            ToolBeamBase tb = ToolBeam;
            if (tb != null)
            {
                if (tb.SetDistance(numericEditorOffsetHorizontalDistance.Value))
                    UpdateCursor(Keys.F5);
            }
            UpdateDialogDataResult dd = this.UpdateDialogData(true);

            base.OnFinishingDialogPage(sender, e);
        }
        #endregion

       

    }
}
