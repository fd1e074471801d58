/*
 * Runs the document lifecycle: creating, opening, saving, emergency saving and closing documents,
 * and opening new views on them. Each step goes through an internal Fire method that raises the
 * matching public event and, for some steps, refreshes the MDI parent's UI. Loaders receive the
 * Loading and Deserialized hooks through an EventHandlerList. Saving runs through
 * SaveDocumentInternal, which picks a writer directly or through a file dialog, and then
 * CheckAndWrite, which keeps a backup and restores it when writing fails. Closing is split:
 * CloseDocument prompts for saving, raises DocumentClosing and closes the views, while
 * FromClosingDocument disposes the document, drops it from DocList and raises DocumentClosed.
 */
namespace Brivelin.CyCore {
using System;
using System.IO;
using System.Text;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections.Generic;
using System.ComponentModel;
using System.Resources;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyMath;
using Brivelin.MeltaBex;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Printing;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Views;
using Brivelin.CyCore.Sections;

using Brivelin.CyGUI;

//**********************************************************

public class DocumentManager : IDocumentManager {

	//********************************************************************
	//                          events

	//===================================
	// DocumentCreated

	public event DocumentEventHandler DocumentCreated;

	//===================================
	// DocumentLoading

	public event DocumentCancelEventHandler DocumentLoading;

	//===================================
	// DocumentDeserialized

	public event DocumentEventHandler DocumentDeserialized;

	//===================================
	// DocumentLoaded

	public event DocumentEventHandler DocumentLoaded;

	//===================================
	// DocumentBeforeWriting

	public event DocumentEventHandler DocumentBeforeWriting;

	//===================================
	// DocumentWriting

	public event DocumentCancelEventHandler DocumentWriting;

	//===================================
	// DocumentWritten

	public event DocumentEventHandler DocumentWritten;

	//===================================
	// DocumentClosing

	public event DocumentCancelEventHandler DocumentClosing;

	//===================================
	// DocumentClosed

	public event DocumentEventHandler DocumentClosed;

	//===================================
	// ActiveDocumentChanged

	public event DocumentEventHandler ActiveDocumentChanged;

	//===================================
	// ViewCreated

	public event ViewEventHandler ViewCreated;

	//===================================
	// ViewClosing

	public event ViewCancelEventHandler ViewClosing;

	//===================================
	// ViewClosed

	public event ViewEventHandler ViewClosed;

	//===================================
	// ActiveViewChanged

	public event ViewEventHandler ActiveViewChanged;

	//===================================
	// ViewVisibilityChanged

	public event ViewEventHandler ViewVisibilityChanged;

	//===================================
	// ActiveFoilChanged

	public event FoilEventHandler ActiveFoilChanged;

	//===================================
	// FireDocumentCreated

	internal void FireDocumentCreated(DocumentEventArgs e) {

		// Handlers run before the MDI parent refreshes its UI, so the refresh sees whatever they
		// changed.
		if (DocumentCreated != null) {
			DocumentCreated (e);
		}

		Application.MDIParent.UpdateUI();
	}

	//===================================
	// FireDocumentLoading

	internal void FireDocumentLoading(DocumentCancelEventArgs e) {

		// A document whose DocumentGuid matches one already in DocList is rejected: Cancel is set
		// and one error per match is pushed onto the event's BugStack. The loop does not stop at
		// the first match, and the DocumentLoading listeners below still run and see the cancelled
		// state.
		foreach (Document doc in Application.DocList) {
			if (e.Document.DocumentGuid == doc.DocumentGuid) {
				e.Cancel = true;
				e.BugStack.Exceptions.Push (new BaseUserException (Localization.StrID_10399, ResourceHelper.GetString (Localization.StrID_00071)));
			}
		}

		if (DocumentLoading != null) {
			DocumentLoading (e);
		}
	}

	//===================================
	// FireDocumentDeserialized

	internal void FireDocumentDeserialized(DocumentEventArgs e) {

		if (DocumentDeserialized != null) {
			DocumentDeserialized (e);
		}
	}

	//===================================
	// FireDocumentLoaded

	internal void FireDocumentLoaded(DocumentEventArgs e) {

		if (DocumentLoaded != null) {
			DocumentLoaded (e);
		}

		Application.MDIParent.UpdateUI();
	}

	//===================================
	// FireDocumentBeforeWriting

	internal void FireDocumentBeforeWriting(DocumentEventArgs e) {

		if (DocumentBeforeWriting != null) {
			DocumentBeforeWriting (e);
		}
	}

	//===================================
	// FireDocumentWriting

	internal  void FireDocumentWriting(DocumentCancelEventArgs e) {

		if (DocumentWriting != null) {
			DocumentWriting (e);
		}
	}

	//===================================
	// FireDocumentWritten

	internal void FireDocumentWritten(DocumentEventArgs e) {

		if (DocumentWritten != null) {
			DocumentWritten (e);
		}
	}

	//===================================
	// FireDocumentClosing

	internal void FireDocumentClosing(DocumentCancelEventArgs e) {

		if (DocumentClosing != null) {
			DocumentClosing (e);
		}
	}

	//===================================
	// FireDocumentClosed

	internal void FireDocumentClosed (DocumentEventArgs e) {

		if (DocumentClosed != null) {
			DocumentClosed (e);
		}

		// The document UI, general UI and title bar are refreshed here only once the last document
		// is gone.
		if (Application.DocList.Count == 0) {
			Application.MDIParent.UpdateDocumentUI();
			Application.MDIParent.UpdateUI();
			Application.MDIParent.UpdateTitleBar();
		}
	}

	//===================================
	// FireActiveDocumentChanged

	internal void FireActiveDocumentChanged (DocumentEventArgs e) {

		if (ActiveDocumentChanged != null) {
			ActiveDocumentChanged (e);
		}

		// An active-document change refreshes the document UI and the title bar instead of calling
		// UpdateUI.
		Application.MDIParent.UpdateDocumentUI();
		Application.MDIParent.UpdateTitleBar();
	}

	//===================================
	// FireViewCreated

