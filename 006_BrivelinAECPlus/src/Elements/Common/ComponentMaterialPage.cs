/*
 * A material dialog page for component properties. It has a check box tied to the material bit of
 * ManuelStatus, a material selector filled from the properties' material list, and a texture
 * transform selector. UpdateDialogData copies the bit from the properties into the check box, or
 * from the check box into the properties, and then calls LanguageChanged so the check box text
 * shows the current mode. The Tool property walks from the page data to the beam's tool for key
 * handling.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics3D;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyMath;

using Brivelin.CyGUI.Base;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Materials;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.BeamTools;

using Infragistics.Win.UltraWinEditors;

namespace Brivelin.AECPlus.Elements.Common
{
    public class ComponentMaterialPage : Brivelin.CyGUI.Base.CyUserDialogPage
    {
        #region variables
        private System.Windows.Forms.GroupBox m_grpTransmit;
        private UltraCheckEditor opManual;
        private System.Windows.Forms.Label m_lblBrightness;
        private Brivelin.CyCore.Graphics3D.TextureTransformSelector textureTransformSelector;
        private Brivelin.CyAEC.Materials.AECMaterialSelector m_Material;

        private System.ComponentModel.Container components = null;
        #endregion

        #region constructors
        public ComponentMaterialPage() : this(false) { }

        public ComponentMaterialPage(bool preInitialize)
        {
            // This call is required by the Windows.Forms Designer.
            // for the preliminary Initialization

            if (preInitialize)
            {
                this.preInitialized = true;
                
                System.Resources.ResourceManager resources = new System.Resources.ResourceManager(this.GetType());
                
                this.preInitSize = (System.Drawing.Size)resources.GetObject("$this.Size");
                this.preInitText = resources.GetString("$this.Text");
            }
            else
            {
                InitializeComponent();
            }
        }

        #endregion

        #region destructors
        /// <summary>
        /// Entsorgt alle verwendeten Ressourcen.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if (disposing && (components != null)) 
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }
        #endregion

        #region properties
        /// <summary>
        /// Walks Data to BaseNcBeamProperties, then to the parent BaseNcBeam, then to multiTool3D.
        /// A missing link at any step returns null.
        /// </summary>
        ToolBeamBase Tool
        {
            get
            {
                BaseNcBeamProperties prop = base.Data as BaseNcBeamProperties;
                if (prop == null) return null;
                BaseNcBeam beam = prop.Parent as BaseNcBeam;
                if (beam == null) return null;
                return beam.multiTool3D as ToolBeamBase;
            }
        }
        #endregion

        #region methoods
        void KeyDownEvent(System.Windows.Forms.Keys keys)
        {
            ToolBeamBase tool = this.Tool;
            if (tool == null) return;

            // F5 always shows the cursor in every view. Other keys do this only when
            // ChangeCursorStyle accepts them.
            if (keys == Keys.F5) tool.ShowCursorInAllViews();
            else
            {
                if (tool.ChangeCursorStyle(keys)) tool.ShowCursorInAllViews();
            }
        }
        #endregion

        #region Methods

        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // The updatingDialogData guard stops a nested call while the check box is being set
            // from the properties.
            if (this.updatingDialogData) return UpdateDialogDataResult.NoOperation;

            ComponentBaseProperties prop = this.Data as ComponentBaseProperties;
            if (prop == null) return UpdateDialogDataResult.Failed;

            // A false argument copies the properties into the dialog, and a true argument copies
            // the dialog into the properties.
            if (!updateDialogData)
            {
                this.updatingDialogData = true;

                this.opManual.Checked = FlagSet.AnyFlagsSet(prop.ManuelStatus, (int)ComponentManuelFlags.material);

                this.LanguageChanged();

                this.updatingDialogData = false;

                return UpdateDialogDataResult.DataInitialized;
            }
            else
            {
                // Only the material bit is set or cleared, so other manual flags such as
                // geometrical survive either way. The removal is skipped when the status is
                // already none.
                if (this.opManual.Checked) prop.ManuelStatus |= (int)ComponentManuelFlags.material;
                else
                    if (prop.ManuelStatus != (int)ComponentManuelFlags.none)
                    {
                        int i = prop.ManuelStatus;
                        FlagSet.RemoveFlag(ref i, (int)ComponentManuelFlags.material);
                        prop.ManuelStatus = i;
                    }

                this.LanguageChanged();

                this.updatingDialogData = false;
            }

            return UpdateDialogDataResult.DataChanged | UpdateDialogDataResult.DialogChanged;
        }

        ///<summary>
        /// Required method for Designer-Support - do not alter
        /// the contents of this method with the code editor.
        ///</summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ComponentMaterialPage));
            this.m_grpTransmit = new System.Windows.Forms.GroupBox();
            this.opManual = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.m_lblBrightness = new System.Windows.Forms.Label();
            this.textureTransformSelector = new Brivelin.CyCore.Graphics3D.TextureTransformSelector();
            this.m_Material = new Brivelin.CyAEC.Materials.AECMaterialSelector();
            this.m_grpTransmit.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_Material)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // m_grpTransmit
            // 
            this.m_grpTransmit.Controls.Add(this.opManual);
            resources.ApplyResources(this.m_grpTransmit, "m_grpTransmit");
            this.m_grpTransmit.Name = "m_grpTransmit";
            this.m_grpTransmit.TabStop = false;
            // 
            // opManual
            // 
            resources.ApplyResources(this.opManual, "opManual");
            this.opManual.Name = "opManual";
            // 
            // m_lblBrightness
            // 
            resources.ApplyResources(this.m_lblBrightness, "m_lblBrightness");
            this.m_lblBrightness.Name = "m_lblBrightness";
            // 
            // textureTransformSelector
            // 
            resources.ApplyResources(this.textureTransformSelector, "textureTransformSelector");
            this.textureTransformSelector.Name = "textureTransformSelector";
            this.textureTransformSelector.TextureTransform = null;
            // 
            // m_Material
            // 
            resources.ApplyResources(this.m_Material, "m_Material");
            this.m_Material.Name = "m_Material";
            // 
            // ComponentMaterialPage
            // 
            this.Controls.Add(this.m_lblBrightness);
            this.Controls.Add(this.textureTransformSelector);
            this.Controls.Add(this.m_Material);
            this.Controls.Add(this.m_grpTransmit);
            resources.ApplyResources(this, "$this");
            this.Name = "ComponentMaterialPage";
            this.Load += new System.EventHandler(this.BeamMaterialPage_Load);
            this.InitDialogPage += new Brivelin.CyGUI.Base.CyInitDialogEventHandler(this.BeamMaterialPage_InitDialogPage);
            this.m_grpTransmit.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_Material)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region EventHandlers

        void BeamMaterialPage_Load(object sender, System.EventArgs e)
        {

        }
        public override void PostInitialize()
        {
            base.PostInitialize();
            // Sets the check box text after base initialization, so it matches the state the check
            // box starts in.
            LanguageChanged();
        }
        void LanguageChanged()
        {
            if (this.opManual.Checked)
            {
                this.opManual.Text = ResourceHelper.GetString(Resource.strManuelMatEdit);
            }
            else
            {
                this.opManual.Text = ResourceHelper.GetString(Resource.strAutomatedMatEdit);
            }

        }

        void BeamMaterialPage_InitDialogPage(object sender, Brivelin.CyGUI.Base.CyInitDialogEventArgs e)
        {
            ComponentBaseProperties prop = this.Data as ComponentBaseProperties;
            if (prop != null)
            {
                // The material selector is initialized at index 0 only when the list is non-empty.
                // The texture selector receives the same Transform3D instance that the properties
                // return from TextureTransform.
                if (prop.Materials.Count > 0)
                {
                    m_Material.InitializeSelection(prop.Materials, 0);

                }
                textureTransformSelector.TextureTransform = prop.TextureTransform;
         
            }
        }
        #endregion
    }
}
