/*
 * Provides a control for picking a material. The drop-down button opens a popup catalog list of
 * materials, created on first opening. Double-clicking an entry loads that material and assigns it
 * through Material, which disposes the previous one, registers the new one with SceneManager,
 * updates the button text and raises MaterialChanged. Clicking the button edits the current
 * material in a dialog.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using System.Drawing.Design;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Graphics3D
{
    /// <summary>
    /// Material selector control.
    /// </summary>
    [ToolboxItem(true)]
    [DefaultEvent("MaterialChanged")]
    public partial class VisuMaterialSelector : UserControl, ISupportInitialize
    {
        /// <summary>
        /// Current material; this control disposes it through SceneManager when it is replaced or
        /// when the control is disposed.
        /// </summary>
        IMaterial m_pMaterial = null;
        /// <summary>
        /// Popup list, created on first opening and reused afterwards.
        /// </summary>
        CatalogCategoryListView listView = null;

        #region Standard Methods

        // Constructor
        public VisuMaterialSelector()
        {
            InitializeComponent();
            // Links the popup container to the button so the button opens it.
            this.ultraDropDownButton.PopupItem = this.ultraPopupControlContainer;
        }

        /// <summary>
        /// Also disposes the popup list and the current material, since this control owns both.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                    components.Dispose();
                if (listView != null)
                    listView.Dispose();
                if (m_pMaterial != null)
                {
                    SceneManager.DisposeMaterial(m_pMaterial);
                    m_pMaterial = null;
                }
            }
            base.Dispose(disposing);
        }

        // ISupportInitialize members
        public void BeginInit() { }
        /// <summary>
        /// Both ISupportInitialize methods are empty; the control needs no deferred initialization.
        /// </summary>
        public void EndInit() { }

        #endregion

        #region Properties

        [DescriptionAttribute("Occurs when the user selected another material and the property 'Material' has changed.")]
        public event System.EventHandler MaterialChanged;

        /// <summary>
        /// Assigning the same instance does nothing and raises no event. Assigning a different one
        /// disposes the old material first, then shows the new name, or the no-selection text for
        /// null, and raises MaterialChanged with null arguments.
        /// </summary>
        public IMaterial Material
        {
            get
            {
                return m_pMaterial;
            }
            set
            {
                if (m_pMaterial != value)
                {
                    if(m_pMaterial != null)
                    {
                        SceneManager.DisposeMaterial(m_pMaterial);
                    }
                    m_pMaterial = value;
                    if (m_pMaterial != null)
                    {
                        this.ultraDropDownButton.Text = m_pMaterial.Name;
                        SceneManager.AddMaterial(m_pMaterial);
                    }
                    else
                    {
                        this.ultraDropDownButton.Text = ResourceHelper.GetString("NoneSelection");

                    }
                    this.FireMaterialChanged(null);
                }
            }
        }

        #endregion

        /// <summary>
        /// On first opening, builds the list and wires Escape and double-click; every opening sizes
        /// it to this control's width and 200 pixels high.
        /// </summary>
        private void ultraPopupControlContainer_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (this.listView == null)
            {
                this.listView = new CatalogCategoryListView();
                this.listView.Category = CatalogCategoryType.Materials;
                this.listView.KeyDown += new KeyEventHandler(listView_KeyDown);
                this.listView.DoubleClick += new EventHandler(listView_DoubleClick);
                this.ultraPopupControlContainer.PopupControl = this.listView;
            }
            this.listView.ClientSize = new System.Drawing.Size(this.Bounds.Width, 200); 
        }

        /// <summary>
        /// Edits the current material in a dialog; on OK the name and event are refreshed because
        /// the dialog may have changed that same object. With no material, the click does nothing.
        /// </summary>
        private void ultraDropDownButton_Click(object sender, EventArgs e)
        {
            if (this.m_pMaterial != null)
            {
                MaterialHandler handler = new MaterialHandler(this.m_pMaterial);
                if (new CyListDialog().ShowDialog(this.Parent, handler) == DialogResult.OK)
                {
                    this.ultraDropDownButton.Text = m_pMaterial.Name;
                    this.FireMaterialChanged(null);
                }
            }
        }

        /// <summary>
        /// Only the first selected item is used, and only if it is a CatalogListViewItem; the popup
        /// closes after the material is assigned.
        /// </summary>
        private void listView_DoubleClick(object sender, EventArgs e)
        {
            if (this.listView.SelectedItems.Count > 0)
            {
                CatalogListViewItem row = this.listView.SelectedItems[0] as CatalogListViewItem;
                if (row != null)
                {
                    this.Material = SceneManager.LoadMaterial(row.FileName);
                    this.ultraPopupControlContainer.Close();
                }
            }
        }

        private void listView_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.ultraPopupControlContainer.Close();
            }
        }

        /// <summary>
        /// Raises MaterialChanged only when there are subscribers; callers in this class pass null
        /// arguments.
        /// </summary>
        protected virtual void FireMaterialChanged(EventArgs e)
        {
            if (MaterialChanged != null)
            {
                MaterialChanged(this, e);
            }
        }


    }
}
