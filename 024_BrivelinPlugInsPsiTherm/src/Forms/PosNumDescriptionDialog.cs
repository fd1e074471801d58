/*
 * Dialog for editing a position number and a description in two text boxes. The second constructor
 * pre-fills both boxes, OK and Cancel act as the accept and cancel buttons, and PositionNumber and
 * Description return the current text.
 */
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
  public class PosNumDescriptionDialog : Form
  {
    #region Divers

    #region Ctor, Dtor, etc.
    public PosNumDescriptionDialog()
    {
      InitializeComponent();
    }
   /// <summary>
   /// The text is assigned after InitializeComponent, because the text boxes do not exist before
   /// that call.
   /// </summary>
   public PosNumDescriptionDialog( string posNum, string description )
    {
      InitializeComponent();
      descriptionTextBox.Text = description;
      posNumTextBox.Text = posNum;
    }

    /// <summary>
    /// Reads the text box directly, so the value reflects every edit made in the dialog, whichever
    /// button closed it.
    /// </summary>
    public string PositionNumber
    {
      get
      {
        return this.posNumTextBox.Text;
      }
    }
    public string Description
    {
      get
      {
        return this.descriptionTextBox.Text;
      }
    }
		
    /// <summary>
    /// Disposes the designer container first, then lets the base form dispose its controls.
    /// </summary>
    protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion
		
    #endregion Divers

		#region Vom Windows Form Designer generierter Code
		/// <summary>
    /// Erforderliche Methode für die Designerunterstützung.
		/// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		/// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( PosNumDescriptionDialog ) );
      Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
      this.descriptionTextBox = new System.Windows.Forms.TextBox();
      this.posNumTextBox = new System.Windows.Forms.TextBox();
      this.positionNumLabel = new Infragistics.Win.Misc.UltraLabel();
      this.descriptionLabel = new Infragistics.Win.Misc.UltraLabel();
      this.okButton = new Infragistics.Win.Misc.UltraButton();
      this.cancelButton = new Infragistics.Win.Misc.UltraButton();
      this.toolTip = new System.Windows.Forms.ToolTip( this.components );
      this.SuspendLayout();
      // 
      // descriptionTextBox
      // 
      resources.ApplyResources( this.descriptionTextBox, "descriptionTextBox" );
      this.descriptionTextBox.Name = "descriptionTextBox";
      // 
      // posNumTextBox
      // 
      resources.ApplyResources( this.posNumTextBox, "posNumTextBox" );
      this.posNumTextBox.Name = "posNumTextBox";
      // 
      // positionNumLabel
      // 
      appearance1.BackColor = System.Drawing.Color.Transparent;
      resources.ApplyResources( appearance1, "appearance1" );
      resources.ApplyResources( appearance1.FontData, "appearance1.FontData" );
      appearance1.ForceApplyResources = "";
      this.positionNumLabel.Appearance = appearance1;
      resources.ApplyResources( this.positionNumLabel, "positionNumLabel" );
      this.positionNumLabel.Name = "positionNumLabel";
      // 
      // descriptionLabel
      // 
      appearance2.BackColor = System.Drawing.Color.Transparent;
      resources.ApplyResources( appearance2, "appearance2" );
      resources.ApplyResources( appearance2.FontData, "appearance2.FontData" );
      appearance2.ForceApplyResources = "";
      this.descriptionLabel.Appearance = appearance2;
      resources.ApplyResources( this.descriptionLabel, "descriptionLabel" );
      this.descriptionLabel.Name = "descriptionLabel";
      // 
      // okButton
      // 
      resources.ApplyResources( this.okButton, "okButton" );
      this.okButton.DialogResult = System.Windows.Forms.DialogResult.OK;
      this.okButton.Name = "okButton";
      // 
      // cancelButton
      // 
      resources.ApplyResources( this.cancelButton, "cancelButton" );
      this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.cancelButton.Name = "cancelButton";
      // 
      // PosNumDescriptionDialog
      // 
      this.AcceptButton = this.okButton;
      resources.ApplyResources( this, "$this" );
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.cancelButton;
      this.Controls.Add( this.cancelButton );
      this.Controls.Add( this.okButton );
      this.Controls.Add( this.descriptionLabel );
      this.Controls.Add( this.positionNumLabel );
      this.Controls.Add( this.posNumTextBox );
      this.Controls.Add( this.descriptionTextBox );
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
      this.Name = "PosNumDescriptionDialog";
      this.ResumeLayout( false );
      this.PerformLayout();

    }
    #endregion Vom Windows Form Designer generierter Code

    #region Member
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.TextBox descriptionTextBox;
    private System.Windows.Forms.TextBox posNumTextBox;
    private Infragistics.Win.Misc.UltraLabel positionNumLabel;
    private Infragistics.Win.Misc.UltraLabel descriptionLabel;
    private Infragistics.Win.Misc.UltraButton okButton;
    private Infragistics.Win.Misc.UltraButton cancelButton;
    private System.Windows.Forms.ToolTip toolTip;

    #endregion

  }
}
