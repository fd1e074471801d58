/*
 * Shows a timber parts list for an NcTree in a details-mode ListView. On Load, TimberList builds a
 * TimberPartCollection from the tree, and one row is added per part. Each row holds a running
 * number, the part node's name, the count, the cross-section height and width from Size.y and
 * Size.z scaled by 100, the length from Size.x, and the length, surface and volume multiplied by
 * the count. A blank separator row and a grand-total row follow, built from the sums of the
 * rounded row values.
 */
namespace Brivelin.CyNcStruct
{
    using System;
    using System.Drawing;
    using System.ComponentModel;
    using System.Windows.Forms;
    using Brivelin.CyNcStruct.PartsList;
    using Brivelin.CyMath;

    public class FormTimberPartsListExample : Form
    {
        private ListView listView1;
        internal ColumnHeader columnHeader1;
        internal ColumnHeader columnHeader2;
        internal ColumnHeader columnHeader3;
        private ColumnHeader columnHeader5;
        internal ColumnHeader columnHeader6;
        private ColumnHeader columnHeader7;
        private ColumnHeader columnHeader8;
        private ColumnHeader columnHeader9;
        private ColumnHeader columnHeader10;
        private System.ComponentModel.Container components = null;

        private readonly NcTree mNcTree;

        public FormTimberPartsListExample(NcTree tree)
        {
            InitializeComponent();
            this.mNcTree = tree;
        }

        /// <summary>
        /// Adds the nine columns in the order 1, 10, 2, 3, 5, 6, 7, 8, 9, so the row arrays built
        /// in the Load handler must follow that order.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormTimberPartsListExample));
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader10,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader5,
            this.columnHeader6,
            this.columnHeader7,
            this.columnHeader8,
            this.columnHeader9});
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.GridLines = true;
            this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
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
            // FormTimberPartsListExample
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.listView1);
            this.Name = "FormTimberPartsListExample";
            this.Load += new System.EventHandler(this.FormTimberPartsListExample_Load);
            this.ResumeLayout(false);

        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        private void FormTimberPartsListExample_Load(object sender, EventArgs e)
        {
            // Sets the window title from the localized resource string.
            this.Text = ResourceHelper.GetString("MENU_Parts");

            // TimberList ----------------
            TimberList list = new TimberList(mNcTree);
            TimberPartCollection PartColl = list.Create();

            // When Create returns null, the list stays empty and gets neither a separator nor a
            // total row.
            if (PartColl != null)
            {
                int k = 1;
                double totalLength = 0.0, totalSum = 0.0, totalVol = 0.0;

                foreach (TimberPart part in PartColl)
                {
                    // Height and width are multiplied by 100 and rounded to one decimal, so a
                    // Size.y of 0.125 is shown as 12.5.
                    double h = Util.Round(100.0 * part.Size.y, 1);
                    double w = Util.Round(100.0 * part.Size.z, 1);
                    double l = Util.Round(part.Size.x, 2);
                    // Length sum, surface and volume are per part times the count; for example, a
                    // length of 4.5 with Cnt 3 gives lsum 13.5.
                    double lsum = Util.Round(l * part.Cnt, 2);
                    double s = Util.Round(part.SurfaceValue * part.Cnt, 2);
                    double vol = Util.Round(part.Volume * part.Cnt, 3);

                    ListViewItem itm;
                    // The nine strings fill the columns left to right, and -1 means the row has no
                    // image.
                    itm = new ListViewItem(new string[] {
													k.ToString(),
													part.NodeRef.Name,
													part.Cnt.ToString(),
                                                    h.ToString(),
													w.ToString(), 
													l.ToString(), 
													lsum.ToString(), 
													s.ToString(), 
													vol.ToString()
												}, -1);
                    listView1.Items.Add(itm);

                    // Totals add the already rounded row values, so the grand total matches the
                    // sum of the displayed figures before its own final rounding.
                    totalLength += lsum;
                    totalSum += s;
                    totalVol += vol;
                    k++;
                }
                // Separator -------------
                ListViewItem itSep = new ListViewItem("");
                // An empty row separates the part rows from the total.
                ListViewItem itsep2 = listView1.Items.Add(itSep);

                // GrandTotal ------------
                totalLength= Util.Round(totalLength, 2);
                totalSum = Util.Round(totalSum, 2);
                totalVol = Util.Round(totalVol, 3);
                ListViewItem itm1;
                // The total row fills only the label column and the last three columns, which hold
                // length, surface and volume.
                itm1 = new ListViewItem(new string[] {
                                                    "",
													ResourceHelper.GetString("MENU_total"),
													"",
                                                    "",
													"", 
													"", 
													totalLength.ToString(), 
													totalSum.ToString(), 
													totalVol.ToString()
												}, -1);
                ListViewItem itmListTotal = listView1.Items.Add(itm1);
            }
        }
    }
}
