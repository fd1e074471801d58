/*
 * Edits a bar element's cross-section (rectangle, tube or I-section), its length and a choice
 * among nine cross-section positions, keeping the editors and Data in step. UpdateDialogData
 * copies Data into the editors (false) or the editors into Data (true), and updatingDialogData
 * makes nested calls return NoOperation. After a write it refreshes which position buttons show
 * and calls CS_ChangeCrossSection, which rebuilds the section solid as the 3D tool's cursor or,
 * with no tool, updates the element and its view. OnInitDialogPage snapshots the element's
 * properties so OnFinishingDialogPage can restore them on any result but OK.
 */
namespace DortaRo.Elements.Pages
{
    using Brivelin.CyGUI;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Controls;
    using Brivelin.CyGUI.Sketches;
    using Brivelin.CyMath;
    using Brivelin.CyNcStruct;
    using Brivelin.CyNcStruct.CAM;
    using Brivelin.PrilaZo;
    using global::DortaRo.Elements.BarElements;
    using global::DortaRo.Elements.BarTools;
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinTabControl;
    using ResourceHelper = global::DortaRo.ResourceHelper;

    public partial class BarEleBasePage : CyUserDialogPage
    {
        /// <summary>
        /// Position index 0–8 from GetCrosssectionInfo, or -1 until that succeeds; while negative,
        /// RefreshCrossSectionDirCursorVisble(prop) keeps CrossSecitionGroup disabled.
        /// </summary>
        private int CS_DirCur;
        /// <summary>
        /// One movement per position index 0–8, filled in OnInitDialogPage;
        /// DirCur_Dir_CheckedChanged uses only the y and z parts.
        /// </summary>
        private Vector3[] CS_DirCurMove;
        /// <summary>
        /// Element owning Data; null unless Data is BarNcBaseProperties with a BarNcBaseElement
        /// parent, and then SaveEidt, the cancel restore and the no-tool branch of
        /// CS_ChangeCrossSection do nothing.
        /// </summary>
        private BarNcBaseElement ele;
        /// <summary>
        /// Clone taken at init; the cancel path copies it back into Data, and while it is null
        /// ResetCrossSectionDirCursor(prop) disables the position group.
        /// </summary>
        private BarNcBaseProperties eleProp;
        /// <summary>
        /// Built from the bough at init; its sizeY and sizeZ are compared with Data.Width and
        /// Data.Height to decide which positions are offered, and its matrix is applied when a
        /// position is chosen.
        /// </summary>
        private NcPage page3D;

        public BarEleBasePage() : this(false)
        {
        }

        /// <summary>
        /// With preInitialize true only the size and caption are read from the runtime type's
        /// resources, and InitializeComponent waits for PostInitialize; either way the position
        /// index and the nine-slot movement array are set first.
        /// </summary>
        public BarEleBasePage(bool preInitialize)
        {
            this.CS_DirCur = -1;
            this.CS_DirCurMove = new Vector3[9];
            if (preInitialize)
            {
                base.preInitialized = true;
                System.Resources.ResourceManager manager = new System.Resources.ResourceManager(base.GetType());
                base.preInitSize = (System.Drawing.Size) manager.GetObject("$this.ClientSize");
                base.preInitText = manager.GetString("$this.Text");
            }
            else
            {
                this.InitializeComponent();
            }
        }

        /// <summary>
        /// Completes the deferred construction by building the controls after the base's own
        /// post-initialization.
        /// </summary>
        public override void PostInitialize()
        {
            base.PostInitialize();
            this.InitializeComponent();
        }

