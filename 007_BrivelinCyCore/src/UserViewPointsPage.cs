using System;
using System.Drawing;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Settings;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.CySolid;
using Brivelin.DalraVel;
using System.Collections.Generic;
using Infragistics.Win.UltraWinTree;

using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
  /// <summary>
  /// User Viewpoints Page Handling - Custom Viewpoints saving and restoring
  /// </summary>
  internal partial class UserViewPointsPage : CyUserDialogPage {
		/// <summary>
		/// Designer mit bendigte Variable.
		/// </summary>
		private Infragistics.Win.Misc.UltraGroupBox _groupBoxMain;
    private Infragistics.Win.UltraWinTree.UltraTree _treeViewViewPtList;
		private Infragistics.Win.Misc.UltraButton _btnRemove;

		/// <summary>
		/// Erforderliche Designervariable.
		/// </summary>
		private System.ComponentModel.IContainer components;
    /// <summary>
    /// Standard constructor
    /// </summary>
    public UserViewPointsPage() : this(false) {}

    /// <summary>
    /// Let's collect the values. (Those that were changed in our data dialog.)
    /// </summary>
    private GuidCollList _list = new GuidCollList();

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="preInitialize">Pass true if only initializing the instance for preinitialization</param>
    public UserViewPointsPage(bool preInitialize) {
      if(preInitialize) {
        preInitialized = true;

        System.Resources.ResourceManager manager = new System.Resources.ResourceManager(typeof(UserViewPointsPage));

        preInitSize   = (System.Drawing.Size)manager.GetObject("$this.BaseSize"); 
        preInitText   = (string)manager.GetString("$this.Text");
      }
      else {
        InitializePage();
      }
    }
		/// <summary> 
		/// Die verwendeten Ressourcen bereinigen.
		/// </summary>
		protected override void Dispose( bool disposing ) {
			if( disposing ) {
				if(components != null) {
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

    #region Vom Komponenten-Designer generierter Code
    /// <summary>
    /// Builds the page's controls.
    /// </summary>
    private void InitializePage() {
      InitializeComponent();
    }

    /// <summary> 
    /// Erforderliche Methode für die Designer-Unterstützung - 
    /// der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserViewPointsPage));
      Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet1 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
      this._groupBoxMain = new Infragistics.Win.Misc.UltraGroupBox();
      this._btnRemove = new Infragistics.Win.Misc.UltraButton();
      this._treeViewViewPtList = new Infragistics.Win.UltraWinTree.UltraTree();
      ((System.ComponentModel.ISupportInitialize)(this._groupBoxMain)).BeginInit();
      this._groupBoxMain.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this._treeViewViewPtList)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
      this.SuspendLayout();
      //
      // _groupBoxMain
      //
      this._groupBoxMain.Controls.Add(this._btnRemove);
      this._groupBoxMain.Controls.Add(this._treeViewViewPtList);
      resources.ApplyResources(this._groupBoxMain, "_groupBoxMain");
      this._groupBoxMain.Name = "_groupBoxMain";
      //
      // _btnRemove
      //
      this._btnRemove.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2010Button;
      resources.ApplyResources(this._btnRemove, "_btnRemove");
      this._btnRemove.Name = "_btnRemove";
      this._btnRemove.Click += new System.EventHandler(this.OnRemove);
      //
      // _treeViewViewPtList
      //
      this._treeViewViewPtList.ColumnSettings.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.FullRowSelect;
      ultraTreeColumnSet1.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.FullRowSelect;
      this._treeViewViewPtList.ColumnSettings.RootColumnSet = ultraTreeColumnSet1;
      resources.ApplyResources(this._treeViewViewPtList, "_treeViewViewPtList");
      this._treeViewViewPtList.Name = "_treeViewViewPtList";
      //
      // UserViewPointsPage
      //
      this.Controls.Add(this._groupBoxMain);
      this.Name = "UserViewPointsPage";
      resources.ApplyResources(this, "$this");
      ((System.ComponentModel.ISupportInitialize)(this._groupBoxMain)).EndInit();
      this._groupBoxMain.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this._treeViewViewPtList)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
      this.ResumeLayout(false);
    }
    #endregion

    /// <summary>
    /// Here we get the object for our name list.
    /// </summary>
    /// <param name="sender">Object issuing the event</param>
    /// <param name="e">Event arguments</param>
    protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e) {
      base.OnInitDialogPage(sender, e);

      ViewPointsData datatype = Data as ViewPointsData;
      
      if (datatype != null) {
        // With no active document the tree stays empty, and later code that reads Nodes[0] has no
        // root node to use.
        if (Application.ActiveDocument != null) {
          UltraTreeNode parentnode = new UltraTreeNode(Application.ActiveDocument.DocumentName);
          int tnid = this._treeViewViewPtList.Nodes.Add(parentnode);

          foreach (StringObjectPair pair in datatype.ViewPoints) {
            UltraTreeNode node = new UltraTreeNode(pair.Key);
            node.Override.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.CheckBox;
            // The tag holds the name and guid pair, so renames and removals can find their
            // dictionary entry again by guid.
            node.Tag = pair;
            node.Override.LabelEdit = Infragistics.Win.DefaultableBoolean.True;
            int childid = parentnode.Nodes.Add(node);
          }
        }
      }
    }

    /// <summary>
    /// Copies all dialog control values of the UserViewPointsPage to their corresponding properties in the ViewPointsData 
    /// or back to them respectively
    /// </summary>
    /// <param name="updateDialogData">Specifies the update direction (if true, dialog is being updated with data)</param>
    /// <returns>Result of update</returns>
    protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData) {
      //protection against recursive calls
      if(updatingDialogData) {
        return UpdateDialogDataResult.NoOperation;
      }
      updatingDialogData = true;

      //the references
      ViewPointsData datatype = (Data as ViewPointsData);
      if(datatype == null) {
        updatingDialogData = false;
        return UpdateDialogDataResult.DataInvalid;
      }

      UpdateDialogDataResult result = UpdateDialogDataResult.NoOperation;
      //we use this when we want to restore a page
      if(updateDialogData) {
        // Cleared first so unchecking a node drops it from the removal set.
        _list.Clear();

        if (this._treeViewViewPtList.Nodes.Count > 0) foreach (UltraTreeNode node in this._treeViewViewPtList.Nodes[0].Nodes) {
          StringObjectPair pair = (StringObjectPair)node.Tag;
          //checked nodes are collected for removal
          if(node.CheckedState == System.Windows.Forms.CheckState.Checked) {
            _list.Add((Guid)pair.Value);
          }
					
          // The edited label text becomes the pair's name, so a rename made in the tree reaches
          // the data.
          pair.Key = node.Text;
					
          for(int j = 0; j < datatype.ViewPoints.Count; j++) {
            StringObjectPair spair = datatype.ViewPoints[j];
            // Pairs are matched on their guid value, so a renamed entry replaces its old
            // dictionary entry.
            if(datatype.ViewPoints[j].Value == pair.Value) {
              datatype.ViewPoints[j] = pair;
            }
          }
        }
        result = UpdateDialogDataResult.DataValidated;
      }
      else {
        result = UpdateDialogDataResult.DialogUpdated;
      }
      updatingDialogData = false;
      // Remove is enabled only while at least one viewpoint is checked.
      this._btnRemove.Enabled = this._list.Count == 0 ? false : true;

      return result;
    }

    /// <summary>
    /// Event Handling for Buttons on the Page
    /// </summary>
    /// <param name="sender">Object issuing the event</param>
    /// <param name="e">Event arguments</param>
    private void OnRemove(object sender, EventArgs e) {
      ViewPointsData datatype = (Data as ViewPointsData);
      if(datatype != null) {
        for (int i = 0; i < this._treeViewViewPtList.Nodes[0].Nodes.Count; i++ ) {
          UltraTreeNode node = this._treeViewViewPtList.Nodes[0].Nodes[i];
          Guid c = (Guid)((StringObjectPair)node.Tag).Value;

          if(_list.Contains(c)) {
            datatype.ViewPoints.Remove((StringObjectPair)node.Tag);
            this._treeViewViewPtList.Nodes[0].Nodes.Remove(node);
            // Stepping back after a removal keeps the next node, which has moved into this index,
            // from being skipped.
            i--;
          }
        }
      }
      // Reports the change so the handler can apply the smaller list.
      OnDialogPageChanged(sender,e);
    }
  }
}
