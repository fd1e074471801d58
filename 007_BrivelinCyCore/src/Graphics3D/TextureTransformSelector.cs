/*
 * Shows a drop-down button whose popup hosts a TextureEditor for the assigned Transform3D. The
 * editor is created on the first popup opening and then reused; each opening hands it the current
 * transform, which it edits in place. Its TextureTransformed events and the popup's opening and
 * closing are re-raised as this control's own events, with this control as sender.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;
using Brivelin.CyMath;

namespace Brivelin.CyCore.Graphics3D {
   [ToolboxItem(true)]
   public class TextureTransformSelector : UserControl {
      /// <summary>
      /// Required designer variable.
      /// </summary>
      private Infragistics.Win.Misc.UltraDropDownButton ultraDropDownButton1;
      private Infragistics.Win.Misc.UltraPopupControlContainer ultraPopupControlContainer1;
      private System.Windows.Forms.ImageList imageList1;
      private System.Windows.Forms.ToolTip toolTip1;
      private System.ComponentModel.IContainer components;
      private Transform3D textureTransform;
      /// <summary>
      /// Created on the first popup opening; null before that and after disposal.
      /// </summary>
      private TextureEditor panel;

      public TextureTransformSelector() {
         InitializeComponent();
         // Binds the popup to the button so pressing it opens the popup; Closed is hooked here,
         // while Opening is hooked in InitializeComponent.
         ultraDropDownButton1.PopupItem = ultraPopupControlContainer1;
         ultraPopupControlContainer1.Closed += OnPopupClosed;
      }

      #region Infrastructure

      /// <summary> 
      /// Clean up any resources being used.
      /// </summary>
      protected override void Dispose(bool disposing) {
         if (disposing) {
            if (components != null) {
               components.Dispose();
            }
            // The panel is created in code rather than added to components, so it is disposed here
            // explicitly.
            if (panel != null) {
               panel.Dispose();
               panel = null;
            }
         }
         base.Dispose(disposing);
      }
      #endregion
      #region Public events
      private EventHandler textureTransformedHandler;
      [Description("Occurs when the user changed the transformation of the property 'TextureTransform.")]
      public event EventHandler TextureTransformed {
         add {
            textureTransformedHandler += value;
         }
         remove {
            textureTransformedHandler -= value;
         }
      }

      private EventHandler popupClosedHandler;
      [Description("Occurs after the popup control has been closed.")]
      public event EventHandler PopupClosed {
         add {
            popupClosedHandler += value;
         }
         remove {
            popupClosedHandler -= value;
         }
      }

      private EventHandler popupOpeningHandler;
      [Description("Occurs while the popup control is opening.")]
      public event EventHandler PopupOpening {
         add {
            popupOpeningHandler += value;
         }
         remove {
            popupOpeningHandler -= value;
         }
      }

      #endregion
      #region Public properties
      public Transform3D TextureTransform {
         get {
            return textureTransform;
         }
         // The button is enabled only while a transform is set, so the popup cannot be opened with
         // nothing to edit.
         set {
            textureTransform = value;
            ultraDropDownButton1.Enabled = ((textureTransform != null) ? true : false);
         }
      }
      #endregion
      #region DesignerCode
      /// <summary>
      /// Most button and control settings come from resources; the Enabled value read here is
      /// replaced whenever TextureTransform is assigned.
      /// </summary>
      private void InitializeComponent() {
         this.components = new System.ComponentModel.Container();
         System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(TextureTransformSelector));
         Infragistics.Win.Appearance ultraDropDownButtonAppearance1 = new Infragistics.Win.Appearance();
         this.ultraDropDownButton1 = new Infragistics.Win.Misc.UltraDropDownButton();
         this.imageList1 = new System.Windows.Forms.ImageList(this.components);
         this.ultraPopupControlContainer1 = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
         this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
         this.SuspendLayout();
         // 
         // ultraDropDownButton1
         // 
         this.ultraDropDownButton1.AccessibleDescription = resources.GetString(A.UA.L(118572));
         this.ultraDropDownButton1.AccessibleName = resources.GetString(A.UA.L(118659));
         this.ultraDropDownButton1.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject(A.UA.L(118732))));
         ultraDropDownButtonAppearance1.Image = 0;
         this.ultraDropDownButton1.Appearance = ultraDropDownButtonAppearance1;
         this.ultraDropDownButton1.AutoSize = ((bool)(resources.GetObject(A.UA.L(118789))));
         this.ultraDropDownButton1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject(A.UA.L(118850))));
         this.ultraDropDownButton1.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject(A.UA.L(118925))));
         this.ultraDropDownButton1.Enabled = ((bool)(resources.GetObject(A.UA.L(118978))));
         this.ultraDropDownButton1.Font = ((System.Drawing.Font)(resources.GetObject(A.UA.L(119037))));
         this.ultraDropDownButton1.ImageList = this.imageList1;
         this.ultraDropDownButton1.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject(A.UA.L(119090))));
         this.ultraDropDownButton1.Location = ((System.Drawing.Point)(resources.GetObject(A.UA.L(119149))));
         this.ultraDropDownButton1.Name = A.UA.L(119210);
         this.ultraDropDownButton1.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject(A.UA.L(119253))));
         this.ultraDropDownButton1.Size = ((System.Drawing.Size)(resources.GetObject(A.UA.L(119320))));
         this.ultraDropDownButton1.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
         this.ultraDropDownButton1.TabIndex = ((int)(resources.GetObject(A.UA.L(119373))));
         this.ultraDropDownButton1.Text = resources.GetString(A.UA.L(119434));
         this.toolTip1.SetToolTip(this.ultraDropDownButton1, resources.GetString(A.UA.L(119487)));
         this.ultraDropDownButton1.Visible = ((bool)(resources.GetObject(A.UA.L(119546))));
         // 
         // imageList1
         // 
         this.imageList1.ImageSize = ((System.Drawing.Size)(resources.GetObject(A.UA.L(119605))));
         this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject(A.UA.L(119646))));
         this.imageList1.TransparentColor = System.Drawing.Color.Magenta;
         // 
         // ultraPopupControlContainer1
         // 
         this.ultraPopupControlContainer1.Opening += new CancelEventHandler(OnPopupOpening);
         // 
         // TextureTransformSelector
         // 
         this.AccessibleDescription = resources.GetString(A.UA.L(21827));
         this.AccessibleName = resources.GetString(A.UA.L(21882));
         this.AutoScroll = ((bool)(resources.GetObject(A.UA.L(21923))));
         this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject(A.UA.L(21956))));
         this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject(A.UA.L(22001))));
         this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject(A.UA.L(22048))));
         this.Controls.Add(this.ultraDropDownButton1);
         this.Enabled = ((bool)(resources.GetObject(A.UA.L(22091))));
         this.Font = ((System.Drawing.Font)(resources.GetObject(A.UA.L(22118))));
         this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject(A.UA.L(22139))));
         this.Location = ((System.Drawing.Point)(resources.GetObject(A.UA.L(22166))));
         this.Name = A.UA.L(119691);
         this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject(A.UA.L(22238))));
         this.Size = ((System.Drawing.Size)(resources.GetObject(A.UA.L(16062))));
         this.toolTip1.SetToolTip(this, resources.GetString(A.UA.L(115699)));
         this.ResumeLayout(false);
      }
      #endregion
      #region Event Triggers

      /// <summary>
      /// Relays editor changes with this control as sender and null event data.
      /// </summary>
      private void OnTextureTransformed(object sender, EventArgs e) {
         if (textureTransformedHandler != null) {
            textureTransformedHandler(this, null);
         }
      }

      /// <summary>
      /// Escape pressed in the editor panel closes the popup.
      /// </summary>
      private void OnKeyDown(object sender, KeyEventArgs e) {
         if (e.KeyCode == Keys.Escape) {
            ultraPopupControlContainer1.Close();
         }
      }

      private void OnPopupOpening(object sender, CancelEventArgs e) {
         if (panel == null) {
            panel = new TextureEditor();
            panel.KeyDown += new KeyEventHandler(OnKeyDown);
            panel.TextureTransformed += new EventHandler(OnTextureTransformed);
            ultraPopupControlContainer1.PopupControl = panel;
         }
         // Passed on every opening so the editor re-reads the transform and takes a fresh original
         // copy for reset.
         panel.TextureTransform = textureTransform;
         if (popupOpeningHandler != null) {
            popupOpeningHandler(this, null);
         }
      }

      private void OnPopupClosed(object sender, EventArgs e) {
         if (popupClosedHandler != null) {
            popupClosedHandler(this, null);
         }
      }
      #endregion
   }
}