        /// <summary>
        /// Returns null if Data isn't BarNcBaseProperties, its parent isn't a BarNcBaseElement, or
        /// that element's universalTool3D isn't a BarToolBase.
        /// </summary>
        private BarToolBase BarTool
        {
            get
            {
                BarNcBaseProperties data = base.Data as BarNcBaseProperties;
                if (data == null)
                {
                    return null;
                }
                BarNcBaseElement parent = data.Parent as BarNcBaseElement;
                if (parent == null)
                {
                    return null;
                }
                return (parent.universalTool3D as BarToolBase);
            }
        }
        /// <summary>
        /// With a tool, the section solid is rebuilt and installed as the cursor's unit box;
        /// Keys.F5 then just shows the cursor in all views, while any other key goes to
        /// ChangeCursorStyle and, if accepted, the editors are reloaded before showing. Without a
        /// tool the values go into the element and its view object is rebuilt. Both calls in this
        /// class pass Keys.F5.
        /// </summary>
        private void CS_ChangeCrossSection(Keys type)
        {
            BarBaseProperties data = base.Data as BarBaseProperties;
            if (data != null)
            {
                BarToolBase barTool = this.BarTool;
                if (barTool != null)
                {
                    barTool.CrossSectionWidth = data.Width;
                    barTool.CrossSectionHeight = data.Height;
                    NcTree tree = new NcTree();
                    ((BarBaseProperties)data.Clone()).CreateCrossSection(tree, new Matrix34(), 1.0);
                    Brivelin.CyNcStruct.Solids.SolidObjCollection geos = tree.CreateSolids(null);
                    // Only the first solid is used; with none, the cursor keeps its previous unit
                    // box.
                    if (((System.Collections.CollectionBase)geos).Count > 0)
                    {
                        Brivelin.CySolid.Solid solid = geos[0].mCySolid.Clone() as Brivelin.CySolid.Solid;
                        // Combines a scaling by (1, 1/Width, 1/Height) with a translation by (0,
                        // Width/2, Height); for Width 20 and Height 10 that is scale (1, 0.05,
                        // 0.1) and shift (0, 10, 10).
                        Matrix34 m1 = Matrix34.Translation(0.0, 0.5 * data.Width, 1.0 * data.Height) * Matrix34.Scaling(1.0, 1.0 / data.Width, 1.0 / data.Height);
                        solid.Transform(new Matrix4(m1));
                        barTool.UniversalCursor3D.TheUnitBox = solid;
                    }
                    if (type == Keys.F5)
                    {
                        barTool.ShowCursorInAllViews();
                    }
                    else if (barTool.ChangeCursorStyle(type))
                    {
                        this.UpdateDialogData(false);
                        barTool.ShowCursorInAllViews();
                    }
                }
                else if (this.ele != null)
                {
                    this.ele.NcBaseProperties.CopyValuesFrom(data);
                    this.ele.CreateBarNcBaseElementViewObject();
                }
            }
        }

