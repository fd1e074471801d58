using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.PlugIn;

namespace Brivelin.CyCore
{

   /// <summary>
   /// Interface for a document manager. The main application might implement a document
   /// but this interface is meant to serve also topical document manager for example in plug-ins.
   /// 
   /// Any client needs to provide event handlers in any case to process newly created or deserialized
   /// documents.
   /// 
   /// Clients can enforce opening a document by calling the NewDocument() or OpenDocument()
   /// methods, but the acurate document handling always happens in the event handlers for
   /// created or deserialized documents.
   /// </summary>
   /// 
   public interface IDocumentManager
   {

      #region ---------- life cycle document ----------

      /// <summary>
      /// If an event provider plug-in implements a document manager and needs interception by another
      /// plug-in, derived from IDocumentManager, thise event gets raised. A client can use
      /// the DocumentEventArgs.CatchDocument flag inside event handler to do the document magic.
      /// 
      /// sender: IDocumentManager caller: Document EventArgs: DocumentEventArgs
      /// </summary>

      event DocumentEventHandler DocumentCreated;

      /// <summary>
      /// Raised if a new document has been successfully read in from disk.
      /// A document manager implementation provides the file name and gets it forwarded.
      /// Entering here clients can still cancel the event.
      /// 
      /// sender: IDocumentManager caller: EventArgs: DocumentCancelEventArgs
      /// </summary>

      event DocumentCancelEventHandler DocumentLoading;

      /// <summary>
      /// Raised after the document has been completely deserialized.
      /// 
      /// sender: IDocumentManager caller: Document EventArgs: DocumentEventArgs
      /// </summary>

      event DocumentEventHandler DocumentDeserialized;

      /// <summary>
      /// Raised after document is cleared for use, i.e. document is deserialized and set up.
      /// Only when this event has finished, the hierarchical serialization process will
      /// get invoked, to make sure all documents, views an tools are initialized.
      ///
      /// sender: IDocumentManager caller: Document EventArgs: DocumentEventArgs
      /// </summary>

      event DocumentEventHandler DocumentLoaded;

      /// <summary>
      /// Raised before the serialization process, where document manager can update
      /// views initial states and serializes.
      ///
      /// sender: IDocumentManager caller: Document EventArgs: DocumentEventArgs
      /// </summary>

      event DocumentEventHandler DocumentBeforeWriting;

      /// <summary>
      /// Intercepts cancelled writing or proxies file name. No serialization happend yet.
      ///
      /// sender: IDocumentManager caller: EventArgs: DocumentCancelEventArgs
      /// </summary>

      event DocumentCancelEventHandler DocumentWriting;

      /// <summary>
      /// Raised after serialization and the document has been successfully been written to its file.
      ///
      /// sender: IDocumentManager caller: Document EventArgs: DocumentEventArgs
      /// </summary>

      event DocumentEventHandler DocumentWritten;

      /// <summary>
      /// Intercepts cancelled closing. If another plug-in implements serialization,
      /// this requires to override the update managger to stop termination.
      ///
      /// sender: IDocumentManager caller: EventArgs: DocumentCancelEventArgs
      /// </summary>

      event DocumentCancelEventHandler DocumentClosing;

      /// <summary>
      /// Closed after final serialization.
      /// sender: IDocumentManager caller: EventArgs: DocumentEventArgs
      /// </summary>

      event DocumentEventHandler DocumentClosed;

      #endregion ----- life cycle documents -----


      #region ---------- events ----------

      // raised after current change from any document and from any view
      event DocumentEventHandler ActiveDocumentChanged;

      // raised on a localizing event for a view
      event ViewEventHandler ViewCreated;
      /// <summary>
      /// Subscribers can cancel closing a view through the args.
      /// </summary>
      event ViewCancelEventHandler ViewClosing;
      /// <summary>
      /// Raised after a view has closed; the view can no longer be stopped from closing.
      /// </summary>
      event ViewEventHandler ViewClosed;

      // activated means for topical property change
      event ViewEventHandler ActiveViewChanged;

      // activated means for alpha property change, clients use this
      event ViewEventHandler ViewVisibilityChanged;

      
      /// <summary>
      /// new or selected object container
      /// </summary>
      event FoilEventHandler ActiveFoilChanged;

      #endregion events 
      

      #region ---------- document and view creation methods ----------

      /// <summary>
      /// Forces new document to be created. This method does nothing besides
      /// calling the OnCreateDocument event.  All aspects of document creation
      /// should be handled from within there.
      /// </summary>

      void NewDocument();

      /// <summary>
      /// Variant that can start with a project start category; startCatPara is used when
      /// callProjectStartCategorie is true.
      /// </summary>
      void NewDocument(bool callProjectStartCategorie, ProjectStartCategorie startCatPara);

      /// <summary>
      /// Opens a document. This method simply calls the OnOpenDocument event. 
      /// All aspects of opening a document should be handled from within there.
      /// </summary>

      bool OpenDocument(IWin32Window owner);

      /// <summary>
      /// Opens a named file without asking; unlike the other overload it returns no result.
      /// </summary>
      void OpenDocument(string fileName);

      /// <summary>
      /// Saves a given document.
      /// </summary>

      bool SaveDocument(IWin32Window owner, Document doc, bool forceSaveAs);


      /// <summary>
      /// Saves the current document.
      /// </summary>

      bool SaveDocument(IWin32Window owner, bool forceSaveAs);


      /// <summary>
      /// Saves all documents.
      /// </summary>

      bool SaveAllDocuments(IWin32Window owner);


      /// <summary>
      /// Saves all documents and returns their names in a list
      /// </summary>

      List<string> EmergencySaveAllDocuments();


      /// <summary>
      /// Closes the current document.
      /// </summary>

      bool CloseDocument(IWin32Window owner);


      /// <summary>
      /// Closes a given document.
      /// </summary>

      bool CloseDocument(IWin32Window owner, Document doc);


      /// <summary>
      /// Meeth return true, only if document is closing.
      /// Background brovcesses which treat objects
      /// might check on this, to avoid conflicting with program termination.
      /// </summary>

      bool IsClosingDocument(Document doc);


      /// <summary>
      /// Forces new 2D view to be created. This method simply calls the OnCreateView event.
      /// </summary>

      void New2DView();


      /// <summary>
      /// Forces new 3D view to be created. This method simply calls the OnCreateView event.
      /// </summary>

      void New3DView();


      /// <summary>
      /// Forces new 3D full screen view to be created. This method simply calls the OnCreateView event.
      /// </summary>

      void New3DFullscreenView();


      /// <summary>
      /// Forces new graphics overview to be created. This method simply calls the OnCreateView event.
      /// </summary>

      void NewGraphicsView(IView activeView, Guid parentToolID);


      /// <summary>
      /// Forces a dynamic graphics view to be created. This method simply calls the OnCreateView event.
      /// </summary>

      void NewPerspectiveView(IView activeView, Guid parentToolID);


      /// <summary>
      /// Forces new custom view to be created. This method simply calls the OnCreateView event.
      /// </summary>

      void NewCustomView(Document doc, ViewMan viewMan, BView viewFoil, System.Drawing.Icon icon);

      #endregion ----- document and view creation methods -----

   }

}
