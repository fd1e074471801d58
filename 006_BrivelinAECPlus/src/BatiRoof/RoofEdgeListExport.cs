/*
 * Report writer for the roof edge list. It checks the report data type, builds the edge totals per
 * story from the roof collection into genericExportList, asks for an export file when printing,
 * and then lets the base writer produce the output.
 */
using Brivelin.CyCore.Export;
using System.Drawing.Imaging;
using Brivelin.CyAEC;

namespace Brivelin.AECPlus.BatiRoof {
    public class RoofEdgeListExport : AECReportWriter {
        public RoofEdgeListExport(ReportData reportProps)
            : base(reportProps) {
        }

        public override ExportError Write(ExportMode exportMode) {

            // Returns AppError when the report data is not RoofEdgeListData.
            RoofEdgeListData RoofEdgeListProps = Props as RoofEdgeListData;
            if (RoofEdgeListProps == null)
                return ExportError.AppError;

            RoofEdgeListElements RoofEdgeList = new RoofEdgeListElements(RoofEdgeListProps.RoofCollection);

            genericExportList = RoofEdgeList.GetRoofEdgeList();

            if (exportMode == ExportMode.Printer) {
				if (!GetExportFile())
					return ExportError.PrintErrorExportFile;
			}
			return base.Write(exportMode);
        }
    }
}
