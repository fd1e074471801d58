/*
 * Routes each toolbar and menu click of the main MDI window to an action. HandleToolClick finds
 * the active child as an IView and takes its document, then passes the tool key to
 * ExecuteToolCommand. That method is one long chain of key comparisons covering file, edit, view,
 * settings, guide, measure, text, selection and 3D rendering commands. When it returns false, a
 * fixed series of fallback handlers is tried in order. Group keys show their sub-tools through
 * ShowSubTools, which records them in mShownSubTools, then use FindCheckedSubToolKey to pick the
 * checked one and dispatch again. The shared field mParentKey carries the last chosen guide or
 * measure family from a family click to the sub-tool handlers that run later.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Licensing;
using Brivelin.CyCore.Measurement;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing.CustomHatches;
using Brivelin.PrilaZo;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinToolbars;
namespace Brivelin.CyApp
{

	public partial class MDIParent : Form, IMDIParent
	{

		/// <summary>
		/// Entry point for every toolbar or menu click. When HandleFunctionNotAvailable handles the click, nothing else
		/// runs, including the L and M bookkeeping calls below.
		/// </summary>
		private void HandleToolClick(ToolBase tool, MouseButtons button){
		    // HandleFunctionNotAvailable is checked before the active child is looked up, so a
		    // click it takes never touches the view, the document or mParentKey.
		    if(HandleFunctionNotAvailable(tool, button)){
		        return;
		    }
		    // The as-cast gives null when no MDI child is active or when the active child does not
		    // implement IView. In that case document is also null, and the handlers below test one
		    // or the other before using them.
		    IView view = ActiveMdiChild as IView;
		    Brivelin.CyCore.Document document = (view != null) ? view.Document : null;
		    // This call runs for every click that passed the availability check, before the key is
		    // known to be handled. It runs for unknown keys as well as known ones.
		    L(tool, button);
		    // A false result means the key matched no branch of ExecuteToolCommand. Known keys
		    // return true even when their action was skipped, so this block runs only for keys the
		    // dispatcher does not know.
		    if(!ExecuteToolCommand(tool.Key, tool, button, view, document)){
		        // An early return from any fallback handler also skips the final M(tool, button)
		        // call. Only a key handled by ExecuteToolCommand or by button_ToolValueChanged gets it.
		        if(ex(tool, button)){
		            return;
		        }
		        // For any tool that is not a StateButtonTool the cast yields null, and that null
		        // is passed on unchanged.
		        if(L(tool as StateButtonTool)){
		            return;
		        }
		        if(M(tool)){
		            return;
		        }
		        if(ew(tool, button)){
		            return;
		        }
		        if(fa(tool)){
		            return;
		        }
		        // This is reached only after every earlier fallback returned false. Its result is
		        // not examined, so control always continues to the M call below after it.
		        button_ToolValueChanged(tool, button);
		    }
		    M(tool, button);
		}

		/// <summary>
		/// Maps a tool key to its action. A known key always returns true, even when nothing
		/// happens because the button is wrong or no view is open. That keeps such clicks away from
		/// the fallback handlers in HandleToolClick. Group keys re-enter this method with the key of their
		/// checked sub-tool, keeping the original tool and button. Leaf keys never recurse, so the
		/// chain ends after one or two hops.
		/// </summary>
		private bool ExecuteToolCommand(string command, ToolBase tool, MouseButtons button, IView view, Brivelin.CyCore.Document document){
		    // These keys are taken without any action so that the fallback chain in HandleToolClick never sees
		    // them.
		    if(command == A.MR.L(9215) || command == A.MR.L(7643) || command == A.MR.L(9327) || command == A.MR.L(9388) || command == A.MR.L(9445) || command == A.MR.L(9479) || command == A.MR.L(7732) || command == A.MR.L(9604) || command == A.MR.L(9685) || command == A.MR.L(9804) || command == A.MR.L(7879) || command == A.MR.L(6296)){
		        return true;
		    }
		    // The file commands below act only on a left click. Any other button still returns
		    // true, so the key counts as handled and never reaches the fallbacks.
		    if(command == A.MR.L(6048)){
		        if(button == MouseButtons.Left){
		            NewDocument();
		        }
		        return true;
		    }
		    if(command == A.MR.L(6039)){
		        if(button == MouseButtons.Left){
		            OpenDocument();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9242)){
		        if(button == MouseButtons.Left){
		            SaveDocument(false);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9251)){
		        if(button == MouseButtons.Left){
		            OnSaveAllDocuments();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9262)){
		        if(button == MouseButtons.Left){
		            SaveDocument(true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9275)){
		        if(button == MouseButtons.Left){
		            OnCloseDocument();
		        }
		        return true;
		    }
		    if(command == A.MR.L(6055)){
		        // Unlike the file commands there is no button test, so a right click opens the
		        // licensing dialog too. Exit, the hatch manager and the config reset below behave
		        // the same way.
		        new LicensingDialog().ShowDialog(this);
		        return true;
		    }
		    if(command == A.MR.L(9290)){
		        // The document dialog needs an active view. view.Document is used here, which is
		        // the same object as the local document, because both come from the same view.
		        if(view != null && button == MouseButtons.Left){
		            view.Document.ShowDialog(this);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9352)){
		        if(view != null && button == MouseButtons.Left){
		            // The view may have no ViewMap. In that case the print request is dropped
		            // without any message.
		            IViewMap viewMap = view.ViewMap;
		            if(viewMap != null){
		                viewMap.Print();
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(9363)){
		        // Print setup needs an active view as well as mPrintDocument, although the view
		        // itself is not passed on. With no child window open, the click does nothing.
		        if(view != null && button == MouseButtons.Left && mPrintDocument != null){
		            mPrintDocument.ShowPrintDialog();
		        }
		        return true;
		    }
		    if(command == A.MR.L(6074)){
		        Close();
		        return true;
		    }
		    if(command == A.MR.L(6102)){
		        // The recent-files list is handled without a button test. The selected item's Key
		        // is used as the path handed to the document manager, and a null or empty key is
		        // ignored. A ListTool with no selection also does nothing.
		        ListTool listTool = tool as ListTool;
		        if(listTool != null){
		            ListToolItem selectedItem = listTool.SelectedItem;
		            if(selectedItem != null){
		                string path = selectedItem.Key;
		                if(path != null && path.Length > 0){
		                    Brivelin.CyCore.Application.DocManager.OpenDocument(path);
		                }
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(6278)){
		        if(view != null && button == MouseButtons.Left){
		            // Undo and redo go through the active document's DocUndoManager, so each open
		            // document keeps its own history.
		            view.Document.DocUndoManager.Undo();
		        }
		        return true;
		    }
		    if(command == A.MR.L(6287)){
		        if(view != null && button == MouseButtons.Left){
		            view.Document.DocUndoManager.Redo();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9405)){
		        if(view != null && button == MouseButtons.Left){
		            // Cut and copy act on the document's current selection alone. Paste below also
		            // receives the view, so the view is passed into the document call.
		            view.Document.CutSelection();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9412)){
		        if(view != null && button == MouseButtons.Left){
		            view.Document.CopySelection();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9421)){
		        if(view != null && button == MouseButtons.Left){
		            view.Document.Paste(view);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9432)){
		        // Delete is suppressed in three situations: an owned ToolOptionsWindow holds
		        // focus, a docked pane control holds focus, or the active child is a CyBaseChild.
		        // Example: while a docked pane's text box has focus, a delete click deletes no
		        // drawing objects, yet still returns true and is not sent to the fallbacks.
		        bool optionsWindowFocused = false;
		        foreach(Form form in OwnedForms){
		            if(form is ToolOptionsWindow && form.ContainsFocus){
		                optionsWindowFocused = true;
		                break;
		            }
		        }
		        bool dockedPaneFocused = false;
		        // Only the panes of the first dock area are examined. A focused control in any
		        // other dock area does not block the delete.
		        DockAreaPane dockArea = mDockManager.DockAreas[0];
		        if(dockArea != null){
		            foreach(DockableControlPane pane in dockArea.Panes){
		                if(pane != null && pane.Control != null && pane.Control.ContainsFocus){
		                    dockedPaneFocused = true;
		                    break;
		                }
		            }
		        }
		        bool baseChildActive = ActiveMdiChild is CyBaseChild;
		        // The non-short-circuit | evaluates all three flags. They are plain booleans
		        // computed above, so the result is the same as with ||. Deletion also needs a view
		        // and a left click.
		        if(!(optionsWindowFocused | dockedPaneFocused | baseChildActive) && view != null && button == MouseButtons.Left){
		            view.Document.DeleteSelectedObjects();
		        }
		        return true;
		    }
		    if(command == A.MR.L(6083)){
		        StateButtonTool stateButton = tool as StateButtonTool;
		        if(stateButton != null && button == MouseButtons.Left){
		            // Visibility is copied from the button's Checked value instead of being
		            // flipped. This keeps the status bar and the button in step even if they had
		            // drifted apart.
		            mStatusBar.Visible = stateButton.Checked;
		        }
		        return true;
		    }
		    if(command == A.MR.L(9462)){
		        StateButtonTool stateButton = tool as StateButtonTool;
		        if(stateButton != null && button == MouseButtons.Left){
		            // Only records the checked state. Other code reads mToolTipEnabled.
		            mToolTipEnabled = stateButton.Checked;
		        }
		        return true;
		    }
		    if(command == A.MR.L(9496)){
		        if(button == MouseButtons.Left && view != null && document != null){
		            // Nothing is zoomed here. The method only builds the rectangle-zoom tool on
		            // the view's active foil and pushes it onto the document's ToolStack, so the
		            // zoom itself happens later.
		            ToolRectZoom zoomTool = new ToolRectZoom(document, view.ActiveFoil, (string)null, (Brivelin.CyCore.Cursors.Cursor)null, Tool.ExclusiveMode.Nestable, 2, ToolRectangle.RectType.TwoPoints);
		            document.ToolStack.Push(zoomTool, true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9513)){
		        // Zoom in, zoom out and zoom all need a view whose ViewMap implements IViewMapGeo.
		        // For any other map type, or with no view, the key is swallowed with no effect.
		        IViewMapGeo viewMapGeo = (view != null) ? view.ViewMap as IViewMapGeo : null;
		        if(viewMapGeo != null && button == MouseButtons.Left){
		            viewMapGeo.ZoomIn();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9526)){
		        IViewMapGeo viewMapGeo = (view != null) ? view.ViewMap as IViewMapGeo : null;
		        if(viewMapGeo != null && button == MouseButtons.Left){
		            viewMapGeo.ZoomOut();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9541)){
		        IViewMapGeo viewMapGeo = (view != null) ? view.ViewMap as IViewMapGeo : null;
		        if(viewMapGeo != null && button == MouseButtons.Left){
		            viewMapGeo.ZoomAll();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9556)){
		        // Redraw has no button test. It invalidates every view of the document and passes
		        // the application's active view map along. With no document it does nothing.
		        if(document != null){
		            document.UpdateAllViews(ViewUpdateReason.InvalidateView, Brivelin.CyCore.Application.ActiveViewMap);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6119)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Application.Settings.ShowDialog(this, (DialogCreateFlags)6);
		            // UpdateSettingsTools refreshes the UI after the settings dialog closes, because the dialog may
		            // have changed settings the toolbar mirrors.
		            UpdateSettingsTools();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9579)){
		        if(button == MouseButtons.Left){
		            // Unlike the general settings dialog above, no UpdateSettingsTools call
		            // follows this display-settings dialog.
		            Brivelin.CyCore.Application.VisuSettings.ShowDialog(this, (DialogCreateFlags)6);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9623)){
		        new CustomHatchManagerDlg().ShowDialog(this);
		        return true;
		    }
		    if(command == A.MR.L(6239)){
		        GlobalConfig.ResetUserConfig();
		        return true;
		    }
		    if(command == A.MR.L(5954)){
		        if(button == MouseButtons.Left){
		            // Left click flips Grid.Enabled and raises AppliedToObject, so listeners of
		            // the settings object see the change. It then copies the new value onto the
		            // view-control toolbar button. Example: with the grid on, one click turns it
		            // off and unchecks the button.
		            Brivelin.CyCore.Application.Settings.Grid.Enabled = !Brivelin.CyCore.Application.Settings.Grid.Enabled;
		            Brivelin.CyCore.Application.Settings.Grid.InvokeEvent(DialogDataEventType.AppliedToObject, Brivelin.CyCore.Application.Settings, null);
		            StateButtonTool gridButton = mViewControlToolbar.Tools[A.MR.L(5954)] as StateButtonTool;
		            if(gridButton != null){
		                gridButton.Checked = Brivelin.CyCore.Application.Settings.Grid.Enabled;
		            }
		        }
		        else if(button == MouseButtons.Right){
		            // A right click opens the settings dialog with an extra argument of 1 instead
		            // of toggling. Snap below passes 3. Both refresh the toolbar afterwards
		            // through UpdateSettingsTools.
		            Brivelin.CyCore.Application.Settings.ShowDialog(this, (DialogCreateFlags)6, 1);
		            UpdateSettingsTools();
		        }
		        return true;
		    }
		    if(command == A.MR.L(5963)){
		        if(button == MouseButtons.Left){
		            // Unlike grid, line width and guides, the snap toggle raises no
		            // AppliedToObject event. Only the toolbar button is synchronised with the new
		            // value.
		            Brivelin.CyCore.Application.Settings.Snap.Enabled = !Brivelin.CyCore.Application.Settings.Snap.Enabled;
		            StateButtonTool snapButton = mViewControlToolbar.Tools[A.MR.L(5963)] as StateButtonTool;
		            if(snapButton != null){
		                snapButton.Checked = Brivelin.CyCore.Application.Settings.Snap.Enabled;
		            }
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Application.Settings.ShowDialog(this, (DialogCreateFlags)6, 3);
		            UpdateSettingsTools();
		        }
		        return true;
		    }
		    if(command == A.MR.L(5972)){
		        if(button == MouseButtons.Left){
		            // Line-width display is toggled on the Common settings, and the event is
		            // raised with Common as the object. There is no right-click branch, so a right
		            // click here only returns true.
		            Brivelin.CyCore.Application.Settings.Common.ShowLineWidth = !Brivelin.CyCore.Application.Settings.Common.ShowLineWidth;
		            Brivelin.CyCore.Application.Settings.Common.InvokeEvent(DialogDataEventType.AppliedToObject, Brivelin.CyCore.Application.Settings.Common, null);
		            StateButtonTool lineWidthButton = mViewControlToolbar.Tools[A.MR.L(5972)] as StateButtonTool;
		            if(lineWidthButton != null){
		                lineWidthButton.Checked = Brivelin.CyCore.Application.Settings.Common.ShowLineWidth;
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(5999)){
		        if(button == MouseButtons.Left){
		            // Guides display uses the same toggle, event and button-sync pattern as line
		            // width, also with no right-click branch.
		            Brivelin.CyCore.Application.Settings.Common.ShowGuides = !Brivelin.CyCore.Application.Settings.Common.ShowGuides;
		            Brivelin.CyCore.Application.Settings.Common.InvokeEvent(DialogDataEventType.AppliedToObject, Brivelin.CyCore.Application.Settings.Common, null);
		            StateButtonTool guidesButton = mViewControlToolbar.Tools[A.MR.L(5999)] as StateButtonTool;
		            if(guidesButton != null){
		                guidesButton.Checked = Brivelin.CyCore.Application.Settings.Common.ShowGuides;
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(9654)){
		        if(button == MouseButtons.Left){
		            IView activeView = Brivelin.CyCore.Application.ActiveView;
		        }
		        return true;
		    }
		    if(command == A.MR.L(9706)){
		        if(button == MouseButtons.Left){
		            OnNew2d();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9725)){
		        if(button == MouseButtons.Left){
		            OnNew3d();
		        }
		        return true;
		    }
		    if(command == A.MR.L(9744)){
		        if(button == MouseButtons.Left){
		            // A left click first shows the straight-section sub-tool. The section tool
		            // starts only if that sub-tool is enabled in mMainToolbar, so a disabled
		            // sub-tool turns the click into a show-only action.
		            ShowSubTools(A.MR.L(9773));
		            if(mMainToolbar.Tools[A.MR.L(9773)].SharedProps.Enabled){
		                Brivelin.CyCore.Sections.Sections.StartStraightSectionTool(ActiveMdiChild as IView);
		            }
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Sections.Sections.ShowSectionDialog(this);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9773)){
		        if(button == MouseButtons.Left){
		            // The sub-tool starts the section tool directly, without the enabled test its
		            // group applies. Both keys open the section dialog on a right click.
		            Brivelin.CyCore.Sections.Sections.StartStraightSectionTool(ActiveMdiChild as IView);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Sections.Sections.ShowSectionDialog(this);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9835)){
		        if(button == MouseButtons.Left){
		            OnNew3dFullscreen();
		        }
		        return true;
		    }
		    if(command == A.MR.L(6020)){
		        StateButtonTool stateButton = tool as StateButtonTool;
		        if(button == MouseButtons.Left && stateButton != null){
		            // Tab mode is switched to the button's Checked value, so the button's state
		            // decides the mode.
		            BeginTabMode(stateButton.Checked);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9878)){
		        if(button == MouseButtons.Left){
		            // The four window-layout commands map one-to-one onto the MdiLayout values and
		            // act only on a left click.
		            LayoutMdi(MdiLayout.ArrangeIcons);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9921)){
		        if(button == MouseButtons.Left){
		            LayoutMdi(MdiLayout.Cascade);
		        }
		        return true;
		    }
		    if(command == A.MR.L(9954)){
		        if(button == MouseButtons.Left){
		            LayoutMdi(MdiLayout.TileHorizontal);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10001)){
		        if(button == MouseButtons.Left){
		            LayoutMdi(MdiLayout.TileVertical);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6142)){
		        if(button == MouseButtons.Left){
		            // All three help commands open GlobalConfig.HelpFilePath and differ only in
		            // the HelpNavigator used. The search entry passes an empty search string.
		            System.Windows.Forms.Help.ShowHelp(this, GlobalConfig.HelpFilePath, HelpNavigator.TableOfContents);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6165)){
		        if(button == MouseButtons.Left){
		            System.Windows.Forms.Help.ShowHelp(this, GlobalConfig.HelpFilePath, HelpNavigator.Index);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6184)){
		        if(button == MouseButtons.Left){
		            System.Windows.Forms.Help.ShowHelp(this, GlobalConfig.HelpFilePath, HelpNavigator.Find, "");
		        }
		        return true;
		    }
		    if(command == A.MR.L(6201)){
		        if(button == MouseButtons.Left){
		            new AboutBoxData().ShowDialog(this, DialogCreateFlags.None);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10044)){
		        if(button == MouseButtons.Left){
		            // F() runs first. Then the first main-toolbar tool carrying the sub-tool key
		            // is made visible, enabled, recorded in mShownSubTools and checked, and the
		            // loop stops. Unlike ShowSubTools, this also enables and checks the tool.
		            F();
		            foreach(ToolBase subTool in mMainToolbar.Tools){
		                if(subTool.Key == A.MR.L(7451)){
		                    subTool.InstanceProps.Visible = DefaultableBoolean.True;
		                    subTool.SharedProps.Enabled = true;
		                    mShownSubTools.Add(subTool);
		                    ((StateButtonTool)subTool).Checked = true;
		                    break;
		                }
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(7451)){
		        if(button == MouseButtons.Left){
		            DL();
		        }
		        return true;
		    }
		    if(command == A.MR.L(10057)){
		        if(button == MouseButtons.Left){
		            // Example: the group shows both measuring sub-tools. If the second one is
		            // checked in mShownSubTools, the recursive call reaches its branch and runs
		            // OnMeasuringHow2Click(view). If neither is checked, nothing runs and true is
		            // returned.
		            string[] keys = { A.MR.L(10076), A.MR.L(10111) };
		            ShowSubTools(keys);
		            string next = FindCheckedSubToolKey(mShownSubTools, keys);
		            if(next != null){
		                // The recursive call keeps the group's tool and button. Leaf handlers use
		                // only the button, the view and mParentKey.
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        else if(button == MouseButtons.Right){
		            // Each right click creates a new Measuring instance, so no state is shared
		            // between clicks through this object.
		            new Brivelin.CyCore.Measuring.Measuring().OnMeasuringRightClick(view);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10076)){
		        if(button == MouseButtons.Left){
		            new Brivelin.CyCore.Measuring.Measuring().OnMeasuringHow1Click(view);
		        }
		        else if(button == MouseButtons.Right){
		            new Brivelin.CyCore.Measuring.Measuring().OnMeasuringHow1RightClick(view);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10111)){
		        if(button == MouseButtons.Left){
		            new Brivelin.CyCore.Measuring.Measuring().OnMeasuringHow2Click(view);
		        }
		        else if(button == MouseButtons.Right){
		            new Brivelin.CyCore.Measuring.Measuring().OnMeasuringHow2RightClick(view);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10148)){
		        PopupMenuTool guidesMenu = tool as PopupMenuTool;
		        if(guidesMenu != null){
		            string next = null;
		            // The menu's items are walked in order and unchecked or non-state items are
		            // skipped. On a left click the loop stops at the first checked item that is
		            // one of the six guide families. On a right click it does not stop, so every
		            // checked item gets its own OnGuidesRightClick call.
		            foreach(ToolBase item in guidesMenu.Tools){
		                StateButtonTool stateButton = item as StateButtonTool;
		                if(stateButton == null || !stateButton.Checked){
		                    continue;
		                }
		                if(button == MouseButtons.Left){
		                    if(item.Key == A.MR.L(10161) || item.Key == A.MR.L(10180) || item.Key == A.MR.L(10353) || item.Key == A.MR.L(10399) || item.Key == A.MR.L(10608) || item.Key == A.MR.L(10732)){
		                        next = item.Key;
		                        break;
		                    }
		                }
		                else if(button == MouseButtons.Right){
		                    Brivelin.CyCore.Guides.Guides.OnGuidesRightClick(view, item.Key);
		                }
		            }
		            // next stays null after a right click and also when no family is checked, so
		            // those cases end with true and no further dispatch.
		            if(next != null){
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(10161) || command == A.MR.L(10180)){
		        // mParentKey records which guide family was chosen last. Both families share the same
		        // eight sub-tools, and those sub-tools pass mParentKey on so the guides code knows which
		        // family applies. It is set before the button test, so a right click updates it
		        // too.
		        mParentKey = command;
		        if(button == MouseButtons.Left){
		            // Example: with the third key checked in mShownSubTools, a left click here re-dispatches
		            // to that key, which calls OnGuideHow3Click(view, mParentKey).
		            string[] keys = { A.MR.L(10201), A.MR.L(10220), A.MR.L(10239), A.MR.L(10258), A.MR.L(10277), A.MR.L(10296), A.MR.L(10315), A.MR.L(10334) };
		            // ShowSubTools records the shown tools before FindCheckedSubToolKey scans
		            // mShownSubTools. A sub-tool shown for the first time is therefore already
		            // visible to the search.
		            ShowSubTools(keys);
		            string next = FindCheckedSubToolKey(mShownSubTools, keys);
		            if(next != null){
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(10201)){
		        if(button == MouseButtons.Left){
		            // mParentKey is whatever the last family click stored. If no family was clicked yet,
		            // it holds its initial value.
		            Brivelin.CyCore.Guides.Guides.OnGuideHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            // A right click passes the sub-tool's own key and mParentKey to one shared
		            // handler. Every guide sub-tool below follows this same pattern and differs
		            // only in which left-click method it calls.
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10201), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10220)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideHow2Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10220), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10239)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideHow3Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10239), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10258)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideHow4Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10258), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10277)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideHow5Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10277), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10296)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideHow6Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10296), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10315)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideHow7Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10315), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10334)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideHow8Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10334), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10353)){
		        // The rectangle family has a single sub-tool and no checked-tool search. Its key
		        // is stored in mParentKey for both buttons, then a left click shows that sub-tool,
		        // if the toolbar has it, and starts the first rectangle guide directly.
		        mParentKey = command;
		        if(button == MouseButtons.Left){
		            ToolBase rectTool = mMainToolbar.Tools[A.MR.L(10372)];
		            if(rectTool != null){
		                rectTool.InstanceProps.Visible = DefaultableBoolean.True;
		                mShownSubTools.Add(rectTool);
		            }
		            Brivelin.CyCore.Guides.Guides.OnGuideRectHow1Click(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10372)){
		        if(button == MouseButtons.Left){
		            // The sub-tool makes the same left-click call as its family, so clicking
		            // either button starts the same guide with the same mParentKey.
		            Brivelin.CyCore.Guides.Guides.OnGuideRectHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10372), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10399)){
		        // Sets mParentKey for the circle sub-tools in the same way as the other guide families.
		        mParentKey = command;
		        if(button == MouseButtons.Left){
		            // Six circle sub-tools. If several are checked, the one that comes first in
		            // mShownSubTools wins.
		            string[] keys = { A.MR.L(10422), A.MR.L(10453), A.MR.L(10484), A.MR.L(10515), A.MR.L(10546), A.MR.L(10577) };
		            ShowSubTools(keys);
		            string next = FindCheckedSubToolKey(mShownSubTools, keys);
		            if(next != null){
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(10422)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideCircleHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10422), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10453)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideCircleHow2Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10453), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10484)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideCircleHow3Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10484), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10515)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideCircleHow4Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10515), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10546)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideCircleHow5Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10546), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10577)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideCircleHow6Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10577), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10608)){
		        // Sets mParentKey for the ellipse sub-tools.
		        mParentKey = command;
		        if(button == MouseButtons.Left){
		            // Three ellipse sub-tools, selected by the same checked-tool search as the
		            // other guide families.
		            string[] keys = { A.MR.L(10633), A.MR.L(10666), A.MR.L(10699) };
		            ShowSubTools(keys);
		            string next = FindCheckedSubToolKey(mShownSubTools, keys);
		            if(next != null){
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(10633)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideEllipseHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10633), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10666)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideEllipseHow2Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10666), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10699)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideEllipseHow3Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10699), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10732)){
		        // Sets mParentKey for the twelve 3D guide sub-tools.
		        mParentKey = command;
		        if(button == MouseButtons.Left){
		            // Twelve 3D guide sub-tools. The list order does not decide the winner; the
		            // order of mShownSubTools does.
		            string[] keys = { A.MR.L(10755), A.MR.L(10778), A.MR.L(10801), A.MR.L(10824), A.MR.L(10847), A.MR.L(10870), A.MR.L(10893), A.MR.L(10916), A.MR.L(10939), A.MR.L(10962), A.MR.L(10987), A.MR.L(11012) };
		            ShowSubTools(keys);
		            string next = FindCheckedSubToolKey(mShownSubTools, keys);
		            if(next != null){
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(10755)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10755), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10778)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow2Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10778), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10801)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow3Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10801), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10824)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow4Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10824), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10847)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow5Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10847), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10870)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow6Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10870), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10893)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow7Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10893), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10916)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow8Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10916), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10939)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow9Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10939), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10962)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow10Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10962), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(10987)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow11Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(10987), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11012)){
		        if(button == MouseButtons.Left){
		            Brivelin.CyCore.Guides.Guides.OnGuideGuide3DHow12Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Brivelin.CyCore.Guides.Guides.OnGuidesHowRightClick(view, A.MR.L(11012), mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11037)){
		        PopupMenuTool measuresMenu = tool as PopupMenuTool;
		        if(measuresMenu != null){
		            // Here the search runs over the popup's own Tools rather than mShownSubTools,
		            // and there is no button test. The first checked family in menu order is
		            // re-dispatched with the original button. Example: a right click with the
		            // second family checked reaches that family's right-click branch, which calls
		            // OnMeasureRightClick(view, key).
		            string next = FindCheckedSubToolKey(measuresMenu.Tools, A.MR.L(11060), A.MR.L(11095), A.MR.L(11128), A.MR.L(11165), A.MR.L(11202));
		            if(next != null){
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(11060)){
		        if(button == MouseButtons.Left){
		            // mParentKey is set only on a left click. A right click on a family leaves the
		            // previous context in place.
		            mParentKey = A.MR.L(11060);
		            string[] keys = { A.MR.L(11245), A.MR.L(11288), A.MR.L(11331) };
		            ShowSubTools(keys);
		            string next = FindCheckedSubToolKey(mShownSubTools, keys);
		            if(next != null){
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        else if(button == MouseButtons.Right){
		            // The right-click handler receives the family key explicitly rather than
		            // mParentKey, so the last stored context has no effect here.
		            Measures.OnMeasureRightClick(view, A.MR.L(11060));
		        }
		        return true;
		    }
		    if(command == A.MR.L(11095)){
		        if(button == MouseButtons.Left){
		            mParentKey = A.MR.L(11095);
		            string[] keys = { A.MR.L(11374), A.MR.L(11415), A.MR.L(11456) };
		            ShowSubTools(keys);
		            string next = FindCheckedSubToolKey(mShownSubTools, keys);
		            if(next != null){
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureRightClick(view, A.MR.L(11095));
		        }
		        return true;
		    }
		    if(command == A.MR.L(11128)){
		        if(button == MouseButtons.Left){
		            // The single sub-tool is looked up by key. If the toolbar lacks it, the
		            // measurement still starts; only the showing step is skipped.
		            ToolBase measureTool = mMainToolbar.Tools[A.MR.L(11497)];
		            if(measureTool != null){
		                measureTool.InstanceProps.Visible = DefaultableBoolean.True;
		                mShownSubTools.Add(measureTool);
		            }
		            // mParentKey is set to a key of its own, not the family key. The matching sub-tool
		            // below sets the same value, so both paths give the measure code the same
		            // context.
		            mParentKey = A.MR.L(12034);
		            Measures.OnMeasureHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureRightClick(view, A.MR.L(11128));
		        }
		        return true;
		    }
		    if(command == A.MR.L(11165)){
		        if(button == MouseButtons.Left){
		            ToolBase measureTool = mMainToolbar.Tools[A.MR.L(11542)];
		            if(measureTool != null){
		                measureTool.InstanceProps.Visible = DefaultableBoolean.True;
		                mShownSubTools.Add(measureTool);
		            }
		            mParentKey = A.MR.L(12071);
		            Measures.OnMeasureHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureRightClick(view, A.MR.L(11165));
		        }
		        return true;
		    }
		    if(command == A.MR.L(11202)){
		        if(button == MouseButtons.Left){
		            // Same pattern as the first two families, with two sub-tools.
		            mParentKey = A.MR.L(11202);
		            string[] keys = { A.MR.L(11587), A.MR.L(11638) };
		            ShowSubTools(keys);
		            string next = FindCheckedSubToolKey(mShownSubTools, keys);
		            if(next != null){
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureRightClick(view, A.MR.L(11202));
		        }
		        return true;
		    }
		    if(command == A.MR.L(11245)){
		        // Falls back to the parent family only when mParentKey is empty. A non-empty mParentKey left by
		        // any earlier family click, including a guide family, is used as it is.
		        if(mParentKey == string.Empty){
		            mParentKey = A.MR.L(11060);
		        }
		        if(button == MouseButtons.Left){
		            Measures.OnMeasureHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureHow1RightClick(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11288)){
		        // Same empty-string fallback as the previous sub-tool. Because the fallback is
		        // stored in the field, later clicks keep using that family until another family
		        // click replaces it.
		        if(mParentKey == string.Empty){
		            mParentKey = A.MR.L(11060);
		        }
		        if(button == MouseButtons.Left){
		            Measures.OnMeasureHow2Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureHow2RightClick(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11331)){
		        if(mParentKey == string.Empty){
		            mParentKey = A.MR.L(11060);
		        }
		        if(button == MouseButtons.Left){
		            Measures.OnMeasureHow3Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureHow3RightClick(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11374)){
		        if(mParentKey == string.Empty){
		            // These three sub-tools fall back to the second measure family instead of the
		            // first. Example: with mParentKey empty, a right click here stores that
		            // family's key and calls OnMeasureHow1RightClick with it.
		            mParentKey = A.MR.L(11095);
		        }
		        if(button == MouseButtons.Left){
		            Measures.OnMeasureHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureHow1RightClick(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11415)){
		        if(mParentKey == string.Empty){
		            mParentKey = A.MR.L(11095);
		        }
		        if(button == MouseButtons.Left){
		            Measures.OnMeasureHow2Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureHow2RightClick(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11456)){
		        if(mParentKey == string.Empty){
		            mParentKey = A.MR.L(11095);
		        }
		        if(button == MouseButtons.Left){
		            Measures.OnMeasureHow3Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureHow3RightClick(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11497)){
		        // These two sub-tools overwrite mParentKey before the button test, so a right
		        // click also resets the context. The family branches above set it only on a left
		        // click.
		        mParentKey = A.MR.L(12034);
		        if(button == MouseButtons.Left){
		            Measures.OnMeasureHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureHow1RightClick(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11542)){
		        mParentKey = A.MR.L(12071);
		        if(button == MouseButtons.Left){
		            Measures.OnMeasureHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureHow1RightClick(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11587)){
		        if(mParentKey == string.Empty){
		            // The last two sub-tools fall back to the fifth measure family when no context
		            // has been stored.
		            mParentKey = A.MR.L(11202);
		        }
		        if(button == MouseButtons.Left){
		            Measures.OnMeasureHow1Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureHow1RightClick(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11638)){
		        if(mParentKey == string.Empty){
		            mParentKey = A.MR.L(11202);
		        }
		        if(button == MouseButtons.Left){
		            Measures.OnMeasureHow2Click(view, mParentKey);
		        }
		        else if(button == MouseButtons.Right){
		            Measures.OnMeasureHow2RightClick(view, mParentKey);
		        }
		        return true;
		    }
		    if(command == A.MR.L(8782)){
		        PopupMenuTool textMenu = tool as PopupMenuTool;
		        if(textMenu != null){
		            // Two text families are searched in the popup's order. The chosen one is
		            // dispatched for any button, but both text branches act only on a left click,
		            // so a right click ends with no action.
		            string next = FindCheckedSubToolKey(textMenu.Tools, A.MR.L(11689), A.MR.L(11723));
		            if(next != null){
		                return ExecuteToolCommand(next, tool, button, view, document);
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(11689)){
		        if(button == MouseButtons.Left){
		            // The family shows its single sub-tool, when the toolbar has it, and starts
		            // the text tool at once. The sub-tool repeats the same start call.
		            ToolBase textTool = mMainToolbar.Tools[A.MR.L(11706)];
		            if(textTool != null){
		                textTool.InstanceProps.Visible = DefaultableBoolean.True;
		                mShownSubTools.Add(textTool);
		            }
		            TextTool.OnTextHow1Click(view);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11706)){
		        if(button == MouseButtons.Left){
		            TextTool.OnTextHow1Click(view);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11723)){
		        if(button == MouseButtons.Left){
		            // The label family follows the same show-then-start pattern as the text
		            // family, using the label-line tool.
		            ToolBase labelTool = mMainToolbar.Tools[A.MR.L(11750)];
		            if(labelTool != null){
		                labelTool.InstanceProps.Visible = DefaultableBoolean.True;
		                mShownSubTools.Add(labelTool);
		            }
		            TextLabelTool.OnTextLabelHowLineClick(view);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11750)){
		        if(button == MouseButtons.Left){
		            TextLabelTool.OnTextLabelHowLineClick(view);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6705)){
		        // Only document is tested before the call. Since document comes from view, a
		        // non-null document also means view is non-null. The selection commands down to
		        // the assign-properties key all need a left click and a document.
		        if(button == MouseButtons.Left && document != null){
		            document.cmdMoveSelection(view, false);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6732)){
		        if(button == MouseButtons.Left && document != null){
		            document.cmdMoveSelection(view, true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(7421)){
		        if(button == MouseButtons.Left && document != null){
		            // Mirroring passes an axis character and a flag. The two keys differ only in
		            // 'x' or 'y'.
		            document.cmdMirrowSelection(view, 'x', true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(7436)){
		        if(button == MouseButtons.Left && document != null){
		            document.cmdMirrowSelection(view, 'y', true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6769)){
		        if(button == MouseButtons.Left && document != null){
		            // The rotate keys come in pairs that differ only in their boolean argument:
		            // first in the view plane, then about the X, Y and Z axes.
		            document.cmdRotateSelectionInViewPlane(view, false);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6818)){
		        if(button == MouseButtons.Left && document != null){
		            document.cmdRotateSelectionInViewPlane(view, true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6877)){
		        if(button == MouseButtons.Left && document != null){
		            document.cmdRotateSelection(view, Brivelin.CyMath.Util.AxisType.X, false);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6918)){
		        if(button == MouseButtons.Left && document != null){
		            document.cmdRotateSelection(view, Brivelin.CyMath.Util.AxisType.X, true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(6969)){
		        if(button == MouseButtons.Left && document != null){
		            document.cmdRotateSelection(view, Brivelin.CyMath.Util.AxisType.Y, false);
		        }
		        return true;
		    }
		    if(command == A.MR.L(7010)){
		        if(button == MouseButtons.Left && document != null){
		            document.cmdRotateSelection(view, Brivelin.CyMath.Util.AxisType.Y, true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(7061)){
		        if(button == MouseButtons.Left && document != null){
		            document.cmdRotateSelection(view, Brivelin.CyMath.Util.AxisType.Z, false);
		        }
		        return true;
		    }
		    if(command == A.MR.L(7102)){
		        if(button == MouseButtons.Left && document != null){
		            document.cmdRotateSelection(view, Brivelin.CyMath.Util.AxisType.Z, true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(7153)){
		        if(button == MouseButtons.Left && document != null){
		            // Each object is removed from the view manager before its DrawingPriority
		            // changes and inserted again afterwards, so the manager holds it under the new
		            // value. Top sets 20, bottom sets 0, and the next two keys step by one.
		            // Example: priority 5 becomes 6 or 4. No bound is applied to the stepped
		            // values, so lowering 0 gives -1.
		            BaseObjectCollList selected = document.SelectedObjects;
		            if(selected != null && selected.Count > 0){
		                foreach(IBaseObject selectedObject in selected){
		                    document.ViewManRemove(selectedObject as BaseObject, true);
		                    selectedObject.DrawingPriority = 20;
		                    document.ViewManInsert(selectedObject as BaseObject, true);
		                }
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(7190)){
		        if(button == MouseButtons.Left && document != null){
		            BaseObjectCollList selected = document.SelectedObjects;
		            if(selected != null && selected.Count > 0){
		                foreach(IBaseObject selectedObject in selected){
		                    document.ViewManRemove(selectedObject as BaseObject, true);
		                    selectedObject.DrawingPriority = 0;
		                    document.ViewManInsert(selectedObject as BaseObject, true);
		                }
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(7227)){
		        if(button == MouseButtons.Left && document != null){
		            BaseObjectCollList selected = document.SelectedObjects;
		            if(selected != null && selected.Count > 0){
		                foreach(IBaseObject selectedObject in selected){
		                    document.ViewManRemove(selectedObject as BaseObject, true);
		                    selectedObject.DrawingPriority = selectedObject.DrawingPriority + 1;
		                    document.ViewManInsert(selectedObject as BaseObject, true);
		                }
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(7262)){
		        if(button == MouseButtons.Left && document != null){
		            BaseObjectCollList selected = document.SelectedObjects;
		            if(selected != null && selected.Count > 0){
		                foreach(IBaseObject selectedObject in selected){
		                    document.ViewManRemove(selectedObject as BaseObject, true);
		                    selectedObject.DrawingPriority = selectedObject.DrawingPriority - 1;
		                    document.ViewManInsert(selectedObject as BaseObject, true);
		                }
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(7388)){
		        if(button == MouseButtons.Left && document != null){
		            BaseObjectCollList selected = document.SelectedObjects;
		            if(selected != null && selected.Count > 0){
		                // This delete path runs only when the selection is non-empty. The earlier
		                // delete key calls DeleteSelectedObjects without that count test.
		                document.DeleteSelectedObjects();
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(7301)){
		        if(button == MouseButtons.Left && document != null){
		            // Grouping and ungrouping receive the view along with the document's current
		            // selection.
		            document.GroupSelectedObjects(view);
		        }
		        return true;
		    }
		    if(command == A.MR.L(7326)){
		        if(button == MouseButtons.Left && document != null){
		            document.UngroupSelectedObjects(view);
		        }
		        return true;
		    }
		    if(command == A.MR.L(7355)){
		        if(button == MouseButtons.Left && document != null && document.SelectedObjects != null && document.SelectedObjects.Count > 0){
		            // Only the first selected object is passed on, even when several are selected.
		            Brivelin.CyCore.Editing.AssignProperties.AssignProperties.AssignObjectProperties(document.SelectedObjects[0]);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5610)){
		        // The 3D commands read ActiveMdiChild directly instead of the view local and need
		        // a View3D whose ViewMap is a ViewMap3D. Otherwise they return true with no
		        // effect.
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            viewMap3D.DisplayMode = Brivelin.MeltaBex.Public.DisplayMode.Wire;
		            // After the mode changes, the clicked item's small image is copied onto its
		            // popup menu. This is done only on success, so the menu shows the mode last
		            // applied.
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5627)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            viewMap3D.DisplayMode = Brivelin.MeltaBex.Public.DisplayMode.Inklined;
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5652)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            viewMap3D.DisplayMode = Brivelin.MeltaBex.Public.DisplayMode.Transparent;
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5685)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            viewMap3D.DisplayMode = Brivelin.MeltaBex.Public.DisplayMode.HiddenLine;
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5702)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            viewMap3D.DisplayMode = Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured;
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5731)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        StateButtonTool stateButton = tool as StateButtonTool;
		        if(viewMap3D != null && button == MouseButtons.Left && stateButton != null){
		            // Orthographic projection follows the button's Checked value rather than
		            // toggling.
		            viewMap3D.IsOrtho = stateButton.Checked;
		        }
		        return true;
		    }
		    if(command == A.MR.L(5750)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D == null){
		            return true;
		        }
		        if(button == MouseButtons.Left){
		            StateButtonTool stateButton = tool as StateButtonTool;
		            if(stateButton != null){
		                // Left click switches the internal lights to the button's state. A right
		                // click opens the sun-and-moon settings of the view foil and applies them
		                // to the map only when the dialog returns OK.
		                viewMap3D.InternalLightsOn = stateButton.Checked;
		            }
		        }
		        else if(button == MouseButtons.Right){
		            BView3D bview3D = viewMap3D.ViewFoil as BView3D;
		            if(bview3D != null){
		                SunAndMoonData sunAndMoon = bview3D.SunAndMoonProps;
		                if(sunAndMoon != null && sunAndMoon.ShowDialog() == DialogResult.OK){
		                    sunAndMoon.ApplyToViewMap(viewMap3D);
		                }
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(5852)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            // The background-mode keys follow the same pattern as the display modes: set
		            // the mode on the 3D map, then copy the item's image onto its menu.
		            viewMap3D.BackgroundMode = Brivelin.MeltaBex.Public.BackgroundMode.SingleColor;
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5867)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            viewMap3D.BackgroundMode = Brivelin.MeltaBex.Public.BackgroundMode.GradientColors;
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5890)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            viewMap3D.BackgroundMode = Brivelin.MeltaBex.Public.BackgroundMode.ImageStretch;
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5917)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            viewMap3D.BackgroundMode = Brivelin.MeltaBex.Public.BackgroundMode.Sky;
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5808)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            viewMap3D.BackgroundMode = Brivelin.MeltaBex.Public.BackgroundMode.None;
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5827)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D != null && button == MouseButtons.Left){
		            viewMap3D.BackgroundMode = Brivelin.MeltaBex.Public.BackgroundMode.ImageEnvMap;
		            CopyImageToOwningMenu(tool);
		        }
		        return true;
		    }
		    if(command == A.MR.L(5587) || command == A.MR.L(5779)){
		        if(button == MouseButtons.Left){
		            PopupMenuTool popupMenu = tool as PopupMenuTool;
		            if(popupMenu != null){
		                // For these two popup keys a left click opens the popup explicitly. A
		                // right click edits the view foil's visualisation settings and applies
		                // them to the 3D map only on OK.
		                popupMenu.ShowPopup();
		            }
		        }
		        else if(button == MouseButtons.Right){
		            View3D view3D = ActiveMdiChild as View3D;
		            if(view3D != null){
		                BView3D bview3D = view3D.ViewMap.ViewFoil as BView3D;
		                if(bview3D != null){
		                    ViewSettings visuProps = bview3D.VisuProps;
		                    if(visuProps != null && visuProps.ShowDialog() == DialogResult.OK){
		                        visuProps.ApplyToViewMap(view3D.ViewMap as ViewMap3D);
		                    }
		                }
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(11783)){
		        if(button == MouseButtons.Right){
		            // A right click is re-dispatched to the viewpoint key with the same button, so
		            // it runs that key's right-click branch. Example: right click here, then the
		            // ViewPointsHandler dialog opens, then UpdateDocumentUI runs if it returns OK.
		            // A left click does nothing.
		            return ExecuteToolCommand(A.MR.L(11883), tool, button, view, document);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11812)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D == null){
		            return true;
		        }
		        if(button == MouseButtons.Left){
		            // Left click starts raytracing. A right click opens the raytrace settings, and
		            // the dialog's result is not examined.
		            viewMap3D.Raytrace();
		        }
		        else if(button == MouseButtons.Right){
		            BView3D bview3D = viewMap3D.ViewFoil as BView3D;
		            if(bview3D != null){
		                RaytraceSettings raytraceProps = bview3D.RaytraceProps;
		                if(raytraceProps != null){
		                    raytraceProps.ShowDialog();
		                }
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(11829)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D == null){
		            return true;
		        }
		        if(button == MouseButtons.Left){
		            // Walkthrough uses the same left-run, right-settings split as raytracing.
		            viewMap3D.Walkthrough();
		        }
		        else if(button == MouseButtons.Right){
		            BView3D bview3D = viewMap3D.ViewFoil as BView3D;
		            if(bview3D != null){
		                WalkthroughSettings walkthroughProps = bview3D.WalkthroughProps;
		                if(walkthroughProps != null){
		                    walkthroughProps.ShowDialog();
		                }
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(11860)){
		        View3D view3D = ActiveMdiChild as View3D;
		        // A 3D child always returns here, even when its map is not a ViewMap3D. The 2D
		        // bitmap export below is reached only when the active child is not a View3D.
		        if(view3D != null){
		            ViewMap3D viewMap3D = view3D.ViewMap as ViewMap3D;
		            if(viewMap3D != null && button == MouseButtons.Left){
		                new RenderHandler(viewMap3D.View.Document).ShowDialog(this, (DialogCreateFlags)630);
		            }
		            return true;
		        }
		        View2D view2D = ActiveMdiChild as View2D;
		        if(view2D != null && button == MouseButtons.Left){
		            new SaveBitmapHandler(view2D).ShowDialog(this, (DialogCreateFlags)630);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11883)){
		        View3D view3D = ActiveMdiChild as View3D;
		        ViewMap3D viewMap3D = (view3D != null) ? view3D.ViewMap as ViewMap3D : null;
		        if(viewMap3D == null){
		            return true;
		        }
		        if(button == MouseButtons.Left){
		            // Left click extracts the current viewpoint and edits it. A right click
		            // manages the document's stored viewpoints. Either way the document UI is
		            // refreshed only on OK.
		            BViewPoint viewPoint = viewMap3D.ExtractViewPoint();
		            if(viewPoint != null && viewPoint.ShowDialog(this) == DialogResult.OK){
		                UpdateDocumentUI();
		            }
		        }
		        else if(button == MouseButtons.Right){
		            if(new ViewPointsHandler(view3D.Document).ShowDialog() == DialogResult.OK){
		                UpdateDocumentUI();
		            }
		        }
		        return true;
		    }
		    if(command == A.MR.L(11920)){
		        View3D view3D = ActiveMdiChild as View3D;
		        if(view3D != null && view3D.ViewMap is ViewMap3D && button == MouseButtons.Left){
		            // Replace-material and edit-material tools are pushed onto the document's
		            // ToolStack with a resource string. The two replace keys differ only in the
		            // final boolean passed to ToolReplaceMaterial.
		            Tool materialTool = new ToolReplaceMaterial(view3D.Document, view3D.ActiveFoil, ResourceHelper.GetString(A.MR.L(12108)), (Brivelin.CyCore.Cursors.Cursor)null, Tool.ExclusiveMode.Nestable, false);
		            view3D.Document.ToolStack.Push(materialTool, true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11951)){
		        View3D view3D = ActiveMdiChild as View3D;
		        if(view3D != null && view3D.ViewMap is ViewMap3D && button == MouseButtons.Left){
		            Tool materialTool = new ToolReplaceMaterial(view3D.Document, view3D.ActiveFoil, ResourceHelper.GetString(A.MR.L(12145)), (Brivelin.CyCore.Cursors.Cursor)null, Tool.ExclusiveMode.Nestable, true);
		            view3D.Document.ToolStack.Push(materialTool, true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(11980)){
		        View3D view3D = ActiveMdiChild as View3D;
		        if(view3D != null && view3D.ViewMap is ViewMap3D && button == MouseButtons.Left){
		            Tool materialTool = new ToolEditMaterial(view3D.Document, view3D.ActiveFoil, ResourceHelper.GetString(A.MR.L(12180)), (Brivelin.CyCore.Cursors.Cursor)null, Tool.ExclusiveMode.Nestable);
		            view3D.Document.ToolStack.Push(materialTool, true);
		        }
		        return true;
		    }
		    if(command == A.MR.L(12005)){
		        // The POV tool needs a graphic view as well as a document. It is pushed onto
		        // view.Document's stack, which is the same object as document.
		        if(button == MouseButtons.Left && view != null && view.IsGraphicView && document != null){
		            Tool povTool = new ToolPOV(document, view.ActiveFoil, ResourceHelper.GetString(A.MR.L(12211)), (Brivelin.CyCore.Cursors.Cursor)null, Tool.ExclusiveMode.Nestable);
		            view.Document.ToolStack.Push(povTool, true);
		        }
		        return true;
		    }
		    // Reached only by a key that matched no branch. false sends HandleToolClick into its
		    // fallback chain.
		    return false;
		}

		/// <summary>
		/// Shows every tool in mMainToolbar whose key is among the given keys and adds it to mShownSubTools. Tools are
		/// visited in mMainToolbar order, and keys with no match are skipped.
		/// </summary>
		private void ShowSubTools(params string[] keys){
		    foreach(ToolBase subTool in mMainToolbar.Tools){
		        // Array.IndexOf compares strings by value. Add is called with no check for a tool
		        // already recorded, so a tool is recorded again on each group click.
		        if(Array.IndexOf(keys, subTool.Key) >= 0){
		            subTool.InstanceProps.Visible = DefaultableBoolean.True;
		            mShownSubTools.Add(subTool);
		        }
		    }
		}

		/// <summary>
		/// Returns the key of the first item, in the collection's order, that is a checked
		/// StateButtonTool whose key is among keys. Other objects are skipped, and null is returned
		/// when none fits. Example: items A (unchecked), B (checked), C (checked) with keys {A, C}
		/// return C. The key filter keeps a checked tool from another group in mShownSubTools from
		/// being chosen.
		/// </summary>
		private static string FindCheckedSubToolKey(IEnumerable items, params string[] keys){
		    foreach(object item in items){
		        StateButtonTool stateButton = item as StateButtonTool;
		        if(stateButton != null && stateButton.Checked && Array.IndexOf(keys, stateButton.Key) >= 0){
		            return stateButton.Key;
		        }
		    }
		    return null;
		}

		/// <summary>
		/// This acts only when the tool sits inside a menu. The menu's small image is then set to
		/// the clicked item's image; otherwise nothing changes.
		/// </summary>
		private static void CopyImageToOwningMenu(ToolBase tool){
		    if(tool.OwnerIsMenu && tool.OwningMenu != null){
		        tool.OwningMenu.SharedProps.AppearancesSmall.Appearance.Image = tool.SharedProps.AppearancesSmall.Appearance.Image;
		    }
		}
	}

}
