/*
 * Writes a timber-list report from WoodenPartListData. Write gathers the list per story through
 * WoodenPartListInfo and returns an error code when the props have the wrong type or no stories
 * are found. Otherwise it hands the list to the base writer through genericExportList and lets the
 * base Write do the output. WoodenSortCrit orders beams by name, ignoring case.
 */
using System;
using System.Collections.Generic;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyAEC;
using Brivelin.CyCore;
using Brivelin.CyCore.Export;

namespace Brivelin.AECPlus.BatiRoof
{
	public class WoodenPartListExport : AECReportWriter
    {
		#region constructor/destructor

        public WoodenPartListExport(bool withPanels, ReportData reportProps, 
                                    List<AECNcNodeElement> selectedTimbers) : base(reportProps)
		{
            this.withPanels = withPanels;
		}
		#endregion

		#region class methods

		public override ExportError Write(ExportMode exportMode)
		{
			WoodenPartListData data = this.Props as WoodenPartListData;
			if (data == null)
			{
                return ExportError.PrintErrorUnKnown;
			}

            WoodenPartListInfo woodInfo = new WoodenPartListInfo(withPanels, data.RoofCollection,data.RestCollection);
            List<WoodenListStory> list = woodInfo.GetWoodenPartList(data.SelectedTimbers);
            if (list == null || list.Count <= 0)
			{			
                return  ExportError.NoData;
			}

            genericExportList = list;
            // In printer mode, GetExportFile must succeed or the export ends with NoData.
            if (exportMode == ExportMode.Printer && !this.GetExportFile())
			{
                return ExportError.NoData;
			}
            return base.Write(exportMode);
        }
        bool withPanels;
		#endregion

	}

    class WoodenSortCrit : System.Collections.Generic.IComparer<WoodenListBeam>
    {
        public WoodenSortCrit()
        {
        }
        public int Compare(WoodenListBeam first,WoodenListBeam second)
        {
            // String.Compare sorts a null name before any non-null name and treats two nulls as
            // equal.
            return String.Compare(first.name,second.name ,true);
        }
    }
}
