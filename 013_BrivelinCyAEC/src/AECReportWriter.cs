/*
 * Extends the base report's export variables with project address data from the active document:
 * owner, planner and site, each as a name, two street lines and a town, under localized variable
 * names. The constructor runs CreateProjectData immediately, so the variables exist as soon as the
 * writer is built.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Export;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyAEC
{
	public class AECReportWriter : ReportWriter
	{
		public AECReportWriter( ReportData data )
			:
			base( data )
		{
			this.CreateProjectData();
		}

		public override void CreateProjectData()
		{
			base.CreateProjectData();

			// The address data comes from the application's active document.
			Document document = Brivelin.CyCore.Application.ActiveDocument;

			ProjectAdressData projectAddress;

			projectAddress = document.DataObjects.GetTypedObject( typeof( ProjectOwnerAdressData ) ) as ProjectOwnerAdressData;

			// The owner and planner blocks are skipped entirely when the document has no such data
			// object, so those variables are then absent from the export.
			if ( projectAddress != null )
			{
				base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Owner.Name" ), projectAddress.Name );
				base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Owner.StreetAndNumber1" ), projectAddress.Street1 );
				base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Owner.StreetAndNumber2" ), projectAddress.Street2 );
				base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Owner.TownAndCode" ), projectAddress.Town );
			}

			projectAddress = document.DataObjects.GetTypedObject( typeof( ProjectPlannerAdressData ) ) as ProjectPlannerAdressData;

			if ( projectAddress != null )
			{
				base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Planner.Name" ), projectAddress.Name );
				base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Planner.StreetAndNumber1" ), projectAddress.Street1 );
				base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Planner.StreetAndNumber2" ), projectAddress.Street2 );
				base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Planner.TownAndCode" ), projectAddress.Town );
			}

			projectAddress = document.DataObjects.GetTypedObject( typeof( ProjectSiteAdressData ) ) as ProjectSiteAdressData;

			// Unlike the other two, the site address is created and added to the document when
			// missing. Generating a report can therefore change the document, and the four project
			// variables are always emitted, taken from a new object's default values when none
			// existed.
			if ( projectAddress == null )
			{
				projectAddress = new ProjectSiteAdressData();
				int id = document.DataObjects.Add( projectAddress );
			}

			base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Project.Name" ), projectAddress.Name );
			base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Project.StreetAndNumber1" ), projectAddress.Street1 );
			base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Project.StreetAndNumber2" ), projectAddress.Street2 );
			base.ExportVariables.Add( ResourceHelper.GetString( "ProjectData.Project.TownAndCode" ), projectAddress.Town );
		}
	}
}
