/*
 * Shows a line's properties in a preview and edits its length in a numeric editor.
 * OnInitDialogPage passes the line properties from the page's Data, when it is a Line2DProperties,
 * to the preview. UpdateDialogData then copies the length between that data and the editor in the
 * direction its flag gives. Edits in the editor are reported to the dialog through
 * OnLengthChanged.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.PlugIns.Graphics2D
{
    /// <summary>
    /// Property page of a line: its line properties and its length (the length only where the line has an owning
    /// object, see EnableNumLength).
    /// </summary>
    public class Line2DPropertyPage : CyUserDialogPage
    {
        private GroupBox PropertiesGroup;
        private LinePropertiesPreview LinePreview;
        private Label labelLine;
        private Label labelLength;
        private NumericEditor NumLength;
        /// <summary>
        /// Set while UpdateDialogData runs, so a call that arrives during one returns NoOperation
        /// instead of running again.
        /// </summary>
        private bool updatingDialogData;

        public Line2DPropertyPage()
        {
            InitializeComponent();
        }

        /// <summary>Whether the length can be entered.</summary>
        public bool EnableNumLength
        {
            get { return NumLength.Enabled; }
            // The label is greyed along with the editor, and a disabled editor is never written
            // back to the data.
            set { NumLength.Enabled = value; labelLength.Enabled = value; }
        }

        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            Line2DProperties props = Data as Line2DProperties;
            if (props != null)
            {
                LinePreview.LineProperties = props.LineProps;
            }
            base.OnInitDialogPage(sender, e);
        }

        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if (updatingDialogData)
            {
                return UpdateDialogDataResult.NoOperation;
            }
            Line2DProperties props = Data as Line2DProperties;
            if (props == null)
            {
                return UpdateDialogDataResult.DataTypeInvalid;
            }
            updatingDialogData = true;
            UpdateDialogDataResult result;
            // False fills the editor from the data; true writes the editor's value into the data.
            if (!updateDialogData)
            {
                NumLength.Value = props.Length;
                result = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                // When disabled, the stored length is left as it was and the result is still
                // DataValidated.
                if (NumLength.Enabled)
                {
                    props.Length = NumLength.Value;
                }
                result = UpdateDialogDataResult.DataValidated;
            }
            updatingDialogData = false;
            return result;
        }

        private void OnLengthChanged(object sender, EventArgs e)
        {
            // Reported as a non-visual parameter change, with the editor's original event args
            // passed along.
            OnDialogPageChanged(sender, new CyDialogChangeEventArgs(DialogChangeReason.NonVisualParamChanged, e));
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(Line2DPropertyPage));
            this.PropertiesGroup = new GroupBox();
            this.LinePreview = new LinePropertiesPreview();
            this.labelLine = new Label();
            this.labelLength = new Label();
            this.NumLength = new NumericEditor();
            this.PropertiesGroup.SuspendLayout();
            this.SuspendLayout();
            this.PropertiesGroup.Controls.Add(this.labelLine);
            this.PropertiesGroup.Controls.Add(this.LinePreview);
            this.PropertiesGroup.Controls.Add(this.labelLength);
            this.PropertiesGroup.Controls.Add(this.NumLength);
            resources.ApplyResources(this.PropertiesGroup, "PropertiesGroup");
            this.PropertiesGroup.Name = "PropertiesGroup";
            resources.ApplyResources(this.labelLine, "labelLine");
            this.labelLine.Name = "labelLine";
            this.LinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.LinePreview, "LinePreview");
            this.LinePreview.Name = "LinePreview";
            resources.ApplyResources(this.labelLength, "labelLength");
            this.labelLength.Name = "labelLength";
            resources.ApplyResources(this.NumLength, "NumLength");
            this.NumLength.Name = "NumLength";
            this.NumLength.ValueType = NumericValueType.Length;
            this.NumLength.ValueChanged += new EventHandler(this.OnLengthChanged);
            this.Controls.Add(this.PropertiesGroup);
            this.Name = "Line2DPropertyPage";
            resources.ApplyResources(this, "$this");
            this.PropertiesGroup.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
