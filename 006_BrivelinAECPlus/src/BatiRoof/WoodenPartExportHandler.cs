/*
 * Builds and writes the timber table for a single roof. The constructor does the whole export: it
 * stores the writer, fills writer.ExportTable, then calls Run, which writes. Each descendant of
 * the roof that is an AECNcNodeElement becomes a bough of an NcTree tagged with its material name.
 * The tree's solids are created, a TimberList turns them into parts, and each part becomes one
 * table row. Build failures are logged, and writing still goes ahead.
 */
using System;
using Brivelin.CyAEC;
using Brivelin.CyCore;
using Brivelin.CyCore.Export;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.PartsList;
using Brivelin.PrilaZo;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Elements.Beams;

namespace Brivelin.AECPlus.BatiRoof
{
	public partial class WoodenPartExportHandler
	{
		#region class methods
		/// <summary>
		/// The writer must be assigned before InitExport, because InitExport replaces
		/// writer.ExportTable.
		/// </summary>
		public WoodenPartExportHandler( ReportWriter writer , BaseRoofShape roof)
		{
			this.writer = writer;
            this.InitExport(roof);
            this.Run();
		}

        private NcTree CreateCRoofObjTree( BaseRoofShape roof)
		{
            NcTree tree = new NcTree();
            // Children that are not AECNcNodeElement have no bough or material, so they are
            // skipped.
            foreach(BaseObject child in roof.FindChildren(null,true))
            {
                AECNcNodeElement timber = child as AECNcNodeElement;
                if(timber == null)
                    continue;

                // The MATERIAL attribute is set on the bough that InsertBough returns, which is
                // the copy held in this tree.
                tree.Root.InsertBough(timber.Bough).Attributes.SetValue( "MATERIAL" ,timber.Material.Name, false);
                
            }
			return tree;
		}

        private void InitExport(BaseRoofShape roof)
		{
			try
			{
				NcTree timberHandler = this.CreateCRoofObjTree(roof);
				// When no solids are made, the method returns before a new ExportTable is set, and
				// Run then writes whatever table the writer already holds.
				if (timberHandler.CreateSolids(null) == null)
				{
                        return;
				}

				TimberPartCollection  timberList = new TimberList(timberHandler).Create();
                WoodenPartListData data = new WoodenPartListData();
                // A fresh table replaces any earlier one. Columns are added only when timberList
                // is non-null; otherwise an empty table is written.
                writer.ExportTable = new System.Data.DataTable();
                System.Data.DataTable dataTable = writer.ExportTable;

				if (timberList != null)
				{
                    // Column names come from resources. DataTable needs unique names, so two
                    // identical strings would throw DuplicateNameException, which the catch below
                    // logs.
                    System.Data.DataColumn liina     = new System.Data.DataColumn(ResourceHelper.GetString("EX.TimberList.No"),      System.Type.GetType("System.Int32") );
                    System.Data.DataColumn nimi      = new System.Data.DataColumn(ResourceHelper.GetString("EX.TimberList.Designation"),      System.Type.GetType("System.String") );
                    System.Data.DataColumn kpl       = new System.Data.DataColumn(ResourceHelper.GetString("EX.TimberList.Count"),       System.Type.GetType("System.Int32") );
                    System.Data.DataColumn leveys    = new System.Data.DataColumn(ResourceHelper.GetString("EX.TimberList.Width"),  System.Type.GetType("System.Double") );
                    System.Data.DataColumn js        = new System.Data.DataColumn(ResourceHelper.GetString("EX.TimberList.Thickness"),  System.Type.GetType("System.Double") );
                    System.Data.DataColumn pituus    = new System.Data.DataColumn(ResourceHelper.GetString("EX.TimberList.Length"),      System.Type.GetType("System.Double"));
                    System.Data.DataColumn sumPituus = new System.Data.DataColumn(ResourceHelper.GetString("EX.TimberList.TotalLength"), System.Type.GetType("System.Double"));
                    System.Data.DataColumn pintaAla  = new System.Data.DataColumn(ResourceHelper.GetString("EX.TimberList.Surface"), System.Type.GetType("System.Double"));
                    System.Data.DataColumn tilavuus  = new System.Data.DataColumn(ResourceHelper.GetString("EX.TimberList.Volume"), System.Type.GetType("System.Double"));

                    dataTable.Columns.Add(liina);
                    dataTable.Columns.Add(nimi);
                    dataTable.Columns.Add(kpl);
                    dataTable.Columns.Add(leveys);
                    dataTable.Columns.Add(js);
                    dataTable.Columns.Add(pituus);
                    dataTable.Columns.Add(sumPituus);
                    dataTable.Columns.Add(pintaAla);
                    dataTable.Columns.Add(tilavuus);

                    // Row numbers start at 1 and follow the order in which timberList yields its
                    // parts.
                    int row = 1;
                    foreach( TimberPart part in timberList)
					{
                        System.Data.DataRow dtRow = dataTable.NewRow();
                        dtRow[liina]     =     row++;
						dtRow[nimi]      =     part.NodeRef.Name;
						dtRow[kpl]       =     Util.Round( part.Cnt,0);
						// Width is Size.y and thickness is Size.z, both rounded to one decimal;
						// length is Size.x.
						dtRow[leveys]    =     Util.Round(part.Size.y,1);
						dtRow[js]        =     Util.Round(part.Size.z,1);
						// Total length is length times count. For example, Size.x 4.2 with Cnt 3
						// gives 12.6.
						dtRow[sumPituus] =     Util.Round(part.Size.x * part.Cnt,3);
						dtRow[pituus]    =     Util.Round(part.Size.x,3);
						// Surface and volume are also multiplied by the part count, so each row
						// carries the total for all pieces in it.
						dtRow[pintaAla]  =     Util.Round(part.SurfaceValue * part.Cnt  ,3);
						dtRow[tilavuus]  =     Util.Round(part.Volume * part.Cnt ,3);
                        dataTable.Rows.Add(dtRow);
					}
				}
			}
			catch (Exception ex)
			{
				// The catch keeps the table built up to the failing row, and the constructor still
				// calls Run afterward.
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}            
        }
        
        public void Run()
        {
            // The ExportError is discarded, so callers cannot tell whether the write succeeded.
            ExportError err  = writer.Write();
        }

        #endregion

        #region private members

        ReportWriter writer;

        #endregion
    }

}
