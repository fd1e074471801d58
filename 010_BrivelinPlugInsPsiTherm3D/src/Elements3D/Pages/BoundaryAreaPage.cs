/*
 * Dialog page that shows a boundary area's data. When the page initialises, it takes the page's
 * Data as a BoundaryAreaProperties and, if that works, passes it to the one embedded
 * BoundaryDataCrtl through BOUND_SetDscipt before the base initialisation runs.
 */
using Brivelin.CyGUI.Base;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using System.Windows.Forms;
using System.ComponentModel;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Pages
{
    public class BoundaryAreaPage:CyUserDialogPage
    {
        private IContainer components;
        private BoundaryDataCrtl boundaryDataCrtl;

        public BoundaryAreaPage() 
        {
            InitializeComponent();
        }

        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            BoundaryAreaProperties data = Data as BoundaryAreaProperties;

            // If Data is null or of any other type, the control is left unfilled, but the base
            // initialisation still runs.
            if (data != null)
                boundaryDataCrtl.BOUND_SetDscipt(data.Data);
            base.OnInitDialogPage(sender, e);
        }

        #region Windows Form Designer generated code
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

    #region Designer generated code
        private void InitializeComponent()
        {
            this.boundaryDataCrtl = new Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys.BoundaryDataCrtl();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // boundaryDataCrtl
            // 
            this.boundaryDataCrtl.Location = new System.Drawing.Point(3, 3);
            this.boundaryDataCrtl.Name = "boundaryDataCrtl";
            this.boundaryDataCrtl.Size = new System.Drawing.Size(290, 326);
            this.boundaryDataCrtl.TabIndex = 0;
            // 
            // BoundaryAreaPage
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.boundaryDataCrtl);
            this.Name = "BoundaryAreaPage";
            this.Size = new System.Drawing.Size(328, 328);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
    #endregion
        #endregion
    }
}
