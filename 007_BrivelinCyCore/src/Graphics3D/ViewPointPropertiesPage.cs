using System;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Settings;

namespace Brivelin.CyCore.Graphics3D
{
  /// <summary>
  /// PropertyPage for the ViewPointProperties of BViewPoint
  /// </summary>
  public partial class ViewPointPropertiesPage : CyUserDialogPage
  {
    private Infragistics.Win.Misc.UltraGroupBox _groupBoxMain;
    private Infragistics.Win.UltraWinEditors.UltraTextEditor _txtBoxName;
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components;

    /// <summary>
    /// Standard constructor (called by the Framwork)
    /// </summary>
    public ViewPointPropertiesPage() : this(false) {}

    /// <summary>
    /// Viewpoints of the first internal foil, filled on page init and used both for unique default
    /// names and for removing a viewpoint the user agrees to replace.
    /// </summary>
    private BaseObjectCollList _list = new BaseObjectCollList();

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="preInitialize">Pass true if only initializing the instance for preinitialization</param>
    public ViewPointPropertiesPage(bool preInitialize) {
      // A preinitialized page only reads its size and caption from the resources; the controls are
      // built later in PostInitialize.
      if(preInitialize) {
        preInitialized = true;

        System.Resources.ResourceManager manager = new System.Resources.ResourceManager(typeof(ViewPointPropertiesPage));

        preInitSize   = (System.Drawing.Size)manager.GetObject("$this.BaseSize"); 
        preInitText   = (string)manager.GetString("$this.Text");
      }
      else {
        InitializePage();
      }
    }

