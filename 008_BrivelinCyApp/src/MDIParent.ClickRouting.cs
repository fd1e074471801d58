/*
 * Saves the main window's layout to configuration and routes toolbar clicks to plug-in handlers.
 * WriteConfig rewrites the MDI parent's config category from live state: plug-in list items, each
 * toolbar's placement, twenty recently used material slots, the tabbed MDI flag and the MRU paths.
 * button_ToolValueChanged reads the clicked tool's key as a Guid and searches mCategoriesById and
 * up to three nested levels of ToolsData to decide which plug-in handler to call through
 * CallPlugInToolsHandler. Left clicks also make tools visible and record them in mShownPlugInTools
 * or mShownSubTools. A later category click hides everything recorded in mShownPlugInTools.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinEditors; 
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinTabbedMdi;
using CyUtil = Brivelin.PrilaZo;

namespace Brivelin.CyApp
{
    public partial class MDIParent : Form, Brivelin.CyCore.IMDIParent
    {
        #region Privae Methods

        /// <summary>
        /// Saves the current layout under the MDIParentPath category. Each value goes into an
        /// option inside a numbered subcategory, so the order of tools and toolbars at save time
        /// sets the numbering.
        /// </summary>
        void WriteConfig()
        {
            // The same lookup form, with true as the second argument, is used for every category
            // and option below. If this top-level lookup yields null, nothing at all is written,
            // not even the MRU paths.
            CyUtil.Configuration.CyConfigCategory mdi = CyUtil.GlobalConfig.Categories[MDIParentPath, true];
            if (mdi == null) return;
            // Only the options directly under this category are cleared. Nested categories from an
            // earlier save are not touched by this call.
            mdi.Options.Clear();
            
            CyUtil.Configuration.CyConfigOption co;

            //Plugin Button Status
            var ltPlugIn = MainToolbarsManager.Tools[A.MR.L(6102)] as ListTool;
            if (ltPlugIn != null && ltPlugIn.ListToolItems != null && ltPlugIn.ListToolItems.Count>0)
            {
                // The counter is appended to the path prefix, so the first item goes under
                // prefix+0 and the second under prefix+1. A null category skips the increment, so
                // the next item reuses that index.
                int i = 0;
                foreach (ListToolItem lt in ltPlugIn.ListToolItems)
                {
                    string path = A.MR.L(8758) + i;
                    var cat = mdi.Categories[path, true];
                    if (cat == null) continue;

                    // Each option is assigned only when the lookup returns it and its current
                    // value is non-null. The option name used for the key here is also used for
                    // toolbar keys below.
                    co = cat.Options[A.MR.L(8775), true];
                    if (co!=null && co.Value!=null) co.Value = lt.Key;

                    co = cat.Options[A.MR.L(8782), true];
                    if (co != null && co.Value != null) co.Value = lt.Text;

                    i++;
                }
            }

            //ToolBar Status
            {
                // The braces give this counter its own scope, separate from the plug-in loop's
                // counter.
                int i = 0;
                foreach (UltraToolbar toolbar in MainToolbarsManager.Toolbars)
                {
                    string path = A.MR.L(8791) + i;
                    var cat = mdi.Categories[path, true];
                    if (cat == null) continue;

                    co = cat.Options[A.MR.L(8775), true];
                    if (co != null && co.Value != null) co.Value = toolbar.Key;
                    co = cat.Options[A.MR.L(8831), true];
                    // The docked position is stored as its integer value, so reading it back needs
                    // a cast to the enum.
                    if (co != null && co.Value != null) co.Value = (int)toolbar.DockedPosition;
                    co = cat.Options[A.MR.L(8860), true];
                    if (co != null && co.Value != null) co.Value = toolbar.DockedColumn;
                    co = cat.Options[A.MR.L(8885), true];
                    if (co != null && co.Value != null) co.Value = toolbar.DockedRow;
                    co = cat.Options[A.MR.L(8904), true];
                    if (co != null && co.Value != null) co.Value = toolbar.FloatingLocation;
                    co = cat.Options[A.MR.L(8937), true];
                    if (co != null && co.Value != null) co.Value = toolbar.FloatingSize;

                    i++;
                }
            }


            //Recent Used Mat
            {
                string path = A.MR.L(8962);
                var cat = mdi.Categories[path, true];
                if (cat != null)
                {
                    // Exactly twenty slots are always written, whatever the list length. With
                    // three used materials, slots 0 to 2 get their name and count, and slots 3 to
                    // 19 get an empty name and a count of 0. Entries past index 19 are not saved.
                    for (int i = 0; i < 20; i++ )
                    {
                        string name = "";
                        int cnt = 0;
                        if (i < Brivelin.CyCore.Application.Settings.Common.UsedMaterials.Count)
                        {
                            var used = Brivelin.CyCore.Application.Settings.Common.UsedMaterials[i];
                            name = used.MatName;
                            cnt = used.CntUsed;
                        }

                        string matPath = A.MR.L(8989) + i;
                        var matCat = cat.Categories[matPath, true];
                        if (matCat != null)
                        {
                            co = matCat.Options[A.MR.L(9008), true];
                            if (co != null && co.Value != null) co.Value = name;
                            co = matCat.Options[A.MR.L(9017), true];
                            if (co != null && co.Value != null) co.Value = cnt;
                        }
                    }
                }
            }

            //MDI View DragDrop Enabled
            co = mdi.Options[A.MR.L(9028), true];
            // Unlike the options above, this one is assigned whenever the option is found,
            // whatever its current value is.
            if (co != null) co.Value = mTabbedMdiManager.Enabled;

            //Write Recent Used Path
            CyUtil.IO.IOManager.WriteMRUPaths(mdi);
        }

        /// <summary>
        /// Handles a tool activation. The tool's key is treated as a Guid for every lookup, even
        /// when it names a tool rather than a category. Right clicks only reach right-click
        /// handlers or ChangePlugInSubCategoryTools. Any other button runs the left-click routing
        /// further down.
        /// </summary>
        void button_ToolValueChanged(ToolBase tool, MouseButtons btn)
        {
            if (tool == null) return;

            var bar = tool.Owner as UltraToolbar;
            // Null when there is no active child or it does not implement IView. It is passed to
            // the handlers either way.
            var catView = ActiveMdiChild as Brivelin.CyCore.IView;
            Guid catID;
            
            // If the key does not parse as a Guid, the message is shown and nothing else runs.
            // Both catch blocks react the same way.
            try { catID = new Guid(tool.Key); }
            catch (FormatException ex) {
                DialogResult rt = MessageBox.Show(ex.Message);
                return; 
            }
            catch (Exception ex) {
                DialogResult rt = MessageBox.Show(ex.Message);
                return; 
            }

            // Filled by the searches below: the owning category, the top-level tool, the
            // second-level tool and the third-level tool that was clicked.
            Brivelin.CyCore.PlugIn.CategoryToolsData catToolsData = null;
            Brivelin.CyCore.PlugIn.ToolsData toolsData = null;
            Brivelin.CyCore.PlugIn.ToolsData subToolsData = null;
            Brivelin.CyCore.PlugIn.ToolsData clickedData = null;

            // The right-click branch always ends at its return, whether or not a match was found.
            if (btn == MouseButtons.Right)
            {
                //Plug-In을 통해 Resgister된 ToolsBars에서 CatID의 CategoryToolsData를 얻는다.
                catToolsData = mCategoriesById[catID] as Brivelin.CyCore.PlugIn.CategoryToolsData;
                // A direct hit means a category tool was right-clicked. Only its right-click
                // handler is called, with no tool data.
                if(catToolsData != null)
                {
                    //Plug-In을 통해 Resgister된 Category Tool의 우클릭 EventHandler 호출함
                    if (catToolsData.CategoryToolRightClickHandler != null) CallPlugInToolsHandler(catToolsData.CategoryToolRightClickHandler, catView, Guid.Empty, catToolsData, null);
                } 
                else if(bar != null)
                {
                    // For this toolbar the id names a top-level category tool. Every category is
                    // scanned until one holds a tool with that id.
                    if(bar.Key == A.MR.L(9061))
                    {
                        //Plug-In을 통해 Resgister된 ToolsBars에서 CatID의 CategoryToolsData를 모른다.
                        //ToolsBars에 Category와 Catetory에 Property CategoryTools Check
                        foreach (DictionaryEntry deToolBars in mCategoriesById)
                        {
                            catToolsData = deToolBars.Value as Brivelin.CyCore.PlugIn.CategoryToolsData;
                            if (catToolsData == null) continue;
                            if (catToolsData.CategoryTools == null) continue;

                            //Tool을 가지는 CategoryTool이 있는지를 확인
                            toolsData = catToolsData.CategoryTools[catID];
                            if (toolsData == null) continue;
                            // For a push button, a right-click handler takes precedence. Without
                            // one, ChangePlugInSubCategoryTools is called. Either way the method
                            // ends.
                            if (toolsData.ToolType == Brivelin.CyCore.PlugIn.ToolsData.TypeOfTool.PushButton || toolsData.ToolType == Brivelin.CyCore.PlugIn.ToolsData.TypeOfTool.PushButton)
                            {
                                //우클릭 EventHandler를 가짐.
                                if (toolsData.ToolRightClickHandler != null)
                                {
                                    //Plug-In을 통해 Resgister된 Tool 또는 Sub Tool 우클릭 EventHandler 호출
                                    CallPlugInToolsHandler(toolsData.ToolRightClickHandler, catView, Guid.Empty, catToolsData, toolsData);
                                    return;
                                }
                                ChangePlugInSubCategoryTools(toolsData, catToolsData);
                                return;
                            }

                            // For a popup button, the checked state button in its menu picks the
                            // sub tool. The first checked item with matching sub data decides the
                            // outcome.
                            if (toolsData.ToolType == Brivelin.CyCore.PlugIn.ToolsData.TypeOfTool.PopupButton)
                            {
                                var pmTool = tool as PopupMenuTool;
                                if (pmTool == null) return;

                                foreach (ToolBase item in pmTool.Tools)
                                {
                                    var stb = item as StateButtonTool;
                                    if (stb == null) continue;
                                    if (!stb.Checked) continue;

                                    Guid checkedID;
                                    try { checkedID = new Guid(stb.Key); }
                                    catch (Exception ex)
                                    {
                                        // A checked item whose key is not a Guid is logged and
                                        // ends the whole method, not just this item.
                                        CyUtil.Logging.Log(this, A.MR.L(9070), ex.Message, CyUtil.LoggingType.Error);
                                        return;
                                    }

                                    // A missing sub-tool list or entry moves on to the next
                                    // checked item.
                                    subToolsData = toolsData.SubOrHowTools != null ? toolsData.SubOrHowTools[checkedID] : null;
                                    if (subToolsData == null) continue;

                                    if (subToolsData.ToolRightClickHandler != null)
                                    {
                                        CallPlugInToolsHandler(subToolsData.ToolRightClickHandler, catView, Guid.Empty, catToolsData, subToolsData);
                                        return;
                                    }
                                    ChangePlugInSubCategoryTools(subToolsData, catToolsData);
                                    return;
                                }
                            }
                        }
                    }
                    else if(bar.Key == A.MR.L(9105))
                    {
                        //Category 툴이 우클릭되었다.

                        //Plug-In을 통해 Resgister된 ToolsBars에서 CatID의 CategoryToolsData를 모른다.
                        //ToolsBars에 Category와 Catetory에 Property CategoryTools Check
                        foreach (DictionaryEntry deToolBars in mCategoriesById)
                        {
                            // For this toolbar the id names a second- or third-level tool, so
                            // every category's tools and their children are scanned.
                            catToolsData = deToolBars.Value as Brivelin.CyCore.PlugIn.CategoryToolsData;
                            if (catToolsData == null) continue;
                            if (catToolsData.CategoryTools == null) continue;

                            //Tool을 가지는 CategoryTool이 있는지를 확인
                            foreach (CyCore.PlugIn.ToolsData data in catToolsData.CategoryTools)
                            {
                                //Tool Foreach 실행
                                if (data == null) continue;
                                if (data.SubOrHowTools == null) continue;

                                foreach (Brivelin.CyCore.PlugIn.ToolsData chData in data.SubOrHowTools)
                                {
                                    if (chData == null) continue;
                                    // For a second-level match, the handler receives the parent's
                                    // id as its Guid argument and the matched tool's data.
                                    if(chData.ToolID == catID)
                                    {
                                        //우클릭 EventHandler를 가짐.
                                        if (chData.ToolRightClickHandler != null)
                                        {
                                            //Plug-In을 통해 Resgister된 Tool 또는 Sub Tool 우클릭 EventHandler 호출
                                            CallPlugInToolsHandler(chData.ToolRightClickHandler, catView, data.ToolID, catToolsData, chData);
                                            return;
                                        }
                                        ChangePlugInSubCategoryTools(chData, catToolsData);
                                        return;
                                    }
                                    else if (chData.SubOrHowTools != null)
                                    {
                                        // For a third-level match, the handler gets the middle
                                        // tool's id and data, not the matched tool's.
                                        // ChangePlugInSubCategoryTools does get the matched tool's
                                        // data.
                                        foreach (Brivelin.CyCore.PlugIn.ToolsData pData in chData.SubOrHowTools)
                                        {
                                            //Tool Foreach 실행
                                            if (pData == null) continue;
                                            if (pData.ToolID != catID) continue;

                                            //우클릭 EventHandler를 가짐.
                                            if (pData.ToolRightClickHandler != null)
                                            {
                                                //Plug-In을 통해 Resgister된 Tool 또는 Sub Tool 우클릭 EventHandler 호출
                                                CallPlugInToolsHandler(pData.ToolRightClickHandler, catView, chData.ToolID, catToolsData, chData);
                                                return;
                                            }
                                            ChangePlugInSubCategoryTools(pData, catToolsData);
                                            return;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                // Right clicks stop here even when nothing matched.
                return;
            }

            //Plug-In을 통해 Resgister된 ToolsBars에서 CatID의 CategoryToolsData를 얻는다.
            catToolsData = mCategoriesById[catID] as Brivelin.CyCore.PlugIn.CategoryToolsData;
            // The key is a category id. The tools shown for the previous category are hidden, then
            // this category's tools are shown.
            if (catToolsData != null)
            {
                //Sub Tool Show-Hide
                foreach (object item in mShownPlugInTools)
                {
                    // Anything in the list that is not a ToolBase is skipped. Only this list is
                    // cleared here; mShownSubTools is left as is.
                    var tb = item as ToolBase;
                    if (tb != null) tb.InstanceProps.Visible = DefaultableBoolean.False;
                }
                mShownPlugInTools.Clear();

                //Plug-In을 통해 Resgister된 Category의 CategoryTool를 foreach하며
                if (catToolsData.CategoryTools != null)
                foreach (Brivelin.CyCore.PlugIn.ToolsData td in catToolsData.CategoryTools)
                {
                    // Tools are found by the Guid text that ToolString produces, so tool keys on
                    // this toolbar are expected in that form. Ids with no matching tool are
                    // skipped.
                    var mainTool = mCategoryToolsToolbar.Tools[td.ToolID.ToString()];
                    if (mainTool == null) continue;

                    mainTool.InstanceProps.Visible = DefaultableBoolean.True;
                    mainTool.SharedProps.Enabled = true;
                    
                    // Recorded so the next category click can hide it again.
                    mShownPlugInTools.Add(mainTool);
                }

                //Plug-In을 통해 Resgister된 Category의 Category Tool Click EventHandler를 호출
                if (catToolsData.CategoryToolClickHandler != null) CallPlugInToolsHandler(catToolsData.CategoryToolClickHandler, catView, Guid.Empty, catToolsData, null);

                // Called after the category's click handler has run.
                SetSelectionMode(false);
                return;
            }

            //ViewMenu Click
            //Plug-In을 통해 Resgister된 ToolsBars에서 CatID의 CategoryToolsData를 모른다.
            //ToolsBars에 Category와 Catetory에 Subproperty(Tool) Check
            foreach (DictionaryEntry deToolBars in mCategoriesById)
            {
                // Three-level search. A top-level match sets only toolsData. A second-level match
                // sets toolsData to the parent and subToolsData to the match. A third-level match
                // sets toolsData to the top tool, subToolsData to the middle tool and clickedData
                // to the match. The first match found ends the search.
                catToolsData = deToolBars.Value as Brivelin.CyCore.PlugIn.CategoryToolsData;
                if (catToolsData == null) continue;
                if (catToolsData.CategoryTools == null) continue;

                //Tool을 가지는 CategoryTool이 있는지를 확인
                toolsData = catToolsData.CategoryTools[catID];
                // A top-level hit leaves subToolsData and clickedData null, which later selects
                // the last branch.
                if (toolsData != null) break;

                //Tool2을 가지는 CategoryTool이 있는지를 확인
                foreach (Brivelin.CyCore.PlugIn.ToolsData td in catToolsData.CategoryTools)
                {
                    if (td.SubOrHowTools == null) continue;

                    subToolsData = td.SubOrHowTools[catID];
                    if (subToolsData != null)
                    {
                        toolsData = td;
                        break;
                    }

                    //Tool3을 가지는 CategoryTool이 있는지를 확인
                    foreach (Brivelin.CyCore.PlugIn.ToolsData td1 in td.SubOrHowTools)
                    {
                        if (td1.SubOrHowTools == null) continue;

                        clickedData = td1.SubOrHowTools[catID];
                        if (clickedData == null) continue;
                        toolsData = td;
                        subToolsData = td1;
                        break;
                    }
                    // Leaves the top-level loop after a third-level hit. The check after it then
                    // also leaves the category loop, because subToolsData is set for both deeper
                    // levels.
                    if (toolsData != null && subToolsData != null && clickedData != null) break;
                }
                if (subToolsData != null) break;
            }

            // Third-level hit. Only the clicked tool's own handler is called, and it receives the
            // middle tool's data, not its own.
            if (clickedData != null)
            {
                if (clickedData.ToolClickHandler != null)
                {
                    Guid mainToolID = Guid.Empty;
                    if (toolsData != null)
                    {
                        // The Guid argument is the key of the checked state button in the top
                        // tool's popup menu. It stays Guid.Empty if that tool is not a popup or
                        // nothing is checked.
                        var pmTool = mCategoryToolsToolbar.Tools[toolsData.ToolID.ToString()] as PopupMenuTool;
                        if (pmTool != null)
                        {
                            foreach (ToolBase item in pmTool.Tools)
                            {
                                if (item is StateButtonTool)
                                {
                                    if ((item as StateButtonTool).Checked)
                                    {
                                        mainToolID = new Guid(item.Key);
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    else if (subToolsData != null)
                    {
                        mainToolID = subToolsData.ToolID;
                    }

                    CallPlugInToolsHandler(clickedData.ToolClickHandler, catView, mainToolID, catToolsData, subToolsData);
                }
                // Returns even when the clicked tool has no handler.
                return;
            }

            // Second-level hit. Each child of the matched tool is shown on the main toolbar and
            // recorded. Checked state-button children get their handlers called, and then the
            // matched tool's own handler runs.
            if (subToolsData != null)
            {
                if (subToolsData.SubOrHowTools != null)
                {
                    foreach (Brivelin.CyCore.PlugIn.ToolsData tData in subToolsData.SubOrHowTools)
                    {
                        if (tData == null) continue;

                        var tdt = mMainToolbar.Tools[tData.ToolID.ToString()];
                        if(tdt != null)
                        {
                            tdt.InstanceProps.Visible = DefaultableBoolean.True;
                            tdt.SharedProps.Enabled = true;
                            mShownSubTools.Add(tdt);
                        }

                        // A child with no toolbar tool, or one that is not a state button, is
                        // shown at most and gets no handler call.
                        var stbPage = tdt as StateButtonTool;
                        if (stbPage == null) continue;
                        // Checked 되어 있는 Tool만 처리
                        if (!stbPage.Checked) continue;
                        if (tData.ToolClickHandler == null) continue;

                        Guid mainToolID = Guid.Empty;
                        if (toolsData != null)
                        {
                            var pmTool = mCategoryToolsToolbar.Tools[toolsData.ToolID.ToString()] as PopupMenuTool;
                            if (pmTool != null)
                            {
                                foreach (ToolBase item in pmTool.Tools)
                                {
                                    if (item is StateButtonTool)
                                    {
                                        if ((item as StateButtonTool).Checked)
                                        {
                                            mainToolID = new Guid(item.Key);
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                        else if (subToolsData != null)
                        {
                            mainToolID = subToolsData.ToolID;
                        }

                        CallPlugInToolsHandler(tData.ToolClickHandler, catView, mainToolID, catToolsData, subToolsData);
                    }
                }

                if (subToolsData.ToolClickHandler != null)
                {
                    // The matched tool's own handler gets the top tool's id, while its children's
                    // handlers above get the checked popup item's id.
                    Guid mainToolID = toolsData != null ? toolsData.ToolID : Guid.Empty;
                    CallPlugInToolsHandler(subToolsData.ToolClickHandler, catView, mainToolID, catToolsData, subToolsData);
                }
                return;
            }

            // Top-level hit. If nothing matched at any level, toolsData is null and the click does
            // nothing.
            if (toolsData != null)
            {
                // Special case: the clicked tool is the popup button itself. Its checked menu item
                // picks the second-level tool. With items A and B and B checked, B's children are
                // shown, their checked handlers run, then B's handler runs and the method returns.
                if (subToolsData == null && toolsData.ToolType == Brivelin.CyCore.PlugIn.ToolsData.TypeOfTool.PopupButton
                    && toolsData.ToolID.ToString() == tool.Key && toolsData.SubOrHowTools != null)
                {
                    // Stays Guid.Empty if no item is checked, and the sub-tool lookup then uses
                    // Guid.Empty.
                    Guid checkedID = default(Guid);
                    var pmTool = tool as PopupMenuTool;
                    if (pmTool != null)
                    {
                        foreach (ToolBase item in pmTool.Tools)
                        {
                            var stb = item as StateButtonTool;
                            if (stb == null) continue;
                            if (!stb.Checked) continue;

                            try
                            {
                                checkedID = new Guid(stb.Key);
                                break;
                            }
                            catch (Exception ex)
                            {
                                // Unlike the right-click path, a bad key is only logged, and the
                                // next checked item is tried.
                                CyUtil.Logging.Log(this, A.MR.L(9070), ex.Message, CyUtil.LoggingType.Error);
                            }
                        }
                    }

                    subToolsData = toolsData.SubOrHowTools[checkedID];
                    if (subToolsData != null && subToolsData.SubOrHowTools != null)
                    {
                        foreach (Brivelin.CyCore.PlugIn.ToolsData tData in subToolsData.SubOrHowTools)
                        {
                            if (tData == null) continue;

                            // Each child has its own try block, so one failing child is logged and
                            // the remaining children are still processed.
                            try
                            {
                                var tdt = mMainToolbar.Tools[tData.ToolID.ToString()];
                                if (tdt != null)
                                {
                                    tdt.InstanceProps.Visible = DefaultableBoolean.True;
                                    tdt.SharedProps.Enabled = true;
                                    mShownSubTools.Add(tdt);
                                }

                                var stbPage = tdt as StateButtonTool;
                                if (stbPage == null) continue;
                                if (!stbPage.Checked) continue;
                                if (tData.ToolClickHandler == null) continue;

                                Guid mainToolID = Guid.Empty;
                                if (toolsData != null)
                                {
                                    var mainPmTool = mCategoryToolsToolbar.Tools[toolsData.ToolID.ToString()] as PopupMenuTool;
                                    if (mainPmTool != null)
                                    {
                                        foreach (ToolBase item in mainPmTool.Tools)
                                        {
                                            if (item is StateButtonTool)
                                            {
                                                if ((item as StateButtonTool).Checked)
                                                {
                                                    mainToolID = new Guid(item.Key);
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }
                                else if (subToolsData != null)
                                {
                                    mainToolID = subToolsData.ToolID;
                                }

                                CallPlugInToolsHandler(tData.ToolClickHandler, catView, mainToolID, catToolsData, subToolsData);
                            }
                            catch (Exception ex)
                            {
                                CyUtil.Logging.Log(this, A.MR.L(9070), ex.Message, CyUtil.LoggingType.Error);
                            }
                        }
                    }

                    // If no sub tool was found, the generic handling below runs instead.
                    if (subToolsData != null)
                    {
                        if (subToolsData.ToolClickHandler != null)
                        {
                            Guid mainToolID = toolsData != null ? toolsData.ToolID : Guid.Empty;
                            CallPlugInToolsHandler(subToolsData.ToolClickHandler, catView, mainToolID, catToolsData, subToolsData);
                        }
                        return;
                    }
                }

                // Generic top-level handling. Every direct child found on the main toolbar is
                // shown and recorded. Checked state-button children have their handlers called
                // with the top tool's id.
                if (toolsData.SubOrHowTools != null)
                {
                    foreach (CyCore.PlugIn.ToolsData tsData in toolsData.SubOrHowTools)
                    {
                        if (tsData == null) continue;

                        try
                        {
                            var subTool = mMainToolbar.Tools[tsData.ToolID.ToString()];
                            if (subTool == null) continue;

                            subTool.InstanceProps.Visible = DefaultableBoolean.True;
                            subTool.SharedProps.Enabled = true;
                            mShownSubTools.Add(subTool);

                            var stb = subTool as StateButtonTool;
                            if (stb == null) continue;

                            if (stb.Checked && tsData.ToolClickHandler != null)
                            {
                                Guid subToolID = Guid.Empty;
                                if (toolsData != null)
                                {
                                    // The rebuilt Guid equals toolsData.ToolID.
                                    subToolID = new Guid(toolsData.ToolID.ToString());
                                }
                                CallPlugInToolsHandler(tsData.ToolClickHandler, catView, subToolID, catToolsData, tsData);
                            }
                        }
                        catch (Exception ex)
                        {
                            CyUtil.Logging.Log(this, A.MR.L(9070), ex.Message, CyUtil.LoggingType.Error);
                        }
                    }
                }

                // The top-level tool's own handler runs last, after its children's handlers, with
                // Guid.Empty as the id argument.
                if (toolsData.ToolClickHandler != null)
                {
                    CallPlugInToolsHandler(toolsData.ToolClickHandler, catView, Guid.Empty, catToolsData, toolsData);
                }
            }
        }
        #endregion

    }
}
