/*
 * Provides the options panel of a ToolPlaceObject, with editors for the placing angle and the
 * angle step. Every change in either editor, while typing and when committed, is written straight
 * to the tool through ChangeAngle. The defaults button stores both values as options of the tool's
 * default-data category in the global configuration and persists it. The tool can push values back
 * into the editors through the write-only CurrentAngle and CurrentAngleStep properties.
 */
using System;
using System.Text;
using Brivelin.CyGUI.Controls;
using System.Windows.Forms;
using Brivelin.CyCore;
using System.ComponentModel;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using System.Drawing;

namespace Brivelin.CyCore.Tools
{
    public class ToolPlaceOptionsControl : ToolOptionsControl
    {
        #region Members
        #region Controls
        /// <summary>
        /// Writes to ToolPlaceObject.Angle, limited to the range -2π to 2π.
        /// </summary>
        private NumericEditor angleEdit;
        /// <summary>
        /// Writes to ToolPlaceObject.AngleStep, with the same limits as the angle editor.
        /// </summary>
        private NumericEditor angleStepEdit;
        private System.Windows.Forms.Label angleLabel;
        private System.Windows.Forms.Label stepLabel;
        private System.Windows.Forms.Button defaultsButton;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.ComponentModel.IContainer components;
        #endregion
        #endregion

        #region Constructors
        /// <summary>
        /// With no parent tool, the editors keep their initial value of 1 and every change is
        /// dropped by ChangeAngle.
        /// </summary>
        public ToolPlaceOptionsControl()
            : this(null)
        { }

        public ToolPlaceOptionsControl(ToolPlaceObject parentTool)
            : base(parentTool, true)
        {
            InitializeComponents();
            // When there is a tool, the editors start from its values, overwriting the value of 1
            // set during initialization.
            if (Tool != null)
            {
                angleEdit.Value = Tool.Angle;
                angleStepEdit.Value = Tool.AngleStep;
            }
        }
        #endregion

        #region Private methods
        private void InitializeComponents()
        {
            // Created first because ToolTip(IContainer) adds the tooltip to this container.
            this.components = new System.ComponentModel.Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ToolPlaceOptionsControl));
            angleEdit = new NumericEditor();
            angleStepEdit = new NumericEditor();
            angleLabel = new Label();
            stepLabel = new Label();
            defaultsButton = new Button();
            label1 = new Label();
            toolTip1 = new ToolTip(components);
            ((System.ComponentModel.ISupportInitialize)(this.angleEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.angleStepEdit)).BeginInit();
            this.SuspendLayout();

            // angleEdit
            angleEdit.BackColor = Color.Transparent;
            // The range of -2π to 2π allows up to a full turn in either direction.
            angleEdit.LabelWidth = 24;
            resources.ApplyResources(this.angleEdit, "angleEdit");
            angleEdit.MaxValue = 2 * Math.PI;
            angleEdit.MinValue = -2 * Math.PI;
            angleEdit.Name = "angleEdit";
            angleEdit.Value = 1;
            angleEdit.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            // Handlers are attached after the initial value of 1, so that assignment cannot reach
            // ChangeAngle; the constructor's later assignments happen with them in place.
            angleEdit.ValueChanging += new EventHandler(angleEdit_ValueChanging);
            angleEdit.ValueChanged += new EventHandler(angleEdit_ValueChanged);

            // angleStepEdit
            angleStepEdit.BackColor = Color.Transparent;
            angleStepEdit.LabelWidth = 24;
            resources.ApplyResources(this.angleStepEdit, "angleStepEdit");
            angleStepEdit.MaxValue = 2 * Math.PI;
            angleStepEdit.MinValue = -2 * Math.PI;
            angleStepEdit.Name = "angleStepEdit";
            angleStepEdit.Value = 1;
            angleStepEdit.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            angleStepEdit.ValueChanging += new EventHandler(angleStepEdit_ValueChanging);
            angleStepEdit.ValueChanged += new EventHandler(angleStepEdit_ValueChanged);

