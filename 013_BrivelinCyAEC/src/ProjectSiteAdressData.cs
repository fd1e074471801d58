using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC
{
	/// <summary>
	/// The address of the building site (the project itself), beside the owner's and the planner's.
	/// </summary>
	[Serializable]
	public class ProjectSiteAdressData : ProjectAdressData
	{
		public ProjectSiteAdressData()
		{}

		public ProjectSiteAdressData( ProjectSiteAdressData source): 
			base(source)
		{}

		protected ProjectSiteAdressData(
			SerializationInfo info,
			StreamingContext context):
			base(info, context)
		{}

		/// <summary>
		/// Adds the address page bound to this object, under the parent node when one is given.
		/// </summary>
		public override bool AddDialogPages( CyDialogPageArgs args)
		{
			if( args == null)
				return false;

			ProjectAdressDataPage page	= new ProjectAdressDataPage();
			page.SetDataReference( this);
			page.ListImage				= ResourceHelper.LoadBitmap( "CyAEC.Resources.ProjectAdress16x16.bmp");
			page.TreeImage				= ResourceHelper.LoadBitmap( "CyAEC.Resources.ProjectAdress48x48.bmp");
			page.Text					= ResourceHelper.GetString("CyAEC.Resources.ProjectAdressTitle.txt");

			if( args.ParentPageNode != null)
				args.ParentPageNode.PageNodes.Add( page);
			else
				args.PageContainer.PageNodes.Add( page);
			return true;
		}

		public override object Clone()
		{
			return new ProjectSiteAdressData( this);
		}
	}
}
