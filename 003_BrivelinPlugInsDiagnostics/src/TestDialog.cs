/*
 * A diagnostics dialog with four tabs, where each button runs one self-contained check or bulk
 * edit on the host application's data. The material tab lists ceiling areas and formulas for the
 * current foil. The configuration tab checks string options of a user configuration against the
 * material database. The texture tab rewrites texture references inside material files, and the
 * last tab holds bulk wall edits, orphan cleanup and elevation resets. The texture flow runs
 * synchronously on the UI thread: archiveButton_Click may first build a list of relative stock
 * paths, then the ProcessDirectory overloads recurse through folders and pass each material file
 * to ProcessMaterialFile, which logs progress to the info box through TextBoxForceUpdate.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Text;
using System.Collections.Specialized;
using System.IO;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Win32;
using Brivelin.PrilaZo.Configuration;
using Brivelin.MeltaBex.Public;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Elements;
using Brivelin.CyMath;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Text;

namespace Brivelin.PlugIns.Diagnostics
{
    /// <summary>
    /// Modal test dialog whose controls and event wiring are all built in InitializeComponent; it
    /// keeps no state of its own between clicks beyond the controls.
    /// </summary>
    public class TestDialog : CyDialog
    {
        /// <summary>
        /// Only builds the controls; no document or configuration is touched until a button is
        /// clicked.
        /// </summary>
        public TestDialog()
        {
            InitializeComponent();            
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Managed components are released only on an explicit dispose, not during
            // finalization, before the base dialog cleans up.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Material Test

        /// <summary>
        /// Rebuilds the materials box from scratch on each click: two header lines, then per
        /// ceiling its GUID, its area and, when available, its area formula.
        /// </summary>
        private void RetrieveMaterialsButton_Click(object sender, EventArgs e)
        {
            this.MaterialsTextBox.Text = String.Empty;

            StringBuilder sb = new StringBuilder("Paneling Thickness");
            sb.Append(Environment.NewLine);
            sb.Append("Formula");
            sb.Append(Environment.NewLine);

            // With no open document the report still shows the two header lines, followed by the
            // no-document marker.
            Document doc = Brivelin.CyCore.Application.ActiveDocument;
            if (doc == null)
            {
                sb.Append("\n[No Document]");
            }
            else
            {
                BEnvironment env = Brivelin.CyAEC.AECManager.GetEnvironment(doc);
                if (env != null)
                {
                    // Only the environment's current building, story and foil are scanned, so
                    // ceilings on other stories or foils are not listed; objects of other types
                    // are skipped.
                    foreach (BaseObject baseEnvObject in env.CurrentBuilding.CurrentStory.CurrentFoil.BaseObjectList)
                    {
                        if (baseEnvObject is BaseCeiling)
                        {
                            BaseCeiling ceiling = baseEnvObject as BaseCeiling;

                            sb.AppendFormat("Ceiling {0}{1}", ceiling.ObjectGuid.ToString(), Environment.NewLine);
                            // GetArea and GetAreaResult are both called with true, so the printed
                            // area and the formula come from the same mode of calculation.
                            sb.AppendFormat("{0}{1}", ceiling.GetArea(true), Environment.NewLine);

                            CyCore.Quantities.AreaResult result = ceiling.GetAreaResult(true);
                            if (result != null)
                            {
                                sb.AppendFormat("{0}{1}", result.Formula, Environment.NewLine);
                            }
                        }
                    }
                }
            }

            this.MaterialsTextBox.Text = sb.ToString();
        }

        /// <summary>
        /// Reports, for the first category of the product defaults configuration, whether each
        /// string option value names a material known to the material database.
        /// </summary>
        private void TestConfigButton_Click(object sender, EventArgs e)
        {
            this.ConfigurationTextBox1.Text = String.Empty;

            StringBuilder sb = new StringBuilder("Config Values - Category[0]");
            sb.Append(Environment.NewLine);
            sb.Append(Environment.NewLine);

#region Test Load of Product Defaults Config

            CyConfig cfg = null;

            // An exception while opening the configuration is written into the output box and ends
            // the handler, so the loop below never runs on a failed open.
            try
            {
                cfg = new CyConfig("productdefaults", false, CyConfigStorageType.LocalUserAppData);
            }
            catch (Exception exc)
            {
                sb.Append(String.Format("Exception opening [productdefaults] -> {0}", exc.Message));

                this.ConfigurationTextBox1.Text = sb.ToString();

                return;
            }

            // An empty configuration is treated like a failed open, because Categories[0] below
            // needs at least one category.
            if (cfg == null || cfg.Categories.Count < 1)
            {
                sb.Append("Failed to open [productdefaults] or no categories");

                this.ConfigurationTextBox1.Text = sb.ToString();

                return;
            }

#endregion

            // Only options whose value type is SystemString and whose value is not null are
            // checked; every other option produces no output line.
            foreach (CyConfigOption option in cfg.Categories[0].Options)
            {
                if (option.ValueType == CyConfigValueType.SystemString && option.Value != null)
                {
                    // The option value is used directly as the material name for the lookup; a
                    // null result is reported as not found.
                    if (AECManager.MaterialDatabase.FindMaterial(option.Value as string) != null)
                    {
                        sb.Append(String.Format("Option[{0}] Value[{1}] - Found Material", option.ItemName, option.Value));
                    }
                    else
                    {
                        sb.Append(String.Format("Option[{0}] Value[{1}] - DID NOT Find Material -> SEARCH IN PATH or ICON", option.ItemName, option.Value));
                    }
                    sb.Append(Environment.NewLine);
                }
            }

            this.ConfigurationTextBox1.Text = sb.ToString();

        }

        #endregion

        #region Texture Test

        /// <summary>
        /// Lets progress text show up during long synchronous loops: it sends message 0xB6 with
        /// arguments 0 and 1 to the box's window handle, then DoEvents pumps pending messages so
        /// the box can repaint before work resumes.
        /// </summary>
        private static void TextBoxForceUpdate(TextBox textBox)
        {
            int DontCare = User32Api.SendMessage(textBox.Handle, (int)0xB6, 0, 1);

            System.Windows.Forms.Application.DoEvents();
        }

        /// <summary>
        /// Collects, depth first, the path relative to pli of every file of any extension under
        /// path, with subfolders handled before the files of the current folder. A missing folder
        /// adds nothing.
        /// </summary>
        private void ProcessDirectory(string path, PathListItem pli, StringCollection coll)
        {
            if (!Directory.Exists(path))
            {
                return;
            }

            foreach (string directory in Directory.GetDirectories(path))
            {
                ProcessDirectory(directory, pli, coll);
            }

            foreach (string file in Directory.GetFiles(path))
            {
                // Files for which GetRelativePath returns null are left out of the collection.
                string relPath = pli.GetRelativePath(file);
                if (relPath != null)
                {
                    int Ack = coll.Add(relPath);
                }
            }
        }

        /// <summary>
        /// Finds every .scsmat file under path, recursing into subfolders first, and passes each
        /// one to ProcessMaterialFile with the same collection, which may be null.
        /// </summary>
        private void ProcessDirectory(string path, StringCollection coll)
        {
            if (!Directory.Exists(path))
            {
                return;
            }

            foreach (string directory in Directory.GetDirectories(path))
            {
                ProcessDirectory(directory, coll);
            }

            foreach (string file in Directory.GetFiles(path, "*.scsmat"))
            {
                ProcessMaterialFile(file, coll);
            }
        }

        /// <summary>
        /// Loads one material file and, when its base texture is an external file, replaces the
        /// texture name with a matching relative stock path and saves the material back over the
        /// same file. Every outcome is written as one or more lines to the info box.
        /// </summary>
        private void ProcessMaterialFile(string path, StringCollection collStockMaterialsAndTexturesRelativePath)
        {
            if (!File.Exists(path))
            {
                return;
            }

            StringBuilder sb = new StringBuilder("Material ");

            sb.Append(path);
            sb.Append(" ... ");
            sb.Append(Environment.NewLine);
            // The path is written and shown before loading, so if the load hangs or throws, the
            // last visible line names the file being processed.
            info.AppendText(sb.ToString());
            TextBoxForceUpdate(info);
            sb.Remove(0, sb.Length);

            IMaterial material = SceneManager.LoadMaterial(path);
            if (material != null)
            {
                if (material.HasTexture && material.BaseTexture != null)
                {
                    // Texture names with the smemGuid: prefix are left unchanged and the material
                    // is not rewritten.
                    if (material.BaseTexture.Name.StartsWith(@"smemGuid:"))
                    {
                        sb.AppendLine("Skipping Embedded Texture");
                    }
                    else if (collStockMaterialsAndTexturesRelativePath != null)
                    {
                        // Only the file name part is matched. For example, a texture named
                        // C:\old\brick.jpg gives brick.jpg, which matches a collected entry such
                        // as Stone\brick.jpg.
                        string baseTextureFileName = System.IO.Path.GetFileName(
                            material.BaseTexture.Name);
                        if (baseTextureFileName == null || baseTextureFileName.Length == 0)
                        {
                            sb.AppendLine("***** No Texture File Name, such that results with empty string.");
                        }
                        else
                        {
                            bool bFoundTexture = false;
                            // The first entry in collection order whose text ends with the file
                            // name wins, so when several stock folders hold a file with the same
                            // name, the order in which they were collected decides which path is
                            // used.
                            foreach (string relativePath in collStockMaterialsAndTexturesRelativePath)
                            {
                                if (relativePath.EndsWith(baseTextureFileName))
                                {
                                    material.BaseTexture.Name = relativePath;
                                    bFoundTexture = true;
                                    break;
                                }
                            }

                            if (bFoundTexture)
                            {
                                // WriteMaterial saves to the same path the material was loaded
                                // from, replacing the original file; its false result is only
                                // reported.
                                if (SceneManager.WriteMaterial(material, path))
                                {
                                    sb.AppendLine("Materal Written");
                                }
                                else
                                {
                                    sb.Append("  ****** COULD NOT Write Material ");
                                    sb.Append(path);
                                    sb.Append(" to file archive");
                                    sb.Append(Environment.NewLine);
                                }
                            }
                            else
                            {
                                sb.Append("  ****** CANNOT FIND PATH for ");
                                sb.Append(material.BaseTexture.Name);
                                sb.Append(" to file archive");
                                sb.Append(Environment.NewLine);
                            }
                        }
                    }
                    else
                    {
                        sb.Append("Material has texture, MustBeStockMaterial is NOT SET -> ");
                        sb.Append(material.BaseTexture.Name);
                        sb.Append(" to file archive");
                        sb.Append(Environment.NewLine);
                    }
                }
                else
                {
                    sb.AppendLine("Material had no texture");
                }

                // Every material that loaded is disposed, whichever branch ran above.
                SceneManager.DisposeMaterial(material);
            }
            else
            {
                sb.Append("***** Unable to load material ");
                sb.Append(path);
                sb.Append(" to file archive");
                sb.Append(Environment.NewLine);
            }

            info.AppendText(sb.ToString());
            TextBoxForceUpdate(info);
        }

        /// <summary>
        /// Runs the texture pass on the UI thread; the dialog stays responsive only through the
        /// DoEvents calls inside TextBoxForceUpdate.
        /// </summary>
        private void archiveButton_Click(object sender, EventArgs e)
        {
            StringBuilder sb = new StringBuilder("Begin Texture Archiving");
            sb.Append(Environment.NewLine);
            sb.Append(Environment.NewLine);

            info.Text = sb.ToString();

            // The checkbox decides whether a stock path list is built. Without it, the collection
            // stays null and ProcessMaterialFile can only report external textures.
            bool MustBeStockMaterial = stockTextureCheckBox.Checked;

            StringCollection stockMaterialsAndTexturesRelativePath = null;

            if (MustBeStockMaterial)
            {
                info.AppendText("MustBeStockMaterial is on, so collecting paths for ALL Stock materials and textures.  This will take a while ...");
                info.AppendText(Environment.NewLine);
                TextBoxForceUpdate(info);

                stockMaterialsAndTexturesRelativePath = new StringCollection();

                // Walks the default folders registered for material files and collects the
                // relative path of every file in them, so these folders must be read before any
                // material is rewritten below.
                foreach (PathListItem pli in IOManager.IORegistry[CyFileType.Material].DefaultPaths)
                {
                    sb.Remove(0, sb.Length);
                    sb.Append("Processing Materials under ");
                    sb.Append(pli.Path);
                    sb.Append(" ... ");
                    sb.Append(Environment.NewLine);

                    info.AppendText(sb.ToString());
                    TextBoxForceUpdate(info);

                    ProcessDirectory(pli.Path, pli, stockMaterialsAndTexturesRelativePath);
                }
            }

            info.AppendText("Begin Writing materials and locating/copying textures, using stock materials and textures paths");
            info.AppendText(Environment.NewLine);
            TextBoxForceUpdate(info);

            // The second pass walks the default folders registered for textures and rewrites every
            // .scsmat file found there, using the collection built above.
            foreach(PathListItem pli in IOManager.IORegistry[CyFileType.Texture].DefaultPaths)
            {
                sb.Remove(0, sb.Length);
                sb.Append("Processing Materials under ");
                sb.Append(pli.Path);
                sb.Append(" ... ");
                sb.Append(Environment.NewLine);

                info.AppendText(sb.ToString());
                TextBoxForceUpdate(info);

                ProcessDirectory(pli.Path, stockMaterialsAndTexturesRelativePath);
            }

            info.AppendText("Done Writing Materials and copying textures ... compare titles in \"Texture Directory Properties\" with inventory application for all copied/located textures");

            TextBoxForceUpdate(info);
        }

        #endregion

        #region Set all Wall Paneling Thickness to a value

        /// <summary>
        /// Asks for one number and writes it into every entry of each wall's paneling thickness
        /// list, across every foil of the document group. InitializeComponent attaches this handler
        /// to Button1's Click.
        /// </summary>
        private void Button3_Click(object sender, EventArgs e)
        {
            Document doc = Brivelin.CyCore.Application.ActiveDocument;
            if (doc == null)
            {
                return;
            }

            // The edit dialog starts at 0.0; on cancel it is disposed and nothing changes.
            EditValueDialog dlg = new EditValueDialog((double)0.0);

            dlg.ValueType = NumericValueType.Common;

            if (dlg.ShowDialog() != DialogResult.OK)
            {
                dlg.Dispose();
                return;
            }

            int nModified = 0;

            // Each item of the document group's object list is cast to BFoil by the foreach, and
            // then the objects of every foil are scanned, not only the current one.
            foreach (BFoil foil in doc.DocumentGroup.BaseObjectList)
            {
                foreach (BaseObject baseObject in foil.BaseObjectList)
                {
                    if (baseObject is BaseWall)
                    {
                        BaseWall wall = baseObject as BaseWall;

                        // The count includes every wall found, even one whose paneling thickness
                        // list is empty and so receives no value.
                        nModified++;

                        for (int ii = 0; ii < wall.Props.PanelingThickness.Count; ii++)
                        {
                            wall.Props.PanelingThickness[ii] = dlg.CurrentValue;
                        }
                    }
                }
            }

            dlg.Dispose();

            DialogResult dlgResult = MessageBox.Show(String.Format("Paneling wall thickness modified for {0} walls in the document.", nModified),
                "OPERATION COMPLETE",
                MessageBoxButtons.OK, MessageBoxIcon.Information);

        }

        #endregion

#region Remove Bad Walls And Texts

        /// <summary>
        /// Offers, per object, to remove walls of near-zero height or length and text children with
        /// no parent, asking the user one question for each candidate.
        /// </summary>
        private void Button2_Click(object sender, EventArgs e)
        {
            Document doc = Brivelin.CyCore.Application.ActiveDocument;
            if (doc == null)
            {
                return;
            }

            foreach (BFoil foil in doc.DocumentGroup.BaseObjectList)
            {
                // Candidates are gathered first so the foil's list is not changed while it is
                // being enumerated; the list is created only when something is accepted.
                BaseObjectCollList toRemove = null;
                foreach (BaseObject baseObject in foil.BaseObjectList)
                {
                    if (baseObject is BaseWall)
                    {
                        BaseWall wall = baseObject as BaseWall;

                        // Height is tested before length, so a wall where both are near zero is
                        // asked about once, as a zero-height wall.
                        if (Util.NearZero(wall.Height))
                        {
                            if (MessageBox.Show(String.Format("The wall {0}{1} has a height of zero. Remove?", Environment.NewLine, wall.CenterLine),
                                "REMOVE WALL?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                            {
                                continue;
                            }

                            if (toRemove == null)
                                toRemove = new BaseObjectCollList();

                            int Ack = toRemove.Add(wall);
                        }
                        else if (Util.NearZero(wall.Length))
                        {
                            if (MessageBox.Show(String.Format("The wall {0}{1} has a length of zero. Remove?", Environment.NewLine, wall.CenterLine),
                                "REMOVE WALL?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                            {
                                continue;
                            }

                            if (toRemove == null)
                                toRemove = new BaseObjectCollList();

                            toRemove.Add(wall);
                        }
                    }
                    else
                    {
                        // Any object that is not a wall is tried as a BChildText; objects of other
                        // types are skipped.
                        BChildText text = baseObject as BChildText;
                        if (text != null && text.Parent == null)
                        {
                            DialogResult Ack = MessageBox.Show(
                                String.Format("Found an orphan {0} with text '{1}'.{2}Remove?", text.GetTypeName(TypeNameCase.LowerCase), text.TextProps.Text, Environment.NewLine),
                                "REMOVE WALL?", MessageBoxButtons.YesNo, MessageBoxIcon.Question);

                            if (Ack == DialogResult.Yes)
                            {
                                if (toRemove == null)
                                    toRemove = new BaseObjectCollList();

                                int Ack2 = toRemove.Add(text);
                            }
                        }
                    }
                }

                // One Remove per foil with UndoMode.CreateItem, and foils where nothing was
                // accepted are left untouched.
                if (toRemove != null)
                {
                    doc.Remove(toRemove, Document.UndoMode.CreateItem);
                }
            }
        }

#endregion

        /// <summary>
        /// Moves walls, floors and ceilings on AEC foils vertically to the elevations derived from
        /// their story, while view updates are held back. Button3's Click runs this handler.
        /// </summary>
        private void BUT_MoveToRoomLevel_Click(object sender, EventArgs e)
        {
            Document doc = Brivelin.CyCore.Application.ActiveDocument;
            if (doc == null)
            {
                return;
            }

            bool changedViewManEnable = false;

            try
            {
                // The return value records whether view managers were actually disabled here, so
                // the finally block re-enables them only in that case, after success or failure.
                changedViewManEnable = doc.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);

                int nModifiedBaseObjects = 0;

                foreach (BFoil foil in doc.DocumentGroup.BaseObjectList)
                {
                    BFoilAEC aecFoil = foil as BFoilAEC;
                    if (aecFoil != null)
                    {
                        // Plain foils that are not BFoilAEC are skipped, since the foil's level
                        // offset comes from the AEC props.
                        foreach (BaseObject baseObj in foil.BaseObjectList)
                        {
                            if (baseObj is BaseWall)
                            {
                                // Only walls are counted, so the number reported at the end does
                                // not include the floors and ceilings that were moved.
                                nModifiedBaseObjects++;

                                // Each object is taken out of the view managers before it moves
                                // and put back afterwards, so the views can place it at its new
                                // position.
                                doc.ViewManRemove(baseObj, false);

                                double prevZ = baseObj.Transformation.Matrix.Origin.z;

                                Vector3 translate = new Vector3();

                                // The foil's working plane Z is overwritten as a side effect and
                                // stays at the last moved wall's or floor's elevation.
                                foil.WorkingPlane.PlanePoint.z = ((BaseWall)baseObj).ParentStory.Level + aecFoil.Props.Level;

                                // A relative offset is needed because Move translates the object.
                                // For example, story level 3.0 plus foil level 0.5 gives 3.5; with
                                // an origin Z of 2.0 the wall moves up by 1.5.
                                translate.z = foil.WorkingPlane.PlanePoint.z - prevZ;

                                baseObj.Move(translate, false);

                                doc.ViewManInsert(baseObj, false);
                            }
                            else if (baseObj is BaseFloor)
                            {
                                doc.ViewManRemove(baseObj, false);

                                double prevZ = baseObj.Transformation.Matrix.Origin.z;

                                Vector3 translate = new Vector3();
                                
                                // Floors use the level of their room's story rather than the
                                // wall's parent story, plus the same foil level.
                                foil.WorkingPlane.PlanePoint.z = ((BaseFloor)baseObj).Room.Story.Level + aecFoil.Props.Level;

                                translate.z = foil.WorkingPlane.PlanePoint.z - prevZ;

                                baseObj.Move(translate, false);
                                
                                doc.ViewManInsert(baseObj, false);
                            }
                            else if (baseObj is BaseCeiling)
                            {
                                doc.ViewManRemove(baseObj, false);

                                double prevZ = baseObj.Transformation.Matrix.Origin.z;

                                Vector3 translate = new Vector3();

                                // When no story is found for the foil, the ceiling is still
                                // removed and reinserted in the views but is not moved.
                                BStory story = AECManager.GetStoryFromFoil(doc, foil);
                                if (story != null)
                                {
                                    // The ceiling's origin goes to the top of the story minus its
                                    // thickness. For example, level 3.0, height 2.5 and thickness
                                    // 0.2 give 5.3; from an origin Z of 5.0 that is a move of 0.3.
                                    double ceilingZ = story.Level +
                                        story.Height - 
                                        ((BaseCeiling)baseObj).Thickness;

                                    translate.z = ceilingZ - prevZ;

                                    baseObj.Move(translate, false);
                                }
                                
                                doc.ViewManInsert(baseObj, false);
                            }
                        }
                    }
                }

                DialogResult dlgResult = MessageBox.Show(String.Format("Wall elevation set to room level for {0} room items in the document.", nModifiedBaseObjects),
                    "OPERATION COMPLETE",
                    MessageBoxButtons.OK, MessageBoxIcon.Information);

                return;
            }
            catch (Exception exc)
            {
                // Only the stack trace is logged and the user is pointed to the log; objects
                // already moved before the exception keep their new positions.
                Logging.Log(this, exc.StackTrace, LoggingType.Error);

                DialogResult dlgResult = MessageBox.Show(String.Format("An exception occurred while setting wall elevation. Please check the application log."),
                    "OPERATION COMPLETE",
                    MessageBoxButtons.OK, MessageBoxIcon.Information);

                return;
            }            
            finally
            {
                if (changedViewManEnable)
                {
                    doc.EnableAllViewMans(true);
                }
            }
        }

        #region Designer generated Code

        /// <summary>
        /// Creates the four tab pages, applies localized layout from the resources, and wires each
        /// button's Click to its handler.
        /// </summary>
        private void InitializeComponent()
        {            
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TestDialog));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.MaterialsTextBox = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.label1 = new System.Windows.Forms.Label();
            this.TestMaterialsButton = new Infragistics.Win.Misc.UltraButton();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.ConfigurationTextBox1 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.label2 = new System.Windows.Forms.Label();
            this.TestConfigurationButton = new Infragistics.Win.Misc.UltraButton();
            this.tabPage20 = new System.Windows.Forms.TabPage();
            this.label3 = new System.Windows.Forms.Label();
            this.stockTextureCheckBox = new System.Windows.Forms.CheckBox();
            this.archiveButton = new System.Windows.Forms.Button();
            this.info = new System.Windows.Forms.TextBox();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.Button1 = new System.Windows.Forms.Button();
            this.Button2 = new System.Windows.Forms.Button();
            this.Button3 = new System.Windows.Forms.Button();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.MaterialsTextBox)).BeginInit();
            this.tabPage2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ConfigurationTextBox1)).BeginInit();
            this.tabPage20.SuspendLayout();
            this.tabPage3.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Controls.Add(this.tabPage20);
            this.tabControl1.Controls.Add(this.tabPage3);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.MaterialsTextBox);
            this.tabPage1.Controls.Add(this.label1);
            this.tabPage1.Controls.Add(this.TestMaterialsButton);
            resources.ApplyResources(this.tabPage1, "tabPage1");
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // MaterialsTextBox
            // 
            resources.ApplyResources(this.MaterialsTextBox, "MaterialsTextBox");
            this.MaterialsTextBox.Name = "MaterialsTextBox";
            this.MaterialsTextBox.ReadOnly = true;
            this.MaterialsTextBox.Scrollbars = System.Windows.Forms.ScrollBars.Both;
            this.MaterialsTextBox.WordWrap = false;
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // TestMaterialsButton
            // 
            resources.ApplyResources(this.TestMaterialsButton, "TestMaterialsButton");
            this.TestMaterialsButton.Name = "TestMaterialsButton";
            this.TestMaterialsButton.Click += new System.EventHandler(this.RetrieveMaterialsButton_Click);
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.ConfigurationTextBox1);
            this.tabPage2.Controls.Add(this.label2);
            this.tabPage2.Controls.Add(this.TestConfigurationButton);
            resources.ApplyResources(this.tabPage2, "tabPage2");
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // ConfigurationTextBox1
            // 
            resources.ApplyResources(this.ConfigurationTextBox1, "ConfigurationTextBox1");
            this.ConfigurationTextBox1.Name = "ConfigurationTextBox1";
            this.ConfigurationTextBox1.ReadOnly = true;
            this.ConfigurationTextBox1.Scrollbars = System.Windows.Forms.ScrollBars.Both;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // TestConfigurationButton
            // 
            resources.ApplyResources(this.TestConfigurationButton, "TestConfigurationButton");
            this.TestConfigurationButton.Name = "TestConfigurationButton";
            this.TestConfigurationButton.Click += new System.EventHandler(this.TestConfigButton_Click);
            // 
            // tabPage20
            // 
            this.tabPage20.Controls.Add(this.label3);
            this.tabPage20.Controls.Add(this.stockTextureCheckBox);
            this.tabPage20.Controls.Add(this.archiveButton);
            this.tabPage20.Controls.Add(this.info);
            resources.ApplyResources(this.tabPage20, "tabPage20");
            this.tabPage20.Name = "tabPage20";
            this.tabPage20.UseVisualStyleBackColor = true;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // stockTextureCheckBox
            // 
            resources.ApplyResources(this.stockTextureCheckBox, "stockTextureCheckBox");
            this.stockTextureCheckBox.Name = "stockTextureCheckBox";
            this.stockTextureCheckBox.UseVisualStyleBackColor = true;
            // 
            // archiveButton
            // 
            resources.ApplyResources(this.archiveButton, "archiveButton");
            this.archiveButton.Name = "archiveButton";
            this.archiveButton.UseVisualStyleBackColor = true;
            this.archiveButton.Click += new System.EventHandler(this.archiveButton_Click);
            // 
            // info
            // 
            resources.ApplyResources(this.info, "info");
            this.info.Name = "info";
            this.info.ReadOnly = true;
            // 
            // tabPage3
            // 
            this.tabPage3.Controls.Add(this.Button2);
            this.tabPage3.Controls.Add(this.Button1);
            this.tabPage3.Controls.Add(this.Button3);
            resources.ApplyResources(this.tabPage3, "tabPage3");
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // Button1
            // 
            resources.ApplyResources(this.Button1, "Button1");
            this.Button1.Name = "Button1";
            this.Button1.UseVisualStyleBackColor = true;
            this.Button1.Click += new System.EventHandler(this.Button3_Click);
            // 
            // Button3
            // 
            resources.ApplyResources(this.Button3, "Button3");
            this.Button3.Name = "Button3";
            this.Button3.UseVisualStyleBackColor = true;
            this.Button3.Click += new System.EventHandler(this.BUT_MoveToRoomLevel_Click);
            // 
            // Button2
            // 
            resources.ApplyResources(this.Button2, "Button2");
            this.Button2.Name = "Button2";
            this.Button2.UseVisualStyleBackColor = true;
            this.Button2.Click += new System.EventHandler(this.Button2_Click);
            // 
            // TestDialog
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.tabControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.Name = "TestDialog";
            this.Controls.SetChildIndex(this.tabControl1, 0);
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.MaterialsTextBox)).EndInit();
            this.tabPage2.ResumeLayout(false);
            this.tabPage2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ConfigurationTextBox1)).EndInit();
            this.tabPage20.ResumeLayout(false);
            this.tabPage20.PerformLayout();
            this.tabPage3.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        private TabControl tabControl1;
        private TabPage tabPage1;
        private UltraTextEditor MaterialsTextBox;
        private Label label1;
        private UltraButton TestMaterialsButton;
        private TabPage tabPage2;
        private UltraTextEditor ConfigurationTextBox1;
        private Label label2;
        private UltraButton TestConfigurationButton;
        private TabPage tabPage20;
        /// <summary>
        /// Shared progress log for the texture pass; ProcessMaterialFile and archiveButton_Click
        /// both append to it.
        /// </summary>
        private TextBox info;
        private Button archiveButton;
        private CheckBox stockTextureCheckBox;
        private Label label3;
        private TabPage tabPage3;
        /// <summary>
        /// Disposed in Dispose when it is not null.
        /// </summary>
        private IContainer components;
        private Button Button1;
        private Button Button3;
        private Button Button2;

        #endregion
    }
}