	internal void FireViewCreated(ViewEventArgs e) {

		if (ViewCreated != null) {
			ViewCreated (e);
		}
	}

	//===================================
	// FireViewClosing

	internal void FireViewClosing(ViewCancelEventArgs e) {

		if (ViewClosing != null) {
			ViewClosing (e);
		}
	}

	//===================================
	// FireViewClosed

	internal void FireViewClosed(ViewEventArgs e) {

		if (ViewClosed != null) {
			ViewClosed (e);
		}
	}

	//===================================
	// FireActiveViewChanged

	internal void FireActiveViewChanged(ViewEventArgs e) {

		if (ActiveViewChanged != null) {
			ActiveViewChanged (e);
		}
	}

	//===================================
	// FireViewVisibilityChanged

	internal void FireViewVisibilityChanged(ViewEventArgs e) {

		if (ViewVisibilityChanged != null) {
			ViewVisibilityChanged (e);
		}
	}

	//===================================
	// NotifyViewSettingsChanged

	/// <summary>
	/// Tells the listeners that the settings of a view changed (heard as a change of what the view shows).
	/// </summary>
	internal void NotifyViewSettingsChanged(ViewEventArgs e) {

		FireViewVisibilityChanged (e);
	}

	//===================================
	// FireActiveFoilChanged

	internal void FireActiveFoilChanged(FoilEventArgs e) {

		if (ActiveFoilChanged != null) {
			ActiveFoilChanged (e);
		}
	}

	//********************************************************************
	//                  IDocumentManager Implementation

	//===================================
	// NewDocument

	public void NewDocument() {

		// No category is passed, so a start category is asked for through the dialog when any are
		// registered.
		this.NewDocument (true, null);
	}

	//===================================
	// NewDocument

	public void NewDocument(bool callProjectStartCategorie, ProjectStartCategorie startCatPara) {

		// create the document
		Document doc = CreateDocument();

		// create the "default foil ..."
		BFoil defaultFoil = CreateFoil (doc, typeof (BFoilInternal), ResourceHelper.GetString (Localization.StrID_11015));
		// The default foil is a BFoilInternal whose name comes from the resources.
		doc.AddFoil (defaultFoil, true);

		// add a grid
		double gridSize = CyMath.Util.Round (Application.Settings.Grid.GridSize);
		// The rounded grid size from the settings is passed for both spacing arguments.
		BGridRectangular grid = new BGridRectangular (doc, gridSize, gridSize);
		// Grid, origin and north arrow use UndoMode.None and are inserted before the undo manager
		// is activated, so the new document starts with no undo history for its setup.
		doc.InsertInternally (grid, Document.UndoMode.None);

		// add the origin
		BOrigin origin = new BOrigin (doc);
		doc.InsertInternally (origin, Document.UndoMode.None);

		// create the shell foil
		BFoil shellFoil = CreateFoil (doc, typeof (BFoilShell));
		doc.AddFoil (shellFoil, true);

		// add the NorthArrow
		BNorthArrow arrow = new BNorthArrow (doc);
		// Unlike the grid and the origin, the north arrow goes through Insert with an explicit
		// foil, which places it on the shell foil.
		doc.Insert (arrow, shellFoil, Document.UndoMode.None);

		// activate the undo manager, so that now changes are recorded
		doc.DocUndoManager.Activate();

		// fire, that a new document has been created
		DocumentEventArgs docEventArgs = new DocumentEventArgs (doc);
		FireDocumentCreated (docEventArgs);

		// activate the foil
		// we take the last selectable foil
		BFoil foil = null;
		// Walks every object of the document group and keeps the last selectable BFoil, so a later
		// selectable foil overrides an earlier one.
		foreach (BaseObject obj in doc.DocumentGroup.BaseObjectList) {
			BFoil col = obj as BFoil;
			if (col != null) {
				if (col.IsSelectable) {
					foil = col;
				}
			}
		}

		// if no alternative exists, create a new foil
		if (foil == null) {
			// A plain BFoil is added only when no foil is selectable; CreateFoil with a null type
			// falls through to the BFoil branch and gets the default resource name.
			foil = CreateFoil (doc, null);
			doc.AddFoil (foil, true);
		}

		// create the first view
		bool success = false;

		ProjectStartCategorie cat = null;
		// Start scale used when no category supplies one.
		double startScale = 20;

		// A category passed in is used as is, with its own StartScale. The dialog is shown only
		// when a category was requested, none was passed and at least one is registered in
		// projCreationCategories.
		if (callProjectStartCategorie && startCatPara != null) {
			cat = startCatPara;
			startScale = startCatPara.StartScale;
		}
		else if (callProjectStartCategorie) {

			if (DocumentManager.projCreationCategories.Count > 0) {

				ProjectStartCategorieDlg catdlg = new ProjectStartCategorieDlg (DocumentManager.projCreationCategories, doc);
				// Any dialog result other than OK leaves before a view is made or ViewCreated
				// fires; by then the document is already in DocList and DocumentCreated has fired.
				if (catdlg.ShowDialog (Application.MDIWindow) != DialogResult.OK)
					return;

				// The dialog gives back an index into the shared category list and the scale the
				// user entered.
				cat = DocumentManager.projCreationCategories [catdlg.SelectedStartProjectCategorie];
				startScale = catdlg.dScale;
			}
		}

		if (cat != null) {

			// The category builds the first view itself; a null result falls back to the default
			// top view below.
			IView newView = cat.OnProjectStart (doc, foil, startScale);

			if (newView != null) {

				newView.ViewMap.ViewFoil.FireAppliedData (null);

				ViewEventArgs viewEventArgs = new ViewEventArgs (newView);
				FireViewCreated (viewEventArgs);

				success = true;
			}
		}


		// Reached when categories were not requested, none are registered, or the category
		// returned no view: a top view with the identity matrix on the chosen foil.
		if (!success) {

			// create the first view
			ViewMan viewMan = new ViewManTopView(doc, Matrix4.identityMatrix);
			IView view = Application.MDIParent.CreateView(doc, viewMan, foil, false);

			view.ViewMap.ViewFoil.FireAppliedData(null);

			ViewEventArgs viewEventArgs = new ViewEventArgs(view);
			FireViewCreated(viewEventArgs);
		}
	}

