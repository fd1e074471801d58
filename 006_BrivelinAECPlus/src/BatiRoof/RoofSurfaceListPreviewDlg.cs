/*
 * Shows a list of roof-surface draw data as grouped rows in two list views: a plain WinForms
 * ListView with text and an Infragistics UltraListView with 64x64 thumbnails. OnLoad walks each
 * data entry, makes one group per entry, then one row per surface in surValues[0] and one more row
 * per hole of that surface. The surface index i links each surface to nsurValues[i] and
 * idealsurValues[i], while a hole's index j is matched against point tags inside those lists. The
 * helper methods copy polygon lists, tag points with colors, project 3D polygons to 2D and sum
 * areas before RoofSurfaceListData.DrawIt renders them. Any exception during loading is logged and
 * ends the fill, leaving rows added so far in place.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using GarmeZo;
using Brivelin.CyAEC;
using Brivelin.PrilaZo;
using Infragistics.Win.UltraWinListView;
using CyUtil = Brivelin.PrilaZo;

namespace Brivelin.AECPlus.BatiRoof
{
    public class RoofSurfaceListPreviewDlg : Form
    {
        /// <summary>
        /// Set once by the constructor and read only by OnLoad; a null list makes the foreach
        /// throw, which OnLoad catches and logs.
        /// </summary>
        ArrayList items = null;
        /// <summary>
        /// Filled in step with ultraListView1: each thumbnail row there gets a matching text row
        /// here with the same rounded values.
        /// </summary>
        private ListView listView1;
        internal ColumnHeader columnHeader1;
        internal ColumnHeader columnHeader2;
        internal ColumnHeader columnHeader3;
        private ColumnHeader columnHeader4;
        internal ColumnHeader columnHeader5;
        private UltraListView ultraListView1;
        /// <summary>
        /// 设计器变量
        /// </summary>
        private IContainer components;

        /// <summary>
        /// The list must hold only RoofSurfaceListData.DrawData objects. Any other element fails the cast in
        /// OnLoad, and loading stops there.
        /// </summary>
        public RoofSurfaceListPreviewDlg( ArrayList roofSurValColl )
        {
            // The Load handler is hooked up in InitializeComponent, but it runs only when the form
            // loads, so items is already set by then.
            InitializeComponent();
            this.items = roofSurValColl;
        }
        /// <summary>
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose( bool disposing )
        {
            // Managed components are disposed only on an explicit Dispose, not from the finalizer
            // path.
            if( disposing )
            {
                if( components != null )
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }
        /// <summary>
        /// Declares seven sub-item columns in the same order as the seven sub-items OnLoad builds
        /// for each row: image and value pairs for the three areas, then an empty chart cell. The
        /// sample item added here stays in the list, because OnLoad appends rows and never clears
        /// Items.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager( typeof( RoofSurfaceListPreviewDlg ) );
            UltraListViewItem ultraListViewItem1 = new UltraListViewItem( "汉E_项目112迷失游戏内置",
                new UltraListViewSubItem[] {
            new UltraListViewSubItem(null, null),
            new UltraListViewSubItem("汉E_项目112迷失游戏内置", null),
            new UltraListViewSubItem(null, null),
            new UltraListViewSubItem("汉E_项目112迷失游戏内置", null),
            new UltraListViewSubItem(null, null),
            new UltraListViewSubItem("汉E_项目112迷失游戏内置", null),
            new UltraListViewSubItem("汉E_项目112迷失游戏内置", null)}, null );
            UltraListViewSubItemColumn ultraListViewSubItemColumn1 = new UltraListViewSubItemColumn( "屋面面积" );
            UltraListViewSubItemColumn ultraListViewSubItemColumn2 = new UltraListViewSubItemColumn( "屋面面积扣除外增加面积" );
            UltraListViewSubItemColumn ultraListViewSubItemColumn3 = new UltraListViewSubItemColumn( "屋面水平投影面积" );
            UltraListViewSubItemColumn ultraListViewSubItemColumn4 = new UltraListViewSubItemColumn( "屋面水平投影面积扣除外增加面积" );
            UltraListViewSubItemColumn ultraListViewSubItemColumn5 = new UltraListViewSubItemColumn( "屋面垂直投影面积" );
            UltraListViewSubItemColumn ultraListViewSubItemColumn6 = new UltraListViewSubItemColumn( "屋面垂直投影面积扣除外增加面积" );
            UltraListViewSubItemColumn ultraListViewSubItemColumn7 = new UltraListViewSubItemColumn( "外增加面积二维图形" );
            this.listView1 = new ListView();
            this.columnHeader1 = new ColumnHeader();
            this.columnHeader5 = new ColumnHeader();
            this.columnHeader2 = new ColumnHeader();
            this.columnHeader3 = new ColumnHeader();
            this.columnHeader4 = new ColumnHeader();
            this.ultraListView1 = new UltraListView();
            ((ISupportInitialize)( this.ultraListView1 )).BeginInit();
            this.SuspendLayout();
            // 
            // listView1
            // 
            this.listView1.BackColor = SystemColors.Window;
            this.listView1.Columns.AddRange( new ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader5,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4} );
            resources.ApplyResources( this.listView1, "listView1" );
            this.listView1.HeaderStyle = ColumnHeaderStyle.None;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources( this.columnHeader1, "columnHeader1" );
            // 
            // columnHeader5
            // 
            resources.ApplyResources( this.columnHeader5, "columnHeader5" );
            // 
            // columnHeader2
            // 
            resources.ApplyResources( this.columnHeader2, "columnHeader2" );
            // 
            // columnHeader3
            // 
            resources.ApplyResources( this.columnHeader3, "columnHeader3" );
            // 
            // columnHeader4
            // 
            resources.ApplyResources( this.columnHeader4, "columnHeader4" );
            // 
            // ultraListView1
            // 
            resources.ApplyResources( this.ultraListView1, "ultraListView1" );
            this.ultraListView1.Items.AddRange( new Infragistics.Win.UltraWinListView.UltraListViewItem[] {
            ultraListViewItem1} );
            this.ultraListView1.MainColumn.Text = "KEY(内部使用)";
            this.ultraListView1.MainColumn.Width = 150;
            this.ultraListView1.Name = "ultraListView1";
            ultraListViewSubItemColumn1.Key = "屋面面积";
            ultraListViewSubItemColumn1.Text = "屋面面积";
            ultraListViewSubItemColumn1.Width = 65;
            ultraListViewSubItemColumn2.Key = "屋面面积扣除外增加面积";
            ultraListViewSubItemColumn2.Text = "屋面面积扣除外增加面积";
            ultraListViewSubItemColumn2.Width = 105;
            ultraListViewSubItemColumn3.Key = "屋面水平投影面积";
            ultraListViewSubItemColumn3.Text = "屋面水平投影面积";
            ultraListViewSubItemColumn3.Width = 65;
            ultraListViewSubItemColumn4.Key = "屋面水平投影面积扣除外增加面积";
            ultraListViewSubItemColumn4.Text = "屋面水平投影面积扣除外增加面积";
            ultraListViewSubItemColumn4.Width = 105;
            ultraListViewSubItemColumn5.Key = "屋面垂直投影面积";
            ultraListViewSubItemColumn5.Text = "屋面垂直投影面积";
            ultraListViewSubItemColumn5.Width = 65;
            ultraListViewSubItemColumn6.Key = "屋面垂直投影面积扣除外增加面积";
            ultraListViewSubItemColumn6.Text = "屋面垂直投影面积扣除外增加面积";
            ultraListViewSubItemColumn6.Width = 105;
            ultraListViewSubItemColumn7.Key = "外增加面积二维图形";
            ultraListViewSubItemColumn7.Text = "外增加面积二维图形";
            ultraListViewSubItemColumn7.Width = 200;
            this.ultraListView1.SubItemColumns.AddRange( new Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn[] {
            ultraListViewSubItemColumn1,
            ultraListViewSubItemColumn2,
            ultraListViewSubItemColumn3,
            ultraListViewSubItemColumn4,
            ultraListViewSubItemColumn5,
            ultraListViewSubItemColumn6,
            ultraListViewSubItemColumn7} );
            this.ultraListView1.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details;
            this.ultraListView1.ViewSettingsDetails.ImageSize = new System.Drawing.Size( 64, 64 );
            // 
            // RoofSurfaceListPreviewDlg
            // 
            resources.ApplyResources( this, "$this" );
            this.Controls.Add( this.ultraListView1 );
            this.Controls.Add( this.listView1 );
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "RoofSurfaceListPreviewDlg";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Load += new EventHandler( this.OnLoad );
            ( (ISupportInitialize)( this.ultraListView1 ) ).EndInit();
            this.ResumeLayout( false );

        }
        private void OnLoad( object sender, EventArgs e )
        {
            try
            {
                this.Text = ResourceHelper.GetString( "ShowRoofSurSta" );
                // Casting each element to DrawData throws InvalidCastException on any other type;
                // the catch below logs it and stops loading.
                foreach( RoofSurfaceListData.DrawData ml in this.items )
                {
                    UltraListViewGroup tGroup = new UltraListViewGroup();
                    // The group key joins Key and MasterID with a semicolon, e.g. Key "A" and
                    // MasterID 7 give "A;7"; Escape appends the same label to both the WinForms
                    // header and the Ultra key.
                    tGroup.Key = ml.Key + @";" + ml.MasterID;

                    ListViewGroup group = new ListViewGroup( ml.Key + @";" + ml.MasterID );
                    if( ml.Escape )
                    {
                        group.Header += @";" + ResourceHelper.GetString( "RoofSurface" ) + @"ID:" + ml.MasterID + @" 属性";

                        tGroup.Key += @";" + ResourceHelper.GetString( "RoofSurface" ) + @"ID:" + ml.MasterID + @" 属性";
                    }

                    int groupID = this.ultraListView1.Groups.Add( tGroup );

                    ListViewItem itemMain = null;
                    UltraListViewItem item = null;
                    // listView1 has HeaderStyle None, so this gray row serves as the column
                    // captions at the top of each group.
                    itemMain = new ListViewItem(
                            new String[] { 
                        ResourceHelper.GetString( "Item" ), 
                        ResourceHelper.GetString( "Area" ),
                        ResourceHelper.GetString( "HPM" ),
                        ResourceHelper.GetString( "VPM" ),
                        ResourceHelper.GetString( "PictureShow" )
                            }, -1 );

                    itemMain.Group = group;
                    itemMain.BackColor = Color.WhiteSmoke;
                    itemMain.ForeColor = Color.Black;

                    ListViewItem compListViewItemMain = this.listView1.Items.Add( itemMain );

                    // i counts surfaces in surValues[0] and indexes nsurValues and idealsurValues;
                    // those lists need an entry for every surface, or the index error is caught
                    // and loading stops.
                    int i = 0;

                    foreach( GarmeZoSurface rs in ( Poly3List )ml.surValues[0] )
                    {
                        Poly2List polyList = new Poly2List();
                        int os = polyList.Add( new Poly2( ( Poly3 )rs ) );

                        // Rebuilt for every surface: all surfaces of the entry in light gray with
                        // a gray second-point tag, then the current surface appended with a red
                        // first point so the thumbnail highlights it.
                        Poly2List chartList = this.GetMyPoly2List( ToPoly2( ( Poly3List )ml.surValues[0] ), Color.LightGray, Color.Gray );
                        Poly2 rsByG = new Poly2( ( Poly3 )rs );
                        rsByG.Points[0].Tag = Color.Red;
                        int osByG = chartList.Add( rsByG );


                        Bitmap imgSROS = RoofSurfaceListData.DrawIt( chartList, Color.Transparent, 64, 64 );
                        Bitmap imgRS = RoofSurfaceListData.DrawIt( polyList, Color.Red, 64, 64 );


                        // ToPoly2 turns a null entry into null, and GetMyPoly2List turns that into
                        // an empty list, so the images below still draw.
                        Poly2List vertExtruList = ToPoly2( ( Poly3List )ml.nsurValues[i] );
                        Poly2List horiExtruList = ToPoly2( ( Poly3List )ml.idealsurValues[i] );

                        // The vertical list is drawn white with dark gray and the horizontal list
                        // is overlaid in light sky blue; the list v below swaps the two roles and
                        // overlays in chartreuse.
                        Poly2List h = this.GetMyPoly2List( vertExtruList, Color.White, Color.DarkGray );
                        h.AddRange( this.GetMyPoly2List( horiExtruList, Color.LightSkyBlue ) );
                        Bitmap imgVL = RoofSurfaceListData.DrawIt( h, Color.Transparent, 64, 64 );

                        Poly2List v = this.GetMyPoly2List( horiExtruList, Color.White, Color.DarkGray );
                        v.AddRange( this.GetMyPoly2List( vertExtruList, Color.Chartreuse ) );
                        Bitmap imgHL = RoofSurfaceListData.DrawIt( v, Color.Transparent, 64, 64 );

                        // Each total is the sum of every polygon's Area in the list, or 0 when the
                        // list is null.
                        double vl = this.GetExtruArea( ( Poly3List )ml.nsurValues[i] );
                        double hl = this.GetExtruArea( ( Poly3List )ml.idealsurValues[i] );

                        UltraListViewSubItem itemImage1 = new UltraListViewSubItem( "", null );
                        itemImage1.Appearance.Image = imgRS;

                        UltraListViewSubItem itemValue1 = new UltraListViewSubItem( CyMath.Util.Round( rs.Area, 2 ).ToString(), null );

                        UltraListViewSubItem itemImage2 = new UltraListViewSubItem( "", null );
                        itemImage2.Appearance.Image = imgVL;

                        UltraListViewSubItem itemValue2 = new UltraListViewSubItem( CyMath.Util.Round( hl, 2 ).ToString(), null );

                        UltraListViewSubItem itemImage3 = new UltraListViewSubItem( "", null );
                        itemImage3.Appearance.Image = imgHL;

                        UltraListViewSubItem itemValue3 = new UltraListViewSubItem( CyMath.Util.Round( vl, 2 ).ToString(), null );

                        UltraListViewSubItem itemChart = new UltraListViewSubItem( "", null );

                        // The sub-item order must follow the SubItemColumns order in
                        // InitializeComponent; the chart cell is left empty.
                        item = new UltraListViewItem( null, new UltraListViewSubItem[] { itemImage1, itemValue1, itemImage2, itemValue2, itemImage3, itemValue3, itemChart }, null );

                        // The label is one-based: the first surface (i = 0) is shown as the
                        // localized "Item" text followed by ":1".
                        item.Value = ResourceHelper.GetString( "Item" ) + ":" + ( i + 1 ).ToString();
                        item.Appearance.Image = imgSROS;

                        this.ultraListView1.Items.Add( item );
                        // The group is assigned after the item joins Items; tGroup was already
                        // added to Groups above.
                        item.Group = tGroup;

                        // Text mirror of the Ultra row for listView1, with an empty last cell in
                        // place of the thumbnail.
                        string[] sa = new String[] 
                        {
                            ResourceHelper.GetString( "Item" )+":"+(i+1).ToString(),
                            CyMath.Util.Round( rs.Area, 2 ).ToString(),
                            CyMath.Util.Round( hl, 2 ).ToString(), 
                            CyMath.Util.Round( vl, 2 ).ToString(),
                        ""
                        };

                        ListViewItem compListViewItem = new ListViewItem( sa, -1, group );
                        ListViewItem addlvi = this.listView1.Items.Add( compListViewItem );

                        // Each hole gets its own row after its surface. All three areas are
                        // negated before display, so a hole whose Area is 2.5 shows as -2.5.
                        if( rs.Holes != null )
                        {
                            int j = 0;
                            foreach( GarmeZoSurface rsRS in rs.Holes )
                            {
                                // j is compared as a string with the Tag of each hole's first
                                // point in the extrusion lists, so hole 0 picks the extrusion
                                // holes tagged 0.
                                double vlRS = this.GetExtruArea( ( Poly3List )ml.nsurValues[i], j );
                                double hlRS = this.GetExtruArea( ( Poly3List )ml.idealsurValues[i], j );

                                Poly2List polyListRS = new Poly2List();
                                polyListRS.Add( new Poly2( ( Poly3 )rsRS ) );

                                // Thumbnail for the hole row: every surface in light gray, the
                                // host surface in light coral, and the hole in red on top.
                                Poly2List chartListRS = this.GetMyPoly2List( ToPoly2( ( Poly3List )ml.surValues[0] ), Color.LightGray, Color.Gray );

                                rsByG = new Poly2( ( Poly3 )rs );
                                rsByG.Points[0].Tag = Color.LightCoral;
                                chartListRS.Add( rsByG );

                                Poly2List chartList2 = new Poly2List( chartListRS );
                                chartList2.AddRange( this.GetMyPoly2List( polyListRS, Color.Red ) );
                                imgSROS = RoofSurfaceListData.DrawIt( chartList2, Color.Transparent, 64, 64 );


                                // Second image: the host surface alone in light gray with the hole
                                // in red.
                                Poly2List hLRS = new Poly2List();
                                hLRS.AddRange( this.GetMyPoly2List( polyList, Color.LightGray ) );
                                hLRS.AddRange( this.GetMyPoly2List( polyListRS, Color.Red ) );
                                Bitmap ImageSROSRS = RoofSurfaceListData.DrawIt( hLRS, Color.Transparent, 64, 64 );

                                // If an extrusion list is null or empty, imgVL or imgHL keeps the
                                // image made for the surface row or an earlier hole, and that
                                // image is reused here.
                                if(horiExtruList != null )
                                {
                                    if( horiExtruList.Count > 0)
                                    {

                                        // Only the part of the hole that overlaps the extrusion
                                        // polygons is painted red over their white and dark gray
                                        // outlines.
                                        Poly2List relPoly2List = Poly2Clipper.Clip( Poly2Clipper.OperationType.Intersection, new Poly2Ex( polyListRS ), horiExtruList );

                                        Poly2List extruListRS = new Poly2List( this.GetMyPoly2List( horiExtruList, Color.White, Color.DarkGray ) );
                                        extruListRS.AddRange( this.GetMyPoly2List( relPoly2List, Color.Red ) );

                                        imgVL = RoofSurfaceListData.DrawIt( extruListRS, Color.Transparent, 64, 64 );
                                    }
                                }

                                if(vertExtruList != null && vertExtruList.Count > 0)
                                {
                                    Poly2List relPoly2List = Poly2Clipper.Clip( Poly2Clipper.OperationType.Intersection, new Poly2Ex( polyListRS ), vertExtruList );

                                    Poly2List extruListRS = new Poly2List( this.GetMyPoly2List( vertExtruList, Color.White, Color.DarkGray ) );
                                    extruListRS.AddRange( this.GetMyPoly2List( relPoly2List, Color.Red ) );
                                    imgHL = RoofSurfaceListData.DrawIt( extruListRS, Color.Transparent, 64, 64 );
                                }

                                UltraListViewSubItem itemRSimg1 = new UltraListViewSubItem( "", null );
                                itemRSimg1.Appearance.Image = ImageSROSRS;

                                UltraListViewSubItem itemRSValue1 = new UltraListViewSubItem( CyMath.Util.Round( -rsRS.Area, 2 ).ToString(), null );

                                UltraListViewSubItem itemRSimg2 = new UltraListViewSubItem( "", null );
                                itemRSimg2.Appearance.Image = imgVL;

                                UltraListViewSubItem itemRSValue2 = new UltraListViewSubItem( CyMath.Util.Round( -hlRS, 2 ).ToString(), null );

                                UltraListViewSubItem itemRSimg3 = new UltraListViewSubItem( "", null );
                                itemRSimg3.Appearance.Image = imgHL;

                                UltraListViewSubItem itemRSValue3 = new UltraListViewSubItem( CyMath.Util.Round( -vlRS, 2 ).ToString(), null );

                                UltraListViewSubItem itemRSChart = new UltraListViewSubItem( "", null );

                                item = new UltraListViewItem( null, new UltraListViewSubItem[] { itemRSimg1, itemRSValue1, itemRSimg2, itemRSValue2, itemRSimg3, itemRSValue3, itemRSChart }, null );
                                item.Value = ResourceHelper.GetString( "HolePicture" ) + ":" + ( j + 1 ).ToString();
                                item.Appearance.Image = imgSROS;

                                this.ultraListView1.Items.Add( item );
                                item.Group = tGroup;

                                sa = new String[] 
                                {
                                ResourceHelper.GetString( "HolePicture" )+":"+(j+1).ToString(),
                                CyMath.Util.Round( -rsRS.Area, 2 ).ToString(),
                                CyMath.Util.Round( -hlRS, 2 ).ToString(), 
                                CyMath.Util.Round( -vlRS, 2 ).ToString(),
                                ""
                                };

                                compListViewItem = new ListViewItem( sa, -1, group );
                                addlvi = this.listView1.Items.Add( compListViewItem );

                                j++;
                            }
                        }
                        i++;
                    }

                    // The WinForms group is added to Groups only after all of its rows have been
                    // created.
                    this.listView1.Groups.Add( group );
                }
            }
            catch( Exception oe )
            {
                // Only the stack trace is logged. Rows and groups added before the failure stay
                // visible.
                Logging.Log( this, oe.StackTrace, CyUtil.LoggingType.Error );
            }
        }
        /// <summary>
        /// Passing Black as the second color means the second point is left untagged.
        /// </summary>
        private Poly2List GetMyPoly2List( Poly2List poly2List, Color cr )
        {
            return this.GetMyPoly2List( poly2List, cr, Color.Black );
        }

        private Poly2List GetMyPoly2List( Poly2List poly2List, Color cr, Color crp )
        {
            try
            {
                if( poly2List == null )
                {
                    return new Poly2List();
                }
                Poly2List chartList = new Poly2List( poly2List );

                foreach( Poly2 rs in chartList )
                {
                    // The first point's Tag carries the fill color. The second point is tagged
                    // only when crp is not Black, and then every polygon needs at least two
                    // points, or the error is logged and null is returned.
                    rs.Points[0].Tag = cr;
                    if( crp != Color.Black )
                    {
                        rs.Points[1].Tag = crp;
                    }
                }
                return chartList;
            }
            catch( Exception oe )
            {
                Logging.Log( this, oe.StackTrace, CyUtil.LoggingType.Error );
                return null;
            }
        }


        /// <summary>
        /// Adds the Area of every polygon. A null list gives 0, and any exception is logged and
        /// also gives 0.
        /// </summary>
        private double GetExtruArea( Poly3List poly3List )
        {
            try
            {
                if( poly3List == null )
                {
                    return 0;
                }

                double value = 0;
                foreach( Poly3 p3 in poly3List )
                {
                    value += p3.Area;
                }
                return value;
            }
            catch( Exception oe )
            {
                Logging.Log( this, oe.StackTrace, CyUtil.LoggingType.Error );
                return 0;
            }
        }
        /// <summary>
        /// Sums only the holes whose first point Tag has the same string form as tag, so an integer
        /// Tag 1 and a string Tag "1" both match tag 1. A null Tag throws; the exception is logged
        /// and 0 is returned.
        /// </summary>
        private double GetExtruArea( Poly3List poly3List, int tag )
        {
            try
            {
                if( poly3List == null )
                {
                    return 0;
                }

                double value = 0;
                foreach( GarmeZoSurface bp in poly3List )
                {
                    if( bp.Holes != null )
                    {
                        foreach( GarmeZoSurface p in bp.Holes )
                        {
                            if( (p[0].Tag ).ToString() == tag.ToString() )
                            {
                                value += p.Area;
                            }
                        }
                    }
                }

                return value;
            }
            catch( Exception oe )
            {
                Logging.Log( this, oe.StackTrace, CyUtil.LoggingType.Error );
                return 0;
            }
        }

        /// <summary>
        /// Returns null for null input, unlike GetMyPoly2List; each Poly3 is projected through the
        /// Poly2(Poly3) constructor, keeping list order.
        /// </summary>
        private Poly2List ToPoly2( Poly3List poly3List )
        {
            if( poly3List == null )
            {
                return null;
            }

            Poly2List poly2List = new Poly2List();
            foreach( Poly3 p3 in poly3List )
            {
                int os = poly2List.Add( new Poly2( p3 ) );
            }

            return poly2List;
        }
    }
}
