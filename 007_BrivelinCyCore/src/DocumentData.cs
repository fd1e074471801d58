using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Security.Permissions;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyCore
{
   ///-------------------------------------------------------------------------
   /// <summary>
   ///   Holds the descriptive data of a document, like its name and its last edit stamp.
   /// </summary>
   /// <remarks>
   ///   This class or ui components do not have any intension to simplify the representation. 
   ///   It is hoped that strong typing helps in setting values and avoid typing errors in data capturing.
   /// </remarks>
   [Serializable]
   public class DocumentData : CyDialogData, ICyDialogPageProvider, ICyDialogDefaultsProvider
   {

      /// <summary>
      /// Stores the document's name.
      /// </summary>
      private string               docName;

      /// <summary>
      /// A string that displays the last edit user.
      /// </summary>
      private string               lastEditUser;

      /// <summary>
      /// A date that displays the last edit date.
      /// </summary>
      private DateTime             lastEditDate;

      /// <overloads>
      ///    Creation overloads of the Document class
      /// </overloads>
      /// <summary>
      ///   Initializes a new instance of the Document_Data class.
      /// </summary>
      /// <remarks>
      ///   Other setable properties perform automatical validation to preserve a valid state of the class.
      /// </remarks>
      public DocumentData()
      {

         // Marks the layout written by GetObjectData; the deserializing constructor reads the last
         // edit stamp only when this is at least 1.
         this.DataVersion  = 1;

         this.docName      = string.Empty;
         this.lastEditUser = string.Empty;
         // A new instance starts stamped with the local time of its creation, not with an empty
         // date.
         this.lastEditDate = DateTime.Now;
      }

      /// <summary>
      /// Initializes a new instance of the Document_Data class, that is a copy of another instance.
      /// </summary>
      /// <param name="source">
      /// The instance to clone.
      /// </param>
      /// <remarks>
      /// This is a copy contructor that applies a deep cloning of the component's data, to allow
      ///   storing copies of an object.
      /// </remarks>
      /// <exception cref="CyCast2BaseClassException">
      /// Will be thrown if the serialization info contains a different type than the expected one.
      /// </exception>
      public DocumentData (DocumentData source) : base (source)
      {

         // The base constructor copies the base data first, then the source pushes its three
         // fields into this new instance. The strings are shared references, which is harmless
         // because strings are immutable.
         source.doCloneValues(this);
      }

      /// <overloads>
      ///   Creation support
      /// </overloads>
      /// <summary>
      /// Initializes a new instance of this type, based on the serialized data <paramref name="info"/>.
      /// </summary>
      /// <param name="info">
      /// An instance of the info type, which will be used for reconstructing the state of this
      ///    instance.
      /// </param>
      /// <exception cref="CyCast2BaseClassException">
      /// Will be thrown if the serialization info contains a different type than the expected one.
      /// </exception>
      protected DocumentData (SerializationInfo info, StreamingContext context) : base (info, context)
      {

         // "Name" is read for every data version, so even the oldest stream has to contain it, or
         // GetValue throws.
         this.docName      = (string)   info.GetValue ("Name",         typeof (string));
         // DataVersion was already restored by the base constructor, so it reflects the stream
         // being read, not the current layout.
         if (this.DataVersion >= 1)
         {
            this.lastEditUser = (string)   info.GetValue ("LastEditUser", typeof (string));
            this.lastEditDate = (DateTime) info.GetValue ("LastEditDate", typeof (DateTime));
         }
         else
         {
            // provide some defaults for first version (older)
            this.lastEditUser = string.Empty;
            // Streams from version 0 carry no stamp, so such data is reported as last edited at
            // load time.
            this.lastEditDate = DateTime.Now;
         }
      }

      /// <value>
      ///    the name of the document
      /// </value>
      /// <remarks>
      /// It might also be used as a file name.
      /// </remarks>
      public string Name
      {
         get
         {
            return this.docName;
         }

         set
         {
            this.docName = value;
         }
      }

      /// <value>
      ///    a string that will display the last edited user
      /// </value>
      public string LastEditUser
      {
         get
         {
            return this.lastEditUser;
         }

         set
         {
            this.lastEditUser = value;
         }
      }

      /// <value>
      ///    the date of the document's last edit stamp
      /// </value>
      public DateTime LastEditDate
      {
         get
         {
            return this.lastEditDate;
         }

         set
         {
            this.lastEditDate = value;
         }
      }

      #region ICyDialogData Members

      /// <summary>
      /// Copies all values from another base object into this instance, if it's compatible.
      /// </summary>
      /// <param name="destination">
      /// The source object holding information to be copied into this one.
      /// </param>
      /// <remarks>
      /// Any child overriding this method to set information, must call the base method as well.
      /// </remarks>
      /// <b>Notes to Inheritors:</b>
      /// <para>
      /// This method could be used in tandem with the clone method to create copies, where the object 
      /// need not to be reinstantiated.
      /// </para>
      public override void CopyValuesTo (CyDialogData destination)
      {

         // Null is an argument error here, but a destination of a different type is silently
         // ignored below.
         if (def.ISNULL (destination))
         {
            throw new BaseArgumentNullException (nameof (destination));
         }

         // Copying onto itself would change nothing, so it returns early.
         if (object.ReferenceEquals (destination, this))
         {
            return;
         }

         DocumentData doc_data = destination as DocumentData;
         if (def.ISNULL (doc_data))
         {
            // Only another DocumentData can receive these fields; any other dialog data type is
            // left untouched and no error is raised.
            return;
         }

         doCloneValues (doc_data);
      }

      #endregion

      #region Event Handling

      #region ICyDialogDataProvider Members

      /// <summary>
      /// A method that adds dialog pages for the user interface to the container object.
      /// </summary>
      /// <param name="args">
      /// A reference to the container and parent page arguments.
      /// </param>
      /// <returns>
      /// True, if successfull, or false if something went wrong or any of the given arguments is invalid.
      /// </returns>
      public bool AddDialogPages(CyDialogPageArgs args)
      {

         if (def.ISNULL (args))
         {
            return false;
         }

         // A fresh page is built on every call and bound to this instance, so edits on the page
         // write straight into this object.
         DocumentDataPage doc_page = new DocumentDataPage();
         doc_page.SetDataReference(this);
         doc_page.ListImage = ResourceHelper.LoadBitmap("dataset");
         doc_page.TreeImage = ResourceHelper.LoadBitmap("base_datasets");

         // Ok, now add the page to container
         if (def.NNUL (args.ParentPageNode))
         {
            // If a parent page is given, the page is nested under it; otherwise it goes to the
            // container's top level.
            CyPageNode page_node = args.ParentPageNode.PageNodes.Add (doc_page);
         }
         else
         {
            CyPageNode page_node = args.PageContainer.PageNodes.Add (doc_page);
         }

         return true;
      }
    #endregion
    #region ICyDialogDefaultsProvider Members

      /// <summary>
      /// Reads defaults out of the given config category.
      /// </summary>
      /// <remarks>
      /// ICyConfiguration
      /// </remarks>
      /// <seealso cref="ICyConfiguration"/>
      public bool ReadDefaults (CyDialogDefaultsEventArgs eventArgs)
      {

         CyConfigCategory cat;

         cat = eventArgs.ConfigCategory;
         if (def.ISNULL (cat))
         {
            return false;
         }

         // A missing name option, or one without a value, resets the name to empty, so no stale
         // name survives.
         CyConfigOption opt = cat.Options [CoreDefines.DEF_Name];
         if (def.NNUL (opt) && def.NNUL (opt.Value))
            this.docName = (string) opt.Value;
         else
            this.docName = string.Empty;
         // Unlike the name, a missing last edit user keeps its current value. The last edit date
         // is never read from the defaults.
         opt = cat.Options ["LastEditUser"];
         if (def.NNUL (opt))
            if (def.NNUL(opt.Value))
               this.lastEditUser = (string) opt.Value;

         return true;
      }

      /// <summary>
      /// Writes defaults into the given config category.
      /// </summary>
      /// <remarks>
      /// ICyConfiguration
      /// </remarks>
      /// <seealso cref="ICyConfiguration"/>
      public bool WriteDefaults (CyDialogDefaultsEventArgs eventArgs)
      {

         CyConfigCategory cat;

         cat = eventArgs.ConfigCategory;
         if (def.ISNULL (cat))
         {
            return false;
         }

         // The second indexer argument is passed as true here, where ReadDefaults does not pass
         // it.
         CyConfigOption opt = cat.Options [CoreDefines.DEF_Name, true]  ;
         if (def.NNUL (opt))
         {
            opt.Value = this.docName;
         }

         opt = cat.Options ["LastEditUser", true];
         if (def.NNUL (opt))
            opt.Value = this.lastEditUser;

         // The result depends on PersistChanges, so a failed save makes the whole write report
         // false even after the values were set.
         return cat.Configuration.PersistChanges ();
      }

      #endregion
    #endregion

    #region ICloneable Members

      /// <summary>
      ///   Create a copy of oneself and return them as a new object.
      /// </summary>
      /// <returns>
      ///   This is a member function, which is needed by all classes inheriting from the 
      ///   <see href="http://msdn.microsoft.com/library/en-us/cpref/html/frlrfSystemICloneableClassTopic.asp">ICloneable</see> 
      ///   Interface.
      /// </returns>
      /// <remarks>
      ///   This method should produce a deep copy, which means that it copies all member data encapsulated by 
      ///   itself and should return the new object as a base type reference.
      /// </remarks>
      /// <seealso
      /// href="http://msdn.microsoft.com/library/en-us/cpref/html/frlrfSystemICloneableClassTopic.asp">ICloneable
      /// Interface</seealso>
      /// <seealso
      /// href="http://msdn.microsoft.com/library/en-us/cpref/html/frlrfSystemMemberwiseCloneClassTopic.asp">MemberwiseClone()
      /// Method</seealso>
      /// <example>
      ///   A typicall copy constructor looks like this:
      ///    <code>
      ///       public override Object Clone()
      ///        {
      ///           const_name_class oClon = new const_name_class();
      ///           // copy member data 
      ///           oClon.m_memName = this.m_memName; 
      ///           return oClon;
      ///        }
      ///    </code>
      /// </example>
      public override object Clone()
      {

         // create new empty object
         DocumentData docData = new DocumentData (this);

         return docData;
      }

    #endregion

    #region ISerializable Members

      ///-------------------------------------------------------------------------
      /// <summary>Stores the data of this instance in the serialization structure</summary>
      /// <remarks>
      /// Overwrite this method to store the classes data in the give info structure which
      /// can be used for serialization.
      /// </remarks>
      /// <param name="info">A reference to an instance of the <see cref="SerializationInfo"/> class,
      /// which is in charge of the serialization and which stores the classes current state.</param>
      /// <param name="context">Informations about this serialization operation.</param>
      [SecurityPermissionAttribute (SecurityAction.Demand, SerializationFormatter = true)]
      public override void GetObjectData (SerializationInfo info, StreamingContext context)
      {

         // The version is forced to the current layout before the base class writes it, so a saved
         // stream always declares the three fields added below.
         this.DataVersion = 1;
         base.GetObjectData (info, context);

         // These key names must stay identical to the ones read in the deserializing constructor.
         info.AddValue ("Name",         this.docName);
         info.AddValue ("LastEditUser", this.lastEditUser);
         info.AddValue ("LastEditDate", this.lastEditDate);
      }

      #endregion

      /// <summary>
      /// Clones the values of this instance into another one.
      /// </summary>
      /// <param name="destination">
      /// A Document instance that will receive the values stored by this instance.
      /// </param>
      private void doCloneValues (DocumentData destination)
      {

         // Copies only the fields of this class; the base class data is handled by its own copy
         // logic.
         destination.docName      = this.docName;
         destination.lastEditUser = this.lastEditUser;
         destination.lastEditDate = this.lastEditDate;
      }

   }
}
