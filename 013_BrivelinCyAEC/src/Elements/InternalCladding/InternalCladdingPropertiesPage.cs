/*
 * A dialog page that edits an internal cladding's thickness, material and texture transform. A
 * pre-initialized page takes only its size and title from resources, and creates no controls or
 * events. On initialization the page fills the material and texture selectors from
 * BaseInternalCladdingProperties data. It also looks for a BaseLayoutProperties object among the
 * other pages and subscribes the data's OnThicknessChanged to its ThicknessChanged event; Dispose
 * removes that handler. UpdateDialogData moves thickness and texture transform between the
 * controls and the data. The updatingDialogData flag guards it against re-entry, and edits in the
 * thickness editor also adjust the layout at once.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Materials;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.MeltaBex;
using Infragistics.Win.Misc;

namespace Brivelin.CyAEC.Elements.InternalCladding
{
	/// <summary>
	/// Page with the properties of a BaseInternalCladding
	/// </summary>
	public class InternalCladdingPropertiesPage : CyUserDialogPage
	{
		/// <summary>
		/// Create a new property page
		/// </summary>
		public InternalCladdingPropertiesPage() : this(false)
		{
		}

		/// <summary>
		/// Create a new property page
		/// </summary>
		/// <param name="preInitialize">In case this is a pre-initialized page</param>
		public InternalCladdingPropertiesPage(bool preInitialize)
			: base()
		{
			// A pre-initialized page returns before InitializeComponent, so its controls stay null
			// and no handlers are attached.
			if (preInitialize)
			{
				this.preInitialized = true;
				System.Resources.ResourceManager manager = new System.Resources.ResourceManager(typeof(InternalCladdingPropertiesPage));
				this.preInitSize = (System.Drawing.Size)(manager.GetObject("$this.ClientSize"));
				this.preInitText = manager.GetString("$this.Text");
				return;
			}

			InitializeComponent();
			InitializeEvents();
		}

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
            // After base disposal the handler added in OnInitDialogPage is removed. Removing with
            // a new delegate works because delegates compare equal by target and method.
            BaseInternalCladdingProperties internalCladdingProperties = this.Data as BaseInternalCladdingProperties;

            if (layoutProps != null && internalCladdingProperties != null)
                layoutProps.ThicknessChanged -=
                    new Brivelin.CyAEC.Elements.Layer.ThicknessChangedFunc(internalCladdingProperties.OnThicknessChanged);
        }

        /// <summary>
		/// OnInitDialogPage
		/// </summary>
		/// <param name="sender">object</param>
		/// <param name="eventArgs">CyInitializeDialogEventArgs</param>
		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs eventArgs)
		{
			BaseInternalCladdingProperties internalCladdingProperties = this.Data as BaseInternalCladdingProperties;

			if (internalCladdingProperties != null)
			{
				if (internalCladdingProperties.Materials.Count > 0)
				{
                    // The flag makes UpdateDialogData return at once while the selector is being
                    // filled.
                    updatingDialogData = true;
					this.selAECMaterial.InitializeSelection(internalCladdingProperties.Materials, 0);
                    updatingDialogData = false;
				}

                // The selector gets the data's own transform object, the first list entry.
                this.selTexTransform.TextureTransform = internalCladdingProperties.TextureTransformList[0];
			}

            // Looked up on each initialization; null when no other page carries layout data.
            layoutProps = FindLayoutProperties();

            // Each initialization subscribes again; in this class only Dispose unsubscribes.
            if (layoutProps != null && internalCladdingProperties != null)
                layoutProps.ThicknessChanged +=
                    new Brivelin.CyAEC.Elements.Layer.ThicknessChangedFunc(internalCladdingProperties.OnThicknessChanged);

			base.OnInitDialogPage(sender, eventArgs);
		}

        /// <summary>
        /// UpdateDialogData
        /// </summary>
        /// <param name="updateDialogData">if set to <c>true</c> [update dialog data].</param>
        /// <returns></returns>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Calls made during an update or during selector initialization return Success without
			// touching the data.
			if (updatingDialogData)
				return UpdateDialogDataResult.Success;
			BaseInternalCladdingProperties internalCladdingProperties = this.Data as BaseInternalCladdingProperties;
			if (internalCladdingProperties == null)
                return UpdateDialogDataResult.Failure;

            updatingDialogData = true;

            UpdateDialogDataResult result;
			// false reads the data into the thickness control, preferring the layout's thickness
			// when a layout was found; true writes the control values back.
			if (!updateDialogData)
			{
				if (layoutProps != null)
					numThickness.Value = layoutProps.Thickness;
				else
                    numThickness.Value = internalCladdingProperties.Thickness;

				result = UpdateDialogDataResult.UpdateOk;
			}
			else
			{
                // The selector's transform is copied into list entry 0 instead of replacing it, so
                // the data keeps its transform object.
                internalCladdingProperties.Thickness = numThickness.Value;

                internalCladdingProperties.TextureTransformList[0].CopyValuesFrom(
                    this.selTexTransform.TextureTransform);

				// The layout is adjusted after the data, so both carry the edited thickness.
				if (layoutProps != null)
					layoutProps.AdjustLayout(internalCladdingProperties.Thickness);

                // The values were applied, so the write-back path reports UpdateOk
                // like the read path does.
                result = UpdateDialogDataResult.UpdateOk;
            }
            updatingDialogData = false;

			return result;
		}

		#region Component Designer generated code
        private Infragistics.Win.Misc.UltraGroupBox grbTexture;
        private Brivelin.CyCore.Graphics3D.TextureTransformSelector selTexTransform;
        private Brivelin.CyAEC.Materials.AECMaterialSelector selAECMaterial;
        private Infragistics.Win.Misc.UltraGroupBox grbAttributes;
        private Brivelin.CyGUI.Controls.NumericEditor numThickness;
        private System.Windows.Forms.Label lblThickness;
        private System.ComponentModel.Container components = null;
        private Label lAECMaterial;
        /// <summary>
        /// Set in OnInitDialogPage; null when no other page holds BaseLayoutProperties.
        /// </summary>
        private Brivelin.CyAEC.Elements.Layer.BaseLayoutProperties layoutProps;

        /// <summary>
        /// Este método es necesario para admitir el Diseñador. No se puede modificar
        /// el contenido de este método con el editor de código.
        /// </summary>
        private void InitializeComponent()
		{
            this.grbAttributes = new Infragistics.Win.Misc.UltraGroupBox();
            this.numThickness = new Brivelin.CyGUI.Controls.NumericEditor();
            this.lblThickness = new System.Windows.Forms.Label();
            this.grbTexture = new Infragistics.Win.Misc.UltraGroupBox();
            this.selTexTransform = new Brivelin.CyCore.Graphics3D.TextureTransformSelector();
            this.selAECMaterial = new Brivelin.CyAEC.Materials.AECMaterialSelector();
            this.lAECMaterial = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.grbTexture)).BeginInit();
            this.grbTexture.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.selAECMaterial)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.grbAttributes)).BeginInit();
            this.grbAttributes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numThickness)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // grbTexture
            // 
            this.grbTexture.Controls.Add(this.selTexTransform);
            this.grbTexture.Controls.Add(this.selAECMaterial);
            this.grbTexture.Controls.Add(this.lAECMaterial);
            this.grbTexture.Location = new System.Drawing.Point(8, 65);
            this.grbTexture.Name = "grbTexture";
            this.grbTexture.Size = new System.Drawing.Size(248, 56);
            this.grbTexture.TabIndex = 14;
            this.grbTexture.Text = "AEC Material";
            // 
            // selTexTransform
            // 
            this.selTexTransform.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left))));
            this.selTexTransform.Location = new System.Drawing.Point(196, 21);
            this.selTexTransform.Name = "selTexTransform";
            this.selTexTransform.Size = new System.Drawing.Size(40, 24);
            this.selTexTransform.TabIndex = 0;
            this.selTexTransform.TextureTransform = null;
            // 
            // selAECMaterial
            // 
            this.selAECMaterial.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left))));
            this.selAECMaterial.Location = new System.Drawing.Point(8, 20);
            this.selAECMaterial.Name = "selAECMaterial";
            this.selAECMaterial.Size = new System.Drawing.Size(176, 24);
            this.selAECMaterial.TabIndex = 0;
            // 
            // lAECMaterial
            // 
            this.lAECMaterial.AutoSize = true;
            this.lAECMaterial.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lAECMaterial.Location = new System.Drawing.Point(8, 24);
            this.lAECMaterial.Name = "lAECMaterial";
            this.lAECMaterial.Size = new System.Drawing.Size(62, 13);
            this.lAECMaterial.TabIndex = 9;
            this.lAECMaterial.Text = "Material/TT";
            this.lAECMaterial.Visible = false;
            // 
            // grbAttributes
            // 
            this.grbAttributes.Controls.Add(this.numThickness);
            this.grbAttributes.Controls.Add(this.lblThickness);
            this.grbAttributes.Location = new System.Drawing.Point(8, 3);
            this.grbAttributes.Name = "grbAttributes";
            this.grbAttributes.Size = new System.Drawing.Size(248, 56);
            this.grbAttributes.TabIndex = 15;
            this.grbAttributes.Text = "Dämmung";
            // 
            // numThickness
            // 
            this.numThickness.BackColor = System.Drawing.Color.Transparent;
            this.numThickness.LabelWidth = 24;
            this.numThickness.Location = new System.Drawing.Point(96, 20);
            this.numThickness.Name = "numThickness";
            this.numThickness.Size = new System.Drawing.Size(144, 22);
            this.numThickness.TabIndex = 3;
            this.numThickness.Value = 1;
            this.numThickness.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // lblThickness
            // 
            this.lblThickness.AutoSize = true;
            this.lblThickness.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lblThickness.Location = new System.Drawing.Point(8, 24);
            this.lblThickness.Name = "lblThickness";
            this.lblThickness.Size = new System.Drawing.Size(35, 13);
            this.lblThickness.TabIndex = 2;
            this.lblThickness.Text = "Dicke";
            // 
            // InternalCladdingPropertiesPage
            // 
            this.Controls.Add(this.grbAttributes);
            this.Controls.Add(this.grbTexture);
            this.Name = "InternalCladdingPropertiesPage";
            this.Size = new System.Drawing.Size(264, 137);
            this.Text = "Innenbekleidung";
            ((System.ComponentModel.ISupportInitialize)(this.grbTexture)).EndInit();
            this.grbTexture.ResumeLayout(false);
            this.grbTexture.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.selAECMaterial)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.grbAttributes)).EndInit();
            this.grbAttributes.ResumeLayout(false);
            this.grbAttributes.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numThickness)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Sets up the event handlers of the controls
		/// </summary>
		private void InitializeEvents()
		{

			// Material and texture changes share one handler; thickness has its own, which adjusts
			// the layout first.
			this.selTexTransform.TextureTransformed += new System.EventHandler(this.OnVisualSubParamChanged);

			this.selAECMaterial.MaterialChanged += new System.EventHandler(this.OnVisualSubParamChanged);

            // set up thickness event
            this.numThickness.ValueChanged += new System.EventHandler(this.NumThicknessValueChanged);
		}

        /// <summary>
        /// Searches the top-level page nodes and their direct children, and returns the first
        /// BaseLayoutProperties found. A node whose page is this page is skipped together with its
        /// children, and deeper levels are not visited.
        /// </summary>
        private BaseLayoutProperties FindLayoutProperties()
        {
            foreach (CyPageNode node in this.PageNode.DialogPageContainer.PageNodes)
            {
                if (node.DialogPage != this)
                {
                    BaseLayoutProperties layoutProps = node.DataObject as BaseLayoutProperties;

                    if (layoutProps != null)
                        return layoutProps;

                    foreach (CyPageNode child in node.PageNodes)
                    {
                        layoutProps = child.DataObject as BaseLayoutProperties;

                        if (layoutProps != null)
                            return layoutProps;
                    }
                }
            }
            return null;
        }

        /// <summary>
		/// New Thickness
		/// </summary>
		/// <param name="sender">object</param>
		/// <param name="eventArgs">EventArgs</param>
		private void NumThicknessValueChanged(object sender, System.EventArgs eventArgs)
		{
			// The layout follows the editor right away, before the page-change notification is
			// raised.
			if (layoutProps != null)
				layoutProps.AdjustLayout(numThickness.Value);

			this.OnDialogPageChanged(sender, eventArgs);
		}

	}
}
