namespace Brivelin.CyGUI.Controls
{
  using System;
  using System.ComponentModel;
  using System.Diagnostics;
  using System.Drawing;
  using System.Windows.Forms;

  [ToolboxBitmap(typeof(CyLinkLabel), "Brivelin.CyGUI.Controls.CyLinkLabel.bmp")]
  [ToolboxItem(true)]
  public class CyLinkLabel : LinkLabel
  {
    #region Fields (1)

    private ToolTip linkToolTip = new ToolTip();

    #endregion Fields 

    #region Constructors (1) 

    public CyLinkLabel() : base()
    {
      LinkClicked += new LinkLabelLinkClickedEventHandler(cyLinkLabel_LinkClicked);
    }

    #endregion Constructors
    
    #region EventHandling (1)

    private void cyLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
    {
      Links[Links.IndexOf(e.Link)].Visited = true;
      string href = (e.Link.LinkData as string);
      if (href != null)
      {
        if (href.StartsWith("file://") || href.StartsWith("http://"))
        {
          // The using block releases the process handle at once; the started program keeps
          // running.
          using (Process showProcess = Process.Start(href)) { }
          return;
        }
      }

      MessageBox.Show(
        string.Format("No process registered for:{1}{2}",
        ResourceHelper.GetString("WindowsControlsFileProcessesSubkeySettings"),
        System.Environment.NewLine, href));
    }

    #endregion EventHandling
 
    #region Methods (1) 

    public void SetValues(string link, string linkText)
    {
      Links.Clear();

      if (linkText == null)
      {
        linkText = link;
      }

      // With no link, the label's links stay cleared and Text is left unchanged.
      if (link == null)
      {
        return;
      }

      this.Text = linkText;
      Link l = Links.Add(0, linkText.Length, link);
      linkToolTip.SetToolTip(this, link);
    } 
    #endregion Methods 
  }
}
