/*
 * Edits one CustomHatchDesign through a numeric editor for its DAngle and five CustomHatchLineCrtl
 * children that receive the design's first five lines. Assigning CHatchDesign hands the lines to
 * the children and loads the angle into the editor. Any change in the editor or in a child writes
 * the angle back and then raises ValueChanged to the owner. The _updatingDialogData flag keeps an
 * editor change caused by loading from being written back.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
	public class CustomHatchLayerCrtl : UserControl
	{
		#region === Fields ==========================================================================

		private CustomHatchDesign _cHatchDesign;
		private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
		private Infragistics.Win.Misc.UltraLabel lblColor;
		private Infragistics.Win.Misc.UltraLabel lblTransparency;
		private CustomHatchLineCrtl crtlTemplate;
		private CustomHatchLineCrtl crtl_H3;
		private CustomHatchLineCrtl crtl_H2;
		private CustomHatchLineCrtl crtl_H1;
		private CustomHatchLineCrtl crtl_H0;
		private Infragistics.Win.Misc.UltraLabel lblAngle;
		private Brivelin.CyGUI.Controls.NumericEditor numED_DAngle;
		private Infragistics.Win.Misc.UltraLabel lblDistance;
		private bool _updatingDialogData;
		/// <summary>
		/// Backing delegate for the explicit add and remove accessors of ValueChanged.
		/// </summary>
		private System.EventHandler _valueChanged;

		#endregion

		public CustomHatchLayerCrtl()
		{
			InitializeComponent();
			// Subscribed after InitializeComponent so that the designer's initial values, such as
			// the editor's Value of 1, do not trigger updates.
			this.numED_DAngle.ValueChanged += OnDialogChanged;
			this.crtl_H0.ValueChanged += OnDialogChanged;
			this.crtl_H1.ValueChanged += OnDialogChanged;
			this.crtl_H2.ValueChanged += OnDialogChanged;
			this.crtl_H3.ValueChanged += OnDialogChanged;
			this.crtlTemplate.ValueChanged += OnDialogChanged;
		}

		#region === Event-Handling ==================================================================

		public event EventHandler ValueChanged
		{
			add { _valueChanged += value; }
			remove { _valueChanged -= value; }
		}

		private void OnDialogChanged(object sender, EventArgs e)
		{
			// ValueChanged is raised even when the update returned NoOperation or DataTypeInvalid,
			// so the owner also hears of changes made during loading or while no design is set.
			UpdateDialogDataResult result = UpdateDialogData(true);
			FireValueChanged(e);
		}

		/// <summary>
		/// An exception from a subscriber is logged by its stack trace and does not reach the
		/// control that raised the change.
		/// </summary>
		protected virtual void FireValueChanged(EventArgs e)
		{
			try
			{
				if (_valueChanged != null)
					_valueChanged(this, e);
			}
			catch (Exception exc)
			{
				Logging.Log(this, exc.StackTrace);
			}
		}

        #endregion

        #region === Methodes ========================================================================

        /// <summary>
        /// Only DAngle moves here: true copies the editor into the design, and false copies the
        /// design into the editor. For example, a DAngle of 45 shows as 45 in an editor limited to
        /// -360..360.
        /// </summary>
        protected UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if (_updatingDialogData) return  UpdateDialogDataResult.NoOperation;
            if (_cHatchDesign == null) return UpdateDialogDataResult.DataTypeInvalid;
            _updatingDialogData = true;
            
            UpdateDialogDataResult result;
            if ( updateDialogData)
            {
                _cHatchDesign.DAngle = numED_DAngle.Value;
                result = UpdateDialogDataResult.DataValidated;
            }
            else
            {
                numED_DAngle.Value = _cHatchDesign.DAngle;
                result = UpdateDialogDataResult.DialogUpdated;
            }
            _updatingDialogData = false;
            return result;

        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CustomHatchLayerCrtl));
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblColor = new Infragistics.Win.Misc.UltraLabel();
            this.lblTransparency = new Infragistics.Win.Misc.UltraLabel();
            this.lblAngle = new Infragistics.Win.Misc.UltraLabel();
            this.lblDistance = new Infragistics.Win.Misc.UltraLabel();
            this.numED_DAngle = new Brivelin.CyGUI.Controls.NumericEditor();
            this.crtlTemplate = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchLineCrtl();
            this.crtl_H3 = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchLineCrtl();
            this.crtl_H2 = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchLineCrtl();
            this.crtl_H1 = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchLineCrtl();
            this.crtl_H0 = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchLineCrtl();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numED_DAngle)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGroupBox2
            // 
            resources.ApplyResources(this.ultraGroupBox2, "ultraGroupBox2");
            this.ultraGroupBox2.Controls.Add(this.lblDistance);
            this.ultraGroupBox2.Controls.Add(this.lblColor);
            this.ultraGroupBox2.Controls.Add(this.lblTransparency);
            this.ultraGroupBox2.Controls.Add(this.crtlTemplate);
            this.ultraGroupBox2.Controls.Add(this.crtl_H3);
            this.ultraGroupBox2.Controls.Add(this.crtl_H2);
            this.ultraGroupBox2.Controls.Add(this.crtl_H1);
            this.ultraGroupBox2.Controls.Add(this.crtl_H0);
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            // 
            // lblColor
            // 
            resources.ApplyResources(this.lblColor, "lblColor");
            this.lblColor.Name = "lblColor";
            // 
            // lblTransparency
            // 
            resources.ApplyResources(this.lblTransparency, "lblTransparency");
            this.lblTransparency.Name = "lblTransparency";
            // 
            // lblAngle
            // 
            resources.ApplyResources(this.lblAngle, "lblAngle");
            this.lblAngle.Name = "lblAngle";
            // 
            // lblDistance
            // 
            resources.ApplyResources(this.lblDistance, "lblDistance");
            this.lblDistance.Name = "lblDistance";
            // 
            // numED_DAngle
            // 
            this.numED_DAngle.BackColor = System.Drawing.Color.Transparent;
            this.numED_DAngle.LabelWidth = 40;
            resources.ApplyResources(this.numED_DAngle, "numED_DAngle");
            this.numED_DAngle.MaxValue = 360D;
            this.numED_DAngle.MinValue = -360D;
            this.numED_DAngle.Name = "numED_DAngle";
            this.numED_DAngle.Value = 1D;
            this.numED_DAngle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            // 
            // crtlTemplate
            // 
            this.crtlTemplate.CHatchLine = null;
            this.crtlTemplate.LineName = "Vorlage:";
            resources.ApplyResources(this.crtlTemplate, "crtlTemplate");
            this.crtlTemplate.Name = "crtlTemplate";
            // 
            // crtl_H3
            // 
            this.crtl_H3.CHatchLine = null;
            this.crtl_H3.LineName = "Schraffur 3:";
            resources.ApplyResources(this.crtl_H3, "crtl_H3");
            this.crtl_H3.Name = "crtl_H3";
            // 
            // crtl_H2
            // 
            this.crtl_H2.CHatchLine = null;
            this.crtl_H2.LineName = "Schraffur 2:";
            resources.ApplyResources(this.crtl_H2, "crtl_H2");
            this.crtl_H2.Name = "crtl_H2";
            // 
            // crtl_H1
            // 
            this.crtl_H1.CHatchLine = null;
            this.crtl_H1.LineName = "Schraffur 1:";
            resources.ApplyResources(this.crtl_H1, "crtl_H1");
            this.crtl_H1.Name = "crtl_H1";
            // 
            // crtl_H0
            // 
            this.crtl_H0.CHatchLine = null;
            this.crtl_H0.LineName = "Schraffur 0:";
            resources.ApplyResources(this.crtl_H0, "crtl_H0");
            this.crtl_H0.Name = "crtl_H0";
            // 
            // CustomHatchLayerCrtl
            // 
            this.Controls.Add(this.numED_DAngle);
            this.Controls.Add(this.lblAngle);
            this.Controls.Add(this.ultraGroupBox2);
            this.Name = "CustomHatchLayerCrtl";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            this.ultraGroupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numED_DAngle)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion === Methodes =====================================================================

        #region === Properties ========================================================================

        public CustomHatchDesign CHatchDesign
		{
			get { return _cHatchDesign; }
			// The value is stored before Initialize and the load run, because both read
			// _cHatchDesign; null is stored but leaves the children and the editor showing their
			// previous content.
			set
			{
				_cHatchDesign = value;
				if (value != null)
				{
					Initialize();
					UpdateDialogDataResult result = UpdateDialogData(false);
				}
			}
		}

		#endregion === Properties =====================================================================

		#region === Private methodes ==================================================================

		private void Initialize()
		{
			try
			{
				if (_cHatchDesign != null)
				{
					// Lines fill H0 to H3 in order and slot 4 the template; with fewer lines the
					// remaining controls are cleared.
					this.crtl_H0.CHatchLine = null;
					this.crtl_H1.CHatchLine = null;
					this.crtl_H2.CHatchLine = null;
					this.crtl_H3.CHatchLine = null;
					this.crtlTemplate.CHatchLine = null;
					// An empty list returns right after the clearing, so all five children hold
					// null.
					if (_cHatchDesign.CHatchLineList.Count < 1) return;
					if (_cHatchDesign.CHatchLineList.Count > 0) this.crtl_H0.CHatchLine = _cHatchDesign.CHatchLineList[0];
					if (_cHatchDesign.CHatchLineList.Count > 1) this.crtl_H1.CHatchLine = _cHatchDesign.CHatchLineList[1];
					if (_cHatchDesign.CHatchLineList.Count > 2) this.crtl_H2.CHatchLine = _cHatchDesign.CHatchLineList[2];
					if (_cHatchDesign.CHatchLineList.Count > 3) this.crtl_H3.CHatchLine = _cHatchDesign.CHatchLineList[3];
					// Lines past index 4 are not shown; for example, six lines fill all five
					// controls and the sixth is left out.
					if (_cHatchDesign.CHatchLineList.Count > 4) this.crtlTemplate.CHatchLine = _cHatchDesign.CHatchLineList[4];
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace);
			}
		}

		#endregion === Private methodes ===============================================================
	
}
}
