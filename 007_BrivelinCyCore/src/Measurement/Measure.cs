/*
 * Provides a property page that edits a MeasureProperties object, plus static menu handlers that
 * either start measuring tools or open measure property dialogs. MeasurePropertyPage fills its
 * controls in OnInitDialogPage. UpdateDialogData then copies values from the data into the
 * controls or back from the controls into the data, and UpdateDialogControls refreshes which
 * controls are enabled after each pass. The margin-style combo stores two settings in one index,
 * MarginStyle times three plus TextBehavior, and write-back decodes it the same way. Both passes
 * share the updatingDialogData flag, and any call to UpdateDialogData made while it is set returns
 * NoOperation. Measures compares the given key with fixed values to choose a tool, which it pushes
 * onto the active document's tool stack, or a stored property set whose dialog it shows.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.DalraVel;
using Brivelin.MeltaBex;

namespace Brivelin.CyCore.Measurement
{
    /// <summary>
    /// Data is expected to be a MeasureProperties; each entry point returns early, or returns
    /// DataInvalid, when it is not.
    /// </summary>
    public class MeasurePropertyPage : CyUserDialogPage
    {
        private System.Windows.Forms.ImageList imageList;
        private System.Windows.Forms.GroupBox measureGroupBox;
        /// <summary>
        /// Holds six designer-built entries, where entry n stands for MarginStyle n/3 and
        /// TextBehavior n%3; for example, entry 5 is MarginStyle.Circle with TextBehavior 2. For
        /// the two height measure types the list is replaced by a single disabled entry.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraComboEditor marginStyleComboEditor;
        private Brivelin.CyGUI.Controls.TextDataSelector textDataSelector;
        private System.Windows.Forms.GroupBox decimalPlacesGroupBox;
        /// <summary>
        /// Has three entries from resources, and SelectedIndex is DecimalPlaces minus one, so
        /// DecimalPlaces 1, 2 and 3 map to indices 0, 1 and 2.
        /// </summary>
        private System.Windows.Forms.ComboBox decimalPlacesComboBox;
        private System.Windows.Forms.Label decimalPlacesLabel;
        private System.Windows.Forms.CheckBox superscriptLastPlaceCheckBox;
        private System.Windows.Forms.CheckBox roundLastPlace05CheckBox;
        private System.Windows.Forms.CheckBox conformDIN1356CheckBox;
        /// <summary>
        /// Filled at init with the localized names of the descriptions of Units[1], in list order,
        /// so a selected position is also a position in unit.Descriptions on write-back.
        /// </summary>
        private System.Windows.Forms.ComboBox measureUnitComboBox;
        private System.Windows.Forms.GroupBox unitGroupBox;
        private System.Windows.Forms.CheckBox showMeasureUnitCheckBox;
        /// <summary>
        /// When checked, UpdateDialogControls disables measureUnitComboBox.
        /// </summary>
        private System.Windows.Forms.CheckBox useGlobalUnitCheckBox;
        /// <summary>
        /// Owns imageList and is disposed in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;

        public MeasurePropertyPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Disposes the components container, and with it imageList, only when disposing is true;
        /// base.Dispose runs in both cases.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
                if ( components != null )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Binds the text data, builds or selects the margin style and fills the unit list. If Data
        /// is not a MeasureProperties it returns before base.OnInitDialogPage is called.
        /// </summary>
        protected override void OnInitDialogPage( object sender, CyInitDialogEventArgs e )
        {
            MeasureProperties measureProps = Data as MeasureProperties;
            if ( measureProps == null )
            {
                return;
            }

            textDataSelector.TextData = measureProps.TextProps.TextData;

            // Raised while controls are set from code, so UpdateDialogData returns NoOperation
            // instead of writing partly filled control values back into the data.
            updatingDialogData = true;

            if ( measureProps.MeasureType == MeasureType.Height1 )
            {
                // Height measure types get one fixed entry: Height1 uses image 6 and Height2 uses
                // image 7, the two images after the six used by the regular entries.
                InitMarginStyleForHeight( ResourceHelper.GetString( A.UA.L(71339) ), 6 );
            }
            else if ( measureProps.MeasureType == MeasureType.Height2 )
            {
                InitMarginStyleForHeight( ResourceHelper.GetString( A.UA.L(71374) ), 7 );
            }
            else
            {
                // Encodes both enums in one index; for example, MarginStyle cast to 1 and
                // TextBehavior cast to 2 gives 1 * 3 + 2 = 5, the last entry.
                marginStyleComboEditor.SelectedIndex = ( int ) measureProps.MarginStyle * 3 + ( int ) measureProps.TextBehavior;
            }

            // Measure global Unit
            Brivelin.PrilaZo.Unit unit = Application.Settings.Unit.Units[1];
            // If Units[1] is null, the combo stays empty and no unit is selected.
            if (unit != null)
            {
                foreach (Brivelin.PrilaZo.UnitDescription d in unit.Descriptions)
                {
                    int index = measureUnitComboBox.Items.Add(d.LocalizedName);
                }
                // The numeric value of MeasureUnit is used as the list position, so it must lie
                // within the number of descriptions added above.
                measureUnitComboBox.SelectedIndex = (int)measureProps.MeasureUnit;
            }

            // Cleared before base.OnInitDialogPage, so calls made from that point are no longer
            // blocked by the guard.
            updatingDialogData = false;
            base.OnInitDialogPage (sender, e);
        }

        /// <summary>
        /// The direction is chosen by updateDialogData: false moves data values into the controls
        /// and returns DialogUpdated, while true reads the controls into the data and returns
        /// DataValidated. Margin style and unit are only written back here, because
        /// OnInitDialogPage puts them into the controls.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData( bool updateDialogData )
        {
            // Calls made during init or during another pass do nothing.
            if ( updatingDialogData )
            {
                return UpdateDialogDataResult.NoOperation;
            }

            MeasureProperties measureProps = Data as MeasureProperties;
            if ( measureProps == null )
            {
                return UpdateDialogDataResult.DataInvalid;
            }

            updatingDialogData = true;
            UpdateDialogDataResult result;
            try
            {
                if ( ! updateDialogData )
                {
                    // DecimalPlaces must be 1 to 3 to give a valid index 0 to 2 in the three-item
                    // list; DecimalPlaces 2 selects index 1.
                    decimalPlacesComboBox.SelectedIndex = measureProps.DecimalPlaces - 1;
                    superscriptLastPlaceCheckBox.Checked = measureProps.SuperscriptLastPlace;
                    roundLastPlace05CheckBox.Checked = measureProps.RoundLastPlace05;
                    conformDIN1356CheckBox.Checked = measureProps.ConformDIN1356;
                    showMeasureUnitCheckBox.Checked = measureProps.ShowMeasureUnit;
                    useGlobalUnitCheckBox.Checked = measureProps.UseGlobalUnit;

                    result = UpdateDialogDataResult.DialogUpdated;
                }
                else
                {
                    // Decodes the combined index: index 4 gives MarginStyle.Circle and
                    // TextBehavior 4 - 3 = 1. For height types the single entry has index 0, so
                    // MarginStyle becomes Slash and TextBehavior 0.
                    if ( marginStyleComboEditor.SelectedIndex < 3 )
                    {
                        measureProps.MarginStyle = MarginStyle.Slash;
                        measureProps.TextBehavior = ( TextBehavior ) marginStyleComboEditor.SelectedIndex;
                    }
                    else
                    {
                        measureProps.MarginStyle = MarginStyle.Circle;
                        measureProps.TextBehavior = ( TextBehavior ) ( marginStyleComboEditor.SelectedIndex - 3 );
                    }

                    // Inverse of the mapping above, so index 2 stores three decimal places.
                    measureProps.DecimalPlaces = decimalPlacesComboBox.SelectedIndex + 1;
                    measureProps.SuperscriptLastPlace = superscriptLastPlaceCheckBox.Checked;
                    measureProps.RoundLastPlace05 = roundLastPlace05CheckBox.Checked;
                    measureProps.ConformDIN1356 = conformDIN1356CheckBox.Checked;

                    // Measure global Unit
                    Brivelin.PrilaZo.Unit unit = Application.Settings.Unit.Units[1];
                    if (unit != null)
                    {
                        // Reads the same Units[1] list that filled the combo, so the selected
                        // position picks the matching description's ID.
                        measureProps.MeasureUnit = unit.Descriptions[measureUnitComboBox.SelectedIndex].ID;
                    }

                    measureProps.ShowMeasureUnit = showMeasureUnitCheckBox.Checked;
                    measureProps.UseGlobalUnit = useGlobalUnitCheckBox.Checked;

                    result = UpdateDialogDataResult.DataValidated;
                }
            }
            finally
            {
                // Cleared in finally, so a throwing control or property setter cannot leave later
                // calls blocked.
                updatingDialogData = false;
            }

            // Runs after the flag is cleared, using the values just read or written.
            UpdateDialogControls(measureProps);
            return result;
        }

        /// <summary>
        /// The decimal-place controls follow the stored ConformDIN1356 value, so they change only
        /// after a write-back pass has stored the checkbox. The unit combo follows
        /// useGlobalUnitCheckBox directly.
        /// </summary>
        void UpdateDialogControls( MeasureProperties measureProps )
        {
            if ( measureProps == null )
            {
                return;
            }

            decimalPlacesGroupBox.Enabled = ! measureProps.ConformDIN1356;
            decimalPlacesLabel.Enabled = ! measureProps.ConformDIN1356;
            decimalPlacesComboBox.Enabled = ! measureProps.ConformDIN1356;
            roundLastPlace05CheckBox.Enabled = ! measureProps.ConformDIN1356;
            superscriptLastPlaceCheckBox.Enabled = ! measureProps.ConformDIN1356;

            measureUnitComboBox.Enabled = ! useGlobalUnitCheckBox.Checked;
        }

        /// <summary>
        /// Replaces the six regular entries with one entry showing the given text and image,
        /// selects it and disables the editor, so no other style can be picked.
        /// </summary>
        void InitMarginStyleForHeight( string marginStyle, int marginImageIndex )
        {
            marginStyleComboEditor.Items.Clear();

            Infragistics.Win.ValueListItem item = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
            item.Appearance = appearance;
            item.Appearance.Image = marginImageIndex;
            item.DisplayText = marginStyle;

            marginStyleComboEditor.Items.Add( item );
            marginStyleComboEditor.SelectedIndex = 0;

            marginStyleComboEditor.Enabled = false;
        }

        /// <summary>
        /// Margin entries 0 to 5 use images 0 to 5, and their order matches the combined
        /// MarginStyle/TextBehavior index; images 6 and 7 are left for the height entries.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( Brivelin.CyCore.Measurement.MeasurePropertyPage ) );
            Infragistics.Win.ValueListItem marginItem0 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance marginAppearance0 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem marginItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance marginAppearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem marginItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance marginAppearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem marginItem3 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance marginAppearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem marginItem4 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance marginAppearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem marginItem5 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance marginAppearance5 = new Infragistics.Win.Appearance();
            this.imageList = new System.Windows.Forms.ImageList( this.components );
            this.measureGroupBox = new System.Windows.Forms.GroupBox();
            this.unitGroupBox = new System.Windows.Forms.GroupBox();
            this.showMeasureUnitCheckBox = new System.Windows.Forms.CheckBox();
            this.measureUnitComboBox = new System.Windows.Forms.ComboBox();
            this.conformDIN1356CheckBox = new System.Windows.Forms.CheckBox();
            this.decimalPlacesGroupBox = new System.Windows.Forms.GroupBox();
            this.roundLastPlace05CheckBox = new System.Windows.Forms.CheckBox();
            this.superscriptLastPlaceCheckBox = new System.Windows.Forms.CheckBox();
            this.decimalPlacesComboBox = new System.Windows.Forms.ComboBox();
            this.decimalPlacesLabel = new System.Windows.Forms.Label();
            this.textDataSelector = new Brivelin.CyGUI.Controls.TextDataSelector();
            this.marginStyleComboEditor = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.useGlobalUnitCheckBox = new System.Windows.Forms.CheckBox();
            this.measureGroupBox.SuspendLayout();
            this.unitGroupBox.SuspendLayout();
            this.decimalPlacesGroupBox.SuspendLayout();
            ( ( System.ComponentModel.ISupportInitialize ) ( this.marginStyleComboEditor ) ).BeginInit();
            ( ( System.ComponentModel.ISupportInitialize ) ( this ) ).BeginInit();
            this.SuspendLayout();
            // 
            // imageList
            // 
            this.imageList.ImageStream = ( ( System.Windows.Forms.ImageListStreamer ) ( resources.GetObject( "L.ImageStream" ) ) );
            this.imageList.TransparentColor = System.Drawing.Color.Magenta;
            this.imageList.Images.SetKeyName( 0, "" );
            this.imageList.Images.SetKeyName( 1, "" );
            this.imageList.Images.SetKeyName( 2, "" );
            this.imageList.Images.SetKeyName( 3, "" );
            this.imageList.Images.SetKeyName( 4, "" );
            this.imageList.Images.SetKeyName( 5, "" );
            this.imageList.Images.SetKeyName( 6, "" );
            this.imageList.Images.SetKeyName( 7, "" );
            // 
            // measureGroupBox
            // 
            this.measureGroupBox.Controls.Add( this.unitGroupBox );
            this.measureGroupBox.Controls.Add( this.conformDIN1356CheckBox );
            this.measureGroupBox.Controls.Add( this.decimalPlacesGroupBox );
            this.measureGroupBox.Controls.Add( this.textDataSelector );
            resources.ApplyResources( this.measureGroupBox, "xz" );
            this.measureGroupBox.Name = "xz";
            this.measureGroupBox.TabStop = false;
            // 
            // unitGroupBox
            // 
            this.unitGroupBox.Controls.Add( this.useGlobalUnitCheckBox );
            this.unitGroupBox.Controls.Add( this.showMeasureUnitCheckBox );
            this.unitGroupBox.Controls.Add( this.measureUnitComboBox );
            resources.ApplyResources( this.unitGroupBox, "yh" );
            this.unitGroupBox.Name = "yh";
            this.unitGroupBox.TabStop = false;
            // 
            // showMeasureUnitCheckBox
            // 
            resources.ApplyResources( this.showMeasureUnitCheckBox, "T" );
            this.showMeasureUnitCheckBox.Name = "T";
            this.showMeasureUnitCheckBox.UseVisualStyleBackColor = true;
            // 
            // measureUnitComboBox
            // 
            this.measureUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources( this.measureUnitComboBox, "yg" );
            this.measureUnitComboBox.Name = "yg";
            // 
            // conformDIN1356CheckBox
            // 
            resources.ApplyResources( this.conformDIN1356CheckBox, "P" );
            this.conformDIN1356CheckBox.Name = "P";
            this.conformDIN1356CheckBox.UseVisualStyleBackColor = true;
            // 
            // decimalPlacesGroupBox
            // 
            this.decimalPlacesGroupBox.Controls.Add( this.roundLastPlace05CheckBox );
            this.decimalPlacesGroupBox.Controls.Add( this.superscriptLastPlaceCheckBox );
            this.decimalPlacesGroupBox.Controls.Add( this.decimalPlacesComboBox );
            this.decimalPlacesGroupBox.Controls.Add( this.decimalPlacesLabel );
            resources.ApplyResources( this.decimalPlacesGroupBox, "M" );
            this.decimalPlacesGroupBox.Name = "M";
            this.decimalPlacesGroupBox.TabStop = false;
            // 
            // roundLastPlace05CheckBox
            // 
            resources.ApplyResources( this.roundLastPlace05CheckBox, "yf" );
            this.roundLastPlace05CheckBox.Name = "yf";
            this.roundLastPlace05CheckBox.UseVisualStyleBackColor = true;
            // 
            // superscriptLastPlaceCheckBox
            // 
            resources.ApplyResources( this.superscriptLastPlaceCheckBox, "ye" );
            this.superscriptLastPlaceCheckBox.Name = "ye";
            this.superscriptLastPlaceCheckBox.UseVisualStyleBackColor = true;
            // 
            // decimalPlacesComboBox
            // 
            this.decimalPlacesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources( this.decimalPlacesComboBox, "yc" );
            this.decimalPlacesComboBox.Items.AddRange( new object[] {
            resources.GetString( "yc.Items" ),
            resources.GetString( "yc.Items1" ),
            resources.GetString( "yc.Items2" )} );
            this.decimalPlacesComboBox.Name = "yc";
            // 
            // decimalPlacesLabel
            // 
            resources.ApplyResources( this.decimalPlacesLabel, "yd" );
            this.decimalPlacesLabel.Name = "yd";
            // 
            // textDataSelector
            // 
            resources.ApplyResources( this.textDataSelector, "yb" );
            this.textDataSelector.Name = "yb";
            this.textDataSelector.TextPositionControlsEnabled = true;
            // 
            // marginStyleComboEditor
            // 
            this.marginStyleComboEditor.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.marginStyleComboEditor.ImageList = this.imageList;
            this.marginStyleComboEditor.ImageTransparentColor = System.Drawing.Color.Magenta;
            marginAppearance0.Image = 0;
            marginItem0.Appearance = marginAppearance0;
            marginItem0.DataValue = "standard_headary";
            resources.ApplyResources( marginItem0, A.UA.L(41600) );
            marginAppearance1.Image = 1;
            marginItem1.Appearance = marginAppearance1;
            marginItem1.DataValue = "std_ha_b_level";
            resources.ApplyResources( marginItem1, A.UA.L(41629) );
            marginAppearance2.Image = 2;
            marginItem2.Appearance = marginAppearance2;
            marginItem2.DataValue = "std_ha_n_level";
            resources.ApplyResources( marginItem2, A.UA.L(41658) );
            marginAppearance3.Image = 3;
            marginItem3.Appearance = marginAppearance3;
            marginItem3.DataValue = "std_ha_level";
            resources.ApplyResources( marginItem3, A.UA.L(46955) );
            marginAppearance4.Image = 4;
            marginItem4.Appearance = marginAppearance4;
            marginItem4.DataValue = "std_ha_up_lower";
            resources.ApplyResources( marginItem4, A.UA.L(77707) );
            marginAppearance5.Image = 5;
            marginItem5.Appearance = marginAppearance5;
            marginItem5.DataValue = "std_ha_b_n_level";
            resources.ApplyResources( marginItem5, A.UA.L(77767) );
            this.marginStyleComboEditor.Items.AddRange( new Infragistics.Win.ValueListItem[] {
            marginItem0,
            marginItem1,
            marginItem2,
            marginItem3,
            marginItem4,
            marginItem5} );
            resources.ApplyResources( this.marginStyleComboEditor, "ya" );
            this.marginStyleComboEditor.Name = "ya";
            // 
            // useGlobalUnitCheckBox
            // 
            resources.ApplyResources( this.useGlobalUnitCheckBox, "H" );
            this.useGlobalUnitCheckBox.Name = "H";
            // 
            // MeasurePropertyPage
            // 
            this.Controls.Add( this.marginStyleComboEditor );
            this.Controls.Add( this.measureGroupBox );
            this.Name = "MeasurePropertyPage";
            resources.ApplyResources( this, "$this" );
            this.measureGroupBox.ResumeLayout( false );
            this.measureGroupBox.PerformLayout();
            this.unitGroupBox.ResumeLayout( false );
            this.unitGroupBox.PerformLayout();
            this.decimalPlacesGroupBox.ResumeLayout( false );
            this.decimalPlacesGroupBox.PerformLayout();
            ( ( System.ComponentModel.ISupportInitialize ) ( this.marginStyleComboEditor ) ).EndInit();
            ( ( System.ComponentModel.ISupportInitialize ) ( this ) ).EndInit();
            this.ResumeLayout( false );
            this.PerformLayout();

        }
    } // end of class MeasurePropertyPage

    /// <summary>
    /// Holds only static handlers, and the private constructor prevents instances.
    /// </summary>
    public sealed class Measures
    {
        private Measures()
        {
        }

        /// <summary>
        /// Starts a tool only when there is a view, it is a graphic view and it has a document.
        /// Each key test is a separate if, and parentKey must not be null once those checks pass,
        /// since CompareTo is called on it.
        /// </summary>
        public static void OnMeasureHow1Click( IView activeView, string parentKey )
        {
            if( activeView != null )
            {
                if( activeView.IsGraphicView )
                {
                    if( activeView.Document != null )
                    {
                        if ( parentKey.CompareTo( A.UA.L(77893) ) == 0 )
                        {
                            // All tools here use the same resource caption; the numeric argument
                            // is 3 for Single and MultiAuto and 2 for the height and cumulative
                            // types.
                            MeasureTool measureTool = new MeasureTool( activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString( A.UA.L(2025) ), null, 3, MeasureType.Single );
                            activeView.Document.ToolStack.Push( measureTool, true );
                        }

                        if ( parentKey.CompareTo( A.UA.L(77928) ) == 0 )
                        {
                            MeasureTool measureTool = new MeasureTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(A.UA.L(2025)), null, 3, MeasureType.MultiAuto);
                            activeView.Document.ToolStack.Push(measureTool, true);
                        }

                        if (parentKey.CompareTo(A.UA.L(77961)) == 0)
                        {
                            MeasureTool measureTool = new MeasureTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(A.UA.L(2025)), null, 2, MeasureType.Height1);
                            activeView.Document.ToolStack.Push(measureTool, true);
                        }

                        if (parentKey.CompareTo(A.UA.L(77998)) == 0)
                        {
                            MeasureTool measureTool = new MeasureTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(A.UA.L(2025)), null, 2, MeasureType.Height2);
                            activeView.Document.ToolStack.Push(measureTool, true);
                        }
                        if (parentKey.CompareTo(A.UA.L(78035)) == 0)
                        {
                            MeasureTool measureTool = new MeasureTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(A.UA.L(2025)), null, 2, MeasureType.CumulativeAuto);
                            activeView.Document.ToolStack.Push(measureTool, true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Uses the same guards as OnMeasureHow1Click. The first key starts a MeasureTool3D, and
        /// the other two start a MeasureTool with the N-points variants.
        /// </summary>
        public static void OnMeasureHow2Click( IView activeView, string parentKey )
        {
            if( activeView != null )
            {
                if( activeView.IsGraphicView )
                {
                    if( activeView.Document != null )
                    {
                        if ( parentKey.CompareTo( A.UA.L(77893) ) == 0 )
                        {
                            MeasureTool3D measureTool = new MeasureTool3D( activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString( A.UA.L(71230) ), false, false );
                            activeView.Document.ToolStack.Push( measureTool, true );
                        }

                        if (parentKey.CompareTo(A.UA.L(77928)) == 0)
                        {
                            MeasureTool measureTool = new MeasureTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(A.UA.L(71230)), null, 3, MeasureType.MultiNPoints);
                            activeView.Document.ToolStack.Push(measureTool, true);
                        }

                        if (parentKey.CompareTo(A.UA.L(78035)) == 0)
                        {
                            MeasureTool measureTool = new MeasureTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(A.UA.L(71230)), null, 3, MeasureType.CumulativeNPoints);
                            activeView.Document.ToolStack.Push(measureTool, true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Joins the view checks into one condition. Both keys start a MeasureTool3D, differing
        /// only in the two boolean arguments, (false, true) and (true, false).
        /// </summary>
        public static void OnMeasureHow3Click( IView activeView, string parentKey )
        {
            if( activeView != null && activeView.IsGraphicView )
            {
                if( activeView.Document != null )
                {
                    if ( parentKey.CompareTo( A.UA.L(77893) ) == 0 )
                    {
                        MeasureTool3D measureTool = new MeasureTool3D( activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(A.UA.L(2025)), false, true );
                        activeView.Document.ToolStack.Push( measureTool, true );
                    }
					
					if (parentKey.CompareTo(A.UA.L(77928)) == 0)
                    {
                        MeasureTool3D measureTool = new MeasureTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(A.UA.L(2025)), true, false);
                        activeView.Document.ToolStack.Push(measureTool, true);
                    }
                }
            }
        }

        /// <summary>
        /// Opens the dialog of a stored BMeasure property set chosen by Key, where the five keys
        /// map to indices 0, 1, 3, 4 and 5. Comparison uses ==, so a null or unknown Key leaves
        /// measureProps null and returns without a dialog.
        /// </summary>
        public static void OnMeasureRightClick(IView activeView, string Key)
        {
            MeasureProperties measureProps = null;

            if (Key == A.UA.L(77893))
            {
                // The direct cast throws InvalidCastException if the found object is not a
                // MeasureProperties; a null result passes through and is handled below.
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 0);
            }
            else if (Key == A.UA.L(77928))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 1);
            }
            else if (Key == A.UA.L(78078))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 3);
            }
            else if (Key == A.UA.L(78115))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 4);
            }
            else if (Key == A.UA.L(78035))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 5);
            }

            if (measureProps == null)
            {
                return;
            }

            DialogResult result = measureProps.ShowDialog();
        }

        /// <summary>
        /// Uses the same key-to-index mapping as OnMeasureRightClick, keyed by parentKey.
        /// </summary>
        public static void OnMeasureHow1RightClick(IView activeView, string parentKey)
        {
            MeasureProperties measureProps = null;

            if (parentKey == A.UA.L(77893))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 0);
            }
            else if (parentKey == A.UA.L(77928))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 1);
            }
            else if (parentKey == A.UA.L(78078))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 3);
            }
            else if (parentKey == A.UA.L(78115))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 4);
            }
            else if (parentKey == A.UA.L(78035))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 5);
            }
 
            if (measureProps == null)
            {
                return;
            }

            DialogResult result = measureProps.ShowDialog();
        }

        /// <summary>
        /// Handles only three of those keys, indices 0, 1 and 5, and any other parentKey returns
        /// without a dialog.
        /// </summary>
        public static void OnMeasureHow2RightClick(IView activeView, string parentKey)
        {
            MeasureProperties measureProps = null;
            if (parentKey == A.UA.L(77893))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 0);
            }
            else if (parentKey == A.UA.L(77928))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 1);
            }
            else if (parentKey == A.UA.L(78035))
            {
                measureProps = (MeasureProperties)Application.BaseProps.FindBaseProperties(typeof(BMeasure), 5);
            }

            if (measureProps == null)
            {
                return;
            }

            DialogResult result = measureProps.ShowDialog();
        }

        public static void OnMeasureHow3RightClick(IView activeView, string parentKey)
        {
        }
    }
}
