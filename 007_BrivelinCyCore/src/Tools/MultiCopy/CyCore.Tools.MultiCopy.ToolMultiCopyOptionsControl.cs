/*
 * Shows a multi-copy options object in editors and writes each user edit straight back into it.
 * The constructor builds the controls, stores the options and calls LoadData. LoadData drops the
 * direction and plane choices whose permission flags are missing, enables the increase-angle
 * editor by flag and copies the option values into the editors. While LoadData runs, m_bIsLoading
 * makes every change handler return at once. After loading, each handler stores its editor's value
 * and asks the parent tool to update its cursor. The close button finishes the parent tool, and so
 * does a close not made by the user.
 */
namespace Brivelin.CyCore.Tools.MultiCopy
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using Brivelin.CyGUI.Controls;
    using static Brivelin.CyMath.Util;
    using Brivelin.PrilaZo;
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;

    using System.Windows.Forms;
    using System.Collections.Generic;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo2D;
    using static Brivelin.CyMath.Util;
    using Infragistics;
    using Infragistics.Win;
    using Infragistics.Win.UltraWinEditors;
    using Brivelin.CyCore.Tools.Lines;
    
    /// <summary>
    /// Options control for the <see cref="ToolMultiCopy" />.
    /// </summary>
    public class ToolMultiCopyOptionsControl : ToolOptionsControl
    {
        private Infragistics.Win.Misc.UltraButton ultraButton1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private Brivelin.CyGUI.Controls.NumericEditor m_numericIncreaseDistance;
        private Brivelin.CyGUI.Controls.NumericEditor m_numericDistance;
        private Brivelin.CyGUI.Controls.NumericEditor m_numericNumberOfCopies;
        private System.Windows.Forms.CheckBox m_checkUseClearance;
        private System.Windows.Forms.GroupBox groupBox2;
        private Brivelin.CyGUI.Controls.NumericEditor m_numericAngle;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet m_optionsetPlane;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet m_optionsetDirection;
        private System.Windows.Forms.Label label2;
        private Brivelin.CyGUI.Controls.NumericEditor m_numericIncreaseAngle;
        /// <summary>
        /// True only while LoadData copies values into the editors. The change handlers check it so
        /// these programmatic updates are not written back into the options.
        /// </summary>
        private bool m_bIsLoading = false;
        /// <summary>
        /// Null when the parameterless constructor is used. In that case LoadData does nothing and
        /// every handler returns early, so the parent tool is never called.
        /// </summary>
        private readonly ToolMultiCopyOptions m_pOptions;

        /// <summary>
        /// Initializes a new instance of the ToolMultiCopyOptionsControl class.
        /// </summary>
        public ToolMultiCopyOptionsControl()
            : this(null, null)
        { }

        /// <summary>
        /// Initializes a new instance of the ToolMultiCopyOptionsControl class.
        /// </summary>
        /// <param name="parentTool">ParentTool</param>
        /// <param name="options">Options. Can be 0, in this case there are no options.</param>
        public ToolMultiCopyOptionsControl(ToolMultiCopy parentTool, ToolMultiCopyOptions options) : 
                base(parentTool)
        {
            // InitializeComponent must run first because LoadData reads and changes the controls
            // it creates. The options are stored before LoadData because LoadData returns at once
            // when they are null.
            InitializeComponent();
            m_pOptions = options;
            LoadData();
        }

        /// <summary>
        /// The parent tool.
        /// </summary>
        private ToolMultiCopy ParentToolS
        {
            get
            {
                // Null when the parent is not a ToolMultiCopy. UpdateCursor calls through this
                // property, so every handler that reaches UpdateCursor needs such a parent.
                return ParentTool as ToolMultiCopy;
            }
        }

        /// <summary>
        /// Function to load data into the option set items.
        /// </summary>
        private void LoadData()
        {
            // Without options, the editors keep their designer values and all direction and plane
            // items stay.
            if (m_pOptions == null)
            {
                return;
            }

            // Set before any editor value changes below, because each assignment can raise the
            // change events wired in InitializeComponent.
            m_bIsLoading = true;

            // Each missing permission flag removes its item from the option set. The enum values
            // cast to int must equal the DataValue numbers given in InitializeComponent (0 to 4
            // for directions, 0 to 3 for planes); otherwise RemoveItem finds nothing and the item
            // stays.
            if (!FlagSet.AllFlagsSet(m_pOptions.Permissions, MultiCopyPermissionFlags.Direction0))
            {
                RemoveItem(m_optionsetDirection, (int)MultiCopyDirectionType.Direction0);
            }

            if (!FlagSet.AllFlagsSet(m_pOptions.Permissions, MultiCopyPermissionFlags.Direction90))
            {
                RemoveItem(m_optionsetDirection, (int)MultiCopyDirectionType.Direction90);
            }

            if (!FlagSet.AllFlagsSet(m_pOptions.Permissions, MultiCopyPermissionFlags.Direction180))
            {
                RemoveItem(m_optionsetDirection, (int)MultiCopyDirectionType.Direction180);
            }

            if (!FlagSet.AllFlagsSet(m_pOptions.Permissions, MultiCopyPermissionFlags.Direction270))
            {
                RemoveItem(m_optionsetDirection, (int)MultiCopyDirectionType.Direction270);
            }

            if (!FlagSet.AllFlagsSet(m_pOptions.Permissions, MultiCopyPermissionFlags.DirectionAngle))
            {
                RemoveItem(m_optionsetDirection, (int)MultiCopyDirectionType.DirectionAngle);
            }


            if (!FlagSet.AllFlagsSet(m_pOptions.Permissions, MultiCopyPermissionFlags.PlaneXY))
            {
                RemoveItem(m_optionsetPlane, (int)PlaneType.PlaneXY);
            }

            if (!FlagSet.AllFlagsSet(m_pOptions.Permissions, MultiCopyPermissionFlags.PlaneXZ))
            {
                RemoveItem(m_optionsetPlane, (int)PlaneType.PlaneXZ);
            }

            if (!FlagSet.AllFlagsSet(m_pOptions.Permissions, MultiCopyPermissionFlags.PlaneYZ))
            {
                RemoveItem(m_optionsetPlane, (int)PlaneType.PlaneYZ);
            }

            if (!FlagSet.AllFlagsSet(m_pOptions.Permissions, MultiCopyPermissionFlags.PlaneSelf))
            {
                RemoveItem(m_optionsetPlane, (int)PlaneType.PlaneSelf);
            }

            // The increase-angle editor is enabled exactly when its permission flag is set.
            if (!FlagSet.AllFlagsSet(m_pOptions.Permissions, MultiCopyPermissionFlags.DirectionIncreaseAngle))
            {
                m_numericIncreaseAngle.Enabled = false;
            }
            else
            {
                m_numericIncreaseAngle.Enabled = true;
            }

            // Called after the option sets are trimmed and before the values are read, so the
            // editors show the options as they stand after this call.
            m_pOptions.ApplyPermissions();

            // The copy count is an int in the options and a double in the editor; the handlers
            // cast it back to int.
            m_numericNumberOfCopies.Value = (double)m_pOptions.NumberOfCopies;
            m_numericDistance.Value = m_pOptions.Distance;
            m_checkUseClearance.Checked = m_pOptions.UseClearance;
            m_numericIncreaseDistance.Value = m_pOptions.IncreaseDistance;
            // Plane and direction select items by their integer DataValue.
            m_optionsetPlane.Value = (int)m_pOptions.Plane;
            m_optionsetDirection.Value = (int)m_pOptions.Direction;
            // The angle editor is filled from Angle, while the angle handlers write to UserAngle.
            m_numericAngle.Value = m_pOptions.Angle;
            m_numericIncreaseAngle.Value = m_pOptions.IncreaseAngle;

            // Runs after Direction is loaded, because it reads the direction from the options.
            SetCurrentAngleType();
            
            m_bIsLoading = false;
        }

        /// <summary>
        /// Searches the direction items one by one for a matching DataValue. Returns null when no
        /// item matches, for example after LoadData removed that item.
        /// </summary>
        private Infragistics.Win.ValueListItem FindItem(MultiCopyDirectionType type)
        {
            foreach (Infragistics.Win.ValueListItem item in m_optionsetDirection.Items)
            {
                if (item.DataValue.Equals((int)type)) return item;
            }

            return null;
        }

        /// <summary>
        /// Searches the plane items in the same way as the direction overload, and returns null
        /// when nothing matches.
        /// </summary>
        private Infragistics.Win.ValueListItem FindItem(PlaneType type)
        {
            foreach (Infragistics.Win.ValueListItem item in m_optionsetPlane.Items)
            {
                if (item.DataValue.Equals((int)type)) return item;
            }

            return null;
        }


        /// <summary>
        /// Removes the first item whose DataValue equals type. A null option set or an unmatched
        /// value is ignored. The item is only remembered inside the loop and removed afterwards, so
        /// the collection is not changed while the foreach is enumerating it.
        /// </summary>
        private void RemoveItem(Infragistics.Win.UltraWinEditors.UltraOptionSet optionSet, int type)
        {
            if (optionSet == null)
                return;

            Infragistics.Win.ValueListItem itemToRemove = null;
            foreach (Infragistics.Win.ValueListItem item in optionSet.Items)
            {
                if (item.DataValue.Equals(type))
                {
                    itemToRemove = item;
                    break;
                }
            }

            if (itemToRemove != null)
            {
                optionSet.Items.Remove(itemToRemove);
            }
        }

        /// <summary>
        /// Enables the angle editor only when the direction is set to a user defined angle.
        /// </summary>
        private void SetCurrentAngleType()
        {
            // Reads m_pOptions without a null check; both callers have already returned when the
            // options are null.
            m_numericAngle.Enabled = m_pOptions.Direction == MultiCopyDirectionType.DirectionAngle;
        }

        /// <summary>
        /// Lets the parent tool update its cursor.
        /// </summary>
        private void UpdateCursor()
        {
            ParentToolS.UpdateCursor();
        }

        /// <summary>
        /// Close handling.
        /// </summary>
        /// <param name="sender">Sender</param>
        public override void OnBeforeCloseControl(object sender)
        {
            base.OnBeforeCloseControl(sender);

            // The cast expects the sender to be a ToolOptionsWindow. Only a close not made by the
            // user goes to OnCloseClicked, which finishes the parent tool.
            if (!(sender as ToolOptionsWindow).UserClosed)
            {
                OnCloseClicked(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Close button clicked.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnCloseClicked(object sender, EventArgs e)
        {
            // Finishing is skipped when no parent tool is set.
            if (ParentTool != null)
            {
                ParentTool.Finish(false);
            }
        }

        /// <summary>
        /// NumberOfCopies editing has been completed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnNumberOfCopiesValueChanging(object sender, EventArgs e)
        {
            // The Changing and Changed handlers do the same work, so one edit can store the same
            // value twice. The cast truncates toward zero (3.9 becomes 3), and the editor keeps
            // the value within 1 to 1000.
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            m_pOptions.NumberOfCopies = (int)m_numericNumberOfCopies.Value;
            UpdateCursor();
        }

        /// <summary>
        /// NumberOfCopies value has been changed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnNumberOfCopiesValueChanged(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            m_pOptions.NumberOfCopies = (int)m_numericNumberOfCopies.Value;
            UpdateCursor();
        }

        /// <summary>
        /// Distance editing has been completed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnDistanceValueChanging(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            // Same pattern as the copy count: store the value, then let the parent tool update its
            // cursor for the new setting.
            m_pOptions.Distance = m_numericDistance.Value;
            UpdateCursor();
        }

        /// <summary>
        /// Distance value has been changed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnDistanceValueChanged(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            m_pOptions.Distance = m_numericDistance.Value;
            UpdateCursor();
        }

        /// <summary>
        /// The user has checked/unchecked "Include Clearance (Minimum Distance)
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnUseClearanceCheckedChanging(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            // Wired to CheckedChanged, so it runs once per toggle and stores the new check state.
            m_pOptions.UseClearance = m_checkUseClearance.Checked;
            UpdateCursor();
        }

        /// <summary>
        /// IncreaseDistance editing has been completed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnIncreaseDistanceValueChanging(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            // The increase distance is stored from the editor unchanged, on both the Changing and
            // the Changed event.
            m_pOptions.IncreaseDistance = m_numericIncreaseDistance.Value;
            UpdateCursor();
        }

        /// <summary>
        /// IncreaseDistance value has been changed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnIncreaseDistanceValueChanged(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            m_pOptions.IncreaseDistance = m_numericIncreaseDistance.Value;
            UpdateCursor();
        }

        /// <summary>
        /// Plane value has been changed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnPlaneValueChanged(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            // The option set's Value holds the selected item's integer DataValue, which is unboxed
            // here into the enum.
            m_pOptions.Plane = (PlaneType)m_optionsetPlane.Value;
            UpdateCursor();
        }

        /// <summary>
        /// Direction value has been changed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnDirectionValueChanged(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            // Direction must be stored before SetCurrentAngleType, because that method enables the
            // angle editor from the stored direction, not from the control.
            m_pOptions.Direction = (MultiCopyDirectionType)m_optionsetDirection.Value;
            this.SetCurrentAngleType();
            UpdateCursor();
        }


        /// <summary>
        /// Angle editing has been completed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnAngleValueChanging(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            // The editor limits the angle to plus or minus 2π (6.283185307179586), so that range
            // is what reaches UserAngle.
            m_pOptions.UserAngle = m_numericAngle.Value;
            UpdateCursor();
        }

        /// <summary>
        /// Angle value has been changed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnAngleValueChanged(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            m_pOptions.UserAngle = m_numericAngle.Value;
            UpdateCursor();
        }

        /// <summary>
        /// IncreaseAngle editing has been completed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnIncreaseAngleValueChanging(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            // Has the same ±2π editor limits. Without the DirectionIncreaseAngle permission the
            // editor is disabled, but this handler does not check the flag itself.
            m_pOptions.IncreaseAngle = m_numericIncreaseAngle.Value;
            UpdateCursor();
        }

        /// <summary>
        /// IncreaseAngle value has been changed by the user.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArgs</param>
        private void OnIncreaseAngleValueChanged(object sender, EventArgs e)
        {
            if (m_bIsLoading || m_pOptions == null)
            {
                return;
            }

            m_pOptions.IncreaseAngle = m_numericIncreaseAngle.Value;
            UpdateCursor();
        }

        /// <summary>
        /// Initializes the component.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ToolMultiCopyOptionsControl));
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem5 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem6 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem7 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem8 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem9 = new Infragistics.Win.ValueListItem();
            this.ultraButton1 = new Infragistics.Win.Misc.UltraButton();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.m_checkUseClearance = new System.Windows.Forms.CheckBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.m_numericIncreaseDistance = new Brivelin.CyGUI.Controls.NumericEditor();
            this.m_numericDistance = new Brivelin.CyGUI.Controls.NumericEditor();
            this.m_numericNumberOfCopies = new Brivelin.CyGUI.Controls.NumericEditor();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.label2 = new System.Windows.Forms.Label();
            this.m_numericIncreaseAngle = new Brivelin.CyGUI.Controls.NumericEditor();
            this.m_optionsetDirection = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.m_optionsetPlane = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.m_numericAngle = new Brivelin.CyGUI.Controls.NumericEditor();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericIncreaseDistance)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericDistance)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericNumberOfCopies)).BeginInit();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericIncreaseAngle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_optionsetDirection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_optionsetPlane)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericAngle)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraButton1
            // 
            resources.ApplyResources(this.ultraButton1, "ultraButton1");
            this.ultraButton1.Name = "ultraButton1";
            this.ultraButton1.Click += new System.EventHandler(this.OnCloseClicked);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.m_checkUseClearance);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.m_numericIncreaseDistance);
            this.groupBox1.Controls.Add(this.m_numericDistance);
            this.groupBox1.Controls.Add(this.m_numericNumberOfCopies);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // m_checkUseClearance
            // 
            resources.ApplyResources(this.m_checkUseClearance, "m_checkUseClearance");
            this.m_checkUseClearance.Name = "m_checkUseClearance";
            this.m_checkUseClearance.UseVisualStyleBackColor = true;
            this.m_checkUseClearance.CheckedChanged += new System.EventHandler(this.OnUseClearanceCheckedChanging);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // m_numericIncreaseDistance
            // 
            this.m_numericIncreaseDistance.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.m_numericIncreaseDistance, "m_numericIncreaseDistance");
            this.m_numericIncreaseDistance.Name = "m_numericIncreaseDistance";
            this.m_numericIncreaseDistance.Value = 1;
            this.m_numericIncreaseDistance.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            this.m_numericIncreaseDistance.ValueChanging += new System.EventHandler(this.OnIncreaseDistanceValueChanging);
            this.m_numericIncreaseDistance.ValueChanged += new System.EventHandler(this.OnIncreaseDistanceValueChanged);
            // 
            // m_numericDistance
            // 
            this.m_numericDistance.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.m_numericDistance, "m_numericDistance");
            this.m_numericDistance.Name = "m_numericDistance";
            this.m_numericDistance.Value = 1;
            this.m_numericDistance.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            this.m_numericDistance.ValueChanging += new System.EventHandler(this.OnDistanceValueChanging);
            this.m_numericDistance.ValueChanged += new System.EventHandler(this.OnDistanceValueChanged);
            // 
            // m_numericNumberOfCopies
            // 
            this.m_numericNumberOfCopies.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.m_numericNumberOfCopies, "m_numericNumberOfCopies");
            this.m_numericNumberOfCopies.MaxValue = 1000;
            this.m_numericNumberOfCopies.MinValue = 1;
            this.m_numericNumberOfCopies.Name = "m_numericNumberOfCopies";
            this.m_numericNumberOfCopies.Value = 1;
            this.m_numericNumberOfCopies.ValueChanging += new System.EventHandler(this.OnNumberOfCopiesValueChanging);
            this.m_numericNumberOfCopies.ValueChanged += new System.EventHandler(this.OnNumberOfCopiesValueChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.label2);
            this.groupBox2.Controls.Add(this.m_numericIncreaseAngle);
            this.groupBox2.Controls.Add(this.m_optionsetDirection);
            this.groupBox2.Controls.Add(this.m_optionsetPlane);
            this.groupBox2.Controls.Add(this.m_numericAngle);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // m_numericIncreaseAngle
            // 
            this.m_numericIncreaseAngle.BackColor = System.Drawing.Color.Transparent;
            this.m_numericIncreaseAngle.LabelWidth = 24;
            resources.ApplyResources(this.m_numericIncreaseAngle, "m_numericIncreaseAngle");
            this.m_numericIncreaseAngle.MaxValue = 6.283185307179586;
            this.m_numericIncreaseAngle.MinValue = -6.283185307179586;
            this.m_numericIncreaseAngle.Name = "m_numericIncreaseAngle";
            this.m_numericIncreaseAngle.Value = 1;
            this.m_numericIncreaseAngle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            this.m_numericIncreaseAngle.ValueChanging += new System.EventHandler(this.OnIncreaseAngleValueChanging);
            this.m_numericIncreaseAngle.ValueChanged += new System.EventHandler(this.OnIncreaseAngleValueChanged);
            // 
            // m_optionsetDirection
            // 
            this.m_optionsetDirection.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            valueListItem1.DataValue = 0;
            resources.ApplyResources(valueListItem1, "valueListItem1");
            valueListItem2.DataValue = 1;
            resources.ApplyResources(valueListItem2, "valueListItem2");
            valueListItem3.DataValue = 2;
            resources.ApplyResources(valueListItem3, "valueListItem3");
            valueListItem4.DataValue = 3;
            resources.ApplyResources(valueListItem4, "valueListItem4");
            valueListItem5.DataValue = 4;
            resources.ApplyResources(valueListItem5, "valueListItem5");
            this.m_optionsetDirection.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3,
            valueListItem4,
            valueListItem5});
            this.m_optionsetDirection.ItemSpacingVertical = 4;
            resources.ApplyResources(this.m_optionsetDirection, "m_optionsetDirection");
            this.m_optionsetDirection.Name = "m_optionsetDirection";
            this.m_optionsetDirection.ValueChanged += new System.EventHandler(this.OnDirectionValueChanged);
            // 
            // m_optionsetPlane
            // 
            this.m_optionsetPlane.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            valueListItem6.DataValue = 0;
            resources.ApplyResources(valueListItem6, "valueListItem6");
            valueListItem7.DataValue = 1;
            resources.ApplyResources(valueListItem7, "valueListItem7");
            valueListItem8.DataValue = 2;
            resources.ApplyResources(valueListItem8, "valueListItem8");
            valueListItem9.DataValue = 3;
            resources.ApplyResources(valueListItem9, "valueListItem9");
            this.m_optionsetPlane.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem6,
            valueListItem7,
            valueListItem8,
            valueListItem9});
            this.m_optionsetPlane.ItemSpacingVertical = 2;
            resources.ApplyResources(this.m_optionsetPlane, "m_optionsetPlane");
            this.m_optionsetPlane.Name = "m_optionsetPlane";
            this.m_optionsetPlane.ValueChanged += new System.EventHandler(this.OnPlaneValueChanged);
            // 
            // m_numericAngle
            // 
            this.m_numericAngle.BackColor = System.Drawing.Color.Transparent;
            this.m_numericAngle.LabelWidth = 24;
            resources.ApplyResources(this.m_numericAngle, "m_numericAngle");
            this.m_numericAngle.MaxValue = 6.283185307179586;
            this.m_numericAngle.MinValue = -6.283185307179586;
            this.m_numericAngle.Name = "m_numericAngle";
            this.m_numericAngle.Value = 1;
            this.m_numericAngle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            this.m_numericAngle.ValueChanging += new System.EventHandler(this.OnAngleValueChanging);
            this.m_numericAngle.ValueChanged += new System.EventHandler(this.OnAngleValueChanged);
            // 
            // ToolMultiCopyOptionsControl
            // 
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.ultraButton1);
            this.Name = "ToolMultiCopyOptionsControl";
            resources.ApplyResources(this, "$this");
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericIncreaseDistance)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericDistance)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericNumberOfCopies)).EndInit();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericIncreaseAngle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_optionsetDirection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_optionsetPlane)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericAngle)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
