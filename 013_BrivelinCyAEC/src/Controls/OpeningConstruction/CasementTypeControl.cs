/*
 * Shows a casement's type, hinge placement and outward-opening flag in two Infragistics option
 * sets and a checkbox, and writes each user change straight into the assigned Casement. The
 * Casement property only stores the reference, so UpdateControls must be called afterwards to copy
 * the model into the controls. A shared updating flag marks changes made by code, so the
 * ValueChanged and CheckedChanged handlers ignore them instead of writing them back. After a user
 * edit the handlers raise TypeChanged, except that a hinge edit raises it only when the model's
 * hinge really ends up different.
 */
using Brivelin.CyAEC.Elements.OpeningConstruction;

namespace Brivelin.CyAEC.Controls.OpeningConstruction {

   public class CasementTypeControl : System.Windows.Forms.UserControl {

      /// <summary>
      /// The model being edited. While it is null, UpdateControls and all three change handlers
      /// return without doing anything.
      /// </summary>
      Casement casement;

      /// <summary>
      /// True while code, not the user, is setting control values. All three change handlers check
      /// it so the model is not written back into itself.
      /// </summary>
      bool updating;

      System.ComponentModel.IContainer components;

      System.Windows.Forms.GroupBox gbType;

      Infragistics.Win.UltraWinEditors.UltraOptionSet osType;

      System.Windows.Forms.GroupBox gbHinge;

      Infragistics.Win.UltraWinEditors.UltraOptionSet osHinge;

      System.Windows.Forms.CheckBox cbOpensOutside;

