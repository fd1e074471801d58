/*
 * Shows and stores one symbol kept in a file chunk under the symbol chunk ID. ReadChunk parses the
 * chunk through SymbolLoader into m_symbol, applies a non-identity transformation to its object
 * list and draws it in the 2D view. The button replaces m_symbol from a symbol file, and
 * WriteChunk turns m_symbol back into a chunk. Drawing waits for the Load event, which sets
 * m_bUpdateMenu, so a chunk read earlier is only stored and then drawn by OnLoad.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;

using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Collections;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;
using Brivelin.CyGUI;

namespace Brivelin.CyCatalog.ChunkData
{
  public class SymbolChunkPage : ChunkDataPage
  {
    private System.Windows.Forms.Button m_button;
    private Brivelin.CyCore.V2D.View2DControl m_2DMenuView;
    private Brivelin.CyCore.Serialization.PersistentSymbol m_symbol;
    /// <summary>
    /// Stays false until OnLoad runs; while it is false, ReadChunk stores the symbol without
    /// touching the view.
    /// </summary>
    private System.Boolean m_bUpdateMenu;

    public SymbolChunkPage()
    : base(BrivelinChunkIDs.CYG_CHUNK_ID_SYMBOL,  ResourceHelper.GetString(CyCatalog.Strings.CatalogSymbols))
    {
      InitializeComponent();
    }

    public override void Initialize()
    {
    
    }
  
    public override void ReadChunk(FileChunk fileChunk)
    {
      if(fileChunk == null)
        return;
      try
      {
        // Old objects are removed only when the view may already be showing them; before Load
        // nothing has been drawn.
        if(m_symbol != null)
          if(m_bUpdateMenu == true)
            m_2DMenuView.ClearView();

        m_symbol = SymbolLoader.ReadSymbolChunk(fileChunk);
        // The previous symbol is already overwritten here, so a chunk that yields no symbol leaves
        // the page empty and WriteChunk then returns null.
        if(m_symbol == null)
          return;

        V2DObjectList objectList = m_symbol.V2DObjects;
        if(m_symbol.Transformation != null)
          if(m_symbol.Transformation != Matrix4.identityMatrix)
            objectList.Transform(m_symbol.Transformation);
            
        if(m_bUpdateMenu == true)
          m_2DMenuView.Add(objectList, true);
      }
      catch(System.Exception e)
      {
        // Read errors are logged and swallowed; m_symbol keeps whatever was assigned before the
        // failure.
        Logging.Log(this, CyCatalog.Strings.InvalidData, e.Message, LoggingType.Error);
      }
      return;
    }
  
    public override FileChunk WriteChunk()
    {
      try
      {
        // A missing symbol or an empty object list writes no chunk.
        if(m_symbol != null)
          if(m_symbol.V2DObjects != null)
            if(m_symbol.V2DObjects.Count > 0)
              return SymbolWriter.CreateSymbolChunk(m_symbol);
      }
      catch(System.Exception e)
      {
        Logging.Log(this, CyCatalog.Strings.InvalidData, e.Message, LoggingType.Error);
      }
      return null;
    }

    private void OnLoadSymbol(object sender, System.EventArgs e)
    {
      try
      {
        IORegister register = IOManager.IORegistry[CyFileType.Symbol];
        CyOpenFileDialog fileDialog = new CyOpenFileDialog(CyFileType.Symbol, register.Loaders);
        if(DialogResult.OK == fileDialog.ShowDialog())
        {
          SymbolLoader symbolLoader = fileDialog.ChosenLoader as SymbolLoader;
          if(symbolLoader != null)
          {
            // m_symbol is replaced even by a null result, but the view is redrawn only when the
            // new symbol has objects; otherwise it keeps showing the earlier ones.
            m_symbol = symbolLoader.LoadSymbol(fileDialog.ChosenFile);
            if(m_symbol != null)
              if(m_symbol.V2DObjects != null)
                if(m_symbol.V2DObjects.Count > 0)
                  if(m_2DMenuView != null)
                  {
                    m_2DMenuView.ClearView();
                    m_2DMenuView.Add(m_symbol.V2DObjects, true);
                  }
          }
        }
      }    
      catch(System.Exception ex)
      {
        Logging.Log(this, CyCatalog.Strings.IOFailed, ex.Message, LoggingType.Error);
      }
    }
    
    private void OnLoad(object sender, System.EventArgs e)
    {
      m_2DMenuView.ClearView();
      if(m_symbol != null)
        if(m_symbol.V2DObjects != null)
          if(m_symbol.V2DObjects.Count > 0)
            m_2DMenuView.Add(m_symbol.V2DObjects, true);
      // Set after drawing so that later ReadChunk calls update the view directly.
      m_bUpdateMenu = true;
    }

    #region Windows-Form-Code

    private void InitializeComponent()
    {
      ResourceManager resources = new ResourceManager(typeof(SymbolChunkPage));
      this.m_2DMenuView = new Brivelin.CyCore.V2D.View2DControl();
      this.m_button = new System.Windows.Forms.Button();
      this.SuspendLayout();
      // 
      // m_2DMenuView
      // 
      this.m_2DMenuView.AccessibleDescription = resources.GetString("m_2DMenuView.AccessibleDescription");
      this.m_2DMenuView.AccessibleName = resources.GetString("m_2DMenuView.AccessibleName");
      this.m_2DMenuView.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("m_2DMenuView.Anchor")));
      this.m_2DMenuView.AutoScroll = ((bool)(resources.GetObject("m_2DMenuView.AutoScroll")));
      this.m_2DMenuView.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("m_2DMenuView.AutoScrollMargin")));
      this.m_2DMenuView.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("m_2DMenuView.AutoScrollMinSize")));
      this.m_2DMenuView.BackColor = System.Drawing.Color.White;
      this.m_2DMenuView.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("m_2DMenuView.BackgroundImage")));
      this.m_2DMenuView.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("m_2DMenuView.Dock")));
      this.m_2DMenuView.Enabled = ((bool)(resources.GetObject("m_2DMenuView.Enabled")));
      this.m_2DMenuView.Font = ((System.Drawing.Font)(resources.GetObject("m_2DMenuView.Font")));
      this.m_2DMenuView.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("m_2DMenuView.ImeMode")));
      this.m_2DMenuView.Location = ((System.Drawing.Point)(resources.GetObject("m_2DMenuView.Location")));
      this.m_2DMenuView.Name = "m_2DMenuView";
      this.m_2DMenuView.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("m_2DMenuView.RightToLeft")));
      this.m_2DMenuView.Size = ((System.Drawing.Size)(resources.GetObject("m_2DMenuView.Size")));
      this.m_2DMenuView.TabIndex = ((int)(resources.GetObject("m_2DMenuView.TabIndex")));
      this.m_2DMenuView.Visible = ((bool)(resources.GetObject("m_2DMenuView.Visible")));
      // 
      // m_button
      // 
      this.m_button.AccessibleDescription = resources.GetString("m_button.AccessibleDescription");
      this.m_button.AccessibleName = resources.GetString("m_button.AccessibleName");
      this.m_button.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("m_button.Anchor")));
      this.m_button.AutoSize = ((bool)(resources.GetObject("m_button.AutoSize")));
      this.m_button.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("m_button.BackgroundImage")));
      this.m_button.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("m_button.Dock")));
      this.m_button.Enabled = ((bool)(resources.GetObject("m_button.Enabled")));
      this.m_button.Font = ((System.Drawing.Font)(resources.GetObject("m_button.Font")));
      this.m_button.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("m_button.ImeMode")));
      this.m_button.Location = ((System.Drawing.Point)(resources.GetObject("m_button.Location")));
      this.m_button.Name = "m_button";
      this.m_button.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("m_button.RightToLeft")));
      this.m_button.Size = ((System.Drawing.Size)(resources.GetObject("m_button.Size")));
      this.m_button.TabIndex = ((int)(resources.GetObject("m_button.TabIndex")));
      this.m_button.Text = resources.GetString("m_button.Text");
      this.m_button.Visible = ((bool)(resources.GetObject("m_button.Visible")));
      this.m_button.Click += new System.EventHandler(this.OnLoadSymbol);
      // 
      // InformationPage
      // 
      this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
      this.AccessibleName = resources.GetString("$this.AccessibleName");
      this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
      this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
      this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
      this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
      this.Controls.Add(this.m_button);
      this.Controls.Add(this.m_2DMenuView);
      this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
      this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
      this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
      this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
      this.Name = "InformationPage";
      this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
      this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
      this.Load += new System.EventHandler(this.OnLoad);
      this.ResumeLayout(false);
    }
    #endregion
  }

}
