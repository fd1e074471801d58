/*
 * Sets up a fixed-border form with a label, a text box, a group box, a check box and two buttons,
 * all laid out from resources. button1 returns OK and answers Enter; button2 returns Cancel and
 * answers Escape. The constructor calls Initializing once the controls exist.
 */
using System.Windows.Forms;

namespace Brivelin.CyDocMan
{
	/// <summary>
	/// Summary description for InputBox.
	/// </summary>
	public partial class InputBox : System.Windows.Forms.Form
	{
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox textBoxString;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Button button1;
		private System.Windows.Forms.Button button2;
		private System.Windows.Forms.CheckBox checkBoxCancel;
		
		public InputBox()
		{
			InitializeComponent();

			Initializing();

		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// InitializeComponent never assigns components, so the null check keeps Dispose from
			// failing; base.Dispose still runs every time.
			if( disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            Name = A.KA.L(22593);
            System.ComponentModel.ComponentResourceManager ComponentResourceManager = new System.ComponentModel.ComponentResourceManager(typeof(InputBox));
            label1 = new System.Windows.Forms.Label();
            textBoxString = new System.Windows.Forms.TextBox();
            groupBox1 = new System.Windows.Forms.GroupBox();
            checkBoxCancel = new System.Windows.Forms.CheckBox();
            button1 = new System.Windows.Forms.Button();
            button2 = new System.Windows.Forms.Button();
            SuspendLayout();            
            ComponentResourceManager.ApplyResources(this, A.KA.L(22469));
            ComponentResourceManager.ApplyResources(label1, A.KA.L(22663));
            label1.Name = A.KA.L(22663);
            ComponentResourceManager.ApplyResources(textBoxString, A.KA.L(22692));
            textBoxString.Name = A.KA.L(22692);
            ComponentResourceManager.ApplyResources(groupBox1, A.KA.L(22720));
            groupBox1.Name = A.KA.L(22720);
            groupBox1.TabStop = false;
            ComponentResourceManager.ApplyResources(checkBoxCancel, A.KA.L(22738));
            checkBoxCancel.Name = A.KA.L(22738);
            ComponentResourceManager.ApplyResources(button1, A.KA.L(22752));
            button1.DialogResult = System.Windows.Forms.DialogResult.OK;
            button1.Name = A.KA.L(22752);
            ComponentResourceManager.ApplyResources(button2, A.KA.L(22763));
            button2.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            button2.Name = A.KA.L(22763);            
            AcceptButton = button1;
            AutoScaleBaseSize = (System.Drawing.Size)ComponentResourceManager.GetObject(A.KA.L(22769));
            CancelButton = button2;
            Controls.Add(button2);
            Controls.Add(button1);
            Controls.Add(checkBoxCancel);
            Controls.Add(groupBox1);
            Controls.Add(textBoxString);
            Controls.Add(label1);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ResumeLayout(false);
		}
		#endregion

	}
}
