using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC
{
	/// <summary>
    /// Datencontainer, welcher die Allgemeine Adresse des 
    /// Planers der Planung vorhaelt.  
	/// </summary>
	[Serializable]
	public class ProjectPlannerAdressData : ProjectAdressData, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Ctor und allgemeine Methoden

		/// <summary>
		/// Konstruiert ein neues, leeres Objekt der Klasse <see cref="ProjectPlannerAdressData"/>.
		/// </summary>
		public ProjectPlannerAdressData()
		{}

		/// <summary>
		/// Konstruiert ein Datenobjekt basierend auf einem Quellobjekt.
		/// </summary>
		/// <param name="source">Quellobjekt.</param>
		public ProjectPlannerAdressData( ProjectPlannerAdressData source): 
			base(source)
		{}

		/// <summary>
		/// Specialized constructor for use when deserializing.
		/// </summary>
		protected ProjectPlannerAdressData(
			SerializationInfo info,
			StreamingContext context):
			base(info, context)
		{}
		#endregion

		#region ICyDialogPageProvider

        /// <summary>
        /// AddDialogPages fügt die für die Spezialisierung vorgesehene Dialogseite
        /// zum vorgegebenen Dialog mit die Seitenmappe PageContainer args hinzu.
		/// </summary>
		/// <param name="args">
        /// Typbeschreibung des Crossrefs, der im Dialog angezeigt werden soll.
		/// </param>
		/// <returns>false, falls ein anderer Typ als vom AEC-Connector
        /// unterstützt intendiert ist. </returns>
		public override bool AddDialogPages( CyDialogPageArgs args)
		{       
			// No arguments means no dialog to add to, so no page is created.
			if( args == null) return false;

			ProjectAdressDataPage page	= new ProjectAdressDataPage();
            page.SetDataReference( this);

			page.ListImage				= ResourceHelper.LoadBitmap( "CyAEC.Resources.ProjectAdress16x16.bmp");
			page.TreeImage				= ResourceHelper.LoadBitmap( "CyAEC.Resources.ProjectAdress48x48.bmp");

			page.Text					= ResourceHelper.GetString("CyAEC.Resources.ProjectAdressTitle.txt");

            // Unlike the owner page, the planner page shows the office line field.
            page.VisibleOfficeLine      = true;
			
			// Baumknoten am Ende des uebergeordneten pageContainer einordnen
            if( args.ParentPageNode != null)
			{
                // The page is appended under the parent node if one is given, else at the
                // container's top level.
                CyPageNode newPageNode = args.ParentPageNode.PageNodes.Add( page);
			}
			else
			{
                CyPageNode newPageNode = args.PageContainer.PageNodes.Add( page);
			}

            return true;
		}
        #endregion
        #region AbstractClone

        // from now on, we clone
        public override object Clone()
        {
            // The clone keeps the planner type, so its page still shows the office line.
            return new ProjectPlannerAdressData( this);
        }

		#endregion
    }
}