	//===================================
	// OpenDocument

	public void OpenDocument(string fileName) {

		// Null or empty names are ignored without a message.
		if (fileName == null || fileName == string.Empty)
			return;

		// check, if it is a relative path
		string path;
		// Relative names are resolved against the default paths for this file type; the resolved
		// path is passed to the loader.
		if (PathListItem.IsRelativePath (fileName))
			path = IOManager.IORegistry[CyFileType.Document].DefaultPaths.GetAbsolutePath (fileName);
		else
			path = Path.GetFullPath (fileName);

		// Both the resolved path and its extension must be non-empty, because the extension is
		// what selects the loader.
		if (path == null || path == string.Empty)
			return;

		string ext = Path.GetExtension (path);
		if (ext == null || ext == string.Empty)
			return;

		// lookup a loader in the io register
		foreach (ILoader loader in IOManager.IORegistry[CyFileType.Document].Loaders) {

			// Only IDocumentLoader implementations count, and the first whose file types include
			// the extension is used; when none matches, the call returns without opening anything
			// or telling the user.
			IDocumentLoader cyloader = loader as IDocumentLoader;

			if (cyloader != null) {

				if (cyloader.SupportedFileTypes.IncludesExtension (ext)) {
					OpenDocument (path, cyloader);
					return;
				}
			}
		}
	}

	//===================================
	// OpenDocument

	public bool OpenDocument(IWin32Window owner) {

		// The setting chooses between the Windows dialog, which always uses the first registered
		// loader, and the application's own dialog, which lets the user pick the loader.
		if (Application.Settings.General.UseWindowsFileDialog) {

			// get the io registration record with all the loaders/writers
			IORegister reg = IOManager.IORegistry[CyFileType.Document];

			// setup the dlg
			if (DocumentManager.openDialog == null) {

				// The static dialog is built only once, and its filter shows the first loadable
				// file type only.
				FileTypeDescription ioRecord = reg.LoadableFileTypes[0] as FileTypeDescription;
				DocumentManager.openDialog = new OpenFileDialog();
				DocumentManager.openDialog.Title			= reg.LocalizedFileTypeName;
				DocumentManager.openDialog.Filter			= string.Format (Localization.StrID_11035, ioRecord.Description, ioRecord.DefaultExtension);
				DocumentManager.openDialog.InitialDirectory	= reg.DefaultPaths.LastUsedPath;
				DocumentManager.openDialog.RestoreDirectory	= true;//set to optimize and because the default directory doesnt work when a project is opened from the startup dialog (don't know why)
			}
			else {
				DocumentManager.openDialog.InitialDirectory = "";	//set to optimize and because the default directory doesnt work when a project is opened from the startup dialog (don't know why)
			}

			if (DocumentManager.openDialog.ShowDialog() == DialogResult.OK) {

				IDocumentLoader loader = reg.Loaders[0] as IDocumentLoader;

				// A missing loader is reported in a message box and true is returned; false is
				// kept for the user cancelling the dialog.
				if (loader == null) {
					DialogResult dr1 = MessageBox.Show (owner, ResourceHelper.GetString (Localization.StrID_11058),
						ResourceHelper.GetString (Localization.StrID_00071), 
						MessageBoxButtons.OK, MessageBoxIcon.Error);
					return true;
				}

				// The chosen file's folder becomes the last used path before loading, whether or
				// not the load then succeeds.
				if (reg != null) {
					reg.DefaultPaths.LastUsedPath = Path.GetDirectoryName (DocumentManager.openDialog.FileName);
				}

				// The result is that of the private overload: false only when the loader returned
				// no document and recorded no errors.
				return OpenDocument (DocumentManager.openDialog.FileName, loader);
			}
			else {
				return false;
			}
		}
		else {
			IORegister reg		= IOManager.IORegistry[CyFileType.Document];
			CyOpenFileDialog dlg	= new CyOpenFileDialog (CyFileType.Document, reg.Loaders);

			if (dlg.ShowDialog (owner) == DialogResult.OK) {

				IDocumentLoader loader = dlg.ChosenLoader as IDocumentLoader;
				if (loader == null) {
					DialogResult dr1 = MessageBox.Show (owner, ResourceHelper.GetString (Localization.StrID_11058),
						ResourceHelper.GetString (Localization.StrID_00071), 
						MessageBoxButtons.OK, MessageBoxIcon.Error);
					return true;
				}

				return OpenDocument (dlg.ChosenFile, loader);
			}
			else {
				// user has clicked the cancel button
				return false;
			}
		}
	}

	//===================================
	// SaveDocument

	public bool SaveDocument(IWin32Window owner, Document doc, bool forceSaveAs) {

		// Inverts SaveDocumentInternal, which returns true when the save was called off or failed,
		// so this returns true only when the document was written. Example: the user cancels the
		// save dialog, the internal method returns true, and this returns false.
		return ((SaveDocumentInternal (owner, doc, forceSaveAs)) ? false : true);
	}

	//===================================
	// SaveDocument

	public bool SaveDocument(IWin32Window owner, bool forceSaveAs) {

		// Saves the active document; a null active document reaches SaveDocumentInternal, which
		// throws unless the demo check returns first.
		return this.SaveDocument (owner, Application.ActiveDocument, forceSaveAs);
	}

	//===================================
	// SaveAllDocuments

	public bool SaveAllDocuments(IWin32Window owner) {

		// Opposite sense to SaveDocument: true here means some save was called off or failed, and
		// the loop stops at that document so later ones are not saved.
		bool cancelled = false;

		foreach (Document doc in Application.DocList) {

			// For documents already on disk, preview info is built from the existing file and held
			// in projPreviewInfo while that document is saved.
			if (File.Exists (doc.DocumentFileName)) {

				this.projPreviewInfo = BrivelinFile.CreatePreviewInfo (doc.DocumentFileName, CyFileType.Document);
			}

			cancelled = this.SaveDocumentInternal (owner, doc, false);

			// The preview info is disposed and cleared after each document, so it never carries
			// over to the next one.
			if (this.projPreviewInfo != null) {

				this.projPreviewInfo.Dispose();
				this.projPreviewInfo = null;
			}

			if (cancelled)
				break;
		}

		return cancelled;
	}

