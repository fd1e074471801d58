namespace Brivelin.PlugIns.PsiTherm.Forms
{
	partial class FRsiResultsDlg
	{
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose ( bool disposing )
		{
			if ( disposing )
			{
				if ( components != null )
				{
					components.Dispose ();
				}
			}
			base.Dispose ( disposing );
		}

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager mrM = new System.ComponentModel.ComponentResourceManager(typeof(Brivelin.PlugIns.PsiTherm.Forms.FRsiResultsDlg));
            this.SuspendLayout();
            // 
            // FRsiResultsDlg
            // 
            mrM.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "FRsiResultsDlg";
            this.ResumeLayout(false);

        }

        #endregion
    }
}
