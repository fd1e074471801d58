/*
 * Dialog offering three resource-labelled choices each for the stories above and the stories
 * below. The constructor hides or locks each group according to its flags. Callers read the
 * outcome through TranslateStoriesAbove, TranslateStoriesBelow and NoAdjustmentAbove, which map
 * option indexes 1 and 2. Index 0 is the default set in InitializeComponent, and none of these
 * properties report it.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Collections;
using UEW = Infragistics.Win.UltraWinEditors;
using Infragistics.Win;
using Brivelin.CyCore;

namespace Brivelin.CyAEC.Model
{
    /// <summary>
    /// AdjustStoriesDialog.
    /// </summary>
    public class AdjustStoriesDialog : CyDialog
    {
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBoxAbove;
        private UEW.UltraOptionSet optAbove;
        private Label lblOptClear;
        private Label lblNoAdjustment;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBoxBelow;
        private UEW.UltraOptionSet optBelow;
        private Label ultraLabel4;
        private IContainer components;

        // --------------------------------------------------------------
        /// <summary>
        /// AdjustStoriesDialog.
        /// </summary>
        public AdjustStoriesDialog( bool above, bool below, 
            bool adjustAbovePossible, bool adjustBelowPossible )
        {
            // Must run first because it creates the group boxes and option sets used below.
            this.InitializeComponent();
      
            // A hidden group keeps its default index 0, so its flags read false. A shown group
            // whose adjustment is impossible is forced to index 1 and disabled, so
            // TranslateStoriesAbove then reads true.
            if ( !above )
                ultraGroupBoxAbove.Visible = false;
            else if ( !adjustAbovePossible )
            {
                optAbove.CheckedIndex = 1;
                optAbove.Enabled = false;
            }

            // The group below follows the same rules from its own two flags.
            if ( !below )
                ultraGroupBoxBelow.Visible = false;
            else if ( !adjustBelowPossible )
            {
                optBelow.CheckedIndex = 1;
                optBelow.Enabled = false;
            }
        }

        // --------------------------------------------------------------
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if ( disposing )
            {
                if ( components != null )
                    components.Dispose();
            }
            base.Dispose( disposing );
        }

        // --------------------------------------------------------------
        /// <summary>
        /// OptAbove.
        /// </summary>
        public UEW.UltraOptionSet OptAbove
        {
            get { return this.optAbove; }
        }

        // --------------------------------------------------------------
        /// <summary>
        /// OptBelow.
        /// </summary>
        public UEW.UltraOptionSet OptBelow
        {
            get { return this.optBelow; }
        }

        // --------------------------------------------------------------
        /// <summary>
        /// TranslateStoriesAbove.
        /// </summary>
        public bool TranslateStoriesAbove
        {
            // True for index 1 of the above option set, including the locked state the constructor
            // can force.
            get { return ( this.optAbove.CheckedIndex == 1 ); }
        }

        // --------------------------------------------------------------
        /// <summary>
        /// TranslateStoriesBelow.
        /// </summary>
        public bool TranslateStoriesBelow
        {
            // True for index 1 of the below option set, as forced when adjustment below is
            // impossible.
            get { return ( this.optBelow.CheckedIndex == 1 ); }
        }

        // --------------------------------------------------------------
        /// <summary>
        /// NoAdjustmentAbove.
        /// </summary>
        public bool NoAdjustmentAbove
        {
            // True only when the above option set is at index 2, which is never preselected by
            // this class.
            get { return ( this.optAbove.CheckedIndex == 2 ); }
        }
        #region InitializeComponent
        // --------------------------------------------------------------
        /// <summary>
        /// InitializeComponent.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AdjustStoriesDialog));
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem5 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem6 = new Infragistics.Win.ValueListItem();
            this.ultraGroupBoxAbove = new Infragistics.Win.Misc.UltraGroupBox();
            this.optAbove = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.lblOptClear = new System.Windows.Forms.Label();
            this.lblNoAdjustment = new System.Windows.Forms.Label();
            this.ultraLabel4 = new System.Windows.Forms.Label();
            this.ultraGroupBoxBelow = new Infragistics.Win.Misc.UltraGroupBox();
            this.optBelow = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxAbove)).BeginInit();
            this.ultraGroupBoxAbove.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.optAbove)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxBelow)).BeginInit();
            this.ultraGroupBoxBelow.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.optBelow)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGroupBoxAbove
            // 
            this.ultraGroupBoxAbove.Controls.Add( this.optAbove );
            resources.ApplyResources( this.ultraGroupBoxAbove, "ultraGroupBoxAbove" );
            this.ultraGroupBoxAbove.Name = "ultraGroupBoxAbove";
            // 
            // optAbove
            // 
            this.optAbove.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.optAbove.CheckedIndex = 0;
            valueListItem1.DataValue = "Value1";
            resources.ApplyResources( valueListItem1, "valueListItem1" );
            valueListItem2.DataValue = "Value2";
            resources.ApplyResources( valueListItem2, "valueListItem2" );
            valueListItem3.DataValue = "ValueItem3";
            resources.ApplyResources( valueListItem3, "valueListItem3" );
            this.optAbove.Items.AddRange( new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3} );
            this.optAbove.ItemSpacingVertical = 6;
            resources.ApplyResources( this.optAbove, "optAbove" );
            this.optAbove.Name = "optAbove";
            this.optAbove.TextIndentation = 2;
            // 
            // lblOptClear
            // 
            resources.ApplyResources( this.lblOptClear, "lblOptClear" );
            this.lblOptClear.Name = "lblOptClear";
            // 
            // lblNoAdjustment
            // 
            resources.ApplyResources( this.lblNoAdjustment, "lblNoAdjustment" );
            this.lblNoAdjustment.Name = "lblNoAdjustment";
            // 
            // ultraLabel4
            // 
            resources.ApplyResources( this.ultraLabel4, "ultraLabel4" );
            this.ultraLabel4.BackColor = System.Drawing.SystemColors.Control;
            this.ultraLabel4.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.ultraLabel4.Name = "ultraLabel4";
            // 
            // ultraGroupBoxBelow
            // 
            this.ultraGroupBoxBelow.Controls.Add( this.optBelow );
            resources.ApplyResources( this.ultraGroupBoxBelow, "ultraGroupBoxBelow" );
            this.ultraGroupBoxBelow.Name = "ultraGroupBoxBelow";
            // 
            // optBelow
            // 
            this.optBelow.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.optBelow.CheckedIndex = 0;
            valueListItem4.DataValue = "Value1";
            resources.ApplyResources( valueListItem4, "valueListItem4" );
            valueListItem5.DataValue = "Value2";
            resources.ApplyResources( valueListItem5, "valueListItem5" );
            valueListItem6.DataValue = "ValueItem3";
            resources.ApplyResources( valueListItem6, "valueListItem6" );
            this.optBelow.Items.AddRange( new Infragistics.Win.ValueListItem[] {
            valueListItem4,
            valueListItem5,
            valueListItem6} );
            this.optBelow.ItemSpacingVertical = 6;
            resources.ApplyResources( this.optBelow, "optBelow" );
            this.optBelow.Name = "optBelow";
            this.optBelow.TextIndentation = 2;
            // 
            // AdjustStoriesDialog
            // 
            this.Controls.Add( this.ultraGroupBoxBelow );
            this.Controls.Add( this.ultraLabel4 );
            this.Controls.Add( this.lblOptClear );
            this.Controls.Add( this.lblNoAdjustment );
            this.Controls.Add( this.ultraGroupBoxAbove );
            this.Name = "AdjustStoriesDialog";
            resources.ApplyResources( this, "$this" );
            ( (System.ComponentModel.ISupportInitialize)( this.ultraGroupBoxAbove ) ).EndInit();
            this.ultraGroupBoxAbove.ResumeLayout( false );
            ( (System.ComponentModel.ISupportInitialize)( this.optAbove ) ).EndInit();
            ( (System.ComponentModel.ISupportInitialize)( this.ultraGroupBoxBelow ) ).EndInit();
            this.ultraGroupBoxBelow.ResumeLayout( false );
            ( (System.ComponentModel.ISupportInitialize)( this.optBelow ) ).EndInit();
            this.ResumeLayout( false );
            this.PerformLayout();

        }
        #endregion
    }
}
