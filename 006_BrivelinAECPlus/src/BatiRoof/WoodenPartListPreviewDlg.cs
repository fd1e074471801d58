/*
 * Shows a prepared wooden part list in one details ListView and makes no changes to it. The
 * constructor only stores the list; the rows are built in the Load handler, one ListView group per
 * part. Each group holds a header row of localized column captions, then for each material its
 * beam rows, a bold sum row and blank spacer rows. The numbers are formatted with the current
 * culture. Any exception during loading is logged and leaves the view partly filled.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;


using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.AECPlus.Elements.Beams;

using Brivelin.AECPlus.Elements.Roof;

namespace Brivelin.AECPlus.BatiRoof
{
	public class WoodenPartListPreviewDlg : System.Windows.Forms.Form
	{

        /// <summary>
        /// Read only in the Load handler; a null list throws there, and the exception is caught and
        /// logged.
        /// </summary>
        private List<WoodenListStory> storyArr;

        private System.Windows.Forms.ListView lvWoodenPart;
        internal System.Windows.Forms.ColumnHeader columnHeader1;
        internal System.Windows.Forms.ColumnHeader columnHeader2;
        internal System.Windows.Forms.ColumnHeader columnHeader3;
        internal System.Windows.Forms.ColumnHeader columnHeader4;
        internal System.Windows.Forms.ColumnHeader columnHeader5;
        internal System.Windows.Forms.ColumnHeader columnHeader6;
        internal System.Windows.Forms.ColumnHeader columnHeader7;
        internal System.Windows.Forms.ColumnHeader columnHeader8;
        internal System.Windows.Forms.ColumnHeader columnHeader9;
        internal System.Windows.Forms.ColumnHeader columnHeader10;

        ///<summary>
        ///Required designer variable.
        ///</summary>
        private System.ComponentModel.Container components = null;

        public WoodenPartListPreviewDlg(List<WoodenListStory> woodenList)
		{

			InitializeComponent();
            // Assigned after InitializeComponent, which is fine because the Load handler runs only
            // when the form is shown.
            this.storyArr = woodenList;
		}

        ///<summary>
        /// Clean up any resources being used.
        ///</summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here; the ListView is disposed as a child
            // control by the base call.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WoodenPartListPreviewDlg));
            this.lvWoodenPart = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // lvWoodenPart
            // 
            this.lvWoodenPart.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader10,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5,
            this.columnHeader6,
            this.columnHeader7,
            this.columnHeader8,
            this.columnHeader9});
            resources.ApplyResources(this.lvWoodenPart, "lvWoodenPart");
            this.lvWoodenPart.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lvWoodenPart.Name = "lvWoodenPart";
            this.lvWoodenPart.UseCompatibleStateImageBehavior = false;
            this.lvWoodenPart.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader10
            // 
            resources.ApplyResources(this.columnHeader10, "columnHeader10");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // columnHeader5
            // 
            resources.ApplyResources(this.columnHeader5, "columnHeader5");
            // 
            // columnHeader6
            // 
            resources.ApplyResources(this.columnHeader6, "columnHeader6");
            // 
            // columnHeader7
            // 
            resources.ApplyResources(this.columnHeader7, "columnHeader7");
            // 
            // columnHeader8
            // 
            resources.ApplyResources(this.columnHeader8, "columnHeader8");
            // 
            // columnHeader9
            // 
            resources.ApplyResources(this.columnHeader9, "columnHeader9");
            // 
            // frmPartList
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.lvWoodenPart);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmPartList";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.frmPartList_Load);
            this.ResumeLayout(false);

        }
		#endregion

        private void frmPartList_Load(object sender, System.EventArgs e)
        {
            try
            {
                // The window title is set here rather than in the designer resources.
                this.Text = ResourceHelper.GetString("AECSL_BatiRoof_T_WoodPartList");

                foreach (WoodenListStory wls in storyArr)
                {
                  

                    foreach (WoodenListPart wlp in wls.parts)
                    {

                        // The group title is the part's story text, a dash, then the part name.
                        ListViewGroup   grp  = new ListViewGroup(wlp.story + " - " + wlp.name);
                        ListViewItem    item = null;

                        // The column captions are repeated as the first row of each group, in the
                        // same order as the cells of the beam rows below.
                        item = new ListViewItem(new string[] { ResourceHelper.GetString("T_Position"), 
                                                               ResourceHelper.GetString("T_Designation"), 
                                                               ResourceHelper.GetString("T_Quantity"), 
                                                               ResourceHelper.GetString("T_Width"), 
                                                               ResourceHelper.GetString("T_Height"), 
                                                               ResourceHelper.GetString("T_Length"), 
                                                               ResourceHelper.GetString("T_TotalLength"),
                                                               ResourceHelper.GetString("T_Area"),
                                                               ResourceHelper.GetString("T_Volume"), 
                                                               ResourceHelper.GetString("T_Comment") }, -1);
                        item.Group = grp;
                        // Colors mark the caption row apart from the data rows.
                        item.BackColor = Color.WhiteSmoke;
                        item.ForeColor = Color.Black;
                        lvWoodenPart.Items.Add(item);

                        item = new ListViewItem("");
                        item.Group    = grp;
                        lvWoodenPart.Items.Add(item);



                        foreach (WoodenListMaterial wlm in wlp.materials)
                        {
                            foreach (WoodenListBeam wll in wlm.beams)
                            {
                                // Whole numbers use "#,##0" and measures "#,##0.000"; for example
                                // 1234.5678 shows as 1,234.568 under an English culture.
                                item            = new ListViewItem( new string[] { wll.position.ToString(),
                                                                                   wll.name,
                                                                                   wll.count.ToString("#,##0"),
                                                                                   wll.width.ToString("#,##0"),
                                                                                   wll.thickness.ToString("#,##0"),
                                                                                   wll.length.ToString("#,##0.000"),
                                                                                   wll.totalLen.ToString("#,##0.000"),
                                                                                   wll.surface.ToString("#,##0.000"),
                                                                                   wll.volume.ToString("#,##0.000"),
                                                                                   wll.comment},  -1);
                                item.Group      = grp;
                                ListViewItem lvi = lvWoodenPart.Items.Add(item);
                            }

                            // A blank row separates a material's beams from its sum row.
                            item = new ListViewItem("");
                            item.Group = grp;
                            lvWoodenPart.Items.Add(item);

                            string summen = ResourceHelper.GetString("T_Sum");

                            // Only nine cells, so the comment column stays empty; the three totals
                            // come from ComputeSum and line up under total length, area and
                            // volume.
                            item = new ListViewItem(new string[] { "", summen + " " + wlm.name + ":",
                                                                   "", 
                                                                   "",
                                                                   "", 
                                                                   "",
                                                                   wlm.sumLen.ToString("#,##0.000"),
                                                                   wlm.sumSur.ToString("#,##0.000"),
                                                                   wlm.sumVol.ToString("#,##0.000") }, -1);
                            // The bold font is built from the item's current font so that only the
                            // style changes.
                            item.Font      = new Font(item.Font, FontStyle.Bold);
                            item.Group     = grp;
                            ListViewItem lvie = lvWoodenPart.Items.Add(item);

                            item = new ListViewItem("");
                            item.Group = grp;
                            lvWoodenPart.Items.Add(item);
                        }

                       
                        // The group is added after its items have been assigned to it.
                        lvWoodenPart.Groups.Add(grp);

                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }

    }

}
