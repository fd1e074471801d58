using System;
using System.Text;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Collections;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.CyDocMan
{
	public partial class DocumentViewer : System.Windows.Forms.UserControl, System.ComponentModel.ISupportInitialize
	{
		// ===========================================================================
		// <summary>
		// "Selects the active foil".
		// 
		// </summary>
		// <param name="BFoil">a BFoil</param>
		// <returns></returns>
		// ===========================================================================
		private void selectFoil( BFoil BFoil, bool bTreeSelect )
		{
			if ( BFoil == null )
			{
				return;
			}

			// The foil's document must be active before the foil is switched, so that the active
			// view map used further down belongs to that document. Only the first view of the
			// document is activated.
			if ( Application.ActiveDocument != BFoil.Document )
			{
				Application.ActivateView( BFoil.Document.Views[0] );
			}

			// Activates the new story :
			BStory story = AECManager.GetStoryFromFoil( BFoil.Document, BFoil );
			// A foil that belongs to a story is made current through the story, building and
			// environment chain, and the method returns without touching the view map. A foil with
			// no story is set directly on the active view map, which is then refreshed for the
			// foil change.
			if ( story != null )
			{
				// Switches the current foil to BFoil in the building and environment current story :
				BEnvironment environment = ( story.Parent as BBuilding ).Parent as BEnvironment;
				if ( environment != null )
				{
					// The order runs from foil up to environment. The story gets its current foil
					// before it becomes the building's current story, and the building is made
					// current in the environment last.
					story.CurrentFoil = BFoil;
					BBuilding building = story.Parent as BBuilding;
					building.CurrentStory = story;
					environment.CurrentBuilding = building;
				}

				return;
			}
			else
			{
				Application.ActiveViewMap.ActiveFoil = BFoil;
				Application.ActiveViewMap.UpdateView( ViewUpdateReason.InvalidateView, null );
			}
		}

		// ===========================================================================
		// <summary>
		// "Selects the view or the foil".
		// 
		// </summary>
		// ===========================================================================
		private void selectView( UltraTreeNode p_node )
		{
			if ( ( p_node.Tag as Document ) != null )
			{
				Document document = p_node.Tag as Document;

				// Skips if the selected document is the active document :
				if ( document == Application.ActiveDocument )
				{
					return;
				}

				// Activates first view in the document selected :
				if ( document.Views[0] != null )
				{
					Application.ActivateView( document.Views[0] );
				}

				// Selects the active foil of the new active document in the new environment :
				BEnvironment environment = AECManager.GetEnvironment( document );
				if ( environment != null )
				{
					// The active foil comes from the environment's current building and current
					// story.
					BFoil foil = environment.CurrentBuilding.CurrentStory.CurrentFoil;
					Application.ActiveViewMap.ActiveFoil = foil;
				}

				// Highlights the new active view node :
				DocumentViewer.SelectCassette( null, p_node );

				return;
			}
			else if ( p_node.Tag is IView )
			{
				IView view = p_node.Tag as IView;

				// Skips if the selected view is the active view :
				if ( view == Application.ActiveView )
				{
					return;
				}

				// Activates the new view and the document node associated :
				UltraTreeNode node = FindDocument( view.Document );
				Application.ActivateView( view );

				// Selects the active foil of the new active document in the new environment :
				this.selectDocumentNode( null, node );

				// Highlights the active document node :
				DocumentViewer.SelectCassette( null, node );

				return;
			}
            else if ( p_node.Tag is BBuilding )
            {
                BBuilding building = p_node.Tag as BBuilding;
                if ( building == null )
                {
                    return;
                }

                // Updates the current building (done in the building object) :
                SelectCurrentBuilding( building );

                // Selecting a building, story or foil also checks its node if it was unchecked.
                if ( p_node.CheckedState == CheckState.Unchecked )
                {
                    p_node.CheckedState = CheckState.Checked;
                }

                // Highlights the active document node :
                UltraTreeNode node = FindDocument( building.Document );
                DocumentViewer.SelectCassette( null, node );

                return;
            }
            else if ( p_node.Tag is BStory )
            {
                BStory story = p_node.Tag as BStory;
                if ( story == null )
                {
                    return;
                }

                // Updates the story in the current building
                this.selectStory( story, true );

                if ( p_node.CheckedState == CheckState.Unchecked )
                {
                    p_node.CheckedState = CheckState.Checked;
                }

                // Highlights the active document node :
                UltraTreeNode node = FindDocument( story.Document );
                DocumentViewer.SelectCassette( null, node );

                return;
            }
            else if ( p_node.Tag is BFoil )
            {
                BFoil foil = p_node.Tag as BFoil;
                if ( foil == null )
                {
                    return;
                }

                IViewMap viewMap = Application.ActiveViewMap;
                if ( viewMap == null )
                {
                    return;
                }
                ViewMan viewMan = viewMap.ViewMan;

                // Updates the current foil in the story object
                this.selectFoil( foil, true );

                // Turns on the theme of the foil - to be seen in visual style mode
                if ( p_node.CheckedState == CheckState.Unchecked )
                {
                    p_node.CheckedState = CheckState.Checked;
                    DocumentViewer.SelectTheme( foil, viewMan, true );
                }

                // Highlights the active document node :
                UltraTreeNode node = FindDocument( foil.Document );
                DocumentViewer.SelectCassette( null, node );

                return;
            }
            else if ( p_node.Tag is BApartment )
            {
                BApartment apartment = p_node.Tag as BApartment;
                BBuilding building = apartment.Parent as BBuilding;
                if ( building == null )
                {
                    return;
                }
                BEnvironment environment = building.Parent as BEnvironment;
                if ( environment == null )
                {
                    return;
                }

                // Updates the current apartment in the current building
                building.CurrentApartment = apartment;

                // Highlights the active document node :
                UltraTreeNode node = FindDocument( apartment.Document );
                DocumentViewer.SelectCassette( null, node );
            }
            return;
        }

		// ===========================================================================
		// <summary>
		// "Closes a document".
		// 
		// </summary>
		// ===========================================================================
		private void closeDocument( UltraTreeNode p_node )
		{
			if ( !( p_node.Tag is Document ) )
			{
				return;
			}

			Document document = p_node.Tag as Document;
			Application.DocManager.CloseDocument( (IWin32Window)
				Application.MDIParent, document );
		}

		// ===========================================================================
		// <summary>
		// "Edits the properties of the element of a node".
		// 
		// </summary>
		// ===========================================================================
		private void editProperties( UltraTreeNode p_node )
		{
			if ( p_node.Tag is Document )
			{
				Document document = p_node.Tag as Document;
				if ( document == null )
				{
					return;
				}

                DialogResult dialogResult = document.ShowDialog( Application.MDIWindow );

                // Updates the node label :
                p_node.Text = ( document.DocumentName != p_node.Text ) ? document.DocumentName : p_node.Text;
                
                // Updates the name of the views of the document
                foreach ( IView view in document.Views )
                {
                    // The view name keeps everything from the "viewidx" marker onward and gets the
                    // new document name in front of it. For example, "PlanAviewidx2" becomes
                    // "PlanBviewidx2" after the document is renamed to "PlanB".
                    int index = view.ViewName.IndexOf( "viewidx", 0 );
                    string str = view.ViewName.Remove( 0, index );
                    view.ViewName = document.DocumentName + str;
                }
			}

            // Building settings
            else if ( p_node.Tag is BBuilding )
            {
                BBuilding building = p_node.Tag as BBuilding;
                if (building == null)
                {
                    return;
                }
            
                // Building settings (Alt+Enter) :
                DialogResult dialogResult = building.ShowDialog();

                // Updates the node label :
                p_node.Text = ( building.Props.ObjectName != p_node.Text ) ? building.Props.ObjectName : p_node.Text;
            }

            // Story settings
            else if ( p_node.Tag is BStory )
            {
                BStory story = p_node.Tag as BStory;
                if ( story == null )
                {
                    return;
                }

                // Story settings (Alt+Enter) :
                DialogResult dialogResult = story.ShowDialog();

                // Updates the node label :
                p_node.Text = ( story.Props.ObjectName != p_node.Text ) ? story.Props.ObjectName : p_node.Text;
            }

            // Apartment settings
            else if ( p_node.Tag is BApartment )
            {
                BApartment apartment = p_node.Tag as BApartment;
                if ( apartment == null )
                {
                    return;
                }
                
                // Apartment settings (Alt+Enter) :
                DialogResult dialogResult = apartment.ShowDialog();

                // Updates the node label :
                p_node.Text = ( apartment.Props.ObjectName != p_node.Text ) ? apartment.Props.ObjectName : p_node.Text;
            }
            // Foil settings
            else if ( p_node.Tag is BFoil || p_node.Tag is BFoilAEC )
            {
                BFoil foil = ( p_node.Tag as BFoil );
                if ( foil == null )
                {
                    return;
                }
                
                // BFoil settings (Alt+Enter) :
                DialogResult dialogResult = foil.ShowDialog();

                // Updates the node label :
                p_node.Text = ( foil.Name != p_node.Text ) ? foil.Name : p_node.Text;
            }
        }

		// ===========================================================================
		// <summary>
		// "Add a building".
		// 
		// </summary>
		// ===========================================================================
		private void addBuilding( UltraTreeNode p_node )
		{
			if ( !( p_node.Tag is Document ) )
			{
				return;
			}

			Document document = p_node.Tag as Document;
			if ( document == null )
			{
				return;
			}
			BEnvironment environment = AECManager.GetEnvironment( document );
			if ( environment == null )
			{
				return;
			}
			BBuilding building = environment.CurrentBuilding;
			if ( building == null )
			{
				return;
			}

			BBuilding newBuilding = new BBuilding( document, environment );

			BasePropertiesCollList basePropertiesCollList = new
				BasePropertiesCollList();
			// Keeps the same building name
			string initialName = newBuilding.Props.ObjectName;
			((CyDialogData) newBuilding.Props).CopyValuesFrom( (CyDialogData)
				building.Props );
			((CyDialogData) newBuilding.Props).Parent = document;
			newBuilding.Props.ObjectName = initialName;
			int index = basePropertiesCollList.Add( (BaseProperties)
				newBuilding.Props );

			CyListDialog cyListDialog = new CyListDialog( DialogCreateFlags.Modal |
				DialogCreateFlags.OK | DialogCreateFlags.Cancel );
			cyListDialog.CustomizedDialogTitle = ResourceHelper.GetString( "newbuilding" );
			// The list dialog applies the page data on OK and handles defaults on cancel.
			cyListDialog.DataEventHandling = PageEventHandlingType.OnOk;
			cyListDialog.DefaultsEventHandling = PageEventHandlingType.OnCancel;
			if ( cyListDialog.ShowDialog( ultraTree, basePropertiesCollList ) ==
				DialogResult.OK )
			{
				// Inserts the builing in the views :
				document.Insert( (BaseObject) newBuilding, environment.Foil,
					Brivelin.CyAEC.ResourceHelper.GetString( "AECTXTAddBuild" ) );

				StoryProperties storyProperties = new StoryProperties();
				storyProperties.ObjectName = ResourceHelper.GetString( "firstfloor" );
				BStory firstStory = new BStory( document,
					newBuilding, storyProperties,
					newBuilding.Props.BaseLevel, true );
				document.Insert( (BaseObject) firstStory, environment.Foil,
					Document.UndoMode.None );

				environment.AddBuilding( newBuilding );
				newBuilding.AddStory( firstStory );

				// Every view of the document is switched to the first story's current foil, not
				// just the active view.
				foreach ( IView view in document.Views )
				{
					view.ViewMap.ActiveFoil = (BFoil)
						newBuilding.CurrentStory.CurrentFoil;
				}

				// Updates the tree
				this.UpdateDocumentNode( document );
			}
			return;
		}

		// ===========================================================================
		// <summary>
		// "Insert a new story".
		// 
		// </summary>
		// ===========================================================================
		private void addStory( UltraTreeNode p_node, bool p_above )
		{
			if ( Application.ActiveViewMap == null )
			{
				return;
			}

			if ( !( p_node.Tag is BBuilding ) )
			{
				return;
			}

			BBuilding building = p_node.Tag as BBuilding;
			if ( building == null )
			{
				return;
			}

			BStory story = building.CurrentStory;
			if ( story == null )
			{
				return;
			}

			// Selects the starting point for the new story

			// Above from (p_above == true) or below from (p_above == false)
			if ( ( p_above == true && story != building.Stories[
				building.Stories.Count - 1] ) || ( p_above == false && story !=
				building.Stories[0] ) )
			{
				InsertStoryDialog dialog = new InsertStoryDialog( p_above );
				if ( dialog.ShowDialog() == DialogResult.Cancel )
				{
					return;
				}

				// Selects the new base story instead if the new story does not
				// follow
				// the story defined by story variable
				if ( dialog.InsertFromCurrent == false )
				{
					story = ( p_above == true ) ? building.Stories[building.Stories.Count -
						1] : building.Stories[0];
				}
			}

			if ( story == null )
			{
				return;
			}

			// Story's General options
			BasePropertiesCollList basePropertiesCollList = new
				BasePropertiesCollList();
			StoryProperties storyProperties = new StoryProperties();
			((CyDialogData) storyProperties).CopyValuesFrom( (CyDialogData)
				story.Props );
			((CyDialogData) storyProperties).Parent = building;
			storyProperties.SetDefaultName( p_above );

			// new level is story level + story height if new story is above
			// story, subtract height if new story is below 
			storyProperties.Level = ( p_above == true ) ? storyProperties.Level +
				story.Height : storyProperties.Level - storyProperties.Height;

			int index = basePropertiesCollList.Add( (BaseProperties)
				storyProperties );

			// Story's transfert options
			StoryTransferProperties storyTransferProperties = new
				StoryTransferProperties( story );
			bool changed = storyTransferProperties.ReadDefaults( new
				CyDialogDefaultsEventArgs( (CyDialogData)
				storyTransferProperties, false ) );
			storyTransferProperties.Above = p_above;
			// The transfer settings take the computed level so that they agree with the general
			// page shown in the same dialog.
			storyTransferProperties.StoryProps.Level = storyProperties.Level;

			index = basePropertiesCollList.Add( (BaseProperties)
				storyTransferProperties );

			CyListDialog cyListDialog = new CyListDialog( DialogCreateFlags.Modal |
				DialogCreateFlags.OK | DialogCreateFlags.Cancel );
			if ( p_above )
			{
				cyListDialog.CustomizedDialogTitle = ResourceHelper.GetString( "addfloor" );
			}
			else
			{
				cyListDialog.CustomizedDialogTitle = ResourceHelper.GetString( "lowerfloor" );
			}
			cyListDialog.DataEventHandling = PageEventHandlingType.OnOk;
			cyListDialog.DefaultsEventHandling = PageEventHandlingType.OnCancel;
			if ( cyListDialog.ShowDialog( ultraTree, basePropertiesCollList ) ==
				DialogResult.OK )
			{
				// Disables views which do not handle the current plan
				// Switches off the views as a temporary work-around, while waiting for
				// a planar level fix in MAC-3814 :
				bool viewMansEnabled =
					building.Document.DisableAllViewMans( ViewManEnableToggleFlags.Handle |
					ViewManEnableToggleFlags.SelectSet );

				( (CyDialogData) storyTransferProperties.StoryProps ).CopyValuesFrom
					( (CyDialogData) storyProperties );
				bool bt = building.AddStory( storyTransferProperties );

				foreach ( IView view in building.Document.Views )
				{
					view.ViewMap.ActiveFoil = building.CurrentStory.CurrentFoil;
				}

				this.UpdateDocumentNode( building.Document );

				// Enables all disabled views (MAC-3814):
				if ( viewMansEnabled == true )
				{
					building.Document.EnableAllViewMans( true );
				}
			}
			return;
		}

		// ===========================================================================
		// <summary>
		// "Add an apartment".                 
		// </summary>
		// ===========================================================================
		private void addApartment( UltraTreeNode p_node )
		{
            if ( p_node.Tag is BBuilding )
			{
				BBuilding building = p_node.Tag as BBuilding;
				if ( building == null )
				{
					return;
				}

				ApartmentProperties properties = new ApartmentProperties();
				if ( properties.ShowDialog() != DialogResult.OK )
				{
					return;
				}

				building.AddApartment( properties );
                // The apartment just added is taken to be the last one in the building's list and
                // becomes the current apartment.
                building.CurrentApartment = building.Apartments[building.Apartments.Count - 1];

                this.UpdateDocumentNode( building.Document );

				return;
			}
		}

		// ===========================================================================
		// <summary>
		// "Adds a new foil to the story".
		// 
		// </summary>
		// ===========================================================================
		private void editStory( UltraTreeNode p_node )
		{
			if ( p_node.Tag is BStory )
			{
				BStory story = p_node.Tag as BStory;
				if ( story == null )
				{
					return;
				}

				// Creates the new foil on a copy of the current working plane :
				BFoilAEC newFoil = null;
				// The working plane is copied from the current foil, so changes to the new foil's
				// plane do not move the existing one.
				WorkingPlane workingPlane = new WorkingPlane( story.CurrentFoil.WorkingPlane );
				newFoil = new BFoilAEC( story.Document, story, Brivelin.CyAEC.ResourceHelper.GetString( "AECTXTNewFoil" ), workingPlane );

				// Foil properties dialog displayed
				if ( newFoil.ShowDialog() != DialogResult.OK )
				{
					return;
				}

				// BFoil must be added to the document in order to be activated :
				story.Document.Insert( newFoil, null, Document.UndoMode.CreateItem );
				story.AddFoil( newFoil );
				( story.Parent as BBuilding ).CurrentStory = story;

				foreach ( IView view in story.Document.Views )
				{
					view.ViewMap.ActiveFoil = newFoil;
				}

				// Updates the tree
				this.UpdateDocumentNode( story.Document );
			}
		}

		// ===========================================================================
		// <summary>
		// "Checks whether a theme of a foil of the story is selected".
		// 
		// </summary>
		// ===========================================================================
		private bool IsThemeSelected( ViewMan p_viewMan, BStory p_story )
		{
			// Any foil of the story with a selected theme is enough; null entries are skipped.
			foreach ( BFoil foil in p_story.Foils.BaseObjectList )
			{
				if ( foil != null )
				{
					if ( DocumentViewer.IsThemeSelected( p_viewMan, foil ) )
					{
						return true;
					}
				}
			}
			return false;
		}

		// ===========================================================================
		// <summary>
		// "Checks whether a theme of a story of the building is selected".
		// 
		// </summary>
		// ===========================================================================
		private bool IsThemeSelected( ViewMan p_viewMan, BBuilding p_building )
		{
			// Any story of the building with a selected foil theme is enough to return true.
			foreach ( BStory story in p_building.Stories )
			{
				if ( this.IsThemeSelected( p_viewMan, story ) )
				{
					return true;
				}
			}
			return false;
		}

		// ===========================================================================
		// <summary>
		// "Delete an element of the CassetteList".
		// 
		// </summary>
		// ===========================================================================
		private void deleteElement( UltraTreeNode p_node )
		{
			if ( p_node.Tag is BBuilding )
			{
				BBuilding building = p_node.Tag as BBuilding;
				if ( building == null )
				{
					return;
				}
				BEnvironment environment = building.Parent as BEnvironment;
				if ( environment == null )
				{
					return;
				}

				// Deletes the node
				p_node.Parent.Nodes.Remove( p_node );

				// Elimine le building de l'environment
                environment.RemoveBuilding( building, Document.UndoMode.CreateItem );
				UpdateDocumentNode( environment.Document );
			}
			else if ( p_node.Tag is BStory )
			{
				BStory story = p_node.Tag as BStory;
				if ( story == null )
				{
					return;
				}

				BBuilding building = story.Parent as BBuilding;
				if ( building == null )
				{
					return;
				}

				// Deletes the node
				p_node.Parent.Nodes.Remove( p_node );

				// Elimine l'etage du building
				building.RemoveStory( story, false );
				building.Document.Remove( story );
				UpdateDocumentNode( building.Document );

                BEnvironment environment = building.Parent as BEnvironment;
                if ( environment != null )
                {
                    // The terrain is rebuilt only when the removed story straddled the terrain
                    // top. The story must start below the top and reach it or above. For example,
                    // with level 0, height 3 and a terrain top of 2.5, the top is 3, which is at
                    // least 2.5, so the terrain is rebuilt. With level 3 nothing happens.
                    double top = story.Level + story.Height;
                    BTerrain terrain = environment.Terrain;
                    if ( terrain.TerrainObject != null )
                    {
                        if ( story.Level < terrain.TopLevel )
                        {
                            if ( top >= terrain.TopLevel )
                            {
                                // Update the terrain top level
                                terrain.TerrainObject.Rebuild( false );
                            }
                        }
                    }
                }
			}
            else if (p_node.Tag is BApartment)
            {
                BApartment apartment = p_node.Tag as BApartment;
                if (apartment == null)
                {
                    return;
                }

                BBuilding building = apartment.Parent as BBuilding;
                if (building == null)
                {
                    return;
                }

                // Clears the reference to the apartment in all rooms
                RoomList roomList = new RoomList();
                // Rooms are first collected into a separate list while their apartment reference
                // is cleared. They are removed from the apartment's own list in a second pass, so
                // that list is not shrunk while it is being indexed.
                int i = 0;
                BRoom room;
                while ( i < apartment.Props.Rooms.Count )
                {
                    room = apartment.Props.Rooms[i];
                    room.Props.Apartment = null;
                    roomList.Add( room );
                    i++;
                }
                // Updates the room => needed because calculation on Room is done only if
                // RoomINteresctionLogic is checked in the storey settings
                foreach ( BRoom r in roomList )
                {
                    apartment.Props.Rooms.Remove( r );
                    r.FireChangedEvent( /*eraseFirst*/ false );
                }

                // Deletes the apartment
                building.Apartments.Remove(apartment);

                // Update the tree
                p_node.Parent.Nodes.Remove(p_node);
                UpdateDocumentNode( building.Document );
            }
            else if ( ( p_node.Tag as BFoil ) != null || ( p_node.Tag as BFoilAEC ) != null )
            {
                BFoil foil = ( p_node.Tag as BFoil );
                if ( foil == null )
                {
                    return;
                }

                UltraTreeNode parentNode = p_node.Parent;

                // Skips if the foil is the only node of its parent
                if ( parentNode.Nodes.Count == 1 )
                {
                    return;
                }

				// Gets the foil's story :
				BStory story = parentNode.Tag as BStory;
				if ( story != null )
				{
					// Remove from parentNode :
					parentNode.Nodes.Remove( p_node );

					// Suppress the foil from the document :
					story.RemoveFoil( foil, false, Document.UndoMode.CreateItem );
					story.Document.Remove( foil );
					UpdateDocumentNode( story.Document );
				}
            }
        }
	}
}
