/*
 * Lets the user place a color bar on the 2D view of a plot. ToolColorBar builds a preview
 * rectangle from the color bar defaults, and CursorColorBar3D draws that rectangle at the cursor
 * in 2D views. On the finishing point, the tool creates the element, attaches it as a child of the
 * foil's plot element and inserts it into the document. ColorBar3DProperties carries the bar's
 * width, height and label settings, copies them when cloned and stores them through ISerializable
 * under fixed keys. ColorBar3DPage moves these values between its numeric editors and a
 * ColorBar3DProperties object in either direction. The tool keeps its own clone of the registered
 * defaults and gives each new element a further clone.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.Serialization;

using System.Windows.Forms;
using System.Drawing;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.CyMath.Geo2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Elements;


namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.ColorBar
{
	//##############################################################################################
    //##  ColorBar3DPage, User- Interface Page
    //##############################################################################################

    public class ColorBar3DPage : CyUserDialogPage
    {
        #region initializeComponents

        /// <summary>
        /// Container for designer components; Dispose releases it when it is not null.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private Brivelin.CyGUI.Controls.NumericEditor numEditWidth;
        private Infragistics.Win.Misc.UltraLabel lblWidth;
        private Infragistics.Win.Misc.UltraLabel ultraLabel9;
        private Brivelin.CyGUI.Controls.NumericEditor numEditIsoTextHeight;
        private Infragistics.Win.Misc.UltraLabel ultraLabel12;
        private Brivelin.CyGUI.Controls.NumericEditor numEditStep;
        private Infragistics.Win.Misc.UltraLabel ultraLabel8;
        private Brivelin.CyGUI.Controls.NumericEditor numEditHeight;
        private Infragistics.Win.Misc.UltraLabel lblIsoTextStepKelvin;
        private Infragistics.Win.Misc.UltraGroupBox ugpGeometry;
        private Infragistics.Win.Misc.UltraGroupBox ugbLegend;
        private Infragistics.Win.Misc.UltraGroupBox ugpTicks;
        private Brivelin.CyGUI.Controls.NumericEditor numEdTextCntStepFlow;
        private Infragistics.Win.Misc.UltraLabel lblCntStep;
        private Infragistics.Win.Misc.UltraGroupBox ugbLabel;
        /// <summary>
        /// Builds two group boxes. Geometry holds width and height. Legend holds text height plus
        /// nested Label and Ticks boxes. Designer Name strings differ from several field names, so
        /// any lookup by Name must use the strings set here. Width, height and text height allow
        /// three decimals up to 500. The label step allows two decimals up to 1000. The tick count
        /// has no decimals and a maximum of 20.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            this.numEditWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this.lblWidth = new Infragistics.Win.Misc.UltraLabel();
            this.ugpGeometry = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel12 = new Infragistics.Win.Misc.UltraLabel();
            this.numEditHeight = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel9 = new Infragistics.Win.Misc.UltraLabel();
            this.numEditIsoTextHeight = new Brivelin.CyGUI.Controls.NumericEditor();
            this.numEditStep = new Brivelin.CyGUI.Controls.NumericEditor();
            this.lblIsoTextStepKelvin = new Infragistics.Win.Misc.UltraLabel();
            this.ugbLegend = new Infragistics.Win.Misc.UltraGroupBox();
            this.ugpTicks = new Infragistics.Win.Misc.UltraGroupBox();
            this.numEdTextCntStepFlow = new Brivelin.CyGUI.Controls.NumericEditor();
            this.lblCntStep = new Infragistics.Win.Misc.UltraLabel();
            this.ugbLabel = new Infragistics.Win.Misc.UltraGroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.numEditWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ugpGeometry)).BeginInit();
            this.ugpGeometry.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEditHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ugbLegend)).BeginInit();
            this.ugbLegend.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEditIsoTextHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numEditStep)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ugpTicks)).BeginInit();
            this.ugpTicks.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEdTextCntStepFlow)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ugbLabel)).BeginInit();
            this.ugbLabel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // numEditWidth
            // 
            this.numEditWidth.BackColor = System.Drawing.Color.Transparent;
            this.numEditWidth.DecimalPlaces = 3;
            this.numEditWidth.LabelWidth = 50;
            this.numEditWidth.Location = new System.Drawing.Point(135, 20);
            this.numEditWidth.MaxValue = 500;
            this.numEditWidth.Name = "numEditIsoLegWidth";
            this.numEditWidth.Size = new System.Drawing.Size(118, 21);
            this.numEditWidth.TabIndex = 20;
            this.numEditWidth.Value = 1;
            this.numEditWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Metric;
            // 
            // lblWidth
            // 
            appearance1.TextVAlignAsString = "Middle";
            this.lblWidth.Appearance = appearance1;
            this.lblWidth.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lblWidth.Location = new System.Drawing.Point(11, 19);
            this.lblWidth.Name = "lblIsoLegWidth";
            this.lblWidth.Size = new System.Drawing.Size(112, 23);
            this.lblWidth.TabIndex = 19;
            this.lblWidth.Text = "Width (width)";
            // 
            // ugpGeometry
            // 
            this.ugpGeometry.Controls.Add(this.ultraLabel12);
            this.ugpGeometry.Controls.Add(this.numEditHeight);
            this.ugpGeometry.Controls.Add(this.lblWidth);
            this.ugpGeometry.Controls.Add(this.numEditWidth);
            this.ugpGeometry.Location = new System.Drawing.Point(7, 1);
            this.ugpGeometry.Name = "ugpGeometry";
            this.ugpGeometry.Size = new System.Drawing.Size(261, 82);
            this.ugpGeometry.TabIndex = 19;
            this.ugpGeometry.Text = "Geometry";
            // 
            // ultraLabel12
            // 
            appearance2.TextVAlignAsString = "Middle";
            this.ultraLabel12.Appearance = appearance2;
            this.ultraLabel12.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.ultraLabel12.Location = new System.Drawing.Point(11, 48);
            this.ultraLabel12.Name = "ultraLabel9";
            this.ultraLabel12.Size = new System.Drawing.Size(112, 23);
            this.ultraLabel12.TabIndex = 21;
            this.ultraLabel12.Text = "Height (height)";
            // 
            // numEditHeight
            // 
            this.numEditHeight.BackColor = System.Drawing.Color.Transparent;
            this.numEditHeight.DecimalPlaces = 3;
            this.numEditHeight.LabelWidth = 50;
            this.numEditHeight.Location = new System.Drawing.Point(135, 49);
            this.numEditHeight.MaxValue = 500;
            this.numEditHeight.Name = "numEditIsoLegHeightSingle";
            this.numEditHeight.Size = new System.Drawing.Size(118, 21);
            this.numEditHeight.TabIndex = 22;
            this.numEditHeight.Value = 1;
            this.numEditHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Metric;
            // 
            // ultraLabel8
            // 
            appearance3.BackColor = System.Drawing.Color.Transparent;
            appearance3.TextVAlignAsString = "Middle";
            this.ultraLabel8.Appearance = appearance3;
            this.ultraLabel8.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.ultraLabel8.Location = new System.Drawing.Point(11, 20);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(112, 20);
            this.ultraLabel8.TabIndex = 22;
            this.ultraLabel8.Text = "Textheight (txth)";
            // 
            // numEditIsoTextHeight
            // 
            this.numEditIsoTextHeight.BackColor = System.Drawing.Color.Transparent;
            this.numEditIsoTextHeight.DecimalPlaces = 3;
            this.numEditIsoTextHeight.LabelWidth = 50;
            this.numEditIsoTextHeight.Location = new System.Drawing.Point(135, 18);
            this.numEditIsoTextHeight.MaxValue = 500;
            this.numEditIsoTextHeight.Name = "numEditIsoTextHeight";
            this.numEditIsoTextHeight.Size = new System.Drawing.Size(118, 21);
            this.numEditIsoTextHeight.TabIndex = 23;
            this.numEditIsoTextHeight.Value = 1;
            this.numEditIsoTextHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Metric;
            // 
            // ultraLabel9
            // 
            appearance4.TextVAlignAsString = "Middle";
            this.ultraLabel9.Appearance = appearance4;
            this.ultraLabel9.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.ultraLabel9.Location = new System.Drawing.Point(199, 18);
            this.ultraLabel9.Name = "ultraLabel9";
            this.ultraLabel9.Size = new System.Drawing.Size(28, 23);
            this.ultraLabel9.TabIndex = 25;
            this.ultraLabel9.Text = "in m";
            // 
            // numEditStep
            // 
            this.numEditStep.BackColor = System.Drawing.Color.Transparent;
            this.numEditStep.DecimalPlaces = 2;
            this.numEditStep.LabelWidth = 40;
            this.numEditStep.Location = new System.Drawing.Point(129, 19);
            this.numEditStep.MaxValue = 1000;
            this.numEditStep.Name = "numEditIsoTextStepKelvin";
            this.numEditStep.Size = new System.Drawing.Size(64, 21);
            this.numEditStep.TabIndex = 26;
            this.numEditStep.Value = 1;
            // 
            // lblIsoTextStepKelvin
            // 
            appearance5.TextVAlignAsString = "Middle";
            this.lblIsoTextStepKelvin.Appearance = appearance5;
            this.lblIsoTextStepKelvin.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lblIsoTextStepKelvin.Location = new System.Drawing.Point(16, 20);
            this.lblIsoTextStepKelvin.Name = "lblIsoTextStepKelvin";
            this.lblIsoTextStepKelvin.Size = new System.Drawing.Size(102, 21);
            this.lblIsoTextStepKelvin.TabIndex = 24;
            this.lblIsoTextStepKelvin.Text = "Labelstep (lsteph)";
            // 
            // ugbLegend
            // 
            this.ugbLegend.Controls.Add(this.ugpTicks);
            this.ugbLegend.Controls.Add(this.ugbLabel);
            this.ugbLegend.Controls.Add(this.ultraLabel8);
            this.ugbLegend.Controls.Add(this.numEditIsoTextHeight);
            this.ugbLegend.Location = new System.Drawing.Point(7, 89);
            this.ugbLegend.Name = "ugbLegend";
            this.ugbLegend.Size = new System.Drawing.Size(261, 163);
            this.ugbLegend.TabIndex = 23;
            this.ugbLegend.Text = "Legend";
            // 
            // ugpTicks
            // 
            this.ugpTicks.Controls.Add(this.numEdTextCntStepFlow);
            this.ugpTicks.Controls.Add(this.lblCntStep);
            this.ugpTicks.Location = new System.Drawing.Point(6, 103);
            this.ugpTicks.Name = "ugpTicks";
            this.ugpTicks.Size = new System.Drawing.Size(247, 54);
            this.ugpTicks.TabIndex = 28;
            this.ugpTicks.Text = "Ticks";
            // 
            // numEdTextCntStepFlow
            // 
            this.numEdTextCntStepFlow.BackColor = System.Drawing.Color.Transparent;
            this.numEdTextCntStepFlow.DecimalPlaces = 0;
            this.numEdTextCntStepFlow.LabelWidth = 40;
            this.numEdTextCntStepFlow.Location = new System.Drawing.Point(129, 19);
            this.numEdTextCntStepFlow.MaxValue = 20;
            this.numEdTextCntStepFlow.Name = "numEdIsoTextCntStepFlow";
            this.numEdTextCntStepFlow.Size = new System.Drawing.Size(64, 21);
            this.numEdTextCntStepFlow.TabIndex = 26;
            this.numEdTextCntStepFlow.Value = 1;
            // 
            // lblCntStep
            // 
            appearance6.TextVAlignAsString = "Middle";
            this.lblCntStep.Appearance = appearance6;
            this.lblCntStep.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lblCntStep.Location = new System.Drawing.Point(15, 19);
            this.lblCntStep.Name = "lblIsoTextCntStepFlow";
            this.lblCntStep.Size = new System.Drawing.Size(102, 21);
            this.lblCntStep.TabIndex = 24;
            this.lblCntStep.Text = "Max. Ticks";
            // 
            // ugbLabel
            // 
            this.ugbLabel.Controls.Add(this.numEditStep);
            this.ugbLabel.Controls.Add(this.lblIsoTextStepKelvin);
            this.ugbLabel.Controls.Add(this.ultraLabel9);
            this.ugbLabel.Location = new System.Drawing.Point(6, 46);
            this.ugbLabel.Name = "ugbLabel";
            this.ugbLabel.Size = new System.Drawing.Size(247, 51);
            this.ugbLabel.TabIndex = 27;
            this.ugbLabel.Text = "Label";
            // 
            // ColorBar3D
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ugbLegend);
            this.Controls.Add(this.ugpGeometry);
            this.Name = "GeneralLabelPage";
            this.Size = new System.Drawing.Size(274, 262);
            ((System.ComponentModel.ISupportInitialize)(this.numEditWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ugpGeometry)).EndInit();
            this.ugpGeometry.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numEditHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ugbLegend)).EndInit();
            this.ugbLegend.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numEditIsoTextHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numEditStep)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ugpTicks)).EndInit();
            this.ugpTicks.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numEdTextCntStepFlow)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ugbLabel)).EndInit();
            this.ugbLabel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// The flag gives the direction. With false, property values are loaded into the editors
        /// and the method returns NoActionRequired. With true, editor values are written back to
        /// the properties and it returns ActionRequired.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
	        try
	        {
		        // A call that arrives while a transfer is in progress is ignored, so editor and
		        // property values are not pushed back and forth mid-update.
		        if (this.updatingDialogData == true)
		        {
			        return UpdateDialogDataResult.NoUpdate;
		        }

		        // Page data of any other type, or none, is reported as Error and left untouched.
		        ColorBar3DProperties props = base.Data as ColorBar3DProperties;
		        if (props == null)
			        return UpdateDialogDataResult.Error;

                UpdateDialogDataResult result = UpdateDialogDataResult.NoUpdate;

                this.updatingDialogData = true;
                if (updateDialogData == false)
                {
                    numEditWidth.Value = props.Width;
                    numEditHeight.Value = props.Height;
                    numEditIsoTextHeight.Value = props.TextHeight;
                    numEditStep.Value = props.TextStepKelvin;
                    // The editor works in doubles, so the integer tick count is widened for
                    // display.
                    numEdTextCntStepFlow.Value = (double)props.TextCntStepFlow;
		 
                    result = UpdateDialogDataResult.NoActionRequired;
                }
                else
                {
                    props.Width = numEditWidth.Value;
                    props.Height = numEditHeight.Value;
                    props.TextHeight = numEditIsoTextHeight.Value;
                    props.TextStepKelvin = numEditStep.Value;
                    // A tiny amount is added before truncating, so an editor value such as
                    // 7.9999999 becomes 8 rather than 7, while a clean 3.0 still gives 3.
                    props.TextCntStepFlow = (int)(numEdTextCntStepFlow.Value + 0.000001);


                    result = UpdateDialogDataResult.ActionRequired;
                }
                this.updatingDialogData = false;
                return result;
	        }
	        catch (Exception ex)
	        {
		        // Only the stack trace is logged, and NoUpdate tells the caller nothing changed.
		        Logging.Log(this, ex.StackTrace, LoggingType.Error);
		        return UpdateDialogDataResult.NoUpdate;
	        }
        }

        protected override void Dispose( bool disposing )
        {
	        // Designer components are released only on an explicit dispose, not from the finalizer
	        // path.
	        if(disposing && (components != null))
	        {
		        components.Dispose();
	        }
	        base.Dispose(disposing);
        }
    }

    //######################################################################################
    //##   ColorBar3DProperties
    //######################################################################################
    [Serializable]
    public class ColorBar3DProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// The five own fields keep their declared defaults; only the base part depends on the
        /// arguments.
        /// </summary>
        public ColorBar3DProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
            
        }
        /// <summary>
        /// The base constructor copies the base part, then CopyTo copies width, height and the
        /// three label fields from the source.
        /// </summary>
        public ColorBar3DProperties(ColorBar3DProperties source)
            : base(source)
        {
            source.CopyTo(this);
        }

        //##################################################################################
        //
        //  IO - Section
        //
        //##################################################################################
        #region Constructor_IO
        // Constructor
        //------------
        protected ColorBar3DProperties(SerializationInfo info, StreamingContext context)
            : base (info, context)
        {

            // Changing properties type, this must(!!!) be compatible!
            try
            {
                // Each group is read in its own try. If the width/height entries are missing, the
                // label fields still load. A failed read keeps the default of every field not yet
                // assigned, for example width read but height missing leaves height at 1.0.
                this.width = (double)info.GetValue("width",           typeof(double));
                this.height = (double)info.GetValue("height",          typeof(double));
            }
            catch
            { 
            }


            try
            {
                // A stream without the label entries keeps textHeight 0.05, textStepKelvin 2.5 and
                // textCntStepFlow 8, unless an earlier read in this block already succeeded.
                this.textHeight = (double)info.GetValue("textHeight", typeof(double));
                this.textStepKelvin = (double)info.GetValue("textStepKelvin", typeof(double));
                this.textCntStepFlow = (int)info.GetValue("textCntStepFlow", typeof(int));
            }
            catch
            {
            }

        }
        // Save object:
        // ------------
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The key names written here must match the ones read by the serialization
            // constructor, or saved values fall back to defaults on load.
            base.GetObjectData(info, context);


            info.AddValue("width",          width);
            info.AddValue("height",             height);
            info.AddValue("textHeight",     textHeight);
            info.AddValue("textStepKelvin", textStepKelvin);
            info.AddValue("textCntStepFlow", textCntStepFlow);
        }
        //
        #endregion
        //
        //##################################################################################
        #region IO - Properties
        public double Width
        {
            // None of these setters checks ranges; the dialog editors are where values are capped.
            get { return width; }
            set { width = value; }
        }
        public double Height
        {
            get { return height; }
            set { height = value; }
        }
        //##########
        public double TextHeight
        {
            get { return textHeight; }
            set { textHeight = value; }
        }
        public double TextStepKelvin
        {
            get { return textStepKelvin; }
            set { textStepKelvin = value; }
        }
        /// <summary>
        /// Stored as an integer; the dialog rounds its double editor value into it.
        /// </summary>
        public int TextCntStepFlow
        {
            get { return textCntStepFlow; }
            set { textCntStepFlow = value; }
        }
        //
        #endregion
        #region Variables Declaration
        // Attributes
        // ----------

        double width = 0.05;
        /// <summary>
        /// Defaults: the bar is 0.05 wide and 1.0 high unless the tool adopts the plot height.
        /// </summary>
        double height = 1.0;
        /////////////
        private double textHeight = 0.05;
        private double textStepKelvin = 2.5;
        /// <summary>
        /// Default tick count, matching the range 0 to 20 offered by the dialog editor.
        /// </summary>
        private int textCntStepFlow = 8;
        #endregion
        #region Clone
        //
        // Clone
        //------

        public override object Clone()
        {
            // Goes through the copy constructor, so base and own fields are both copied into a new
            // instance.
            return new ColorBar3DProperties(this);
        }

        /// <summary>
        /// Copies only the fields declared in this class; the base part is handled by the base
        /// constructor or base.CopyValuesTo.
        /// </summary>
        private void CopyTo(ColorBar3DProperties destination)
        {
            destination.height = this.height;
            destination.width = this.width;
            destination.textHeight = this.textHeight;

            destination.textStepKelvin = this.textStepKelvin;
            destination.textCntStepFlow = this.textCntStepFlow;

        }

        private static void CopyTo(ColorBar3DProperties source, ColorBar3DProperties destination)
        {
        }

        /// <summary>
        /// Copies the data of this object to the specified destination.
        /// </summary>
        /// <param name="destination">The destination.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            // A null destination or a destination of another type throws. Copying onto itself
            // returns at once. Otherwise base values are copied before the five own fields.
            if (destination == null)
                throw new CyUtil.BaseArgumentNullException(Resources.Destination);

            // No copying needed, when destination is the same as this object
            if (destination == this)
                return;

            ColorBar3DProperties destinationAs = destination as ColorBar3DProperties;
            if (destinationAs == null)
                throw new CyUtil.BaseArgumentException(Resources.ExpectedBaseTypeArgumentOfType, Resources.Destination);

            base.CopyValuesTo(destination);
            CopyTo(destinationAs);

        }
   
        /// <summary>
        /// A failure while the base restores references is logged and not rethrown, so loading
        /// continues.
        /// </summary>
        public override void OnReconstructReferences()
        {
            try
            {
                base.OnReconstructReferences();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Raises the adding and added events with the same arguments. It adds no page itself and
        /// always reports success.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
            this.FireAddingDialogPages(eventArgs);
            this.FireAddedDialogPages(eventArgs);

            return true;
        }

        /// <summary>
        /// Reads nothing from the configuration; it reports success only when a category is
        /// supplied.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
	        try
	        {
		        bool result = false;
		        if (eventArgs.ConfigCategory != null)
		        {
                    result = true;
		        }
		        return result;
	        }
	        catch (Exception ex)
	        {
		        Logging.Log(this, ex.StackTrace, LoggingType.Error);
		        return false;
	        }
        }

   

        /// <summary>
        /// Writes nothing and always returns false, even when a category is present.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
	        try
	        {
                CyUtil.Configuration.CyConfigCategory cat = eventArgs.ConfigCategory;
		        return false;
	        }
	        catch (Exception ex)
	        {
		        Logging.Log(this, ex.StackTrace, LoggingType.Error);
		        return false;
	        }
        }

        #endregion
    }

    //#####################################################################################
    //##    CursorColorBar3D
    //#####################################################################################

    public class CursorColorBar3D : CyCore.Cursors.Cursor
    {
        public CursorColorBar3D(Tool tool)
            : base(tool)
        {

        }

        /// <summary>
        /// Outlines only in 2D view maps. The line list is cleared on every call so only the
        /// current outline is shown.
        /// </summary>
        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            if (viewMap is ViewMap2D == false)
                return;

            Point dcPt = ((IViewMap)viewMap).WCtoDC(point);
            this.Lines3DClear();

            ToolColorBar tool = this.Tool as ToolColorBar;

            if (tool != null)
            {
                // The preview is a new polygon built from the tool's rectangle and moved to the
                // cursor point, which keeps the tool's own rectangle in place.
                Poly3 poly = new Poly3(tool.Rect);
                poly.Translate(point.x, point.y, point.z);
                this.Lines3DAddPoly(poly);
            }
            // The outline already sits at the point, so the base draws it with a zero offset.
            base.Draw(graphics, viewMap, Vector3.zeroVector);
        }

        /// <summary>
        /// Nothing is drawn in 3D views.
        /// </summary>
        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {
        }
    }

    //#########################################################################################################
    //##   ToolColorBar
    //#########################################################################################################
    public class ToolColorBar : ToolOnePoint
    {
        /// <summary>
        /// The tool's own clone of the defaults; it is cloned again for every element created.
        /// </summary>
        private ColorBar3DProperties props;
        /// <summary>
        /// Box of a temporary element in the view's transformed coordinates, used as the preview
        /// outline.
        /// </summary>
        private Poly3 rect;

        public ToolColorBar(Plot2DElement det, IView view, string undoText, Tool.ExclusiveMode exclusiveMode)
            :base (view.Document, view.ActiveFoil, undoText, null, exclusiveMode)
        {
            // Points may be taken off the working plane.
            this.restrictToWorkingPlane = false;

            // Uses a clone of the registered defaults when they exist, otherwise a fresh default
            // set.
            this.props = CyCore.Application.BaseProps.FindBaseProperties(typeof(ColorBar3DElement), 0, typeof(ColorBar3DProperties)) as ColorBar3DProperties;
            if (this.props == null)
            {
                this.props = new ColorBar3DProperties(typeof(ColorBar3DProperties), 0);
            }
            else
            {
                this.props = this.props.Clone() as ColorBar3DProperties;
            }
            if (det != null)
            {
                try
                {
                    if (det.OwnPlot != null)
                    {
                        // Plot heights above 0.01 replace the default height, for example sizeY
                        // 2.4 gives Height 2.4, while 0.005 keeps 1.0. Errors reading the plot are
                        // swallowed.
                        if (det.OwnPlot.sizeY > 0.01)
                            this.props.Height = det.OwnPlot.sizeY;
                    }
                }
                catch { }
            }

            // Built only to obtain toggle offsets and the box outline; this element is not
            // inserted.
            ColorBar3DElement cbe = new ColorBar3DElement(this.Document, props);

                IToggleOffsetProvider toggleOffsetProvider = cbe;
                if (toggleOffsetProvider != null)
                {
                    // Registers the element's reference offsets for insert, move and copy, so the
                    // user can toggle which point the cursor holds.
                    bool rslt = toggleOffsetProvider.AddToggleOffsets(this.toggleOffsets, Modifications.Insert | Modifications.Move | Modifications.Copy);
                }
            // Closing the polygon makes the preview outline draw as a complete rectangle.
            this.rect = cbe.GetBoxPoly3();
            this.rect.Closed = true;

            ViewMan2D man = view.ViewMap.ViewMan as ViewMan2D;
            if (man != null)
            {
                // Rectangle and offsets are taken into view space here; CreateColorBar3D applies
                // the inverse to get back to model coordinates.
                rect.Transform(man.Transform);

                System.Collections.Generic.IEnumerator<Vector3> vec3E = this.ToggleOffsets.GetEnumerator();
                while (vec3E.MoveNext())
                {
                    vec3E.Current.Transform(man.Transform);
                }
            }
            this.cursor = new CursorColorBar3D(this);
        }

        /// <summary>
        /// Read by CursorColorBar3D on every draw.
        /// </summary>
        public Poly3 Rect
        {
            get
            {
                return this.rect;
            }
        }

        #region Cursors, IO
        /// <summary>
        /// Empty hook, called when the cursor is replaced in the current view map.
        /// </summary>
        protected virtual void UpdateCursor()
        {
        }

        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            base.ModifyCursorOnReplace(viewMap);

            // Cursor changes in other view maps are ignored.
            if (viewMap != this.currentViewMap)
                return;
            this.UpdateCursor();
        }

        public override void ToggleInputMode()
        {
            base.ToggleInputMode();
        }
        private void CreateColorBar3D(Vector3 point)
        {
            try
            {
                // Decides later whether the element is inserted only for the starting view or into
                // the foil.
                bool viewSpec = false;
                ViewMan2D man = (this.startViewMap.ViewMan as ViewMan2D);
                if (man != null)
                    viewSpec = man.PrefersViewSpecific;

                CyCore.BFoil foil = this.startViewMap.ViewFoil;

                // Only one color bar per foil is allowed. An existing one triggers a message, and
                // nothing is created.
                ColorBar3DElement oldElement = ColorBar3DElement.Find(foil);
                if (oldElement != null)
                {
                    DialogResult result = MessageBox.Show(ResourceHelper.GetString(CoreResID.Msg_OnlyOneElementAllowed), oldElement.GetTypeName(TypeNameCase.Singular));
                    return;
                }

                // A color bar needs a plot element on the foil; without one, or without its
                // properties, nothing happens.
                Plot2DElement plot2DElement = Plot2DElement.GetPlotData2DFromList(foil.BaseObjectList);
                if (plot2DElement == null || plot2DElement.Plot2DProps == null)
                    return;

                // The plot is switched to draw its color bar, so the new element is shown.
                if (plot2DElement.Plot2DProps.DrawColorBar == false)
                    plot2DElement.Plot2DProps.DrawColorBar = true;

                // The clicked point plus the active toggle offset, still in view space.
                Vector3 offsetPoint = point + this.ToggleOffset;
                ViewMan2D man2D = this.startViewMap.ViewMan as ViewMan2D;
                if (man2D != null)
                {
                    // Undoes the view transform applied to the offsets in the constructor. With an
                    // identity transform, the position is simply the point plus the offset.
                    CyMath.Matrix4 matrix = man2D.Transform.Inverse();
                    offsetPoint.Transform(matrix);
                }
                // Each element gets its own clone, so the tool's properties stay shared with no
                // element.
                ColorBar3DElement el = new ColorBar3DElement(this.document, this.props.Clone() as ColorBar3DProperties);
                // The element is placed by translation only; no rotation or scale is set.
                el.Transformation.Matrix.InitTranslated(offsetPoint.x, offsetPoint.y, offsetPoint.z);

                // Attached as a child of the plot before it is inserted into the document.
                int elementIndex = plot2DElement.AddChildElement(el, false);

                // Makes color bar elements visible in the view, so the new one appears.
                if (man != null)
                    man.ViewVisibilities.SetBaseObjectTypeVisible(typeof(ColorBar3DElement));

                // Insertion is limited to the starting view when the view manager prefers
                // view-specific elements; otherwise the element goes on the tool's foil. Both
                // record undoText for undo.
                if (viewSpec)
                    this.document.InsertExclusively(el, this.startViewMap, this.undoText);
                else
                    this.document.Insert(el, this.foil, this.undoText);

                // Refreshes the control form after the element is added.
                PsiTherm3D.UpdatePsiTherm3DCtrlForm();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// On a finished input, the element is created and Continue is returned instead of
        /// InputFinished, so the tool keeps accepting points.
        /// </summary>
        protected override Result TransferPoint(Vector3 point)
        {
            Result result = base.TransferPoint(point);
            if (result == Result.InputFinished)
            {

                this.CreateColorBar3D(point);
                return Result.Continue;
            }
            return result;
        }

        /// <summary>
        /// Returns a new, uninserted ColorBar3DElement for doc. It is built from a clone of the
        /// registered defaults, or from fresh defaults when none are registered. Any exception
        /// yields null.
        /// </summary>
        internal static ColorBar3DElement Find(CyCore.Document doc, CyCore.BFoil foil)
        {
            try
            {
                ColorBar3DProperties props = CyCore.Application.BaseProps.FindBaseProperties(
                    typeof(ColorBar3DElement), 0, typeof(ColorBar3DProperties)) as ColorBar3DProperties;
        	    if (props == null)
        		    props = new ColorBar3DProperties(typeof(ColorBar3DProperties), 0);
                else
                    props = props.Clone() as ColorBar3DProperties;

                PsiDetail3DElement p3D = PsiDetail3DElement.Find(foil);
                return  new  ColorBar3DElement(doc, props);
            }
            catch { return null; }
        }
        #endregion IO

    }
}