    //===================================
    // EmergencySaveAllDocuments

    // Saves all modified documents.
    // New documents (without filename) are saved to the last used path and
    // existing documents to their own path, both using a suffix containing the documents guid.

	public List<string> EmergencySaveAllDocuments() {

		// Returns the names actually written; the list is empty when no writer is registered,
		// nothing was modified, or every write failed.
		List<string> emergSavedFiles = new List<string>();

		try {

            // The outer try covers the registry and writer lookup; per-document failures are
            // caught inside the loop so one bad document does not stop the others.
            IORegister reg = IOManager.IORegistry[CyFileType.Document];
            IDocumentWriter writer = reg.Writers[0] as IDocumentWriter;

			if (writer == null) {
				return emergSavedFiles;
			}

			// Unnamed documents go to the last used path and get the first default extension of
			// the writer.
			string newFilePath = reg.DefaultPaths.LastUsedPath;
			string newFileExt = writer.SupportedFileTypes[0].DefaultExtension;

            // in the emergency case we don't save the preview image
            writer.WriterOptions["Properties.SaveSavedImagePreview"] = false;

			foreach (Document doc in Application.DocList) {

				try {

					// Null and unmodified entries are skipped.
					if (doc != null && doc.IsModified) {

						doc.PrepareForSave();

						// Names get _EmerMod_ plus the document GUID before the extension, so they
						// differ from the document's own file name. Example: C:\Plans\house.ext
						// becomes C:\Plans\house_EmerMod_{guid}.ext; an unnamed document called
						// Draft becomes the last used path, a backslash, Draft_EmerMod_{guid} and
						// the writer's extension.
						string saveName = doc.DocumentFileName;

						if (saveName == null || saveName == string.Empty) {
							saveName = newFilePath + @"\" + doc.DocumentName;
							saveName = saveName + @"_EmerMod_" + doc.DocumentGuid.ToString();
							saveName = saveName + newFileExt;
						}
						else {
							string dir =  Path.GetDirectoryName (saveName);
							string ext = Path.GetExtension (saveName);
							string file = Path.GetFileNameWithoutExtension (saveName);
							saveName = dir + @"\" + file;
							saveName = saveName + @"_EmerMod_" + doc.DocumentGuid.ToString();
							saveName = saveName + ext;
						}

						if (!string.IsNullOrEmpty(saveName)) {
				
							// Only names the writer reports as written are returned; a false
							// result is neither logged nor retried.
							if (writer.Write (doc, saveName, false))
								emergSavedFiles.Add (saveName);
						}
					}
				}
				catch (Exception emerrr) {
					// The failure is logged with the exception message only, and the loop goes on
					// with the next document.
					Logging.Log (this, Localization.StrID_11149, emerrr.Message, LoggingType.Error);
				}
			}
		}
		catch (Exception err) {

			Logging.Log (this, Localization.StrID_11149, err.Message, LoggingType.Error);
		}

		return emergSavedFiles;
	}

	//===================================
	// CloseDocument

	public bool CloseDocument (IWin32Window owner) {

		// Closes the active document; the two-argument overload also falls back to the active
		// document when given null.
		return this.CloseDocument (owner, Application.ActiveDocument);
	}

	//===================================
	// IsClosingDocument

	public bool IsClosingDocument (Document doc) {

		// True only while CloseDocument or FromClosingDocument runs for this document; both reset
		// the field in a finally block.
		return this.closingDocument == doc;
	}

	//===================================
	// CloseDocument

	public bool CloseDocument (IWin32Window owner, Document doc) {

		try {

			// Set before the save prompt, so code reached from the prompt or the closing handlers
			// can tell which document is being closed.
			closingDocument = doc;

			// Cancel in the save prompt, or a failed save after Yes, stops the close with nothing
			// changed. The check runs on the argument as passed, before null is replaced by the
			// active document.
			if (DocumentManager.CheckDocSave (owner, doc) == DialogResult.Cancel) {
				return false;
			}

			if (doc == null) {
				doc = Application.ActiveDocument;
			}

			if (doc == null)
				return false;

			DocumentCancelEventArgs e = new DocumentCancelEventArgs (doc, null);

			// Handlers may veto the close by setting Cancel; the document then stays open and
			// false is returned.
			FireDocumentClosing (e);

			if (e.Cancel) {
				return false;
			}

			// With the flag cleared, CheckDocSave finds nothing to save if it is reached again
			// while the views close; the user has already answered.
			doc.SetModifiedFlag (false);

			// we have to close the forms first!
			IView[] vArray = new IView[doc.Views.Count];
			// The views are copied into an array first, so closing them cannot change the
			// collection being enumerated.
			int idx = 0;
			foreach (IView view in doc.Views) {
				vArray [idx] = view;
				++idx;
			}
			for (int i = 0 ; i < vArray.Length ; ++i) {
				Application.MDIParent.CloseView (vArray[i]);
			}

			// True means the views were asked to close; disposing the document and removing it
			// from DocList are done in FromClosingDocument.
			return true;
		}
		finally {
			closingDocument = null;
		}
	}

	//===================================
	// New2DView

	public void New2DView() {

		// Does nothing without an active document; the top view uses the identity matrix and the
		// active foil, and a null view from CreateView is turned into an exception.
		if (Application.ActiveDocument != null) {

			ViewMan viewMan = new ViewManTopView (Application.ActiveDocument, Matrix4.identityMatrix);
			IView newView = Application.MDIParent.CreateView (Application.ActiveDocument, viewMan, Application.ActiveFoil, false);

			if (newView == null) {
				throw new BaseException (Localization.StrID_11215);
			}

			newView.ViewMap.ViewFoil.FireAppliedData (null);

			ViewEventArgs viewEventArgs = new ViewEventArgs (newView);
			FireViewCreated (viewEventArgs);
		}
	}

