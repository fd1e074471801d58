/*
 * Abstract serializable container for a project participant's address: title, name, two street
 * lines, town, remarks and office line. The seven fields move four ways. Copying goes through
 * CopyMembersTo, from the copy constructor and from CopyValuesTo. Persistence uses ISerializable
 * with a DataVersion check, so older streams still load. The fields can also be read from and
 * written to a configuration category as defaults. Subclasses supply the editing page through
 * AddDialogPages.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyAEC
{
    /// <summary>
    /// Datencontainer, welcher die Allgemeine Adresse eines 
    /// Beteiligten einer Planung vorhaelt. Diese Daten sind
    /// sowohl als Planer wie auch als Auftragsgeber verfuegbar.  
    /// </summary>
	[Serializable]
	public abstract class ProjectAdressData : CyDialogData, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
		#region Ctor und allgemeine Methoden (jeweils von CyDialogData und ISerializable)

		/// <summary>
		/// Konstruiert ein neues Objekt der Klasse <see cref="ProjectAdressData"/>.
		/// </summary>
		public ProjectAdressData()
		{
			// Version des Formats
			this.DataVersion	= 1;

	        // Private members vorbelegen.
			title				= string.Empty;

			// Every field starts as an empty string, not null, so a new object never hands null to
			// the page editors or the configuration.
			name				= string.Empty;

			street1				= string.Empty;
			street2				= string.Empty;
			town				= string.Empty;

			remarks				= string.Empty;

			officeLine			= string.Empty;
		}

		/// <summary>
		/// Copyconstructor
		/// </summary>
		public ProjectAdressData( ProjectAdressData source):
			base(source)
		{
            // The null check runs after base(source). On success, all seven fields are copied
            // through the same CopyMembersTo that CopyValuesTo uses.
            if( source == null)
                throw new BaseArgumentNullException( "source", "dataContainer");

            source.CopyMembersTo( this);
		}

		/// <summary>
		/// Specialized constructor for use when deserializing.
		/// </summary>
		protected ProjectAdressData(
			SerializationInfo info,
			StreamingContext context):
			base(info, context)
		{
			// Version 0:
            title           = (String)info.GetValue( "Title",            typeof(String));

            // The version-0 keys are read unconditionally, and GetValue throws if any of them is
            // missing from the stream.
            name            = (String)info.GetValue( "Name",             typeof(String));

			street1			= (String)info.GetValue( "Street1",			typeof(String));
			street2			= (String)info.GetValue( "Street2",			typeof(String));
			town			= (String)info.GetValue( "Town",			typeof(String));			
		
            // Version 1:
			if( this.DataVersion >= 1)
			{
				// Remarks is read only when DataVersion is at least 1, otherwise it falls back to
				// empty. For example, a stream at version 1 yields Remarks from the stream and an
				// empty OfficeLine.
				remarks		= (String)info.GetValue( "Remarks",	typeof(String));
			}
			else
			{
				// default vorgeben
				remarks		= string.Empty;
			}

			// Version 2:
			if( this.DataVersion >= 2)
			{
				// OfficeLine exists only in version-2 streams, which is the version GetObjectData
				// writes.
				officeLine	= (String)info.GetValue( "OfficeLine",	typeof(String));
			}
			else
			{
				// default vorgeben
				officeLine	= string.Empty;
			}
		}

		#endregion

        #region Minimale Datenelemente

		private string title;
		public string Title
		{
			get
			{
				return this.title;
			}
			set
			{
				this.title = value;
			}
		}

        /// <summary>
        /// Name of the participant.
        /// </summary>
		private string name;
		/// <summary>
		/// The setters accept any value, including null. Only the constructors guarantee empty
		/// strings instead of null.
		/// </summary>
		public string Name
		{
			get
			{
				return this.name;
			}
			set
			{
				this.name = value;
			}
		}

		/// <summary>
		/// Adresse des Planers.
		/// </summary>
		private string street1;
		public string Street1
		{
			get
			{
				return this.street1;
			}
			set
			{
				this.street1 = value;
			}
		}

		private string street2;
		/// <summary>
		/// Adresse Planer
		/// </summary>
		public string Street2
		{
			get
			{
				return this.street2;
			}
			set
			{
				this.street2 = value;
			}
		}

		/// <summary>
		/// Adresse Planer.
		/// </summary>
		private string town;
		public string Town
		{
			get
			{
				return this.town;
			}
			set
			{
				this.town = value;
			}
		}

        /// <summary>
        /// Remarks
        /// </summary>
		private string remarks;
		public string Remarks
		{
			get
			{
				return this.remarks;
			}
			set
			{
				this.remarks = value;
			}
		}

		/// <summary>
		/// A new field has to be added in seven places to round-trip: both constructors,
		/// GetObjectData, ReadDefaults, WriteDefaults and CopyMembersTo.
		/// </summary>
		private string officeLine;
		public string OfficeLine
		{
			get
			{
				return this.officeLine;
			}
			set
			{
				this.officeLine = value;
			}
		}

		#endregion
		
		#region AbstractClone

		/// <summary>
		/// A null destination throws, and copying to itself returns early. A destination that is
		/// not a ProjectAdressData is silently left untouched. Only this class's seven fields are
		/// copied, since no base CopyValuesTo call is made here.
		/// </summary>
		public override void CopyValuesTo( CyDialogData destination)
		{
            if( destination == null) 
                throw new BaseArgumentNullException( "destination");

			if( destination == this) return;

            ProjectAdressData destData = destination as ProjectAdressData;
			if( destData == null) return;

            this.CopyMembersTo( (ProjectAdressData)destData);
		}

		#endregion

        #region ICyDialogDefaultProvider

        /// <summary>
        /// Each key is looked up on its own. A missing option or a null value leaves that field as
        /// it was, so a category holding only "Name" replaces the name and keeps all other fields.
        /// Returns false only when there is no category.
        /// </summary>
        public virtual bool ReadDefaults( CyDialogDefaultsEventArgs eventArgs)
        {		
			CyConfigCategory category = eventArgs.ConfigCategory;
            if( category == null) return false;

            CyConfigOption opt;

            // The cast expects a string value, so a stored value of another type throws
            // InvalidCastException.
            opt = category.Options["Name"];
            if( opt != null)
                if( opt.Value != null)
                    this.name = (string)opt.Value;
                    
            // Titel
            opt = category.Options["Title"];
            if( opt != null)
                if( opt.Value != null)
                    this.title = (string)opt.Value;

            // Adresse - Planer
            opt = category.Options["Street1"];
            if( opt != null)
                if( opt.Value != null)
                    this.street1 = (string)opt.Value;

            // Adresse - Planer
            opt = category.Options["Street2"];
            if( opt != null)
                if( opt.Value != null)
                    this.street2 = (string)opt.Value;

            // Adresse - Planer
            opt = category.Options["Town"];
            if( opt != null)
                if( opt.Value != null)
                    this.town = (string)opt.Value;

			// bemerkungen
            opt = category.Options["Remarks"];
            if( opt != null)
                if( opt.Value != null)
                    this.remarks = (string)opt.Value;

			// officeLine
            opt = category.Options["OfficeLine"];
            if( opt != null)
                if( opt.Value != null)
                    this.officeLine = (string)opt.Value;

			return true;
		}

        /// <summary>
        /// Each option is fetched with true as the second indexer argument, unlike ReadDefaults. A
        /// null result skips only that field.
        /// </summary>
        public virtual bool WriteDefaults( CyDialogDefaultsEventArgs eventArgs)
        {		
			CyConfigCategory category = eventArgs.ConfigCategory;
            if( category == null) return false;

            CyConfigOption opt;

            opt				= category.Options["Name", true];
            if( opt != null)
				opt.Value	= name;

            // Titel
            opt				= category.Options["Title", true];
            if( opt != null)
				opt.Value	= title;

            // Adresse - Planer
            opt				= category.Options["Street1", true];
            if( opt != null)
				opt.Value	= street1;

            // Adresse - Planer
            opt				= category.Options["Street2", true];
            if( opt != null)
				opt.Value	= street2;

            // Adresse - Planer
            opt				= category.Options["Town", true];
            if( opt != null)
				opt.Value	= town;

			// bemerkungen
            opt				= category.Options["Remarks", true];
            if( opt != null)
				opt.Value	= remarks;

			// officeLine
            opt				= category.Options["OfficeLine", true];
            if( opt != null)
				opt.Value	= officeLine;

			// The options are all assigned first. The return value is whatever PersistChanges
			// reports for the whole configuration.
			return category.Configuration.PersistChanges();
		}

        #endregion

        #region ICyDialogPageProvider - virtual functions

        /// <summary>
        /// Subclasses decide which page edits this data and where it is placed in the page tree.
        /// </summary>
        public abstract bool AddDialogPages( CyDialogPageArgs args);
    
        #endregion

        #region ISerializable Member

        /// <summary>
        /// Method pro persistence.
        /// </summary>
        public override void GetObjectData( SerializationInfo info, StreamingContext context)
        {
			// Version 2 => OfficeLine
            this.DataVersion = 2;

            // Merkmale der Basisklasse serialisieren
			base.GetObjectData(info, context);

			// Version 0:
			info.AddValue             ( "Title",            this.title);
			// DataVersion was raised to 2 before the base serialized, so writing also changes this
			// object's DataVersion. The keys written here must match the version checks in the
			// deserializing constructor.
			info.AddValue             ( "Name",             this.name);

			// adresse
			info.AddValue             ( "Street1",			this.street1);
			info.AddValue             ( "Street2",			this.street2);
			info.AddValue             ( "Town",				this.town);

			// Version 1
			info.AddValue             ( "Remarks",			this.remarks);

			// Version 2
			info.AddValue             ( "OfficeLine",		this.officeLine);
		}
        
		#endregion

        #region Private methods

		/// <summary>
		/// Copyt alle Instanzwerte (=Membervariablen) in den Datencontainer destination
		/// </summary>
		/// <param name="destination">Datencontainer, welcher die Membervariablen als Kopie
        /// erhaelt.</param>
        private void CopyMembersTo( ProjectAdressData destination)
        {
			// Keine Abhaengigkeiten bedingt durch destination - Daten.
            destination.title				= this.title;

            // Strings are immutable, so sharing references between source and destination is
            // enough for an independent copy.
            destination.name				= this.name;

            destination.street1				= this.street1;
            destination.street2				= this.street2;
            destination.town				= this.town;

            destination.remarks				= this.remarks;

            destination.officeLine			= this.officeLine;
        }

        #endregion
    }
}
