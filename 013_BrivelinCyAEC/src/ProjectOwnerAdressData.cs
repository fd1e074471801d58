using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC
{
	/// <summary>
	/// Datencontainer, welcher die Allgemeine Adresse eines 
    /// Beteiligten einer Planung vorhaelt. Diese Daten sind
    /// sowohl als Planer wie auch als Auftragsgeber verfuegbar.  
	/// </summary>
	[Serializable]
	public class ProjectOwnerAdressData : ProjectAdressData
	{
		#region Ctor und allgemeine Methoden

		/// <summary>
		/// Konstruiert ein neues, leeres Objekt der Klasse <see cref="ProjectOwnerAdressData"/>.
		/// </summary>
		public ProjectOwnerAdressData()
		{
		}

		/// <summary>
		/// Konstruiert ein Datenobjekt basierend auf einem Quellobjekt.
		/// </summary>
		/// <param name="source">Quellobjekt.</param>
		public ProjectOwnerAdressData( ProjectOwnerAdressData source): 
			base(source)
		{
		}

		/// <summary>
		/// Specialized constructor for use when deserializing.
		/// </summary>
		protected ProjectOwnerAdressData(
			SerializationInfo info,
			StreamingContext context):
			base(info, context)
		{
		}
		#endregion

		#region ICyDialogPageProvider - Functions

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
			// ungültiger Parameter
			if( args == null)
				return false;

			// The page is bound to this object, so edits on it change this owner address directly.
			ProjectAdressDataPage page	= new ProjectAdressDataPage();
            // The page keeps the reference; UpdateDialogData reads and writes this object's fields
            // through it.
            page.SetDataReference( this);

			page.ListImage				= ResourceHelper.LoadBitmap( "CyAEC.Resources.ProjectAdress16x16.bmp");
			page.TreeImage				= ResourceHelper.LoadBitmap( "CyAEC.Resources.ProjectAdress48x48.bmp");

			page.Text					= ResourceHelper.GetString("CyAEC.Resources.ProjectAdressTitle.txt");

            // Baumknoten am Ende des uebergeordneten pageContainer einordnen
            if( args.ParentPageNode != null)
			{
                // A child page is appended under the parent node when one is given, else at the
                // top level of the container.
                CyPageNode newPageNode = args.ParentPageNode.PageNodes.Add( page);
			}
			else
			{
                CyPageNode newPageNode = args.PageContainer.PageNodes.Add( page);
			}

            // Returns true whenever args is not null; the new node is not used further.
            return true;
		}

        #endregion

		#region AbstractClone

        // from now on, we clone
        public override object Clone()
        {
            // Cloning goes through the copy constructor, so the clone is an owner address with all
            // fields copied.
            return new ProjectOwnerAdressData( this);
        }

		#endregion
    }
}
