/*
 * Shows a casement's type description on a flat drop-down button and edits the casement in a
 * CasementTypeControl popup. The popup control is created on the first opening and reused after
 * that; each time it opens, it receives the current Casement and refreshes. Its TypeChanged is
 * forwarded: the button text is refreshed from GetTypeDescription, and this control raises its own
 * TypeChanged. Pressing Escape in the popup closes it.
 */
using Brivelin.CyAEC.Elements.OpeningConstruction;

namespace Brivelin.CyAEC.Controls.OpeningConstruction {

[System.ComponentModel.DefaultEvent("TypeChanged")]
[System.ComponentModel.ToolboxItem(true)]
   public class CasementTypeEditor : System.Windows.Forms.UserControl {

      Casement casement;

      CasementTypeControl typeControl;

      Infragistics.Win.Misc.UltraDropDownButton ddbType;

      Infragistics.Win.Misc.UltraPopupControlContainer popupContainer;

      System.ComponentModel.IContainer components;

      public CasementTypeEditor ()
      {
         InitializeComponent();
         // Links the button to the popup container, which exists only after InitializeComponent
         // has run.
         ddbType.PopupItem = popupContainer;
      }

      protected override void Dispose (bool disposing)
      {
         if (disposing) {
            if (components != null) {
               components.Dispose();
            }
            // The popup control is created on demand and is not added to the components container,
            // so it is disposed separately here.
            if (typeControl != null) {
               typeControl.Dispose();
            }
         }
         base.Dispose(disposing);
      }

[System.ComponentModel.Description("Occurs when the user changed one of the parameters.")]
      public event System.EventHandler TypeChanged;

[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
[System.ComponentModel.Browsable(false)]
      public Casement Casement {
         get {
            return casement;
         }

         // Updates only the button text; a popup control that already exists keeps its previous
         // casement until the next opening.
         set {
            casement = value;
            UpdateButtonText();
         }
      }

      /// <summary>
      /// Runs before each display. The first time, it builds the popup control, gives it a border,
      /// subscribes to its KeyDown and TypeChanged events, and hands it to the container; later
      /// openings only pass the current casement. UpdateControls then loads the casement into the
      /// option sets.
      /// </summary>
      void OnPopupOpening (object sender, System.ComponentModel.CancelEventArgs e)
      {
         if (typeControl == null) {
            typeControl = new CasementTypeControl();
            typeControl.Casement = casement;
            typeControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            typeControl.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OnPopupKeyDown);
            typeControl.TypeChanged += new System.EventHandler(this.OnPopupTypeChanged);
            popupContainer.PopupControl = typeControl;
         } else {
            typeControl.Casement = casement;
         }
         typeControl.UpdateControls();
      }

      /// <summary>
      /// Moves focus into the popup when it does not have it, so key presses such as Escape reach
      /// OnPopupKeyDown.
      /// </summary>
      void OnPopupOpened (object sender, System.EventArgs e)
      {
         Infragistics.Win.Misc.UltraPopupControlContainer container = sender as Infragistics.Win.Misc.UltraPopupControlContainer;
         if (container != null) {
            if (container.PopupControl != null) {
               if (!container.PopupControl.ContainsFocus) {
                  container.PopupControl.Focus();
               }
            }
         }
      }

      void OnPopupKeyDown (object sender, System.Windows.Forms.KeyEventArgs e)
      {
         if (e.KeyCode == System.Windows.Forms.Keys.Escape) {
            popupContainer.Close();
         }
      }

      void OnPopupTypeChanged (object sender, System.EventArgs e)
      {
         this.UpdateButtonText();
         FireTypeChanged();
      }

      protected virtual void FireTypeChanged ()
      {
         if (TypeChanged != null) {
            TypeChanged(this, System.EventArgs.Empty);
         }
      }

      /// <summary>
      /// A null casement leaves the previous button text in place.
      /// </summary>
      void UpdateButtonText ()
      {
         if (casement == null) {
            return ;
         }
         ddbType.Text = casement.GetTypeDescription();
      }

      void InitializeComponent ()
      {
         // This container owns the popup container and is disposed in Dispose.
         components = new System.ComponentModel.Container();
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CasementTypeEditor));
         ddbType = new Infragistics.Win.Misc.UltraDropDownButton();
         popupContainer = new Infragistics.Win.Misc.UltraPopupControlContainer(components);
         this.SuspendLayout();
         ddbType.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat;
         resources.ApplyResources(ddbType, A.PP.L(35297));
         ddbType.Name = A.PP.L(35297);
         ddbType.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
         ddbType.WrapText = false;
         popupContainer.Opened += new System.EventHandler(OnPopupOpened);
         popupContainer.Opening += new System.ComponentModel.CancelEventHandler(OnPopupOpening);
         this.Controls.Add(ddbType);
         this.Name = A.PP.L(80380);
         resources.ApplyResources(this, A.PP.L(4856));
         this.ResumeLayout(false);
      }
   }
}
