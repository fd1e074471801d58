/*
 * A dialog page that shows and edits the numeric walkthrough values of a WalkthroughSettings
 * object: eye height, movement and rotation speed, rotation sensitivity, elevation per pixel and
 * the shift speed-up factor. UpdateDialogData(false) copies the settings into the six
 * NumericEditor controls, and UpdateDialogData(true) copies them back. The constructor wires the
 * editors after InitializeComponent has created them.
 */
using System;
using Brivelin.PrilaZo;
using System.Drawing;
using System.Windows.Forms;
using CyGUIBase = Brivelin.CyGUI.Base;
using CybUtil = Brivelin.PrilaZo;
using CyGUI = Brivelin.CyGUI;

namespace Brivelin.CyCore.Settings
{
    /// <summary> 
    /// Dialog page for the walkthrough settings
    /// </summary>
    public class WalkthroughSettingsPage : CyGUIBase.CyUserDialogPage
    {

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.ComboBox walkthroughModeComboBox;
        private Brivelin.CyGUI.Controls.NumericEditor movementSpeedEditor;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox flyModeComboBox;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox balanceModeComboBox;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox controlModeComboBox;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private Brivelin.CyGUI.Controls.NumericEditor elevationPerPixelEditor;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label6;
        private Brivelin.CyGUI.Controls.NumericEditor rotationSpeedEditor;
        private System.Windows.Forms.Label label9;
        private Brivelin.CyGUI.Controls.NumericEditor eyeHeightEditor;
        private System.Windows.Forms.Label label10;
        private Brivelin.CyGUI.Controls.NumericEditor rotationSensitivityEditor;
        private System.Windows.Forms.Label label11;
        private Brivelin.CyGUI.Controls.NumericEditor shiftSpeedupFactorEditor;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.GroupBox groupBox2;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// InitializeComponent must run first, because the loop reads the editor fields it assigns;
        /// before that they are null.
        /// </summary>
        public WalkthroughSettingsPage()
        {
            InitializeComponent();
            // Each editor reports its change to the page, as the grid page's do, so that OK keeps it.
            foreach (CyGUI.Controls.NumericEditor editor in new CyGUI.Controls.NumericEditor[] { elevationPerPixelEditor, eyeHeightEditor, movementSpeedEditor, rotationSensitivityEditor, rotationSpeedEditor, shiftSpeedupFactorEditor })
                editor.ValueChanged += new EventHandler(OnDialogPageChanged);
        }

        /// <summary>
        /// cleaning up current resources.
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

        /// <summary> Transfers the values between the settings and the controls </summary>
        protected override CyGUIBase.UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // A call that arrives while a transfer is in progress returns NoOperation instead of
            // transferring again.
            if (updatingDialogData)
            {
                return CyGUIBase.UpdateDialogDataResult.NoOperation;
            }

            // The flag is raised before the type check, so the DataInvalid path must lower it
            // again; otherwise every later call would return NoOperation.
            updatingDialogData = true;

            WalkthroughSettings settings = this.Data as WalkthroughSettings;

            if (settings == null)
            {
                updatingDialogData = false;
                return CyGUIBase.UpdateDialogDataResult.DataInvalid;
            }

            CyGUIBase.UpdateDialogDataResult result;

            if (!updateDialogData)
            {
                // Filling the dialog replaces the designer defaults, such as 1.7 for eye height,
                // with the stored values.
                elevationPerPixelEditor.Value = settings.ElevationPerPixel;
                eyeHeightEditor.Value = settings.InitialEyeHeight;
                movementSpeedEditor.Value = settings.MovementSpeed;
                rotationSensitivityEditor.Value = settings.RotationSensitivity;
                rotationSpeedEditor.Value = settings.RotationSpeed;
                shiftSpeedupFactorEditor.Value = settings.ShiftSpeedupFactor;

                result = CyGUIBase.UpdateDialogDataResult.DialogUpdated;
            }
            else
            {

                // Reading back writes each editor's current Value into the settings. The only
                // limits in view are each editor's MinValue and MaxValue from InitializeComponent,
                // for example 0.05 to 10 for eye height and 0.1 to 2 for rotation sensitivity.
                settings.ElevationPerPixel = elevationPerPixelEditor.Value;
                settings.InitialEyeHeight = eyeHeightEditor.Value;
                settings.MovementSpeed = movementSpeedEditor.Value;
                settings.RotationSensitivity = rotationSensitivityEditor.Value;
                settings.RotationSpeed = rotationSpeedEditor.Value;
                settings.ShiftSpeedupFactor = shiftSpeedupFactorEditor.Value;

                result = CyGUIBase.UpdateDialogDataResult.DataValidated;
            }

            updatingDialogData = false;

            return result;
        }

        #region Designer generated code