        /// <summary>
        /// Anchors the editors on their sketches, selects the tab for the stored section type and,
        /// when Data belongs to a BarNcBaseElement, snapshots its properties and loads the nine
        /// position movements. Exceptions inside are swallowed, and the base handler runs in every
        /// case.
        /// </summary>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            try
            {
                this.B_Pic.AddControl(this.B_B, new Vector2(56.0, 5.0), "Length");
                this.B_Pic.AddControl(this.B_A, new Vector2(14.0, 56.0), "Width");
                this.E_Pic.AddControl(this.E_WallThickness, new Vector2(56.0, 5.0), "DiameterDir");
                this.E_Pic.AddControl(this.E_NominalDiameter, new Vector2(14.0, 56.0), "Diameter");
                this.I_Pic.AddControl(this.I_A, new Vector2(51.0, 5.0), "Length");
                this.I_Pic.AddControl(this.I_B, new Vector2(9.0, 56.0), "Width");
                this.I_Pic.AddControl(this.I_FlangeThickness, new Vector2(99.0, 30.0), "FlangeThickness");
                this.I_Pic.AddControl(this.I_WebThickness, new Vector2(65.0, 55.0), "WebThickness");
                this.ultraLabel11.Text = ResourceHelper.GetString("CrossSection");
                BarBaseProperties data = base.Data as BarBaseProperties;
                if (data != null)
                {
                    // Selecting a tab raises SelectedTabChanged; holding the guard true makes any
                    // UpdateDialogData call it triggers return NoOperation, so the editors aren't
                    // copied into Data here. The prior flag value is restored even if the switch
                    // throws.
                    bool save = this.updatingDialogData;
                    this.updatingDialogData = true;
                    try
                    {
                        switch (data.CrossSecType)
                        {
                            // Tab 1 is the tube page, tab 2 the I-section page, tab 0 the
                            // rectangle page, matching the switch in UpdateDialogData; unknown
                            // types fall to the rectangle.
                            case eBarCrossSectionType.ellipse:
                                TabsCrossSection.SelectedTab = TabsCrossSection.Tabs[1];//管状截面
                                break;
                            case eBarCrossSectionType.doubleT:
                                TabsCrossSection.SelectedTab = TabsCrossSection.Tabs[2];//工字型截面
                                break;
                            case eBarCrossSectionType.rect:
                            default:
                                TabsCrossSection.SelectedTab = TabsCrossSection.Tabs[0];//矩形截面
                                break;
                        }
                    }
                    catch
                    {
                    }
                    this.updatingDialogData = save;
                }
                // With only BarBaseProperties the page still works, but ele, eleProp and page3D
                // stay null.
                BarNcBaseProperties answerObj = base.Data as BarNcBaseProperties;
                if (answerObj == null)
                {
                    return;
                }
                this.ele = answerObj.Parent as BarNcBaseElement;
                if (this.ele != null)
                {
                    this.eleProp = this.ele.NcBaseProperties.Clone() as BarNcBaseProperties;
                    this.page3D = new NcPage(answerObj.Bough, eRefPageTyp.eBottom, true);
                    // Looked up later by the index GetCrossSectionDirCursor returns.
                    this.CS_DirCurMove[0] = answerObj.GetCrosssectionCenterMovement(0);
                    this.CS_DirCurMove[1] = answerObj.GetCrosssectionCenterMovement(1);
                    this.CS_DirCurMove[2] = answerObj.GetCrosssectionCenterMovement(2);
                    this.CS_DirCurMove[3] = answerObj.GetCrosssectionCenterMovement(3);
                    this.CS_DirCurMove[4] = answerObj.GetCrosssectionCenterMovement(4);
                    this.CS_DirCurMove[5] = answerObj.GetCrosssectionCenterMovement(5);
                    this.CS_DirCurMove[6] = answerObj.GetCrosssectionCenterMovement(6);
                    this.CS_DirCurMove[7] = answerObj.GetCrosssectionCenterMovement(7);
                    this.CS_DirCurMove[8] = answerObj.GetCrosssectionCenterMovement(8);
                    // The button that calls RemoveEdits is enabled only when the element reports
                    // edits.
                    this.SetCrossSectionDirCursorBtn.Enabled = this.ele.HasEdits();
                }
            }
            catch
            {
            }
            base.OnInitDialogPage(sender, e);
        }

        /// <summary>
        /// Corners are 0–3 clockwise from top-left, edge midpoints 4–7 clockwise from top, centre
        /// 8, and -1 when none is checked; ResetCrossSectionDirCursor(int) uses the same numbering.
        /// </summary>
        private int GetCrossSectionDirCursor()
        {
            int selectedIndex = -1;
            if (this.CS_DirCur_TopLeft.Checked)
            {
                selectedIndex = 0;
            }
            else if (this.CS_DirCur_TopRight.Checked)
            {
                selectedIndex = 1;
            }
            else if (this.CS_DirCur_BottomRight.Checked)
            {
                selectedIndex = 2;
            }
            else if (this.CS_DirCur_BottomLeft.Checked)
            {
                selectedIndex = 3;
            }
            else if (this.CS_DirCur_TopMiddle.Checked)
            {
                selectedIndex = 4;
            }
            else if (this.CS_DirCur_RightMiddle.Checked)
            {
                selectedIndex = 5;
            }
            else if (this.CS_DirCur_BottomMiddle.Checked)
            {
                selectedIndex = 6;
            }
            else if (this.CS_DirCur_LeftMiddle.Checked)
            {
                selectedIndex = 7;
            }
            else if (this.CS_DirCur_C.Checked)
            {
                selectedIndex = 8;
            }
            return selectedIndex;
        }

