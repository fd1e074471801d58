/*
 * Report writer for the roof surface list, working like the edge list export. It requires
 * RoofSurfaceListData, fills genericExportList from RoofSurfaceListElements, asks for an export
 * file when printing, and then passes the work to the base writer. ValueSurStory and ValueSurRoof
 * are plain containers that group roofs under a story name and surfaces under a roof.
 */
using Brivelin.CyCore.Export;
using System.Drawing.Imaging;
using Brivelin.CyAEC;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using System.Collections.Generic;

namespace Brivelin.AECPlus.BatiRoof {
    public class RoofSurfaceListExport : AECReportWriter {
        public RoofSurfaceListExport(ReportData reportProps)
            : base(reportProps) {
        }

        public override ExportError Write(ExportMode exportMode) {

            RoofSurfaceListData RoofSurfaceListProps = Props as RoofSurfaceListData;
            // Any other report data type ends the write with AppError.
            if (RoofSurfaceListProps == null)
                return ExportError.AppError;

            RoofSurfaceListElements RoofSurfaceList = new RoofSurfaceListElements(RoofSurfaceListProps.RoofCollection);

            genericExportList = RoofSurfaceList.GetRoofSurfaceList();

            if (exportMode == ExportMode.Printer) {
				if (!GetExportFile())
					return ExportError.PrintErrorExportFile;
			}
			return base.Write(exportMode);
        }
    }

	public class ValueSurStory{
		public string name = "";
		public List<ValueSurRoof> roofs = new List<ValueSurRoof>();

		public ValueSurStory(string name){
			this.name = name;
		}
	}
	public class ValueSurRoof{
		public string name = "";
		public string story = "";
		public List<ValueSurCommon> surfaces = new List<ValueSurCommon>();

		public ValueSurRoof(string name, string story){
			this.name = name;
			this.story = story;
		}
	}
}