        /// <summary>
        /// Creates and lays out the controls. The four combo boxes use DropDownList style, so only
        /// listed items can be chosen. The editors get their ranges, decimal places and value
        /// types: length, angle or plain number.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WalkthroughSettingsPage));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.controlModeComboBox = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.flyModeComboBox = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.balanceModeComboBox = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.walkthroughModeComboBox = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.eyeHeightEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.label12 = new System.Windows.Forms.Label();
            this.shiftSpeedupFactorEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.label11 = new System.Windows.Forms.Label();
            this.rotationSensitivityEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.label10 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.rotationSpeedEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.label9 = new System.Windows.Forms.Label();
            this.elevationPerPixelEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.label8 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.movementSpeedEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.label3 = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.eyeHeightEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.shiftSpeedupFactorEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.rotationSensitivityEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.rotationSpeedEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.elevationPerPixelEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.movementSpeedEditor)).BeginInit();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.controlModeComboBox);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.flyModeComboBox);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.balanceModeComboBox);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.walkthroughModeComboBox);
            this.groupBox1.Controls.Add(this.label7);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // controlModeComboBox
            // 
            this.controlModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.controlModeComboBox, "controlModeComboBox");
            this.controlModeComboBox.Name = "controlModeComboBox";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // flyModeComboBox
            // 
            this.flyModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.flyModeComboBox, "flyModeComboBox");
            this.flyModeComboBox.Name = "flyModeComboBox";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // balanceModeComboBox
            // 
            this.balanceModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.balanceModeComboBox, "balanceModeComboBox");
            this.balanceModeComboBox.Name = "balanceModeComboBox";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // walkthroughModeComboBox
            // 
            this.walkthroughModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.walkthroughModeComboBox, "walkthroughModeComboBox");
            this.walkthroughModeComboBox.Name = "walkthroughModeComboBox";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // eyeHeightEditor
            // 
            this.eyeHeightEditor.BackColor = System.Drawing.Color.Transparent;
            this.eyeHeightEditor.DecimalPlaces = 2;
            this.eyeHeightEditor.LabelWidth = 20;
            resources.ApplyResources(this.eyeHeightEditor, "eyeHeightEditor");
            this.eyeHeightEditor.MaxValue = 10;
            this.eyeHeightEditor.MinValue = 0.05;
            this.eyeHeightEditor.Name = "eyeHeightEditor";
            this.eyeHeightEditor.Value = 1.7;
            this.eyeHeightEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // shiftSpeedupFactorEditor
            // 
            this.shiftSpeedupFactorEditor.BackColor = System.Drawing.Color.Transparent;
            this.shiftSpeedupFactorEditor.LabelWidth = 20;
            resources.ApplyResources(this.shiftSpeedupFactorEditor, "shiftSpeedupFactorEditor");
            this.shiftSpeedupFactorEditor.MaxValue = 10;
            this.shiftSpeedupFactorEditor.MinValue = 0.1;
            this.shiftSpeedupFactorEditor.Name = "shiftSpeedupFactorEditor";
            this.shiftSpeedupFactorEditor.Value = 1;
            this.shiftSpeedupFactorEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // rotationSensitivityEditor
            // 
            this.rotationSensitivityEditor.BackColor = System.Drawing.Color.Transparent;
            this.rotationSensitivityEditor.LabelWidth = 20;
            resources.ApplyResources(this.rotationSensitivityEditor, "rotationSensitivityEditor");
            this.rotationSensitivityEditor.MaxValue = 2;
            this.rotationSensitivityEditor.MinValue = 0.1;
            this.rotationSensitivityEditor.Name = "rotationSensitivityEditor";
            this.rotationSensitivityEditor.Value = 1;
            this.rotationSensitivityEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // rotationSpeedEditor
            // 
            this.rotationSpeedEditor.BackColor = System.Drawing.Color.Transparent;
            this.rotationSpeedEditor.DecimalPlaces = 2;
            this.rotationSpeedEditor.LabelWidth = 20;
            resources.ApplyResources(this.rotationSpeedEditor, "rotationSpeedEditor");
            this.rotationSpeedEditor.MaxValue = 10;
            this.rotationSpeedEditor.MinValue = 0.05;
            this.rotationSpeedEditor.Name = "rotationSpeedEditor";
            this.rotationSpeedEditor.Value = 0.75;
            this.rotationSpeedEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // elevationPerPixelEditor
            // 
            this.elevationPerPixelEditor.BackColor = System.Drawing.Color.Transparent;
            this.elevationPerPixelEditor.DecimalPlaces = 2;
            this.elevationPerPixelEditor.LabelWidth = 20;
            resources.ApplyResources(this.elevationPerPixelEditor, "elevationPerPixelEditor");
            this.elevationPerPixelEditor.MaxValue = 2;
            this.elevationPerPixelEditor.MinValue = 0.05;
            this.elevationPerPixelEditor.Name = "elevationPerPixelEditor";
            this.elevationPerPixelEditor.Value = 0.1;
            this.elevationPerPixelEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // movementSpeedEditor
            // 
            this.movementSpeedEditor.BackColor = System.Drawing.Color.Transparent;
            this.movementSpeedEditor.DecimalPlaces = 2;
            this.movementSpeedEditor.LabelWidth = 20;
            resources.ApplyResources(this.movementSpeedEditor, "movementSpeedEditor");
            this.movementSpeedEditor.MaxValue = 10;
            this.movementSpeedEditor.MinValue = 0.05;
            this.movementSpeedEditor.Name = "movementSpeedEditor";
            this.movementSpeedEditor.Value = 2.5;
            this.movementSpeedEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.eyeHeightEditor);
            this.groupBox2.Controls.Add(this.movementSpeedEditor);
            this.groupBox2.Controls.Add(this.label12);
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Controls.Add(this.shiftSpeedupFactorEditor);
            this.groupBox2.Controls.Add(this.label5);
            this.groupBox2.Controls.Add(this.label11);
            this.groupBox2.Controls.Add(this.label8);
            this.groupBox2.Controls.Add(this.rotationSensitivityEditor);
            this.groupBox2.Controls.Add(this.elevationPerPixelEditor);
            this.groupBox2.Controls.Add(this.label10);
            this.groupBox2.Controls.Add(this.label9);
            this.groupBox2.Controls.Add(this.label6);
            this.groupBox2.Controls.Add(this.rotationSpeedEditor);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // WalkthroughSettingsPage
            // 
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Name = "WalkthroughSettingsPage";
            resources.ApplyResources(this, "$this");
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.eyeHeightEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.shiftSpeedupFactorEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.rotationSensitivityEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.rotationSpeedEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.elevationPerPixelEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.movementSpeedEditor)).EndInit();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

    }
}
