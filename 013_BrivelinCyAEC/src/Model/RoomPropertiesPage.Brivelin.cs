/*
 * Builds the room page's controls: a group with a pick-only apartment combo and its labels, a name
 * box, and a group with read-only area and volume editors capped at 100000. Dispose releases the
 * component container.
 */
using Brivelin.CyAEC.Collections;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyAEC.Model;

public partial class RoomPropertiesPage : CyUserDialogPage
{
    private UltraGroupBox grpFileProperties;

    private ComboBox cmbApartments;

    private Label lblApartmentDisplay;

    private Label lblApartment;

    private Label lblHeader;

    private Label lblName;

    private UltraTextEditor txtName;

    private UltraGroupBox grpObjectProperties;

    private NumericEditor nedVolume;

    private NumericEditor nedArea;

    private Label lblVolume;

    private Label lblArea;

    private IContainer components;

    protected override void Dispose(bool disposing)
    {
        if (disposing && this.components != null)
        {
            this.components.Dispose();
        }
        base.Dispose(disposing);
    }

    /// <summary>
    /// Controls stay in BeginInit and SuspendLayout until every resource is applied, so layout runs
    /// once with the final sizes and positions.
    /// </summary>
    private void InitializeComponent()
    {
        ComponentResourceManager resources = new ComponentResourceManager(typeof(RoomPropertiesPage));
        this.grpFileProperties = new UltraGroupBox();
        this.cmbApartments = new ComboBox();
        this.lblApartmentDisplay = new Label();
        this.lblApartment = new Label();
        this.lblHeader = new Label();
        this.lblName = new Label();
        this.txtName = new UltraTextEditor();
        this.grpObjectProperties = new UltraGroupBox();
        this.nedVolume = new NumericEditor();
        this.nedArea = new NumericEditor();
        this.lblVolume = new Label();
        this.lblArea = new Label();
        this.grpFileProperties.BeginInit();
        this.grpFileProperties.SuspendLayout();
        this.txtName.BeginInit();
        this.grpObjectProperties.BeginInit();
        this.grpObjectProperties.SuspendLayout();
        this.nedVolume.BeginInit();
        this.nedArea.BeginInit();
        ((ISupportInitialize)this).BeginInit();
        base.SuspendLayout();
        this.grpFileProperties.Controls.Add(this.cmbApartments);
        this.grpFileProperties.Controls.Add(this.lblApartmentDisplay);
        this.grpFileProperties.Controls.Add(this.lblApartment);
        this.grpFileProperties.Controls.Add(this.lblHeader);
        resources.ApplyResources(this.grpFileProperties, "grpFileProperties");
        this.grpFileProperties.Name = "grpFileProperties";
        this.cmbApartments.DropDownStyle = ComboBoxStyle.DropDownList;
        resources.ApplyResources(this.cmbApartments, "cmbApartments");
        this.cmbApartments.Name = "cmbApartments";
        resources.ApplyResources(this.lblApartmentDisplay, "lblApartmentDisplay");
        this.lblApartmentDisplay.Name = "lblApartmentDisplay";
        resources.ApplyResources(this.lblApartment, "lblApartment");
        this.lblApartment.Name = "lblApartment";
        resources.ApplyResources(this.lblHeader, "lblHeader");
        this.lblHeader.Name = "lblHeader";
        resources.ApplyResources(this.lblName, "lblName");
        this.lblName.Name = "lblName";
        resources.ApplyResources(this.txtName, "txtName");
        this.txtName.Name = "txtName";
        this.grpObjectProperties.Controls.Add(this.nedVolume);
        this.grpObjectProperties.Controls.Add(this.nedArea);
        this.grpObjectProperties.Controls.Add(this.lblVolume);
        this.grpObjectProperties.Controls.Add(this.lblArea);
        resources.ApplyResources(this.grpObjectProperties, "grpObjectProperties");
        this.grpObjectProperties.Name = "grpObjectProperties";
        this.nedVolume.BackColor = Color.Transparent;
        this.nedVolume.Editable = false;
        resources.ApplyResources(this.nedVolume, "nedVolume");
        this.nedVolume.MaxValue = 100000.0;
        this.nedVolume.Name = "nedVolume";
        this.nedVolume.Value = 1.0;
        this.nedVolume.ValueType = NumericValueType.Volume;
        this.nedArea.BackColor = Color.Transparent;
        this.nedArea.Editable = false;
        resources.ApplyResources(this.nedArea, "nedArea");
        this.nedArea.MaxValue = 100000.0;
        this.nedArea.Name = "nedArea";
        this.nedArea.Value = 1.0;
        this.nedArea.ValueType = NumericValueType.Area;
        resources.ApplyResources(this.lblVolume, "lblVolume");
        this.lblVolume.Name = "lblVolume";
        resources.ApplyResources(this.lblArea, "lblArea");
        this.lblArea.Name = "lblArea";
        base.Controls.Add(this.grpFileProperties);
        base.Controls.Add(this.lblName);
        base.Controls.Add(this.txtName);
        base.Controls.Add(this.grpObjectProperties);
        base.Name = "RoomPropertiesPage";
        resources.ApplyResources(this, "$this");
        this.grpFileProperties.EndInit();
        this.grpFileProperties.ResumeLayout(performLayout: false);
        this.txtName.EndInit();
        this.grpObjectProperties.EndInit();
        this.grpObjectProperties.ResumeLayout(performLayout: false);
        this.grpObjectProperties.PerformLayout();
        this.nedVolume.EndInit();
        this.nedArea.EndInit();
        ((ISupportInitialize)this).EndInit();
        base.ResumeLayout(performLayout: false);
        base.PerformLayout();
    }
}