    #region Component Designer generated code
    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializePage()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewPointPropertiesPage));
      this._groupBoxMain = new Infragistics.Win.Misc.UltraGroupBox();
      this._txtBoxName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      ((System.ComponentModel.ISupportInitialize)(this._groupBoxMain)).BeginInit();
      this._groupBoxMain.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this._txtBoxName)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
      this.SuspendLayout();
      // 
      // groupBoxMain
      // 
      this._groupBoxMain.Controls.Add(this._txtBoxName);
      resources.ApplyResources(this._groupBoxMain, "_groupBoxMain");
      this._groupBoxMain.Name = "_groupBoxMain";
      // 
      // txtBoxName
      // 
      resources.ApplyResources(this._txtBoxName, "_txtBoxName");
      this._txtBoxName.Name = "_txtBoxName";
      this._txtBoxName.ValueChanged += new System.EventHandler(this.OnChangedTextField);
      // 
      // ViewPointProperties
      // 
      this.Controls.Add(this._groupBoxMain);
      this.Name = "ViewPointProperties";
      resources.ApplyResources(this, "$this");
      this.FinishedDialogPage += new Brivelin.CyGUI.Base.CyFinishDialogEventHandler(this.OnFinishedDialogPage);
      ((System.ComponentModel.ISupportInitialize)(this._groupBoxMain)).EndInit();
      this._groupBoxMain.ResumeLayout(false);
      this._groupBoxMain.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this._txtBoxName)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
      this.ResumeLayout(false);
    }
    #endregion

    /// <summary>
    /// Override for initialization of the ViewPointProperties data
    /// </summary>
    /// <param name="sender">Object invoking the event</param>
    /// <param name="e">Event Arguments</param>
    protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e) {
      // Without a viewpoint as the data's parent there is no document to search, so the name list
      // stays empty.
      BViewPoint bViewPoint = (Data.Parent as BViewPoint);
      if (bViewPoint == null) {
        return;
      }

      BFoil foil = null;
      // Only the first internal foil of the document group is searched; viewpoints on any later
      // foil take no part in the name check.
      foreach(BaseObject obj in bViewPoint.Document.DocumentGroup.BaseObjectList) {
        foil = (obj as BFoilInternal);
        if (foil != null) {
          break;
        }
      }

      if (foil != null) {
        foreach (BaseObject obj in foil.BaseObjectList) {
          // The exact type is compared, so subclasses of BViewPoint are left out of the name list.
          if (obj.GetType() == typeof (BViewPoint)) {
            this._list.Add(obj);
          }
        }
      }
      
      // The base call comes after the list is filled, so an update it triggers can already check
      // names against it.
      base.OnInitDialogPage(sender, e);
    }
    /// <summary>
    /// Passes data of the ViewPointProperties to their dialog controls or back to them respectively
    /// </summary>
    /// <param name="updateDialogData">Specifies the update direction (if true, data is being updated from the dialog)</param>
    /// <returns>Result of update</returns>
    protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData) {
      //like in CyDioalogPages we include protection against recursive calls after calling 
      //UpdatePage on this type of page (see deinition of CyUserDialogPage type)
      if(updatingDialogData) {
        return UpdateDialogDataResult.NoOperation;
      }
      updatingDialogData = true;

      UpdateDialogDataResult result = UpdateDialogDataResult.NoOperation;
			
      //first we need the reference to the data
      ViewPointProperties properties = (Data as ViewPointProperties);
      if(properties == null) {
        updatingDialogData = false;
        return UpdateDialogDataResult.DataTypeInvalid;
      }

      if(updateDialogData) {
        result = UpdateDialogDataResult.DataValidated;
      } 
      else {
        //an empty name gets a default name that is unique for the foil
        if(properties.ObjectName == string.Empty) {
          // Start from the bare resource name; ChkViewPointName then appends " 2", " 3" and so on
          // until no listed viewpoint has that name.
          properties.ObjectName = ResourceHelper.GetString("ViewPointSave.Name") + "";
          ChkViewPointName(false);
          ((BViewPoint)properties.Parent).Props.ObjectName = properties.ObjectName;
        }
        // This runs after the default name is chosen, so the text box shows the final unique name.
        _txtBoxName.Text = properties.ObjectName;
        result = UpdateDialogDataResult.DialogUpdated;
      }
      // free protection flag
      updatingDialogData = false;

      return result;
    }
    /// <summary>
    /// Event Handler function for chang-events of text fields
    /// </summary>
    /// <param name="sender">Object issuing the event</param>
    /// <param name="e">Event arguments</param>
    private void OnChangedTextField(object sender, EventArgs e) {
      // Skipped while data is pushed to the controls, so setting the text box from code does not
      // rewrite render file names.
      if(updatingDialogData) { return; }

      ViewPointProperties properties = (Data as ViewPointProperties);
      if(properties != null) {
        //check the data value to be set
        string dv;
        // The name from before this edit, needed to tell whether the render file name still
        // follows the viewpoint name.
        string ot = properties.ObjectName;
        //we also get a list of all the invalid chars
        //to be later checked via the new string
        System.Collections.Generic.List<char> InvlFldNameChars = new System.Collections.Generic.List<char>(System.IO.Path.GetInvalidFileNameChars());

        //we store to prevent unnecessary updates
        properties.ObjectName = _txtBoxName.Text;

        //and get the string for checking
        dv = (properties.ObjectName);
        // Characters not allowed in file names are stripped only from the copy used for the render
        // file; the viewpoint name keeps them. For example "A/B" gives file name "AB".
        foreach (var ch in InvlFldNameChars)
        {
          dv = dv.Replace(ch.ToString(), "");
        }

        // With no earlier name the current text is used as the old name, so a render file already
        // named after it still counts as matching.
        if(string.IsNullOrEmpty(ot)) {
          ot = _txtBoxName.Text;
        }

        //here we use the PageContainer page list to
        //find the appropriate renderdialog and update its filename
        //if it matches the viewpoint name
        foreach (CyPageNode page in PageNode.DialogPageContainer.PageNodes) {
          //prevent iteration over ViewPointPropertiesPage
          if (page.DialogPage != this) {
            RenderSettings render = page.DataObject as RenderSettings;
            if (render != null) {
              string oldfilename = string.Empty;
              if (!string.IsNullOrEmpty(render.FileName)) {
                oldfilename = System.IO.Path.GetFileNameWithoutExtension(render.FileName);
              }
              if (string.IsNullOrEmpty(oldfilename)) {
                //if the render filename is empty, we just set it to the viewpoint name
                string ext = System.IO.Path.GetExtension(render.FileName);
                // GetDirectoryName can return null for a bare or empty path, so an empty directory
                // is used in its place.
                render.FileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(render.FileName) ?? string.Empty, dv + ext);
              } else if (oldfilename == ot) {
                //if render dialog filename matches the *old* ViewPointName, we update it
                string ext = System.IO.Path.GetExtension(render.FileName);
                // Holds the directory only until the next line adds the new file name and the old
                // extension back.
                render.FileName = System.IO.Path.GetDirectoryName(render.FileName);
                render.FileName = System.IO.Path.Combine(render.FileName, dv + ext);
                render.StartFireUpdateDialog();
              }
              // Only the first page whose data is RenderSettings is handled; the loop ends there
              // even if its file name was not changed.
              page.Text = properties.ObjectName;
              return;
            }
          }
        }
      }
    }
    /// <summary>
    /// Some initial name checking
    /// </summary>
    /// <param name="ChkUiq">If true, only checks whether the name is unique; otherwise a numbered name is chosen until it is unique</param>
    /// <returns>False if the name is already used (only when checking for uniqueness)</returns>
    private bool ChkViewPointName(bool ChkUiq) {
      ViewPointProperties properties = (Data as ViewPointProperties);
      int attempt = 1;

      // Setting i to -1 starts the scan over after each rename, because a new numbered name can
      // collide with an entry already passed. The list must therefore not hold a name clash the
      // numbering can never escape, or the loop does not end.
      for (int i = 0; i < _list.Count; i++) {
        BViewPoint vp = _list[i] as BViewPoint;
        if (vp != null) {
          if (properties != null) {
            if (vp.Props.ObjectName == properties.ObjectName) {
              // Uniqueness mode returns at the first clash and leaves the name unchanged.
              if (ChkUiq) {
                return false;
              } else {
                attempt++;
                properties.ObjectName = ResourceHelper.GetString("ViewPointSave.Name") + @" " + attempt.ToString();
                i = -1;
              }
            }
          }
        }
      }
      return true;
    }
    /// <summary>
    /// Called when Dialog is closed, passes success status
    /// </summary>
    /// <param name="sender">Object issuing the event</param>
    /// <param name="e">Event arguments</param>
    private void OnFinishedDialogPage(object sender, CyFinishDialogEventArgs e) {
      // The viewpoint is inserted only when the dialog closes with OK.
      if(e.Result == System.Windows.Forms.DialogResult.OK) {
        BViewPoint bVP = (Data.Parent as BViewPoint);
        if (bVP != null) {
          //simply check if a viewpoint is already created for the current foil
          foreach (BaseObject bObj in bVP.Document.DocumentGroup.BaseObjectList) {
            BFoilInternal foil = (bObj as BFoilInternal);
            if (foil != null) {
              foreach (BaseObject obj in foil.BaseObjectList) {
                BViewPoint vp = (obj as BViewPoint);
                if (vp != null) {
                  // A viewpoint already on a foil is reported by name and not inserted again.
                  if (vp.Equals(bVP)) {
                    MessageBox.Show(string.Format(ResourceHelper.GetString("ViewPointAlreadyExistsInfo"), vp.Props.ObjectName));
                    return;
                  }
                }
              }
              //if not, we insert it
              bVP.Document.InsertInternally(bVP, Document.UndoMode.CreateItem);
            }
          }
        }
      }
    }
    /// <summary>
    /// Called when Dialog is closed, passes result and assignes dialog control values to the corresponding (selected) objects
    /// </summary>
    /// <param name="sender">Object issuing the event</param>
    /// <param name="e">Event arguments</param>
    protected override void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e) {
      // The base handler runs first, before the name is checked or the close is cancelled.
      base.OnFinishingDialogPage(sender,e);
      if(e.Result==System.Windows.Forms.DialogResult.OK) { // user pressed ok button

        ViewPointProperties properties = (Data as ViewPointProperties);
        if(properties!=null) {
          // A clash can only be resolved by removing the existing viewpoint; answering No keeps
          // the dialog open.
          if (!ChkViewPointName(true)) {
            string str1 = ResourceHelper.GetString("ViewPointDeleteRequest");
            string str2 = properties.ObjectName + " ?";
            if (MessageBox.Show(string.Format(str1, str2), ResourceHelper.GetString("ViewPointExists"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No) {
              e.Cancel = true;
            } else {
              BViewPoint bVP = null;
              foreach (BaseObject bObj in this._list) {
                bVP = (bObj as BViewPoint);
                // Every listed viewpoint with the same name is removed, not just the first.
                if (bVP.Props.ObjectName == properties.ObjectName) {
                  bVP.Foil.RemoveBaseObject(bVP);
                } 
              }
            }
          }

          // Checked after the clash handling, so an empty name still cancels closing even when a
          // viewpoint was already removed.
          if (properties.ObjectName == string.Empty) {
            DialogResult result = MessageBox.Show(ResourceHelper.GetString("ViewPointNameRequired"));
            e.Cancel = true;
            return;
          }
        }
      }
    }
    /// <summary>
    /// Override for adjusting the Properties dialog to its appropriate (currently selected) BaseObject
    /// </summary>
    public override void PostInitialize() {
      base.PostInitialize();
      // Preinitialized pages build their controls here instead of in the constructor.
      InitializePage();
    }
  }
}
