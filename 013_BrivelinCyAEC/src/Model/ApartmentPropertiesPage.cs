/*
 * Dialog page for ApartmentProperties that edits the apartment name and which rooms belong to it.
 * UpdateDialogData moves the name between the text box and the data in either direction.
 * OnInitDialogPage fills a tree of one building, its stories and their rooms, with a checkbox on
 * each room. Rooms already in the apartment start checked. Rooms belonging to a different
 * apartment are labelled with that apartment's name. Changing a room's check writes straight into
 * the Rooms list and reports the page as changed.
 */
using Brivelin.CyAEC.Collections;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Infragistics.Win.UltraWinTree;
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
namespace Brivelin.CyAEC.Model
{
    /// <summary>
    /// ApartmentPropertiesPage.
    /// </summary>
    public partial class ApartmentPropertiesPage : CyUserDialogPage
    {
        private UltraGroupBox ultraGroupBoxName;
        private Label lblName;
        private UltraTextEditor txtName;
        private UltraGroupBox ultraGroupBoxAptRooms;
        private UltraTree treeView;
        private IContainer components;
        /// <summary>
        /// True while OnInitDialogPage fills the tree, so the initial checks are not treated as
        /// user edits.
        /// </summary>
        private bool m_isInitDialogPage;

        // --------------------------------------------------------------
        /// <summary>
        /// ApartmentPropertiesPage.
        /// </summary>
        public ApartmentPropertiesPage()
        {
            this.InitializeComponent();
        }

        // --------------------------------------------------------------
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if ( disposing )
            {
                if ( components != null )
                    components.Dispose();
            }
            base.Dispose( disposing );
        }


        // --------------------------------------------------------------
        /// <summary>
        /// OnUpdateDialogData.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData( bool updateDialogData )
        {
            // *** Prevent recursion ***
            if ( updatingDialogData )
            {
                return UpdateDialogDataResult.Success;
            }
            // The flag is cleared on every exit below, including the failure return, so later
            // calls are not blocked.
            updatingDialogData = true;

            // *** Validate variations ***
            ApartmentProperties apartmentProperties = base.Data as ApartmentProperties;

            if ( apartmentProperties == null )
            {
                updatingDialogData = false;
                return UpdateDialogDataResult.Failed;
            }

            // *** Update dialog controls or data ***
            // ------------------------------------------------
            UpdateDialogDataResult result;

            // False copies data into the controls, and true copies the edited name back. Room
            // membership never passes through here, because treeView_AfterCheck writes it
            // directly.
            if ( !updateDialogData )
            {
                // Update dialog controls
                this.txtName.Text = apartmentProperties.ObjectName;
                result = UpdateDialogDataResult.DialogControlsUpdated; 
            }
            else
            {
                // Update dialog data
                apartmentProperties.ObjectName = this.txtName.Text;
                result = UpdateDialogDataResult.DialogDataUpdated;
            }

            // ------------------------------------------------
            // Releae recursion protection and return
            updatingDialogData = false;
            return result;
        }

        // --------------------------------------------------------------
        /// <summary>
        /// OnInitDialogPage.
        /// </summary>
        protected override void OnInitDialogPage( object sender, CyInitDialogEventArgs e )
        {
            base.OnInitDialogPage( sender, e );

            // Setting CheckedState below raises the tree's check event. Without this flag, each
            // preselected room would be added to Rooms a second time.
            this.m_isInitDialogPage = true;

            ApartmentProperties apartmentProp = base.Data as ApartmentProperties;

            // Uses the active document's current building, unless the data's parent is a
            // BApartment, in which case that apartment's parent building is used.
            BEnvironment environment = AECManager.GetEnvironment( Brivelin.CyCore.Application.ActiveDocument );
            BBuilding building = environment.CurrentBuilding;

            BApartment aApartment = apartmentProp.Parent as BApartment;
            if ( aApartment != null )
            {
                building = aApartment.Parent as BBuilding;
            }

            // Tree nodes are keyed by ObjectGuid strings and labelled with object names.
            UltraTreeNode root = this.treeView.Nodes.Add( building.ObjectGuid.ToString(), building.Props.ObjectName );

            foreach ( BStory story in building.Stories )
            {
                UltraTreeNode storyRoot = root.Nodes.Add( story.ObjectGuid.ToString(), story.Props.ObjectName );

                foreach ( BRoom room in story.Rooms )
                {
                    UltraTreeNode roomNode = storyRoot.Nodes.Add( room.ObjectGuid.ToString(), room.Props.ObjectName );

                    roomNode.Override.NodeStyle = NodeStyle.CheckBox;
                    roomNode.Tag = room;

                    // A room of this apartment is checked. A room owned by another apartment gets
                    // a suffix naming that owner. A room whose apartment is this one but which is
                    // missing from Rooms stays unchecked with no suffix.
                    if ( apartmentProp.Rooms.Contains( room ) )
                    {
                        roomNode.CheckedState = CheckState.Checked;
                    }
                    else if ( room.Props.Apartment != null )
                    {
                        if ( apartmentProp.Parent != room.Props.Apartment )
                            roomNode.Text = roomNode.Text + " (Part of: " + room.Props.Apartment.Props.ObjectName + ")";
                    }
                }
            }

            // From here on, check changes come from the user.
            this.m_isInitDialogPage = false;
        }

        private void treeView_AfterCheck( object sender, NodeEventArgs e )
        {
            if ( this.m_isInitDialogPage )
                return;

            ApartmentProperties apartmentProps = base.Data as ApartmentProperties;

            if ( apartmentProps == null )
                return;

            // Only room nodes change membership. Building and story nodes have no room Tag, so
            // they only trigger the change notification.
            if ( e.TreeNode.Tag is BRoom )
            {
                if ( e.TreeNode.CheckedState == CheckState.Checked )
                    apartmentProps.Rooms.Add( e.TreeNode.Tag as BRoom );
                else
                    apartmentProps.Rooms.Remove( e.TreeNode.Tag as BRoom );
            }

            // Tells the dialog framework the page data changed.
            OnDialogPageChanged( sender, e );
        }

    }
}