	//===================================
	// New3DView

	public void New3DView() {

		// Same steps as New2DView, but with a ViewMan3D, which takes no matrix.
		if (Application.ActiveDocument != null) {

			ViewMan viewMan = new ViewMan3D (Application.ActiveDocument);
			IView newView = Application.MDIParent.CreateView (Application.ActiveDocument, viewMan, Application.ActiveFoil, false);

			if (newView == null) {
				throw new BaseException (Localization.StrID_11215);
			}

			newView.ViewMap.ViewFoil.FireAppliedData (null);

			ViewEventArgs viewEventArgs = new ViewEventArgs (newView);
			FireViewCreated (viewEventArgs);
		}
	}

	//===================================
	// New3DFullscreenView

	public void New3DFullscreenView() {

		// Opens the 3D view full screen (the last CreateView argument is true); unlike New3DView,
		// it neither applies data to the view foil nor raises ViewCreated.
		if (Application.ActiveDocument != null) {

			ViewMan viewMan = new ViewMan3D (Application.ActiveDocument);
			IView newView = Application.MDIParent.CreateView (Application.ActiveDocument, viewMan, Application.ActiveFoil, true);

			if (newView == null) {
				throw new BaseException (Localization.StrID_11215);
			}
		}
	}

	//===================================
	// NewGraphicsView

	public void NewGraphicsView (IView activeView, Guid parentToolID) {

		// Graphics views are only derived from 2D views: missing views, views without a document
		// and 3D view maps are ignored.
		if (activeView == null || activeView.Document ==  null)
			return;

		if (activeView.ViewMap is ViewMap3D)
			return;

		try {

			IView graphicsview = null;
			IView parentview = activeView;
			ViewMapGeo graphicsViewMap = null;

			// The view manager stays disabled for the whole setup and is enabled again in the
			// finally block, even when creation fails.
			ViewManGraphics graphicsViewMan = new ViewManGraphics (activeView.Document, null);
			graphicsViewMan.Disable (true);
			try {

				BFoil graphicsViewFoil			= activeView.ActiveFoil;
				graphicsview					= Application.CreateView (activeView.Document, graphicsViewMan, graphicsViewFoil, false);
				graphicsViewMap					= graphicsview.ViewMap as ViewMapGeo;

				// If the new view map is not a ViewMapGeo, this return still runs the finally
				// block and skips ViewCreated and ShowAll.
				if (graphicsViewMap == null) {
					return;
				}
				// The view's own foil becomes its active foil; then the manager copies its setup
				// from the parent view.
				graphicsViewMap.ActiveFoil		= graphicsViewMap.ViewFoil;

				graphicsViewMan.InitializeFromView (parentview);

				// Only a BView2D view foil gets the caption from the resources and the scale of
				// the graphics view manager.
				BView2D view2d = graphicsViewMap.ViewFoil as BView2D;

				if (view2d != null) {

					string graphString                  = ResourceHelper.GetString(Localization.StrID_10388);
					view2d.ViewProps.ObjectName	= graphString;
					view2d.ViewProps.Scale	        = graphicsViewMan.Scale;

					view2d.FireAppliedData(null);
				}
			}
			catch (Exception err) {

				// Setup failures are logged; a view that was already created still gets its
				// ViewCreated event below.
				Logging.Log (null, Localization.StrID_10420, err, LoggingType.Error);
			}
			finally {

				graphicsViewMan.Enable (false);
			}


			// ViewCreated and ShowAll run only after the manager is enabled again.
			if (graphicsview != null) {

				ViewEventArgs viewEventArgs = new ViewEventArgs (graphicsview);
				FireViewCreated (viewEventArgs);
			}

			if (graphicsViewMap != null) {
				graphicsViewMap.ShowAll();
			}
		}
		catch (Exception err) {
			Logging.Log (null, Localization.StrID_10420, err, LoggingType.Error);
		}
	}

	//===================================
	// NewPerspectiveView