        /// <summary>
        /// Offers positions by how Data's width and height compare with the page size (tolerance
        /// 0.0001): both equal shows none, both differ shows all nine, one differing shows three
        /// picked by the checked position, or none if nothing is checked.
        /// </summary>
        private void RefreshCrossSectionDirCursorVisble()
        {
            BarNcBaseProperties data = base.Data as BarNcBaseProperties;
            if (data != null)
            {
                // For sizeY 100, Width 100, sizeZ 40, Height 50, only flag2 is true, so the
                // height-only branch runs.
                bool flag = Math.Abs((double) (this.page3D.sizeY - data.Width)) > 0.0001;
                bool flag2 = Math.Abs((double) (this.page3D.sizeZ - data.Height)) > 0.0001;
                if (!(flag || flag2))
                {
                    this.CS_DirCur_TopRight.Visible = false;
                    this.CS_DirCur_BottomLeft.Visible = false;
                    this.CS_DirCur_BottomMiddle.Visible = false;
                    this.CS_DirCur_LeftMiddle.Visible = false;
                    this.CS_DirCur_TopLeft.Visible = false;
                    this.CS_DirCur_TopMiddle.Visible = false;
                    this.CS_DirCur_BottomRight.Visible = false;
                    this.CS_DirCur_RightMiddle.Visible = false;
                    this.CS_DirCur_C.Visible = false;
                }
                else if (flag && flag2)
                {
                    this.CS_DirCur_TopRight.Visible = true;
                    this.CS_DirCur_BottomLeft.Visible = true;
                    this.CS_DirCur_BottomMiddle.Visible = true;
                    this.CS_DirCur_LeftMiddle.Visible = true;
                    this.CS_DirCur_TopLeft.Visible = true;
                    this.CS_DirCur_TopMiddle.Visible = true;
                    this.CS_DirCur_BottomRight.Visible = true;
                    this.CS_DirCur_RightMiddle.Visible = true;
                    this.CS_DirCur_C.Visible = true;
                }
                else
                {
                    int cur;
                    // Height only: all hidden, then the trio holding the checked index reappears,
                    // {2, 6, 3} the bottom row, {7, 0, 5} TopLeft with both side midpoints, or {4,
                    // 8, 1} TopMiddle, centre and TopRight; BottomMiddle checked brings back the
                    // bottom three.
                    if (flag2 && !flag)
                    {
                        this.CS_DirCur_TopRight.Visible = false;
                        this.CS_DirCur_BottomLeft.Visible = false;
                        this.CS_DirCur_BottomMiddle.Visible = false;
                        this.CS_DirCur_LeftMiddle.Visible = false;
                        this.CS_DirCur_TopLeft.Visible = false;
                        this.CS_DirCur_TopMiddle.Visible = false;
                        this.CS_DirCur_BottomRight.Visible = false;
                        this.CS_DirCur_RightMiddle.Visible = false;
                        this.CS_DirCur_C.Visible = false;
                        cur = this.GetCrossSectionDirCursor();
                        switch (cur)
                        {
                            case 2:
                            case 6:
                            case 3:
                                {
                                    // The chained assignment sets both Visible properties true and
                                    // yields true for the third button.
                                    bool flag3 = this.CS_DirCur_BottomMiddle.Visible = this.CS_DirCur_BottomRight.Visible = true;
                                    this.CS_DirCur_BottomLeft.Visible = flag3;
                                    break;
                                }
                        }
                        if ((cur == 7) || (cur == 0) || (cur == 5))
                        {
                            bool flag4 = this.CS_DirCur_TopLeft.Visible = this.CS_DirCur_RightMiddle.Visible = true;
                            this.CS_DirCur_LeftMiddle.Visible = flag4;
                        }
                        switch (cur)
                        {
                            case 4:
                            case 8:
                            case 1:
                                {
                                    bool flag5 = this.CS_DirCur_C.Visible = this.CS_DirCur_TopRight.Visible = true;
                                    this.CS_DirCur_TopMiddle.Visible = flag5;
                                    break;
                                }
                        }
                    }
                    else if (flag && !flag2)
                    {
                        // Width only: all hidden, then {3, 7, 4} LeftMiddle, TopMiddle,
                        // BottomLeft; {6, 0, 8} TopLeft, centre, BottomMiddle; or {2, 5, 1}
                        // RightMiddle, TopRight, BottomRight.
                        this.CS_DirCur_TopRight.Visible = false;
                        this.CS_DirCur_BottomLeft.Visible = false;
                        this.CS_DirCur_BottomMiddle.Visible = false;
                        this.CS_DirCur_LeftMiddle.Visible = false;
                        this.CS_DirCur_TopLeft.Visible = false;
                        this.CS_DirCur_TopMiddle.Visible = false;
                        this.CS_DirCur_BottomRight.Visible = false;
                        this.CS_DirCur_RightMiddle.Visible = false;
                        this.CS_DirCur_C.Visible = false;
                        cur = this.GetCrossSectionDirCursor();
                        switch (cur)
                        {
                            case 3:
                            case 7:
                            case 4:
                                {
                                    bool flag6 = this.CS_DirCur_LeftMiddle.Visible = this.CS_DirCur_TopMiddle.Visible = true;
                                    this.CS_DirCur_BottomLeft.Visible = flag6;
                                    break;
                                }
                        }
                        if ((cur == 6) || (cur == 0) || (cur == 8))
                        {
                            bool flag7 = this.CS_DirCur_TopLeft.Visible = this.CS_DirCur_C.Visible = true;
                            this.CS_DirCur_BottomMiddle.Visible = flag7;
                        }
                        switch (cur)
                        {
                            case 2:
                            case 5:
                            case 1:
                                {
                                    bool flag8 = this.CS_DirCur_RightMiddle.Visible = this.CS_DirCur_TopRight.Visible = true;
                                    this.CS_DirCur_BottomRight.Visible = flag8;
                                    break;
                                }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Index -1 disables the inner position group and unchecks all nine; 0–8 checks one button;
        /// other values change nothing. Checking a button raises CheckedChanged, so
        /// DirCur_Dir_CheckedChanged runs.
        /// </summary>
        private void ResetCrossSectionDirCursor(int type)
        {
            switch (type)
            {
                case -1:
                    this.CrossSectionDirectionCursorGroup.Enabled = false;
                    this.CS_DirCur_TopLeft.Checked = false;
                    this.CS_DirCur_BottomLeft.Checked = false;
                    this.CS_DirCur_TopRight.Checked = false;
                    this.CS_DirCur_BottomRight.Checked = false;
                    this.CS_DirCur_TopMiddle.Checked = false;
                    this.CS_DirCur_LeftMiddle.Checked = false;
                    this.CS_DirCur_RightMiddle.Checked = false;
                    this.CS_DirCur_BottomMiddle.Checked = false;
                    this.CS_DirCur_C.Checked = false;
                    break;

                case 0:
                    this.CS_DirCur_TopLeft.Checked = true;
                    break;

                case 1:
                    this.CS_DirCur_TopRight.Checked = true;
                    break;

                case 2:
                    this.CS_DirCur_BottomRight.Checked = true;
                    break;

                case 3:
                    this.CS_DirCur_BottomLeft.Checked = true;
                    break;

                case 4:
                    this.CS_DirCur_TopMiddle.Checked = true;
                    break;

                case 5:
                    this.CS_DirCur_RightMiddle.Checked = true;
                    break;

                case 6:
                    this.CS_DirCur_BottomMiddle.Checked = true;
                    break;

                case 7:
                    this.CS_DirCur_LeftMiddle.Checked = true;
                    break;

                case 8:
                    this.CS_DirCur_C.Checked = true;
                    break;
            }
        }
        /// <summary>
        /// When Data is BarNcBaseProperties and an element is known, asks the element to remove its
        /// edits on Data's bough; the returned flag is ignored and the page isn't refreshed.
        /// </summary>
        private void SaveEidt(object sender, EventArgs e)
        {
            BarNcBaseProperties data = base.Data as BarNcBaseProperties;
            if (data != null)
            {
                if (this.ele != null)
                {
                    bool result = this.ele.RemoveEdits(data.Bough);
                }
                else
                {
                    return;
                }
            }
            else
            {
                return;
            }
        }
        /// <summary>
        /// On any result but OK, and only with no 3D tool, Data is reset from the snapshot, the
        /// editors reloaded and the element rebuilt from it; with a tool nothing is rolled back
        /// here. On OK the editors are written into Data before the base runs.
        /// </summary>
        protected override void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e)
        {
            if (e.Result != DialogResult.OK)
            {
                if ((this.ele != null) && (this.eleProp != null))
                {
                    if (this.BarTool == null)
                    {
                        BarNcBaseProperties data = base.Data as BarNcBaseProperties;
                        if (data != null)
                        {
                            data.CopyValuesFrom(this.eleProp);
                            this.UpdateDialogData(false);
                            this.ele.NcBaseProperties.CopyValuesFrom(data);
                            this.ele.CreateBarNcBaseElementViewObject();
                        }
                    }
                }
            }
            else
            {
                this.UpdateDialogData(true);
            }
            base.OnFinishingDialogPage(sender, e);
        }

        /// <summary>
        /// Nested calls while updatingDialogData is set return NoOperation, and Data that isn't
        /// BarBaseProperties gives DataTypeInvalid.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            UpdateDialogDataResult result;
            if (this.updatingDialogData)
            {
                return UpdateDialogDataResult.NoOperation;
            }
            BarBaseProperties data = base.Data as BarBaseProperties;
            if (data == null)
            {
                return UpdateDialogDataResult.DataTypeInvalid;
            }
            if (!updateDialogData)
            {
                // Set first so any call back into this method while the editors are filled returns
                // NoOperation.
                this.updatingDialogData = true;
                // All tabs are filled, not only the active one: B_A, E_NominalDiameter and I_B
                // take Height; B_B, E_WallThickness and I_A take Width.
                this.B_A.Value = data.Height;
                this.B_B.Value = data.Width;
                this.L.Value = data.Length;
                this.E_WallThickness.Value = data.Width;
                this.E_NominalDiameter.Value = data.Height;
                this.B_Thinkness.Value = data.WallThickness;
                this.I_A.Value = data.Width;
                this.I_B.Value = data.Height;
                this.I_FlangeThickness.Value = data.FlangeThickness;
                this.I_WebThickness.Value = data.WebThickness;
                // Both helpers take Data as BarNcBaseProperties; the reset goes first because the
                // refresh reads CS_DirCur and the checked button it sets.
                this.ResetCrossSectionDirCursor((BarNcBaseProperties)data);
                this.RefreshCrossSectionDirCursorVisble((BarNcBaseProperties) data);
                result = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                try
                {
                    // Rectangle values and length are written for every tab; the switch then
                    // overwrites Width and Height for the tube and I-section tabs.
                    data.Height = this.B_A.Value;
                    data.Width = this.B_B.Value;
                    data.Length = this.L.Value;
                    if (this.TabsCrossSection.ActiveTab != null)
                    {
                        switch (this.TabsCrossSection.SelectedTab.Index)
                        {
                            case 0:
                            default:
                                data.CrossSecType = eBarCrossSectionType.rect;
                                data.Height = this.B_A.Value;
                                data.Width = this.B_B.Value;
                                break;

                            case 1:
                                data.CrossSecType = eBarCrossSectionType.ellipse;
                                data.Width = this.E_WallThickness.Value;
                                data.Height = this.E_NominalDiameter.Value;
                                data.WallThickness = this.B_Thinkness.Value;
                                break;

                            case 2:
                                data.CrossSecType = eBarCrossSectionType.doubleT;
                                data.Width = this.I_A.Value;
                                data.Height = this.I_B.Value;
                                data.FlangeThickness = this.I_FlangeThickness.Value;
                                data.WebThickness = this.I_WebThickness.Value;
                                // A flange over about half the height becomes a third of it:
                                // Height 10, flange 5 gives 10.05 > 10, so 3.33, while flange 4.9
                                // (9.849) stays. A web wider than Width becomes 98% of it: Width
                                // 10, web 12 gives 9.8.
                                if ((data.FlangeThickness * 2.01) > data.Height)
                                {
                                    data.FlangeThickness = data.Height / 3.0;
                                }
                                if (data.WebThickness > data.Width)
                                {
                                    data.WebThickness = data.Width * 0.98;
                                }
                                break;
                        }
                    }
                    // Exceptions are logged as warnings with their stack trace, and the result is
                    // still DataValidated.
                    this.RefreshCrossSectionDirCursorVisble((BarNcBaseProperties)data);
                    this.CS_ChangeCrossSection(Keys.F5);
                }
                catch (Exception exception1)
                {
                    Logging.Log(this, exception1.StackTrace, LoggingType.Warning);
                }
                result = UpdateDialogDataResult.DataValidated;
            }
            this.updatingDialogData = false;
            return result;
        }

        /// <summary>
        /// Enables the outer group only when a position index is known and width or height differs
        /// from the page size; otherwise it is disabled and the buttons left as they are.
        /// </summary>
        private void RefreshCrossSectionDirCursorVisble(BarNcBaseProperties prop)
        {
            if (this.CS_DirCur >= 0)
            {
                if (Util.NearEqual(this.page3D.sizeY, prop.Width))
                {
                    if (Util.NearEqual(this.page3D.sizeZ, prop.Height))
                    {
                        this.CrossSecitionGroup.Enabled = false;
                        return;
                    }
                }
                this.CrossSecitionGroup.Enabled = true;
                this.RefreshCrossSectionDirCursorVisble();
            }
            else
            {
                this.CrossSecitionGroup.Enabled = false;
            }
        }
        /// <summary>
        /// If a sibling page is a BarElePositionPage, or no snapshot exists, the group is disabled;
        /// otherwise GetCrosssectionInfo supplies the index, which is stored in CS_DirCur and
        /// checked.
        /// </summary>
        private void ResetCrossSectionDirCursor(BarNcBaseProperties BarNcELe)
        {
            bool flag = false;
            // Same as a foreach: it stops at the first match and disposes the enumerator if
            // disposable.
            IEnumerator enumerator = base.PageNode.Parent.PageNodes.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    if (((CyPageNode)enumerator.Current).DialogPage is BarElePositionPage)
                    {
                        flag = true;
                        break;
                    }
                }
            }
            finally
            {
                IDisposable disposable = enumerator as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
            if (!flag && (this.eleProp != null))
            {
                int type = -1;
                Matrix34 m = null;
                if (BarNcELe.GetCrosssectionInfo(out type, out m))
                {
                    this.CrossSecitionGroup.Enabled = true;
                    this.CS_DirCur = type;
                    this.ResetCrossSectionDirCursor(type);
                }
                else
                {
                    this.CrossSecitionGroup.Enabled = false;
                }
            }
            else
            {
                this.CrossSecitionGroup.Enabled = false;
            }
        }
    
        /// <summary>
        /// CheckedChanged fires for the button losing and the one gaining the check; only the
        /// checked one is handled. If the inner group is enabled, the bough is transformed by the
        /// stored shift combined with the page matrix and its axis moved to that index; the page is
        /// marked changed either way.
        /// </summary>
        private void DirCur_Dir_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton Button = sender as RadioButton;
            if (Button != null)
            {
                if (Button.Checked)
                {
                    BarNcBaseProperties data = base.Data as BarNcBaseProperties;
                    if (data != null)
                    {
                        if (this.CrossSectionDirectionCursorGroup.Enabled)
                        {
                            // At least the sender is checked, so the index is 0–8, never -1.
                            int index = this.GetCrossSectionDirCursor();
                            Vector3 vector = this.CS_DirCurMove[index];
                            // The stored x is ignored: movement (2, 5, -3) gives translation (0,
                            // 5, -3).
                            Matrix34 m1 = Matrix34.Translation(0.0, vector.y, vector.z) * this.page3D.matrix;
                            bool result = data.Bough.TransformCoordinates(true, m1);
                            bool flag2 = BarNcBaseElement.MoveAxis(data.Bough, index);
                        }
                    }
                    base.OnDialogPageChanged(sender, e);
                }
            }
        }

        public override void OnPageActivating(CyDialogPageContainer sender, CyPageSelectionEventArgs psea)
        {
            base.OnPageActivating(sender, psea);
        }

        /// <summary>
        /// Writes the editors into Data on load, which also sets the section type from the selected
        /// tab and refreshes the 3D view.
        /// </summary>
        private void BarEleBasePage_Load(object sender, EventArgs e)
        {
            UpdateDialogDataResult res = UpdateDialogData(true);
        }

        /// <summary>
        /// Acts only when the stored type, read as an integer, differs from the new tab's index.
        /// The editors are written into Data, Data rebuilds its section, and the display is
        /// refreshed again after UpdateDialogData's own refresh. Exceptions are swallowed.
        /// </summary>
        private void TabsCrossSection_SelectedTabChanged(object sender, SelectedTabChangedEventArgs e)
        {
            try
            {
                if (this.TabsCrossSection.SelectedTab != null)
                {
                    BarBaseProperties data = base.Data as BarBaseProperties;
                    if (data != null)
                    {
                        if (((int)data.CrossSecType) != this.TabsCrossSection.SelectedTab.Index)
                        {
                            // During OnInitDialogPage's guarded selection this returns
                            // NoOperation, yet the two calls below still run.
                            UpdateDialogDataResult res = UpdateDialogData(true);
                            data.CreateCrossSection();
                            this.CS_ChangeCrossSection(Keys.F5);
                        }
                    }
                }
            }
            catch
            {
            }
        }
    }
}
