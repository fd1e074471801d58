/*
 * Edits the start and end points of a bar on a dialog page. Two group boxes each hold X and Y
 * numeric length editors, plus a fix checkbox for each axis. The constructor either builds every
 * control through InitializeLayout or, when preInitialize is true, only reads the page size and
 * text from resources and creates no controls. UpdateDialogData then copies values in one
 * direction per call: with false it loads data.Bar into the controls, and with true it writes the
 * controls back into data.Bar. The updatingDialogData flag blocks nested calls while either copy
 * runs.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using System.ComponentModel;

using Infragistics.Win;
using Infragistics.Win.Misc;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;

namespace Brivelin.CyAEC.Controls.OpeningConstruction {

   public partial class BaseBarPropertiesPage : CyUserDialogPage {

      /// <summary>
      /// Frames the start point's rows; InitializeLayout places it at (3,3) with a size of 292 by
      /// 78.
      /// </summary>
      UltraGroupBox ugbStart;

      NumericEditor neStartPosX;

      Label lbStartX;

      NumericEditor neStartPosY;

      CheckBox cbFixStartPosX;

      Label lbStartY;

      CheckBox cbFixStartPosY;

      /// <summary>
      /// Frames the end point's rows with the same size and inner layout as the start group.
      /// </summary>
      UltraGroupBox ugbEnd;

      CheckBox cbFixEndPosY;

      CheckBox cbFixEndPosX;

      Label lbEndY;

      NumericEditor neEndPosY;

      NumericEditor neEndPosX;

      Label lbEndX;
      /// <summary>
      /// Released by Dispose when it is not null.
      /// </summary>
      private readonly System.ComponentModel.Container components;
      /// <summary>
      /// Default construction builds the full control layout by passing preInitialize as false.
      /// </summary>
      public BaseBarPropertiesPage () : 
            this(false)
      {
      }

      /// <summary>
      /// When preInitialize is true, no child controls are created: only preInitialized,
      /// preInitSize and preInitText are set, the last two from this type's resource entries for
      /// the page size and text. The editor and checkbox fields are assigned only by
      /// InitializeLayout, so UpdateDialogData works only after the layout has been built.
      /// </summary>
      public BaseBarPropertiesPage (bool preInitialize)
      {
         if (preInitialize) {
            preInitialized = true;
            ResourceManager resources = new ResourceManager(typeof(BaseBarPropertiesPage));
            // The resource object is cast straight to Size, so a missing entry or one that is not
            // a Size makes the cast throw.
            preInitSize = (System.Drawing.Size) resources.GetObject("$this.Size");
            preInitText = resources.GetString("$this.Text");
         } else {
            InitializeLayout();
         }
      }

      /// <summary>
      /// Releases the components container only on explicit disposal, then lets the base class
      /// dispose the page and its child controls.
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
      /// updateDialogData chooses the direction. False loads the controls from data.Bar and returns
      /// DialogDataInitialized; true stores the controls into data.Bar and returns
      /// SourceDataUpdated. Example: a bar with StartPos.x 2.5 and FixEndPosY true shows 2.5 in the
      /// start X editor and a checked end Y box; if the user changes X to 3 and the page is called
      /// with true, StartPos.x becomes 3.
      /// </summary>
      protected override UpdateDialogDataResult UpdateDialogData (bool updateDialogData)
      {
         // Setting control values can raise change notifications that lead back here, so a
         // re-entrant call made during a copy does nothing and returns Nothing.
         if (updatingDialogData) {
            return UpdateDialogDataResult.Nothing;
         }
         // Data must be a BaseBarProperties. Any other object, or null, is reported as
         // InvalidSourceData and the controls are left unchanged.
         BaseBarProperties data = Data as BaseBarProperties;
         if (data == null) {
            return UpdateDialogDataResult.InvalidSourceData;
         }
         updatingDialogData = true;
         UpdateDialogDataResult result;
         if (!updateDialogData) {
            // Each axis maps one to one: the X editors and X checkboxes go to the x coordinates
            // and the FixStartPosX and FixEndPosX flags, and the Y controls go to their y
            // counterparts.
            neStartPosX.Value = data.Bar.StartPos.x;
            neStartPosY.Value = data.Bar.StartPos.y;
            neEndPosX.Value = data.Bar.EndPos.x;
            neEndPosY.Value = data.Bar.EndPos.y;
            cbFixStartPosX.Checked = data.Bar.FixStartPosX;
            cbFixStartPosY.Checked = data.Bar.FixStartPosY;
            cbFixEndPosX.Checked = data.Bar.FixEndPosX;
            cbFixEndPosY.Checked = data.Bar.FixEndPosY;
            result = UpdateDialogDataResult.DialogDataInitialized;
         } else {
            // This method applies no clamping, so editor values are stored as they stand; the only
            // limit is the editors' MinValue of -100, set in InitializeLayout.
            data.Bar.StartPos.x = neStartPosX.Value;
            data.Bar.StartPos.y = neStartPosY.Value;
            data.Bar.EndPos.x = neEndPosX.Value;
            data.Bar.EndPos.y = neEndPosY.Value;
            data.Bar.FixStartPosX = cbFixStartPosX.Checked;
            data.Bar.FixStartPosY = cbFixStartPosY.Checked;
            data.Bar.FixEndPosX = cbFixEndPosX.Checked;
            data.Bar.FixEndPosY = cbFixEndPosY.Checked;
            result = UpdateDialogDataResult.SourceDataUpdated;
         }
         updatingDialogData = false;
         return result;
      }

      /// <summary>
      /// Builds both group boxes and the six children in each. All controls are created first.
      /// BeginInit and SuspendLayout then hold back initialization and layout while properties are
      /// set, and the matching EndInit, ResumeLayout and PerformLayout calls at the end let layout
      /// run once with the final sizes.
      /// </summary>
      void InitializeLayout ()
      {
         ugbStart = new UltraGroupBox();
         cbFixStartPosY = new CheckBox();
         cbFixStartPosX = new CheckBox();
         lbStartY = new Label();
         neStartPosY = new NumericEditor();
         neStartPosX = new NumericEditor();
         lbStartX = new Label();
         ugbEnd = new UltraGroupBox();
         cbFixEndPosY = new CheckBox();
         cbFixEndPosX = new CheckBox();
         lbEndY = new Label();
         neEndPosY = new NumericEditor();
         neEndPosX = new NumericEditor();
         lbEndX = new Label();
         ((System.ComponentModel.ISupportInitialize) (ugbStart)).BeginInit();
         ugbStart.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize) (neStartPosY)).BeginInit();
         ((System.ComponentModel.ISupportInitialize) (neStartPosX)).BeginInit();
         ((System.ComponentModel.ISupportInitialize) (ugbEnd)).BeginInit();
         ugbEnd.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize) (neEndPosY)).BeginInit();
         ((System.ComponentModel.ISupportInitialize) (neEndPosX)).BeginInit();
         ((System.ComponentModel.ISupportInitialize) (this)).BeginInit();
         SuspendLayout();
         ugbStart.Controls.Add(cbFixStartPosY);
         ugbStart.Controls.Add(cbFixStartPosX);
         ugbStart.Controls.Add(lbStartY);
         ugbStart.Controls.Add(neStartPosY);
         ugbStart.Controls.Add(neStartPosX);
         ugbStart.Controls.Add(lbStartX);
         // Inside each group the labels sit at x=8, the editors at x=80 and the checkboxes at
         // x=206, with the X row near y=20 and the Y row near y=46. The end group repeats these
         // coordinates inside its own box.
         ugbStart.Location = new Point(3, 3);
         ugbStart.Name = A.PP.L(80417);
         ugbStart.Size = new Size(292, 78);
         // Tab order goes through the start group (TabIndex 15) before the end group (16). Within
         // each group, label X, editor X, editor Y, label Y, checkbox X and checkbox Y take
         // indexes 2 to 7.
         ugbStart.TabIndex = 15;
         ugbStart.Text = A.PP.L(80434);
         cbFixStartPosY.AutoSize = true;
         cbFixStartPosY.Location = new Point(206, 49);
         cbFixStartPosY.Name = A.PP.L(80459);
         cbFixStartPosY.Size = new Size(78, 17);
         cbFixStartPosY.TabIndex = 7;
         // All four fix checkboxes use the same text key, and both groups share one label key per
         // axis, so the start and end rows read alike.
         cbFixStartPosY.Text = A.PP.L(80484);
         cbFixStartPosY.UseVisualStyleBackColor = true;
         cbFixStartPosX.AutoSize = true;
         cbFixStartPosX.Location = new Point(206, 23);
         cbFixStartPosX.Name = A.PP.L(80507);
         cbFixStartPosX.Size = new Size(78, 17);
         cbFixStartPosX.TabIndex = 6;
         cbFixStartPosX.Text = A.PP.L(80484);
         cbFixStartPosX.UseVisualStyleBackColor = true;
         lbStartY.AutoSize = true;
         lbStartY.ImeMode = ImeMode.NoControl;
         lbStartY.Location = new Point(8, 50);
         lbStartY.Name = A.PP.L(80532);
         lbStartY.Size = new Size(66, 13);
         lbStartY.TabIndex = 5;
         lbStartY.Text = A.PP.L(80551);
         neStartPosY.BackColor = Color.Transparent;
         neStartPosY.Location = new Point(80, 46);
         // Each position editor accepts values down to -100, starts at 1 until UpdateDialogData
         // fills it, and is typed as a Length value.
         neStartPosY.MinValue = -100d;
         neStartPosY.Name = A.PP.L(80576);
         neStartPosY.Size = new Size(120, 22);
         neStartPosY.TabIndex = 4;
         neStartPosY.Value = 1d;
         neStartPosY.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
         neStartPosX.BackColor = Color.Transparent;
         neStartPosX.Location = new Point(80, 20);
         neStartPosX.MinValue = -100d;
         neStartPosX.Name = A.PP.L(80595);
         neStartPosX.Size = new Size(120, 22);
         neStartPosX.TabIndex = 3;
         neStartPosX.Value = 1d;
         neStartPosX.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
         lbStartX.AutoSize = true;
         lbStartX.ImeMode = ImeMode.NoControl;
         lbStartX.Location = new Point(8, 24);
         lbStartX.Name = A.PP.L(80614);
         lbStartX.Size = new Size(66, 13);
         lbStartX.TabIndex = 2;
         lbStartX.Text = A.PP.L(80633);
         ugbEnd.Controls.Add(cbFixEndPosY);
         ugbEnd.Controls.Add(cbFixEndPosX);
         ugbEnd.Controls.Add(lbEndY);
         ugbEnd.Controls.Add(neEndPosY);
         ugbEnd.Controls.Add(neEndPosX);
         ugbEnd.Controls.Add(lbEndX);
         // The end group starts at y=87: the start group's top of 3, plus its height of 78, plus a
         // 6-pixel gap.
         ugbEnd.Location = new Point(3, 87);
         ugbEnd.Name = A.PP.L(80658);
         ugbEnd.Size = new Size(292, 78);
         ugbEnd.TabIndex = 16;
         ugbEnd.Text = A.PP.L(80671);
         cbFixEndPosY.AutoSize = true;
         cbFixEndPosY.Location = new Point(206, 49);
         cbFixEndPosY.Name = A.PP.L(80688);
         cbFixEndPosY.Size = new Size(78, 17);
         cbFixEndPosY.TabIndex = 7;
         cbFixEndPosY.Text = A.PP.L(80484);
         cbFixEndPosY.UseVisualStyleBackColor = true;
         cbFixEndPosX.AutoSize = true;
         cbFixEndPosX.Location = new Point(206, 23);
         cbFixEndPosX.Name = A.PP.L(80709);
         cbFixEndPosX.Size = new Size(78, 17);
         cbFixEndPosX.TabIndex = 6;
         cbFixEndPosX.Text = A.PP.L(80484);
         cbFixEndPosX.UseVisualStyleBackColor = true;
         lbEndY.AutoSize = true;
         lbEndY.ImeMode = ImeMode.NoControl;
         lbEndY.Location = new Point(8, 50);
         lbEndY.Name = A.PP.L(80730);
         lbEndY.Size = new Size(66, 13);
         lbEndY.TabIndex = 5;
         lbEndY.Text = A.PP.L(80551);
         neEndPosY.BackColor = Color.Transparent;
         neEndPosY.Location = new Point(80, 46);
         neEndPosY.MinValue = -100d;
         neEndPosY.Name = A.PP.L(80745);
         neEndPosY.Size = new Size(120, 22);
         neEndPosY.TabIndex = 4;
         neEndPosY.Value = 1d;
         neEndPosY.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
         neEndPosX.BackColor = Color.Transparent;
         neEndPosX.Location = new Point(80, 20);
         neEndPosX.MinValue = -100d;
         neEndPosX.Name = A.PP.L(80760);
         neEndPosX.Size = new Size(120, 22);
         neEndPosX.TabIndex = 3;
         neEndPosX.Value = 1d;
         neEndPosX.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
         lbEndX.AutoSize = true;
         lbEndX.ImeMode = ImeMode.NoControl;
         lbEndX.Location = new Point(8, 24);
         lbEndX.Name = A.PP.L(80775);
         lbEndX.Size = new Size(66, 13);
         lbEndX.TabIndex = 2;
         lbEndX.Text = A.PP.L(80633);
         Controls.Add(ugbEnd);
         Controls.Add(ugbStart);
         Name = A.PP.L(80790);
         // A page size of 302 by 174 fits the two 292-wide boxes at x=3, with the end box reaching
         // down to y=165.
         Size = new Size(302, 174);
         Text = A.PP.L(75254);
         ((System.ComponentModel.ISupportInitialize) (ugbStart)).EndInit();
         ugbStart.ResumeLayout(false);
         ugbStart.PerformLayout();
         ((System.ComponentModel.ISupportInitialize) (neStartPosY)).EndInit();
         ((System.ComponentModel.ISupportInitialize) (neStartPosX)).EndInit();
         ((System.ComponentModel.ISupportInitialize) (ugbEnd)).EndInit();
         ugbEnd.ResumeLayout(false);
         ugbEnd.PerformLayout();
         ((System.ComponentModel.ISupportInitialize) (neEndPosY)).EndInit();
         ((System.ComponentModel.ISupportInitialize) (neEndPosX)).EndInit();
         ((System.ComponentModel.ISupportInitialize) (this)).EndInit();
         ResumeLayout(false);
      }
   }
}
