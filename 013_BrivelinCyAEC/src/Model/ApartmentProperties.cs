/*
 * Property data for an apartment: its name and the list of rooms it contains. New instances get an
 * empty room list and a name numbered from the parent building's apartment count. CopyValuesTo
 * transfers the name and room list to another ApartmentProperties, and Clone goes through the copy
 * constructor. AddDialogPages builds an ApartmentPropertiesPage bound to this object and places it
 * in the dialog's page tree, raising the adding and added events around that step.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Model
{
    [Serializable]
    public class ApartmentProperties : BaseProperties, ICyDialogPageProvider
    {
        /// <summary>
        /// Rooms assigned to the apartment. CopyValuesTo hands this same list object to the
        /// destination rather than a copy.
        /// </summary>
        private Collections.RoomList rooms;

        public ApartmentProperties()
            : base( typeof( BApartment ), 0 )
        {
            this.rooms = new Collections.RoomList();
            InitApartmentPropertiesValues();
        }

        public ApartmentProperties( ApartmentProperties source )
            : base( source )
        {
            if ( source == null )
            {
                throw new BaseArgumentNullException( "source", "ApartmentProperties.ApartmentProperties( ApartmentProperties )" );
            }

            CopyValuesFrom( source );
        }

        /// <summary>
        /// Deserialization constructor for ApartmentProperties.
        /// </summary>
        protected ApartmentProperties( SerializationInfo info, StreamingContext context )
            : base( info, context )
        {
            // Rooms are not restored by deserialization, so the list stays null until Rooms is
            // assigned.
            this.rooms = null;
        }

        public Collections.RoomList Rooms
        {
            get { return this.rooms; }
            set
            {
                this.rooms = value;
            }
        }

        #region Clonable
        // --------------------------------------------------------------
        /// <summary>
        /// CopyValuesTo.
        /// </summary>
        public override void CopyValuesTo( CyDialogData destination )
        {
            if ( destination == null )
            {
                throw new BaseArgumentNullException( "destination" );
            }

            // Copying onto itself does nothing.
            if ( destination == this )
            {
                return;
            }

            ApartmentProperties destinationAsApartmentProperties = destination as ApartmentProperties;
            if ( !( destination is ApartmentProperties ) )
            {
                throw new BaseArgumentException( "destination is not a 'ApartmentProperties'" );
            }

            destinationAsApartmentProperties.ObjectName = this.objectName;
            // This shares the reference, so later room changes made through either object show in
            // both.
            destinationAsApartmentProperties.Rooms = this.rooms;
        }
        #endregion
        #region ICyDialogPageProvider

        public bool AddDialogPages( CyDialogPageArgs args )
        {
            // Without arguments no page is added, and false tells the caller so.
            if ( args == null )
            {
                return false;
            }

            AddDialogPagesEventArgs e = new AddDialogPagesEventArgs( args );
            FireAddingDialogPages( e );

            ApartmentPropertiesPage apartmentPage = new ApartmentPropertiesPage();
            apartmentPage.SetDataReference( this );
            apartmentPage.ListImage = ResourceHelper.LoadBitmap( "Apartment_page_list_image.bmp" );

            // The page is nested under the given parent page node when there is one, otherwise it
            // is added at the top level of the container.
            if ( args.ParentPageNode != null )
                args.ParentPageNode.PageNodes.Add( apartmentPage );
            else
                args.PageContainer.PageNodes.Add( apartmentPage );

            FireAddedDialogPages( e );

            return true;
        }
        #endregion
        public override object Clone()
        {
            ApartmentProperties aProps = new ApartmentProperties( this );
            return aProps;
        }

        /// <summary>The default name (the name another version's callers give InitApartmentPropertiesValues).</summary>
        internal void SetDefaultName()
        {
            InitApartmentPropertiesValues();
        }

        internal void InitApartmentPropertiesValues()
        {
            // The name is numbered after the parent building's current apartment count. With two
            // apartments, it becomes the BApartment resource text followed by _3. Without a
            // BBuilding parent, only the resource text is used.
            BBuilding parentBuilding = Parent as BBuilding;

            if ( parentBuilding != null )
            {
                this.objectName = string.Format("{0}_{1}", ResourceHelper.GetString( "BApartment" ), ( parentBuilding.Apartments.Count + 1 ) );
            }
            else
            {
                this.objectName = ResourceHelper.GetString( "BApartment" );
            }
        }
    }
}
