/*
 * A dialog that, on Check, walks the UltraTree passed to its constructor and writes one line for
 * each node tagged with an AECMaterial into a read-only text box. Each line says whether the
 * material's visual material file resolves to a file that exists. Built with the parameterless
 * constructor, the tree is null and Check does nothing.
 */
using Brivelin.CyCore.Settings;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTree;
using System;
using System.ComponentModel;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace Brivelin.CyAEC.Materials
{
    /// <summary>
    /// Checks the material database
    /// </summary>
    public class CheckMaterialsDialog : CyDialog
    {
        private UltraTree m_DatabaseTree = (UltraTree)null;
        private System.ComponentModel.IContainer components;
        private UltraGroupBox editorGroupBox;
        private UltraTextEditor body;
        private UltraButton m_CheckButton;

        /// <summary>Constructor</summary>
        public CheckMaterialsDialog()
            : this((UltraTree)null)
        {
        }

        /// <summary>Constructor</summary>
        public CheckMaterialsDialog(UltraTree databaseTree)
        {
            this.InitializeComponent();
            this.m_DatabaseTree = databaseTree;
        }

        /// <summary>Checks the material database</summary>
        private void Check_Click(object sender, EventArgs e)
        {
            // Without a tree the click leaves the text box unchanged.
            if (this.m_DatabaseTree == null)
                return;
            // Starts from the localized header plus a blank line; node results are appended, then
            // the finished text.
            this.body.Text = string.Empty;
            StringBuilder stringBuilder = new StringBuilder(Resources.Strings.strCheckMaterialsResult);
            stringBuilder.Append(Environment.NewLine).Append(Environment.NewLine);
            this.body.Text = stringBuilder.ToString();
            this.EnumerateNodes(this.m_DatabaseTree.Nodes);
            this.body.Text = this.body.Text + string.Format(Resources.Strings.strCheckMaterialsFinished, (object)Environment.NewLine);
        }

        /// <summary>
        /// Checks the material database recursively
        /// </summary>
        private void EnumerateNodes(TreeNodesCollection nodes)
        {
            if (nodes == null)
                return;
            NodeEnumerator enumerator = nodes.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    UltraTreeNode current = enumerator.Current;
                    // Children are reported before their parent, so a category's deeper materials
                    // appear earlier in the output.
                    this.EnumerateNodes(current.Nodes);
                    if (current.Tag is AECMaterial tag)
                    {
                        // A material is listed as good only if its file name is non-empty,
                        // resolves through the default material paths to a non-empty absolute
                        // path, and that file exists.
                        if (!string.IsNullOrEmpty(tag.VisuMaterialFile))
                        {
                            string absolutePath = Brivelin.PrilaZo.IO.IOManager.IORegistry[CyFileType.Material].DefaultPaths.GetAbsolutePath(tag.VisuMaterialFile);

                            if (!string.IsNullOrEmpty(absolutePath))
                            {
                                if (File.Exists(absolutePath))
                                {
                                    UltraTextEditor body = this.body;
                                    body.Text = body.Text + string.Format(Resources.Strings.strCheckMaterialsMaterialGood, (object)absolutePath, (object)Environment.NewLine);
                                    continue;
                                }
                            }
                        }

                        // Every other material, including one with an empty file name, is listed
                        // as invalid with its raw file name. Nodes without a material add nothing.
                        this.body.Text += string.Format(Resources.Strings.strCheckMaterialsMaterialInValid, (object)tag.VisuMaterialFile, (object)Environment.NewLine);
                    }
                }
            }
            finally
            {
                (enumerator as IDisposable)?.Dispose();
            }
        }

        /// <summary>Cleans up any resources being used.</summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Frees the designer components; the tree passed in is not disposed here.
                if (this.components != null)
                    this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>Initializes the component</summary>
        private void InitializeComponent()
        {
            ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(CheckMaterialsDialog));
            this.editorGroupBox = new UltraGroupBox();
            this.body = new UltraTextEditor();
            this.m_CheckButton = new UltraButton();
            ((ISupportInitialize)this.editorGroupBox).BeginInit();
            this.editorGroupBox.SuspendLayout();
            ((ISupportInitialize)this.body).BeginInit();
            this.SuspendLayout();
            componentResourceManager.ApplyResources((object)this.editorGroupBox, "editorGroupBox");
            this.editorGroupBox.Controls.Add((Control)this.body);
            this.editorGroupBox.Controls.Add((Control)this.m_CheckButton);
            this.editorGroupBox.Name = "editorGroupBox";
            componentResourceManager.ApplyResources((object)this.body, "body");
            this.body.Name = "body";
            this.body.ReadOnly = true;
            this.body.Scrollbars = System.Windows.Forms.ScrollBars.Both;
            componentResourceManager.ApplyResources((object)this.m_CheckButton, "m_CheckButton");
            this.m_CheckButton.Name = "m_CheckButton";
            this.m_CheckButton.Click += new EventHandler(this.Check_Click);
            componentResourceManager.ApplyResources((object)this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add((Control)this.editorGroupBox);
            this.Name = "CheckMaterialsDialog";
            this.Controls.SetChildIndex((Control)this.editorGroupBox, 0);
            ((ISupportInitialize)this.editorGroupBox).EndInit();
            this.editorGroupBox.ResumeLayout(false);
            this.editorGroupBox.PerformLayout();
            ((ISupportInitialize)this.body).EndInit();
            this.ResumeLayout(false);
        }
    }
}