	public void NewPerspectiveView (IView activeView, Guid parentToolID) {

		// Requires a ViewMapGeo on the active view; both angle and slope default to -30 degrees,
		// converted to radians.
		if (activeView == null || activeView.Document == null)
			return;

		ViewMapGeo viewmap = activeView.ViewMap as ViewMapGeo;
		if (viewmap == null) {
			return;
		}

		try {

			double defaultAngle = CyMath.Util.DegreesToRadians (-30);
			double defaultSlope = CyMath.Util.DegreesToRadians (-30);

			// With a 3D active view manager, the user is asked whether to take angle and slope
			// from the current view: Yes derives them, No keeps the defaults, Cancel leaves before
			// the perspective dialog.
			if (Application.ActiveViewMan is ViewMan3D) {

				string captionString = ResourceHelper.GetString (Localization.StrID_10394);
				DialogResult dlgResult = MessageBox.Show (ResourceHelper.GetString (Localization.StrID_10432),
					captionString, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);

				if (dlgResult == DialogResult.Yes) {

					// The ray through the centre of the client area gives the viewing direction.
					// Its horizontal part yields the view angle, and its height against that part
					// yields the slope. When the horizontal length is below 1e-5, the view looks
					// straight up or down and the angle is set to 0.
					Point visionCenter			= new Point (viewmap.ViewForm.ClientSize.Width / 2, activeView.ViewMap.ViewForm.ClientSize.Height / 2);
					Ray ray					= viewmap.GetViewRay (visionCenter);

					Vector2 vecDir			= new Vector2 (ray.direction.x, ray.direction.y);
					if (vecDir.Length < 1e-5) {
						defaultAngle		= 0;
						defaultSlope		= CyMath.Util.Atan2 (ray.direction.z, 0);
					}
					else {
						defaultAngle		= CyMath.Util.Atan2 (ray.direction.x, ray.direction.y);
						defaultSlope		= CyMath.Util.Atan2 (ray.direction.z, vecDir.Length);
					}
				}
				else if (dlgResult == DialogResult.Cancel) {
					return;
				}
			}

			PerspectiveDialog perspDlg = new PerspectiveDialog();
			perspDlg.ViewAngle			= defaultAngle;
			perspDlg.Slope				= defaultSlope;
			perspDlg.RefreshValues();

			// The view is built only when the perspective dialog is confirmed, from the dialog's
			// values, which the user may have changed.
			if (perspDlg.ShowDialog() == DialogResult.OK) {

				// create a matrix with a left oriented slope angle 
				// which results in a perspective view
				Matrix4 preMat				= new Matrix4();
				// A frame with the z axis flipped, followed by rotations about X by the slope and
				// about Z by the view angle, gives the tilted matrix.
				preMat.SetCoordinateSystem (new Vector3 (0, 0, 0), new Vector3 (1, 0, 0), new Vector3 (0, 1, 0), new Vector3 (0, 0, -1));

				preMat						*= Matrix4.RotationX (0, -1);
				preMat						*= Matrix4.RotationX (-perspDlg.Slope);
				preMat						*= Matrix4.RotationZ (perspDlg.ViewAngle);

				// the box defines the cutting artefact in the x,y,z directions
				SectionData sectData		= new SectionData (
					new SectionBox (new Vector3 (-500, -500, 500), new Vector3 (1000, 0, 0), new Vector3 (0, 0, -1000)));

				// The section view manager is disabled while the view is set up and enabled again
				// in the finally block.
				ViewManSection sectionViewMan	= new ViewManSection (activeView.Document, preMat, sectData);
				bool refreshstate				= sectionViewMan.Disable (true);

				IView sectionView				= null;
				ViewMapGeo sectionViewMap		= null;

				try {
					Visibility newvis			= sectionViewMan.ViewVisibilities;
					Visibility oldvis			= activeView.ViewMap.ViewMan.ViewVisibilities;

					// The new view starts with every foil and type visible, then takes over the
					// exclusions of the active view, so it hides what that view hides.
					newvis.SetAllFoilsVisible();
					newvis.SetAllTypesVisible();
					newvis.ExcludedFoils.AddRange (oldvis.ExcludedFoils);
					newvis.ExcludedBaseObjectTypes.AddRange (oldvis.ExcludedBaseObjectTypes);

					// take the active foil ...
					BFoil perspectiveViewFoil	= activeView.ActiveFoil;

					// Hidden line removal is switched off before the view is created.
					sectionViewMan.HiddenLineRemoval = false;
					sectionView					= Application.CreateView (activeView.Document, sectionViewMan, perspectiveViewFoil, false);
					sectionViewMap				= sectionView.ViewMap as ViewMapGeo;

					BView2D projPara			= null ;
					if (sectionViewMap != null) {
						projPara				= sectionViewMap.ViewFoil as BView2D;
					}

					// Only a BView2D view foil gets the caption from the resources and has its
					// data applied.
					if (projPara != null) {
						string persString		= ResourceHelper.GetString (Localization.StrID_10432);
						projPara.ViewProps.ObjectName		= persString;
						projPara.FireAppliedData (null);
					}

				}
				catch (Exception err) {

					Logging.Log (null, Localization.StrID_10527, err, LoggingType.Error);
				}
				finally {
					sectionViewMan.Enable (false);
				}


				if (sectionView != null) {

					ViewEventArgs viewEventArgs = new ViewEventArgs (sectionView);
					FireViewCreated (viewEventArgs);
				}

				if (sectionViewMap != null) {
					sectionViewMap.ShowAll();
				}
			}
		}
		catch (Exception err) {

			Logging.Log (null, Localization.StrID_10527, err, LoggingType.Error);
		}
	}

	//===================================
	// NewCustomView

	public void NewCustomView (Document doc, ViewMan viewMan, BView viewFoil, Icon icon) {

		// All three arguments are required; the view manager and foil are registered with the
		// document before the view is recreated from them, with an empty GUID and null for the
		// other identifiers.
		if (doc == null)
			throw new BaseArgumentNullException ("doc");

		if (viewMan == null)
			throw new BaseArgumentNullException ("viewMan");

		if (viewFoil == null)
			throw new BaseArgumentNullException ("viewFoil");


		doc.AddViewMan (viewMan);
		doc.AddFoil (viewFoil, true);

		try {

			IView view = Application.MDIParent.RecreateView (doc, viewMan, Guid.Empty, null, 
				viewFoil.ObjectGuid, viewFoil);

			// The foil gets a hook on the new view before its data are applied and ViewCreated is
			// raised.
			viewFoil.OnCustomViewCreation (view);

			// The icon is set only when one is given and the view's form is a Form.
			Form frm = view.ViewMap.ViewForm as Form;
			if (icon != null && frm != null) {
				frm.Icon = icon;
			}

			view.ViewMap.ViewFoil.FireAppliedData (null);

			ViewEventArgs viewEventArgs = new ViewEventArgs (view);
			FireViewCreated (viewEventArgs);
		}
		catch (Exception err) {
			// Errors during creation are logged; the view manager and foil stay added to the
			// document.
			Logging.Log (null, Localization.StrID_10511, err, LoggingType.Error);
		}
	}

	//********************************************************************
	//                          internal static

	//===================================
	// CheckDocSave

	internal static DialogResult CheckDocSave (IWin32Window owner, Document doc) {

		// Returns No for a null or unmodified document, so callers go on without a prompt. Yes
		// saves through the document manager and becomes Cancel when that save does not write; No
		// clears the modified flag so the question is not asked again for these changes.
		DialogResult res = DialogResult.No;

		if (doc == null)
			return res;

		if (doc.IsModified) {

			string caption	= doc.DocumentName;
			string message	= string.Format (ResourceHelper.GetString (Localization.StrID_10562), doc.DocumentName);

			res = MessageBox.Show (owner, message, caption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);

			if (res == DialogResult.Yes) {

				if (!Application.DocManager.SaveDocument (owner, doc, false))
					res = DialogResult.Cancel;
			}
			else if (res == DialogResult.No) {
				doc.SetModifiedFlag (false);
			}
		}

		return res;
	}

