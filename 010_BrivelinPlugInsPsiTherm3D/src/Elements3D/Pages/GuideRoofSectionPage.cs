/*
 * Edits one section of a guide roof in a dialog page: the pitch, height and projection of the
 * section's first crease. The section is chosen by the index given at construction, or is the
 * default section when the roof has no sections. Reading fills the three numeric editors; writing
 * stores their values into the crease and then rebuilds the section's creases through
 * InitCreasesOfSection, SetParents and CalcCreases, in that order.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using Brivelin.PlugIns.PsiTherm3D.Forms;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Pages
{
    /// <summary>
    /// User Dialog Page to define properties of an create a guide roof
    /// </summary>
    public partial class GuideRoofSectionPage : CyUserDialogPage
    {
        /// <summary>
        /// Index into props.RoofSections; it must be below the section count whenever the roof has
        /// sections, and it stays 0 with the parameterless constructor.
        /// </summary>
        private int _sectionIndex = 0;

        private IContainer components;
        private Label label1;
        private NumericEditor numProjection;
        private NumericEditor numHeight;
        private NumericEditor numPitch;
        private Label label2;
        private Label label3;

        #region <<< Constructors ... >>>

        public GuideRoofSectionPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="GuideRoofSectionPage"/> class.
        /// </summary>
        /// <param name="sectionIndex">the index of the section</param>
        public GuideRoofSectionPage(int sectionIndex)
            : this()
        {
            _sectionIndex = sectionIndex;
        }

        #endregion

        #region <<< Overrides ... >>>

        /// <summary>
        /// Updates the values between the CyDialogPage and the specified data object.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // Re-entry guard; the flag is reset on every return path, including the Error return.
            if (updatingDialogData)
                return UpdateDialogDataResult.Unchanged;

            updatingDialogData = true;

            GuideRoofProperties props = Data as GuideRoofProperties;
            if (props == null)
            {
                updatingDialogData = false;
                return UpdateDialogDataResult.Error;
            }

            UpdateDialogDataResult result;

            // Get the section of this page
            RoofSection xSection = null;
            // An empty section list falls back to DefaultSection, so the page works before any
            // section exists, and _sectionIndex is then ignored.
            if (props.RoofSections.Count < 1)
            {
                xSection = props.DefaultSection;
            }
            else
            {
                xSection = props.RoofSections[_sectionIndex];
            }

            // we'll just use the position 1 for this page
            int ind = 0;

            // Only crease 0 is read or written, so the other creases of the section keep their
            // values.
            if (!updateDialogData)
            {
                // External -> UI // save the first "eaves overhang" value in the fine control
                numPitch.Value = xSection.RoofCreases[ind].Pitch;
                numHeight.Value = xSection.RoofCreases[ind].Height;
                numProjection.Value = xSection.RoofCreases[ind].Projection;

                result = UpdateDialogDataResult.Success;
            }
            else
            {
                // UI -> External // save the first "eaves overhang" value in the fine control
                xSection.RoofCreases[ind].Pitch = numPitch.Value;
                xSection.RoofCreases[ind].Height = numHeight.Value;
                xSection.RoofCreases[ind].Projection = numProjection.Value;
                // After the crease values change, the section's creases are initialized, given
                // their parents and recalculated, in this order.
                xSection.InitCreasesOfSection();
                xSection.SetParents();
                xSection.CalcCreases();

                result = UpdateDialogDataResult.External;
            }

            updatingDialogData = false;
            return result;
        }


        /// <summary>
        ///Releases the unmanaged resources used by the <see cref="GuideRoofSectionPage"/> and its
        ///optionally releases the managed resources. 
        /// </summary>
        /// <param name="disposing">True to release both managed and unmanaged resources; false to
        ///release only unmanaged resources.</param>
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

        #region <<< Component Designer generated code ... >>>

        /// <summary>
        /// Each editor accepts values from -1000 to 1000; pitch is an angle and is not rounded,
        /// while height and projection are lengths.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(GuideRoofSectionPage));
            label1 = new Label();
            numProjection = new NumericEditor();
            numHeight = new NumericEditor();
            numPitch = new NumericEditor();
            label2 = new Label();
            label3 = new Label();
            ((ISupportInitialize)(numProjection)).BeginInit();
            ((ISupportInitialize)(numHeight)).BeginInit();
            ((ISupportInitialize)(numPitch)).BeginInit();
            ((ISupportInitialize)(this)).BeginInit();
            SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(label1, "label1");
            label1.Name = "label1";
            // 
            // numProjection
            // 
            numProjection.BackColor = Color.Transparent;
            numProjection.DecimalPlaces = -4;
            numProjection.LabelWidth = 40;
            resources.ApplyResources(numProjection, "numProjection");
            numProjection.MaxValue = 1000D;
            numProjection.MinValue = -1000D;
            numProjection.Name = "numProjection";
            numProjection.Value = 1D;
            numProjection.ValueType = NumericValueType.Length;
            // 
            // numHeight
            // 
            numHeight.BackColor = Color.Transparent;
            numHeight.DecimalPlaces = -4;
            numHeight.LabelWidth = 40;
            resources.ApplyResources(numHeight, "numHeight");
            numHeight.MaxValue = 1000D;
            numHeight.MinValue = -1000D;
            numHeight.Name = "numHeight";
            numHeight.Value = 1D;
            numHeight.ValueType = NumericValueType.Length;
            // 
            // numPitch
            // 
            numPitch.BackColor = Color.Transparent;
            numPitch.DecimalPlaces = -4;
            numPitch.LabelWidth = 40;
            resources.ApplyResources(numPitch, "numPitch");
            numPitch.MaxValue = 1000D;
            numPitch.MinValue = -1000D;
            numPitch.Name = "numPitch";
            numPitch.RoundValue = false;
            numPitch.Value = 1D;
            numPitch.ValueType = NumericValueType.Angle;
            // 
            // label2
            // 
            resources.ApplyResources(label2, "label2");
            label2.Name = "label2";
            // 
            // label3
            // 
            resources.ApplyResources(label3, "label3");
            label3.Name = "label3";
            // 
            // GuideRoofSectionPage
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(label1);
            Controls.Add(numProjection);
            Controls.Add(numHeight);
            Controls.Add(numPitch);
            Controls.Add(label2);
            Controls.Add(label3);
            Name = "GuideRoofSectionPage";
            ((ISupportInitialize)(numProjection)).EndInit();
            ((ISupportInitialize)(numHeight)).EndInit();
            ((ISupportInitialize)(numPitch)).EndInit();
            ((ISupportInitialize)(this)).EndInit();
            ResumeLayout(false);
        }

        #endregion
    }
}
