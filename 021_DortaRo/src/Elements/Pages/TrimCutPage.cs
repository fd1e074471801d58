/*
 * Previews a trim cut on the TrimCutProperties passed as Data. At init the original objects are
 * removed from the view. Each UpdateDialogData call then removes the previous result held in
 * ObjectsBuffer, cuts again with the current distance, and rebuilds the new buffer in the view. On
 * OK one last update keeps the cut result; on cancel the buffer is removed and the original
 * objects are rebuilt. Once the page has finished, the finished flag stops further cuts.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus;
using DortaRo.Elements;
using DortaRo.Elements.Edit;
using Brivelin.MeltaBex.Geometry;
using Brivelin.MeltaBex;
using DortaRo.Elements.BarTools;


namespace DortaRo.Elements.Pages
{
    public class TrimCutPage : CyUserDialogPage
    {
        #region Properties

        bool cutPerformed = false;

        /// <summary>
        /// Set when the dialog finishes. While it is true, UpdateDialogData still removes the
        /// buffer from the view but no longer cuts or rebuilds.
        /// </summary>
        bool finished = false;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label labelDistance;
        private Brivelin.CyGUI.Controls.NumericEditor numericDistance;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ultraCheckEditorChangeCutingSide;

        #endregion
        #region Implementation

        /// <summary>
        /// Returns before base.OnInitDialogPage when Data is not TrimCutProperties. Otherwise the
        /// originals leave the view before the base init runs.
        /// </summary>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            TrimCutProperties properties = Data as TrimCutProperties;
            if (null == properties)
                return;
            this.RemoveFromView(properties.Objects);
            base.OnInitDialogPage(sender, e);
            cutPerformed = false;
        }
        /// <summary>
        /// Both directions end in a fresh preview. False loads the distance and side flag into the
        /// controls, and true stores them into the properties. After that, any previous buffer is
        /// removed from the view and cleared. The cut uses numericDistance.Value, not
        /// properties.Distance.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if (this.updatingDialogData)
                return UpdateDialogDataResult.NoOperation;
            TrimCutProperties properties = Data as TrimCutProperties;
            if (null == properties)
                return UpdateDialogDataResult.DataTypeInvalid;
            // Visibility is refreshed on every call, before the direction check, so it follows
            // ShowChangeCutingSideButton.
            this.UpdateChangeCutingSideVisibility(properties);
            UpdateDialogDataResult result;
            if (!updateDialogData)
            {

                this.updatingDialogData = true;
                this.numericDistance.Value = properties.Distance;
                ultraCheckEditorChangeCutingSide.Checked
                     = properties.ChangeCutingSide;
                result = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                properties.Distance = this.numericDistance.Value;
                properties.ChangeCutingSide = ultraCheckEditorChangeCutingSide.Checked;
                result = UpdateDialogDataResult.DataValidated;
            }

            /* Remove */
            if (this.RemoveFromView(properties.ObjectsBuffer))
                properties.ObjectsBuffer.Clear();

            /* Cut */
            if (!this.finished)
            {
                // FreeCut selects CutElements instead of CutBars. The objects now in ObjectsBuffer
                // are then rebuilt and shown.
                if (!properties.FreeCut)
                    properties.CutBars(this.numericDistance.Value, true);
                else
                    properties.CutElements(this.numericDistance.Value);
                this.RebuildInView(properties.ObjectsBuffer, true);
            }
            this.updatingDialogData = false;
            return result;
        }

        /// <summary>
        /// Deselects each AECElement in the list and removes it from its document's view; other
        /// entries are skipped. It returns false only for a null list, so the caller clears the
        /// buffer whenever it exists.
        /// </summary>
        bool RemoveFromView(BaseObjectCollList opos)
        {
            if (null == opos)
                return false;
            IIBaseObjectEnumerator ioenm = opos.GetEnumerator();
            while (ioenm.MoveNext())
            {
                AECElement ao = ioenm.Current as AECElement;
                BaseObject bo = ioenm.Current as BaseObject;
                if (null != ao)
                {
                    bo.IsSelected = false;
                    ao.Document.ViewManRemove(ao, true);
                }
            }
            return true;
        }
        /// <summary>
        /// For each AECElement it removes the element from the view, rebuilds its solid geometry
        /// and inserts it again, so the view shows the new geometry. With select true the element
        /// is selected during the reinsert, and it is deselected afterwards in either case.
        /// </summary>
        void RebuildInView(BaseObjectCollList opos, bool select)
        {
            IIBaseObjectEnumerator ioenm = opos.GetEnumerator();
            while (ioenm.MoveNext())
            {
                AECElement ao = ioenm.Current as AECElement;
                BaseObject bo = ioenm.Current as BaseObject;
                if (null != ao)
                {
                    bo.IsSelected = select;
                    ao.Document.ViewManRemove(ao, true); //Important
                    ao.ConstructSolidGeometry();
                    ao.Document.ViewManInsert(ao, true); //Important
                    bo.IsSelected = false;
                }
            }
        }

        /// <summary>
        /// On OK one more update runs before finished is set, so the final cut made with the
        /// current control values stays in the view. On cancel the buffer is removed and the
        /// originals are rebuilt unselected.
        /// </summary>
        protected override void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e)
        {
            if (e.Result == DialogResult.OK)
            {
                /* Actually end the cutting operation */
                this.UpdateDialogData(true);
            }
            else
            {
                //Undo
                TrimCutProperties properties = Data as TrimCutProperties;
                if (null != properties)
                {
                    RemoveFromView(properties.ObjectsBuffer);
                    RebuildInView(properties.Objects, false);
                }
            }
            this.finished = true;
            base.OnFinishingDialogPage(sender, e);
        }

        /// <summary>
        /// The check box is shown only when the properties ask for it.
        /// </summary>
        void UpdateChangeCutingSideVisibility(TrimCutProperties properties)
        {
            ultraCheckEditorChangeCutingSide.Visible
                = properties.ShowChangeCutingSideButton;
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrimCutPage));
            this.labelDistance = new System.Windows.Forms.Label();
            this.numericDistance = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraCheckEditorChangeCutingSide = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            ((System.ComponentModel.ISupportInitialize)(this.numericDistance)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditorChangeCutingSide)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // labelDistance
            // 
            resources.ApplyResources(this.labelDistance, "labelDistance");
            this.labelDistance.Name = "labelDistance";
            // 
            // numericDistance
            // 
            this.numericDistance.BackColor = System.Drawing.Color.Transparent;
            this.numericDistance.DecimalPlaces = -4;
            this.numericDistance.LabelWidth = 40;
            resources.ApplyResources(this.numericDistance, "numericDistance");
            this.numericDistance.MaxValue = 9999;
            this.numericDistance.MinValue = -9999;
            this.numericDistance.Name = "numericDistance";
            this.numericDistance.Value = 1;
            this.numericDistance.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // ultraCheckEditorChangeCutingSide
            // 
            resources.ApplyResources(this.ultraCheckEditorChangeCutingSide, "ultraCheckEditorChangeCutingSide");
            this.ultraCheckEditorChangeCutingSide.Name = "ultraCheckEditorChangeCutingSide";
            // 
            // TrimCutPage
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ultraCheckEditorChangeCutingSide);
            this.Controls.Add(this.numericDistance);
            this.Controls.Add(this.labelDistance);
            this.Name = "TrimCutPage";
            ((System.ComponentModel.ISupportInitialize)(this.numericDistance)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditorChangeCutingSide)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion


    }
}
