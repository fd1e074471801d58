/*
 * Shows a read-only table of roof edge lengths, grouped by story. The constructor only builds the
 * controls and stores the story list. The rows are filled when the form's Load event fires, so the
 * list must be complete before ShowDialog. Each story becomes a ListView group holding a caption
 * row, then one row per roof, each followed by that roof's dormer rows. Any exception while
 * filling is logged and the dialog shows whatever rows were added up to that point.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Text;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.BatiRoof
{
    public class RoofEdgeListPreviewDlg : System.Windows.Forms.Form
    {
        private List<StoryWithRoofElements> storylist;
        #region constructor/destructor
		public RoofEdgeListPreviewDlg(List<StoryWithRoofElements> storysWithRoofs)
		{
            this.InitializeComponent();
            // The list is read only in OnPreviewFormLoaded, so entries added to it before the form
            // loads still appear.
            this.storylist = storysWithRoofs;
        }
		#endregion
		/// <summary>
		/// Column headers are hidden (HeaderStyle None), so the caption row added at the top of
		/// each group serves as the headings. The nine columns must match the nine strings in every
		/// row built on load.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RoofEdgeListPreviewDlg));
            this.listView1 = new System.Windows.Forms.ListView();
            this.NameHeaderL = new System.Windows.Forms.ColumnHeader();
            this.vergeLeft = new System.Windows.Forms.ColumnHeader();
			this.vergeRight = new System.Windows.Forms.ColumnHeader();
			this.eaves = new System.Windows.Forms.ColumnHeader();
			this.ridge = new System.Windows.Forms.ColumnHeader();
			this.halfRidge = new System.Windows.Forms.ColumnHeader();
			this.angle = new System.Windows.Forms.ColumnHeader();
			this.valley = new System.Windows.Forms.ColumnHeader();
			this.hole = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.NameHeaderL,
            this.vergeLeft,
            this.vergeRight,
            this.eaves,
            this.ridge,
            this.halfRidge,
            this.angle,
            this.valley,
            this.hole});
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // NameHeaderL
            // 
            resources.ApplyResources(this.NameHeaderL, "NameHeaderL");
            // 
            // vergeLeft
            // 
            resources.ApplyResources(this.vergeLeft, "vergeLeft");
            // 
            // vergeRight
            // 
            resources.ApplyResources(this.vergeRight, "vergeRight");
            // 
            // eaves
            // 
            resources.ApplyResources(this.eaves, "eaves");
            // 
            // ridge
            // 
            resources.ApplyResources(this.ridge, "ridge");
            // 
            // halfRidge
            // 
            resources.ApplyResources(this.halfRidge, "halfRidge");
            // 
            // angle
            // 
            resources.ApplyResources(this.angle, "angle");
            // 
            // valley
            // 
            resources.ApplyResources(this.valley, "valley");
            // 
            // hole
            // 
            resources.ApplyResources(this.hole, "hole");
            // 
            // RoofEdgeListPreviewDlg
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.listView1);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "RoofEdgeListPreviewDlg";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.OnPreviewFormLoaded);
            this.ResumeLayout(false);

        }


        /// <summary>
        /// InitializeComponent never assigns components, so here only the base disposal does any
        /// work.
        /// </summary>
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
        #region private methods
        /// <summary>
        /// The foreach casts each entry, so an ArrayList holding anything other than ListViewGroup
        /// throws InvalidCastException. String == makes the header match case-sensitive.
        /// </summary>
        private bool OnFindGroup(ArrayList list ,String name)
        {
            foreach(ListViewGroup gr in list )
            {
                if(gr.Header == name)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Same search as OnFindGroup, but returns the first group whose header matches, or null
        /// when none does.
        /// </summary>
        private  ListViewGroup GetGroup(ArrayList list ,String name)
        {
            foreach(ListViewGroup gr in list )
            {
                if(gr.Header == name)
                    return gr;
            }
            return null;
        }
        #endregion
        private void OnPreviewFormLoaded(object sender, EventArgs e)
        {
            try
            {
                this.Text = ResourceHelper.GetString("EX.RoofEdges.Caption");
                ListViewItem item = null;
                // A null storylist throws here, and the catch below ends up logging it.
                foreach(StoryWithRoofElements stwh in this.storylist)
                {
                    // A new group is made for every story, even when two stories share a name.
                    ListViewGroup group1 = new ListViewGroup( stwh.name );
                    // Caption row, taken from resources and given a gray background so it stands
                    // apart from the value rows beneath it.
                    item= new ListViewItem( new string[] {
                        ResourceHelper.GetString("RE.IO.Name"),
                        ResourceHelper.GetString("RE.EO.Ridge"),
                        ResourceHelper.GetString("RE.EO.Halfridge"),
                        ResourceHelper.GetString("RE.EO.Eaves"),
                        ResourceHelper.GetString("RE.EO.VergeLeft"),
                        ResourceHelper.GetString("RE.EO.VergeRight"),
                        ResourceHelper.GetString("RE.EO.Angle"),
                        ResourceHelper.GetString("RE.EO.Valley"),
                        ResourceHelper.GetString("RE.EO.Hole")} , -1);
                    item.Group = group1;
                    item.BackColor = System.Drawing.Color.WhiteSmoke;
                    item.ForeColor = System.Drawing.Color.Black;
                    ListViewItem pointItemL = this.listView1.Items.Add(item);

                    // Each entry is cast to RoofValues; any other type throws and stops filling
                    // the rest of the table.
                    foreach( RoofValues rv in stwh.objects)
                    {

                        // "F2" always prints two decimals in the current culture, so a rounded
                        // value of 3.5 displays as "3.50".
                        string [] itemValues = { rv.name,
                                                 Util.Round(rv.vergeLeft,2).ToString("F2"),
                                                 Util.Round(rv.vergeRight,2).ToString("F2"),
                                                 Util.Round(rv.eaves,2).ToString("F2"),
                                                 Util.Round(rv.ridge,2).ToString("F2"),
                                                 Util.Round(rv.halfRidge,2).ToString("F2"),
                                                 Util.Round(rv.angle,2).ToString("F2"),
                                                 Util.Round(rv.valley,2).ToString("F2"),
                                                 Util.Round(rv.hole,2).ToString("F2")};

                        ListViewItem viewItem = new ListViewItem(itemValues , -1);
                        viewItem.Group = group1;


                        ListViewItem pointItemL2 = this.listView1.Items.Add(viewItem);

                        // Dormer rows go in the same group as their roof and have the same column
                        // layout.
                        foreach( DormerValues dv in rv.dormers)
                        {
                            string [] dormervalues = { dv.name,
                                                 Util.Round(dv.vergeLeft,2).ToString("F2"),
                                                 Util.Round(dv.vergeRight,2).ToString("F2"),
                                                 Util.Round(dv.eaves,2).ToString("F2"),
                                                 Util.Round(dv.ridge,2).ToString("F2"),
                                                 Util.Round(dv.halfRidge,2).ToString("F2"),
                                                 Util.Round(dv.angle,2).ToString("F2"),
                                                 Util.Round(dv.valley,2).ToString("F2"),
                                                 Util.Round(dv.hole,2).ToString("F2")};



                            viewItem = new ListViewItem(dormervalues , -1);
                            viewItem.Group = group1;
                            ListViewItem pointItemL3 = this.listView1.Items.Add(viewItem);
                        
                        }

                    }


                    // The group is attached to the ListView only after all of its rows have been
                    // added.
                    this.listView1.Groups.Add(group1);

                }

            }
            catch(Exception ex)
            {
                // Only the stack trace is logged, not the exception message.
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
            }
        }



        #region control Data
        private System.Windows.Forms.ListView listView1;
        internal System.Windows.Forms.ColumnHeader NameHeaderL;
        internal System.Windows.Forms.ColumnHeader vergeLeft;
        internal System.Windows.Forms.ColumnHeader vergeRight;
        internal System.Windows.Forms.ColumnHeader eaves;
        internal System.Windows.Forms.ColumnHeader ridge;
        internal System.Windows.Forms.ColumnHeader halfRidge;
        internal System.Windows.Forms.ColumnHeader angle;
        internal System.Windows.Forms.ColumnHeader valley;
        internal System.Windows.Forms.ColumnHeader hole;

        private System.ComponentModel.Container components = null;

        #endregion
    }
}