            // angleLabel
            resources.ApplyResources(this.angleLabel, "angleLabel");
            angleLabel.Name = "angleLabel";

            // stepLabel
            resources.ApplyResources(this.stepLabel, "stepLabel");
            stepLabel.Name = "stepLabel";

            // defaultsButton
            resources.ApplyResources(this.defaultsButton, "defaultsButton");
            defaultsButton.Name = "defaultsButton";
            // The tooltip text is read from the resources separately, since it belongs to toolTip1
            // and not to the button.
            toolTip1.SetToolTip(this.defaultsButton, resources.GetString("defaultsButton.ToolTip"));
            defaultsButton.Click += new EventHandler(defaultsButton_Click);

            // label1
            resources.ApplyResources(this.label1, "label1");
            label1.Name = "label1";

            // 
            // ToolPlaceOptionsControl
            // 
            this.Controls.Add(this.label1);
            this.Controls.Add(defaultsButton);
            this.Controls.Add(stepLabel);
            this.Controls.Add(angleLabel);
            this.Controls.Add(angleStepEdit);
            this.Controls.Add(angleEdit);
            Name = "ToolPlaceOptionsControl";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.angleEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.angleStepEdit)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Both events forward to ChangeAngle, so the tool follows the editor while typing as well
        /// as after the value is committed.
        /// </summary>
        private void angleEdit_ValueChanging(object sender, EventArgs e)
        {
            ChangeAngle(true, angleEdit.Value);
        }

        private void angleEdit_ValueChanged(object sender, EventArgs e)
        {
            ChangeAngle(true, angleEdit.Value);
        }

        private void angleStepEdit_ValueChanging(object sender, EventArgs e)
        {
            ChangeAngle(false, angleStepEdit.Value);
        }

        private void angleStepEdit_ValueChanged(object sender, EventArgs e)
        {
            ChangeAngle(false, angleStepEdit.Value);
        }

        /// <summary>
        /// Writes both editor values into the Angle and AngleStep options of the category named for
        /// this tool's default data, then persists the configuration. Nothing is written without a
        /// tool or a category, and a missing option skips only its own value.
        /// </summary>
        private void defaultsButton_Click(object sender, EventArgs e)
        {
            ToolPlaceObject toolplaceobject = Tool;
            if (toolplaceobject != null) {
                // save as default 
                string withoutProperties = GlobalConfig.GetCategoryName(CyConfigCategoryType.DefaultData, toolplaceobject);
                CyConfigCategory cat = GlobalConfig.Categories[withoutProperties, true];

                if (cat != null) {
                    CyConfigOption opt = cat.Options["Angle", true];
                    if (opt != null) opt.Value = this.angleEdit.Value;
                    opt  = cat.Options["AngleStep", true];
                    if (opt != null) opt.Value = this.angleStepEdit.Value;
                    bool result = cat.Configuration.PersistChanges();
                }
            }
        }

        /// <summary>
        /// isAngle picks the target: true writes Angle, false writes AngleStep; without a tool the
        /// value is dropped.
        /// </summary>
        private void ChangeAngle(bool isAngle, double val)
        {
            ToolPlaceObject toolplaceobject = Tool;
            if (toolplaceobject != null)
            {
                if (isAngle) toolplaceobject.Angle = val;
                else toolplaceobject.AngleStep = val;
            }
        }
        #endregion

        #region Public properties
        /// <summary>
        /// Setters only; the values are read back through the editors and the tool, not through
        /// this panel.
        /// </summary>
        public double CurrentAngle
        {
            set {this.angleEdit.Value = value;}
        }

        public double CurrentAngleStep
        {
            set { this.angleStepEdit.Value = value; }
        }

        /// <summary>
        /// Null when there is no parent or the parent is not a ToolPlaceObject; every handler
        /// checks for that.
        /// </summary>
        private ToolPlaceObject Tool
        {
            get { return ParentTool as ToolPlaceObject; }
        }
        #endregion
    }
}
