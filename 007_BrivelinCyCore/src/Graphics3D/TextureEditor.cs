/*
 * Lets a user edit a texture transform through width and height scale, rotation angle and U/V
 * offset editors. Assigning TextureTransform decomposes the matrix into the editors and keeps a
 * copy as the original. Each later editor change runs ValueChanged, which rebuilds the assigned
 * transform in place and raises TextureTransformed. Reset restores the copy.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyMath;

namespace Brivelin.CyCore.Graphics3D {

   [ToolboxItem(true)]
   public class TextureEditor : UserControl { 
      private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
      private Brivelin.CyGUI.Controls.NumericEditor posV;
      private Brivelin.CyGUI.Controls.NumericEditor posU;
      private System.Windows.Forms.Label LblV;
      private System.Windows.Forms.Label LblU;
      private System.Windows.Forms.Label LblAngle;
      private Brivelin.CyGUI.Controls.NumericEditor angle;
      private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
      private System.Windows.Forms.CheckBox cbLink;
      private System.Windows.Forms.CheckBox cbInverse;
      private System.Windows.Forms.Label LblHeight;
      private System.Windows.Forms.Label LblWidth;
      private Brivelin.CyGUI.Controls.NumericEditor heightScale;
      private Brivelin.CyGUI.Controls.NumericEditor widthScale;
      private System.ComponentModel.Container components;
      private System.Windows.Forms.Button resetBtn;
      /// <summary>
      /// The caller's own transform, not a copy; ValueChanged rewrites it in place, so the caller
      /// sees edits without reassigning.
      /// </summary>
      private Brivelin.CyMath.Transform3D workingTextureTransform;
      /// <summary>
      /// Copy taken on assignment; reset restores it, and the reset button is enabled only while
      /// the working matrix differs from it.
      /// </summary>
      private Brivelin.CyMath.Transform3D originalTextureTransform;
      private readonly Border3DStyle border3DStyle = Border3DStyle.Etched;
      /// <summary>
      /// True while the setter loads decomposed values into the editors, so ValueChanged ignores
      /// the change events this causes.
      /// </summary>
      private bool initializing = false;
      private EventHandler textureTransformedHandler;

      public TextureEditor() {
         InitializeComponent();
      }

      public event EventHandler TextureTransformed {
         add {
            textureTransformedHandler += value;
         }
         remove {
            textureTransformedHandler -= value;
         }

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
         }
         base.Dispose(disposing);
      }

      /// <summary>
      /// Shared handler for the four numeric editors, the reset button and both checkboxes; it does
      /// nothing until a transform is assigned.
      /// </summary>
      private void ValueChanged(object sender, EventArgs e) {
         if ((workingTextureTransform == null) || initializing) {
            return;
         }

         if (sender == widthScale && cbLink.Checked) {
            heightScale.Value = widthScale.Value;
         }

         if (sender == heightScale) {
            if (cbLink.Checked) {
               widthScale.Value = heightScale.Value;
            }
         }

         // Reassigning the property makes the editors show the restored values; the rebuild below
         // then works from them.
         if (sender == resetBtn) {
            workingTextureTransform.CopyValuesFrom(originalTextureTransform);
            TextureTransform = workingTextureTransform;
         }

         // U is capped by the width scale and V by the height scale.
         posU.MaxValue = widthScale.Value;
         posV.MaxValue = heightScale.Value;

         // Rebuilds from identity in a fixed order: scale by the reciprocal of each editor value,
         // then rotate, then move. Example: width 2 and height 4 give scale factors 0.5 and 0.25.
         workingTextureTransform.Reset();
         workingTextureTransform.Scale(1.0d / widthScale.Value, 1.0d / heightScale.Value);
         workingTextureTransform.Rotate(angle.Value);
         workingTextureTransform.Move(posU.Value, posV.Value);
         resetBtn.Enabled = (workingTextureTransform.Matrix != originalTextureTransform.Matrix);

         if (textureTransformedHandler != null) {
            textureTransformedHandler(this, null);
         }
      }
      protected override void OnPaint(PaintEventArgs e) {
         base.OnPaint(e);
         Rectangle rect = new Rectangle(0, 0, this.Size.Width, this.Size.Height);

         ControlPaint.DrawBorder3D(e.Graphics, rect, border3DStyle);
      }
      #endregion
      #region Public properties
      [Browsable(false)]
      public CyMath.Transform3D TextureTransform {
         get {
            return workingTextureTransform;
         }
         set {
            workingTextureTransform = value;
            if (value == null) {
               return;
            }
            initializing = true;

            Vector3 scale = new Vector3();
            Vector3 translation = new Vector3();
            Vector3 rotation = new Vector3();
            Vector3 shear = new Vector3();

            bool succ = Matrix4.Decompose(workingTextureTransform.Matrix, scale, translation, rotation, shear);

            widthScale.Value = 1 / scale.x; // Note: scale is inverted, because OpenGl.LoadIdentity()
            heightScale.Value = 1 / scale.y;

            // Folds an angle of 2π or more down by one turn, e.g. 7.0 becomes about 0.717, toward
            // the angle editor's 2π maximum.
            angle.Value = rotation.z < Util.DegreesToRadians(360)
               ? rotation.z
               : rotation.z - Util.DegreesToRadians(360);

            posU.Value = translation.x;
            posV.Value = translation.y;
            // Link starts checked only when both scales are exactly equal.
            cbLink.Checked = scale.x == scale.y;

            originalTextureTransform = new Transform3D(workingTextureTransform);
            initializing = false;
         }
      }
      #endregion
      #region DesignerCode

      /// <summary>
      /// Scale editors are capped at 10000 and the angle at 2π; posU and posV limits are reset by
      /// ValueChanged from the scales.
      /// </summary>
      private void InitializeComponent() {
          ComponentResourceManager resources = new ComponentResourceManager(typeof(TextureEditor));
         this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
         this.posV = new Brivelin.CyGUI.Controls.NumericEditor();
         this.posU = new Brivelin.CyGUI.Controls.NumericEditor();
         this.LblV = new System.Windows.Forms.Label();
         this.LblU = new System.Windows.Forms.Label();
         this.LblAngle = new System.Windows.Forms.Label();
         this.angle = new Brivelin.CyGUI.Controls.NumericEditor();
         this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
         this.resetBtn = new System.Windows.Forms.Button();
         this.cbLink = new System.Windows.Forms.CheckBox();
         this.cbInverse = new System.Windows.Forms.CheckBox();
         this.LblHeight = new System.Windows.Forms.Label();
         this.LblWidth = new System.Windows.Forms.Label();
         this.heightScale = new Brivelin.CyGUI.Controls.NumericEditor();
         this.widthScale = new Brivelin.CyGUI.Controls.NumericEditor();
         ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
         this.ultraGroupBox1.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this.posV)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this.posU)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this.angle)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
         this.ultraGroupBox2.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this.heightScale)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this.widthScale)).BeginInit();
         this.SuspendLayout();
         // 
         // ultraGroupBox1
         // 
         this.ultraGroupBox1.Controls.Add(this.posV);
         this.ultraGroupBox1.Controls.Add(this.posU);
         this.ultraGroupBox1.Controls.Add(this.LblV);
         this.ultraGroupBox1.Controls.Add(this.LblU);
         this.ultraGroupBox1.Controls.Add(this.LblAngle);
         this.ultraGroupBox1.Controls.Add(this.angle);
         resources.ApplyResources(this.ultraGroupBox1, A.UA.L(118030));
         this.ultraGroupBox1.Name = A.UA.L(118030);
         // 
         // posV
         // 
         this.posV.BackColor = System.Drawing.Color.Transparent;
         resources.ApplyResources(this.posV, A.UA.L(118083));
         this.posV.Name = A.UA.L(118083);
         this.posV.Value = 1D;
         this.posV.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
         this.posV.ValueChanging += new System.EventHandler(this.ValueChanged);
         // 
         // posU
         // 
         this.posU.BackColor = System.Drawing.Color.Transparent;
         resources.ApplyResources(this.posU, A.UA.L(118122));
         this.posU.Name = A.UA.L(118122);
         this.posU.Value = 1D;
         this.posU.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
         this.posU.ValueChanging += new System.EventHandler(this.ValueChanged);
         // 
         // LblV
         // 
         resources.ApplyResources(this.LblV, A.UA.L(118161));
         this.LblV.Name = A.UA.L(118161);
         // 
         // LblU
         // 
         resources.ApplyResources(this.LblU, A.UA.L(118200));
         this.LblU.Name = A.UA.L(118200);
         // 
         // LblAngle
         // 
         resources.ApplyResources(this.LblAngle, A.UA.L(118239));
         this.LblAngle.Name = A.UA.L(118239);
         // 
         // angle
         // 
         this.angle.BackColor = System.Drawing.Color.Transparent;
         resources.ApplyResources(this.angle, A.UA.L(118276));
         this.angle.MaxValue = 6.2831853071795862D;
         this.angle.Name = A.UA.L(118276);
         this.angle.Value = 1D;
         this.angle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
         this.angle.ValueChanging += new System.EventHandler(this.ValueChanged);
         // 
         // ultraGroupBox2
         // 
         this.ultraGroupBox2.Controls.Add(this.resetBtn);
         this.ultraGroupBox2.Controls.Add(this.cbLink);
         this.ultraGroupBox2.Controls.Add(this.cbInverse);
         this.ultraGroupBox2.Controls.Add(this.LblHeight);
         this.ultraGroupBox2.Controls.Add(this.LblWidth);
         this.ultraGroupBox2.Controls.Add(this.heightScale);
         this.ultraGroupBox2.Controls.Add(this.widthScale);
         resources.ApplyResources(this.ultraGroupBox2, A.UA.L(118313));
         this.ultraGroupBox2.Name = A.UA.L(118313);
         // 
         // resetBtn
         // 
         this.resetBtn.Cursor = System.Windows.Forms.Cursors.Default;
         resources.ApplyResources(this.resetBtn, A.UA.L(118342));
         this.resetBtn.Name = A.UA.L(118342);
          this.resetBtn.Click += new System.EventHandler(this.ValueChanged);
         // 
         // cbLink
         // 
         resources.ApplyResources(this.cbLink, A.UA.L(118359));
         this.cbLink.Name = A.UA.L(118359);
          this.cbLink.CheckedChanged += new System.EventHandler(this.ValueChanged);
         // 
         // cbInverse
         // 
         resources.ApplyResources(this.cbInverse, A.UA.L(118386));
         this.cbInverse.Name = A.UA.L(118386);
          this.cbInverse.CheckedChanged += new System.EventHandler(this.ValueChanged);
         // 
         // LblHeight
         // 
         resources.ApplyResources(this.LblHeight, A.UA.L(118417));
         this.LblHeight.Name = A.UA.L(118417);
         // 
         // LblWidth
         // 
         resources.ApplyResources(this.LblWidth, A.UA.L(118450));
         this.LblWidth.Name = A.UA.L(118450);
         // 
         // heightScale
         // 
         this.heightScale.BackColor = System.Drawing.Color.Transparent;
         resources.ApplyResources(this.heightScale, A.UA.L(118481));
         this.heightScale.MaxValue = 10000D;
         this.heightScale.Name = A.UA.L(118481);
         this.heightScale.Value = 1D;
         this.heightScale.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
         this.heightScale.ValueChanging += new System.EventHandler(this.ValueChanged);
         // 
         // widthScale
         // 
         this.widthScale.BackColor = System.Drawing.Color.Transparent;
         resources.ApplyResources(this.widthScale, A.UA.L(118514));
         this.widthScale.MaxValue = 10000D;
         this.widthScale.Name = A.UA.L(118514);
         this.widthScale.Value = 1D;
         this.widthScale.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
         this.widthScale.ValueChanging += new System.EventHandler(this.ValueChanged);
         // 
         // TextureEditor
         // 
         this.Controls.Add(this.ultraGroupBox1);
         this.Controls.Add(this.ultraGroupBox2);
         this.Name = A.UA.L(118545);
         resources.ApplyResources(this, A.UA.L(7918));
         ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
         this.ultraGroupBox1.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this.posV)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this.posU)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this.angle)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
         this.ultraGroupBox2.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this.heightScale)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this.widthScale)).EndInit();
         this.ResumeLayout(false);

      }

      #endregion
   }
}