	//===================================
	// FromClosingDocument

	internal void FromClosingDocument (Document doc) {

		try {

			// The field is set while Dispose runs and cleared before the document leaves DocList;
			// the finally block also clears it when Dispose throws.
			closingDocument = doc;

			// free doc!!!
			doc.Dispose();

			closingDocument = null;

			// update gui & status bar
			Application.DocList.Remove (doc);

			// Raised after removal, so FireDocumentClosed sees the reduced count and refreshes the
			// UI once no document is left.
			DocumentEventArgs de = new DocumentEventArgs (doc);
			FireDocumentClosed (de);
		}
		finally {
			closingDocument = null;
		}
	}

	//********************************************************************
	//                             private

	// helpers ****************************
	//===================================
	// CreateDocument

	private static Document CreateDocument() {

		// Each new document goes into DocList at once, before any foil or view exists.
		Document doc = new Document();
		Application.DocList.Add (doc);

		return doc;
	}

	//===================================
	// OpenDocument

	private bool OpenDocument(string filename, IDocumentLoader loader) {

		// The loader receives two hooks by key: FireDocLoading for the cancellable check that
		// rejects an already open GUID, and FireDocDeserialized for the deserialized event.
		EventHandlerList eventHList	= new EventHandlerList();

		// for cancel event
		eventHList.AddHandler ("FireDocLoading", new DocumentCancelEventHandler (this.FireDocumentLoading));

		// for deserialization event
		eventHList.AddHandler ("FireDocDeserialized", new DocumentEventHandler (this.FireDocumentDeserialized));

		// load the document
		Document doc = loader.Load (filename, eventHList);

		// A null document without recorded exceptions returns false; with exceptions, they are
		// shown in an error box and true is returned.
		if (doc == null) {

			if (loader.BugStack.Exceptions.Count == 0) {
				return false;
			}
			else {

				MessageBox.Show (loader.BugStack.ComposeMessage (ResourceHelper.GetString (Localization.StrID_10582)),
					ResourceHelper.GetString (Localization.StrID_00071),
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return true;
			}
		}

		// Non-fatal loader errors are shown as a warning, but the document is still added and
		// opened.
		if (loader.BugStack.HasErrors) {

			DialogResult dr = MessageBox.Show (loader.BugStack.ComposeMessage (ResourceHelper.GetString (Localization.StrID_10607)),
				ResourceHelper.GetString (Localization.StrID_00071), 
				MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}

		// Unlike a new document, a loaded one joins DocList only after loading; then
		// DocumentLoaded fires and the title bar is refreshed.
		Application.DocList.Add (doc);

		DocumentEventArgs de = new DocumentEventArgs (doc);
		this.FireDocumentLoaded (de);

		Application.MDIParent.UpdateTitleBar();

		return true;
	}

	//===================================
	// CreateFoil

	private static BFoil CreateFoil (Document doc, System.Type foiltype) {
		// Uses the default foil name from the resources.
		return CreateFoil (doc, foiltype, ResourceHelper.GetString (Localization.StrID_10655));
	}

	//===================================
	// CreateFoil

	private static BFoil CreateFoil (Document doc, System.Type foiltype, string foilname) {

		// Each foil gets a new WorkingPlane with the given name. Only BFoilInternal and BFoilShell
		// are matched exactly; null or any other type yields a plain BFoil, and the shell foil is
		// built without the name.
		WorkingPlane newrefsys = new WorkingPlane (foilname);

		BFoil foil;

		if (foiltype == typeof (BFoilInternal)) {
			foil = new BFoilInternal (doc, foilname, newrefsys);
		}
		else if (foiltype == typeof (BFoilShell)) {
			foil = new BFoilShell (doc, newrefsys);
		}
		else {
			foil = new BFoil (doc, foilname, newrefsys);
		}

		return foil;
	}

	//===================================
	// SaveDocumentInternal

	private bool SaveDocumentInternal (IWin32Window owner, Document doc, bool forceSaveAs) {

		// In a demo version nothing is written and true is returned, which SaveDocument reports as
		// not saved.
		if (Application.Version.IsDemo)
			return true;

		if (doc == null)
			throw new BaseArgumentNullException ("doc");

		// success is set when the save is called off, by the user or by a DocumentWriting handler;
		// result is the outcome of CheckAndWrite. The method returns success || !result. Example:
		// a successful write leaves false and true, so false is returned.
		bool success = false;
		bool result = false;

		IORegister reg = IOManager.IORegistry[CyFileType.Document];
		IDocumentWriter writer = null;

		// A direct save with the first registered writer happens only without forceSaveAs and when
		// the current file exists on disk; every other case goes through a save dialog.
		if (!forceSaveAs) {
			if (File.Exists (doc.DocumentFileName))
				writer = reg.Writers[0] as IDocumentWriter;
		}

		if (writer == null) {

			// DocumentBeforeWriting fires before the dialog, and the proposed file name is read
			// from the event's document afterwards.
			DocumentEventArgs args = new DocumentEventArgs (doc);
			FireDocumentBeforeWriting (args);

			string filename = args.Document.DocumentFileName;
			if (Application.Settings.General.UseWindowsFileDialog) {

				// The static save dialog is built only once, but its initial folder is renewed on
				// each call from the last used path, or from the user path when that is empty.
				if (DocumentManager.saveDialog == null) {

					FileTypeDescription ioRecord = reg.LoadableFileTypes[0] as FileTypeDescription;
					DocumentManager.saveDialog = new SaveFileDialog();
					DocumentManager.saveDialog.Title				= reg.LocalizedFileTypeName;
					DocumentManager.saveDialog.Filter				= string.Format (Localization.StrID_11035, ioRecord.Description, ioRecord.DefaultExtension);
					DocumentManager.saveDialog.RestoreDirectory		= false;
				}

				DocumentManager.saveDialog.InitialDirectory = reg.DefaultPaths.LastUsedPath;
				// fall back to the user path
				if (string.IsNullOrEmpty (DocumentManager.saveDialog.InitialDirectory))
					DocumentManager.saveDialog.InitialDirectory	= reg.DefaultPaths.GetUserPath();

				// Only the file name part of the current name is proposed; the folder comes from
				// the initial directory.
				if (!string.IsNullOrEmpty (filename))
					DocumentManager.saveDialog.FileName			= Path.GetFileName (filename);

				if (DocumentManager.saveDialog.ShowDialog() == DialogResult.OK) {

					writer = reg.Writers[0] as IDocumentWriter;

					DocumentCancelEventArgs args2 = new DocumentCancelEventArgs (doc, null);
					FireDocumentWriting (args2);
					// A handler's cancel counts as called off, so no error box appears and
					// SaveDocument returns false.
					if (args2.Cancel)
						success = true;
					else {

						if (writer != null) {

							// PrepareForSave runs only for Save As; the direct save path does not
							// call it.
							if (forceSaveAs) {
								doc.PrepareForSave();
							}

							result = CheckAndWrite (writer, doc, DocumentManager.saveDialog.FileName);
							if (result)
								Application.MDIParent.UpdateTitleBar();
						}
					}

					// The last used path is updated from the chosen file even when the write was
					// cancelled or failed.
					if (reg != null) {
						reg.DefaultPaths.LastUsedPath = Path.GetDirectoryName (DocumentManager.saveDialog.FileName);
					}
				}
				else {
					success = true;
				}
			}
			else {
				// The application's dialog offers every registered writer with the current name
				// proposed, and the writer and file the user chose are used.
				CySaveFileDialog dlg = new CySaveFileDialog (CyFileType.Document, reg.Writers, filename);

				if (dlg.ShowDialog (owner) == DialogResult.OK) {

					DocumentCancelEventArgs args2 = new DocumentCancelEventArgs (doc, null);
					FireDocumentWriting (args2);
					if (args2.Cancel)
						success = true;
					else {

						writer = dlg.ChosenWriter as IDocumentWriter;
						if (writer != null) {

							if (forceSaveAs) {
								doc.PrepareForSave();
							}

							result = CheckAndWrite (writer, doc, dlg.ChosenFile);
							if (result)
								Application.MDIParent.UpdateTitleBar();
						}
					}
				}
				else {
					success = true;
				}
			}
		}
		else {

			DocumentCancelEventArgs args = new DocumentCancelEventArgs (doc, null);
			FireDocumentWriting (args);
			if (args.Cancel)
				success = true;
			else {

				result = CheckAndWrite (writer, doc, doc.DocumentFileName);
			}
		}

		// Errors are reported only when the save was not called off. A missing writer gives an
		// error box, and an aborted write with exceptions gives an error box. Any other writer
		// errors give a warning, even when the file was written.
		if (!success) {
			
			if (writer == null) {

				// show error msg box
				MessageBox.Show (owner, ResourceHelper.GetString (Localization.StrID_10678),
					ResourceHelper.GetString (Localization.StrID_00071), 
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			else if (writer.BugStack.HasErrors) {

				if (writer.BugStack.ProcessAborted) {

					if (writer.BugStack.Exceptions.Count > 0) {

						DialogResult dr2 = MessageBox.Show (writer.BugStack.ComposeMessage (ResourceHelper.GetString (Localization.StrID_10678)),
							ResourceHelper.GetString (Localization.StrID_00071),
							MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
				}
				else {

					DialogResult dr2 = MessageBox.Show (writer.BugStack.ComposeMessage (ResourceHelper.GetString (Localization.StrID_10713)),
						ResourceHelper.GetString (Localization.StrID_00071), 
						MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
		}

		// Only a written file clears the modified flag and raises DocumentWritten.
		if (result) {
			doc.SetModifiedFlag (false);

			DocumentEventArgs de = new DocumentEventArgs (doc);
			FireDocumentWritten (de);
		}

		return success || !result;
	}

	//===================================
	// CheckAndWrite

	private static bool CheckAndWrite (IDocumentWriter writer, Document doc, string filename) {

		string backupFile = null;

		// An existing target is first moved to a backup with the configured backup extension, and
		// any older backup is deleted. Example: plan.ext becomes plan plus the backup extension,
		// in the same folder.
		if (File.Exists (filename)) {

			backupFile = Path.ChangeExtension (filename, CyConfig.DefaultBackupExtension);

			File.Delete (backupFile);
			File.Move (filename, backupFile);
		}

		// The backup restores the old file when the writer reports failure, and also when it
		// reports success but leaves a zero-length file, which is then treated as failure. After a
		// good write, the backup stays beside the file.
		bool result = writer.Write (doc, filename, true);

		if (backupFile != null) {

			if (result) {
				FileInfo info = new FileInfo (filename);

				if (info.Length == 0) {
					File.Delete (filename);
					File.Move (backupFile, filename);

					DialogResult dr = MessageBox.Show (ResourceHelper.GetString (Localization.StrID_10748),
						ResourceHelper.GetString (Localization.StrID_00071), 
						MessageBoxButtons.OK, MessageBoxIcon.Error);
					result = false;
				}
			}
			else {
				File.Delete (filename);

				File.Move (backupFile, filename);

				DialogResult dr = MessageBox.Show (ResourceHelper.GetString (Localization.StrID_10765),
					ResourceHelper.GetString (Localization.StrID_00071), 
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		// Without an earlier file there is no backup, so a failed write is returned here without
		// any restore or message.
		return result;
	}



	// static variables *******************

	internal static readonly List<ProjectStartCategorie> projCreationCategories = new List<ProjectStartCategorie>();

	// variables **************************

	internal Brivelin.PrilaZo.IO.PreviewInfo projPreviewInfo = null;
	/// <summary>
	/// The file dialogs are static and shared by all instances, so their settings persist between
	/// calls; projCreationCategories is shared in the same way and read by NewDocument.
	/// </summary>
	private static OpenFileDialog openDialog = null;
	private static SaveFileDialog saveDialog = null;

	/// <summary>
	/// The document currently being closed, queried through IsClosingDocument; null at other times.
	/// </summary>
	private Document closingDocument = null;
}

} // namespace