      public CasementTypeControl ()
      {
         InitializeComponent();
      }

[System.ComponentModel.Description("Occurs when the user changed one of the type parameters.")]
      public event System.EventHandler TypeChanged;

[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
[System.ComponentModel.Browsable(false)]
      public Casement Casement {
         get {
            return casement;
         }

         // Assigning neither refreshes the controls nor raises TypeChanged; the caller must follow
         // with UpdateControls.
         set {
            casement = value;
         }
      }

      /// <summary>
      /// Copies the type, hinge and opening flag into the controls. The enum values are cast to int
      /// because the option items carry integer DataValues, 0 to 13 for types and 0 to 3 for
      /// hinges, so enum value 2 selects the item whose DataValue is 2. The flag is reset in
      /// finally, so an exception from a setter cannot leave the handlers muted for good.
      /// </summary>
      internal void UpdateControls ()
      {
         if (casement == null) {
            return ;
         }
         updating = true;
         try {
            osType.Value = (int) casement.Type;
            osHinge.Value = (int) casement.Hinge;
            cbOpensOutside.Checked = casement.OpensOutside;
         } finally {
            updating = false;
         }
      }

      /// <summary>
      /// Calls subscribers synchronously with empty arguments. A derived class can override it to
      /// change or extend the notification.
      /// </summary>
      protected virtual void FireTypeChanged ()
      {
         if (TypeChanged != null) {
            TypeChanged(this, System.EventArgs.Empty);
         }
      }

      /// <summary>
      /// Stores the chosen type in the model, then calls ValidateHinge to reconcile the hinge with
      /// it. When that returns true, the hinge option is re-read from the model with the updating
      /// flag set, so this write does not run OnHingeValueChanged. TypeChanged is raised whether or
      /// not the hinge moved.
      /// </summary>
      void OnTypeValueChanged (object sender, System.EventArgs e)
      {
         if (updating || casement == null) {
            return ;
         }
         // The option value is cast back to CasementType, which relies on each item's DataValue
         // matching the enum's numeric value.
         casement.Type = (CasementType) osType.Value;
         if (casement.ValidateHinge()) {
            updating = true;
            try {
               osHinge.Value = (int) casement.Hinge;
            } finally {
               updating = false;
            }
         }
         FireTypeChanged();
      }

      void OnHingeValueChanged (object sender, System.EventArgs e)
      {
         if (updating || casement == null) {
            return ;
         }
         // Saved so the event fires only when the hinge left after validation differs from the
         // starting one.
         HingePlacement oldHinge = casement.Hinge;
         casement.Hinge = (HingePlacement) osHinge.Value;
         // Example: the hinge is 0 and the user picks 2. If ValidateHinge returns true and the
         // model's hinge is 0 again, the option set is reset to 0, the two hinges compare equal,
         // and no TypeChanged is raised.
         if (casement.ValidateHinge()) {
            updating = true;
            try {
               osHinge.Value = (int) casement.Hinge;
            } finally {
               updating = false;
            }
         }
         if (casement.Hinge != oldHinge) {
            FireTypeChanged();
         }
      }

      /// <summary>
      /// The opening direction has no validation step, so every user toggle is stored and
      /// announced.
      /// </summary>
      void OnOpensOutsideChanged (object sender, System.EventArgs e)
      {
         if (updating || casement == null) {
            return ;
         }
         casement.OpensOutside = cbOpensOutside.Checked;
         FireTypeChanged();
      }

      /// <summary>
      /// On explicit disposal, disposes the components container if there is one, then the base
      /// control.
      /// </summary>
      protected override void Dispose (bool disposing)
      {
         if (disposing) {
            if (components != null) {
               components.Dispose();
            }
         }
         base.Dispose(disposing);
      }

      /// <summary>
      /// Builds the layout with a ComponentResourceManager: ApplyResources reads position, size and
      /// text for each control and option item from this type's resources, keyed by the same
      /// strings used as names. The change handlers are attached during construction, before any
      /// Casement is assigned, so if they fire here they return early through the null check.
      /// </summary>
      void InitializeComponent ()
      {
         Infragistics.Win.ValueListItem typeItem0 = new Infragistics.Win.ValueListItem();
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CasementTypeControl));
         Infragistics.Win.ValueListItem typeItem1 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem2 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem3 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem4 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem5 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem6 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem7 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem8 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem9 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem10 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem11 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem12 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem typeItem13 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem hingeItem0 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem hingeItem1 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem hingeItem2 = new Infragistics.Win.ValueListItem();
         Infragistics.Win.ValueListItem hingeItem3 = new Infragistics.Win.ValueListItem();
         gbType = new System.Windows.Forms.GroupBox();
         osType = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
         gbHinge = new System.Windows.Forms.GroupBox();
         osHinge = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
         cbOpensOutside = new System.Windows.Forms.CheckBox();
         // SuspendLayout and BeginInit hold back layout and option-set initialization until every
         // property and item is set; the matching calls at the end release them.
         gbType.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize) osType).BeginInit();
         gbHinge.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize) osHinge).BeginInit();
         this.SuspendLayout();
         gbType.Controls.Add(osType);
         resources.ApplyResources(gbType, A.PP.L(79688));
         gbType.Name = A.PP.L(79688);
         gbType.TabStop = false;
         osType.BackColor = System.Drawing.Color.Transparent;
         osType.BackColorInternal = System.Drawing.Color.Transparent;
         osType.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
         typeItem0.DataValue = 0;
         resources.ApplyResources(typeItem0, A.PP.L(79703));
         typeItem1.DataValue = 1;
         resources.ApplyResources(typeItem1, A.PP.L(79734));
         typeItem2.DataValue = 2;
         resources.ApplyResources(typeItem2, A.PP.L(79765));
         typeItem3.DataValue = 3;
         resources.ApplyResources(typeItem3, A.PP.L(79796));
         typeItem4.DataValue = 4;
         resources.ApplyResources(typeItem4, A.PP.L(79827));
         typeItem5.DataValue = 5;
         resources.ApplyResources(typeItem5, A.PP.L(79858));
         typeItem6.DataValue = 6;
         resources.ApplyResources(typeItem6, A.PP.L(79889));
         typeItem7.DataValue = 7;
         resources.ApplyResources(typeItem7, A.PP.L(79920));
         typeItem8.DataValue = 8;
         resources.ApplyResources(typeItem8, A.PP.L(79951));
         typeItem9.DataValue = 9;
         resources.ApplyResources(typeItem9, A.PP.L(79982));
         typeItem10.DataValue = 10;
         resources.ApplyResources(typeItem10, A.PP.L(80013));
         typeItem11.DataValue = 11;
         resources.ApplyResources(typeItem11, A.PP.L(80044));
         typeItem12.DataValue = 12;
         resources.ApplyResources(typeItem12, A.PP.L(80075));
         typeItem13.DataValue = 13;
         resources.ApplyResources(typeItem13, A.PP.L(80106));
         osType.Items.AddRange(new Infragistics.Win.ValueListItem[] {
                  typeItem0,
                  typeItem1,
                  typeItem2,
                  typeItem3,
                  typeItem4,
                  typeItem5,
                  typeItem6,
                  typeItem7,
                  typeItem8,
                  typeItem9,
                  typeItem10,
                  typeItem11,
                  typeItem12,
                  typeItem13});
         osType.ItemSpacingHorizontal = 8;
         osType.ItemSpacingVertical = 4;
         resources.ApplyResources(osType, A.PP.L(80137));
         osType.Name = A.PP.L(80137);
         osType.TextIndentation = 2;
         osType.ValueChanged += new System.EventHandler(OnTypeValueChanged);
         gbHinge.Controls.Add(osHinge);
         resources.ApplyResources(gbHinge, A.PP.L(80152));
         gbHinge.Name = A.PP.L(80152);
         gbHinge.TabStop = false;
         osHinge.BackColor = System.Drawing.Color.Transparent;
         osHinge.BackColorInternal = System.Drawing.Color.Transparent;
         osHinge.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
         hingeItem0.DataValue = 0;
         resources.ApplyResources(hingeItem0, A.PP.L(80169));
         hingeItem1.DataValue = 1;
         resources.ApplyResources(hingeItem1, A.PP.L(80200));
         hingeItem2.DataValue = 2;
         resources.ApplyResources(hingeItem2, A.PP.L(80231));
         hingeItem3.DataValue = 3;
         resources.ApplyResources(hingeItem3, A.PP.L(80262));
         osHinge.Items.AddRange(new Infragistics.Win.ValueListItem[] {
                  hingeItem0,
                  hingeItem1,
                  hingeItem2,
                  hingeItem3});
         // The hinge set uses wider horizontal spacing than the type set (24 against 8), spreading
         // its four options across the box.
         osHinge.ItemSpacingHorizontal = 24;
         osHinge.ItemSpacingVertical = 4;
         resources.ApplyResources(osHinge, A.PP.L(80293));
         osHinge.Name = A.PP.L(80293);
         osHinge.TextIndentation = 2;
         osHinge.ValueChanged += new System.EventHandler(OnHingeValueChanged);
         resources.ApplyResources(cbOpensOutside, A.PP.L(80310));
         cbOpensOutside.Name = A.PP.L(80310);
         cbOpensOutside.UseVisualStyleBackColor = true;
         cbOpensOutside.CheckedChanged += new System.EventHandler(OnOpensOutsideChanged);
         resources.ApplyResources(this, A.PP.L(4856));
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.Controls.Add(cbOpensOutside);
         this.Controls.Add(gbHinge);
         this.Controls.Add(gbType);
         this.Name = A.PP.L(80341);
         gbType.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize) osType).EndInit();
         gbHinge.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize) osHinge).EndInit();
         this.ResumeLayout(false);
         this.PerformLayout();
      }
   }
}
