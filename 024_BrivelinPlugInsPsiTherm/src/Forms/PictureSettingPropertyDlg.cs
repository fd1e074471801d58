/*
 * Edits a list of picture display settings. A combo offers one setting per distinct bitmap type,
 * seventeen check boxes mirror that setting's boolean flags and a second combo holds its display
 * mode. Each edit is written into the current setting object and raised through
 * OnPictureSettingChanged; any bitmap the handler puts in TheBitmap replaces the main preview.
 * Switching type also raises OnWorksPictureNeeded, which fills the second preview. Two buttons
 * raise OnApplyWorksSettings, after which the controls are reloaded from the returned settings,
 * and OnSaveStandard. A shared flag is cleared while RefreshCombox loads controls, so the change
 * events that loading triggers do not write half-loaded values back.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.PlugIns.PsiTherm.Printout;
using Infragistics.Win.UltraWinEditors;
using System.Drawing;
using System.Text;
using System.Reflection;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
    /// <summary>
    /// 图片设置属性框
    /// </summary>
    public class PictureSettingPropertyDlg : CyDialog
    {
        #region Field

        /// <summary> 属性修改事件 </summary>
        public event EventHandler<PictureSettingPropertyEventArgs> OnPictureSettingChanged;

        /// <summary> 标准设置事件 </summary>
        public event EventHandler<PictureSettingPropertyEventArgs> OnApplyWorksSettings;

        /// <summary> 组件图片需求 </summary>
        public event EventHandler<PictureSettingPropertyEventArgs> OnWorksPictureNeeded;

        /// <summary> 保存标准 </summary>
        public event EventHandler<PictureSettingPropertyEventArgs> OnSaveStandard;

        /// <summary>
        /// 是否响应事件
        /// </summary>
        private bool m_bDonotResponseEvents = false;

        /// <summary>
        /// 是否已加载
        /// </summary>
        private bool m_bLoaded = false;

        /// <summary>
        /// 所有可以交互的勾选框
        /// </summary>
        private List<UltraCheckEditor> m_lstCheckEditors;

        /// <summary>
        /// 所有属性
        /// </summary>
        private List<PictureSettingProperties> m_lstPropeties;

        /// <summary>
        /// 当前选择的属性设置
        /// </summary>
        private PictureSettingProperties m_curProperties;

        /// <summary>
        /// 组件容器
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        #endregion

        #region Ctor

        /// <summary>
        /// 默认ctor
        /// </summary>
        public PictureSettingPropertyDlg()
        {
            // This constructor never calls InitControlCollection, so m_lstCheckEditors stays null.
            // RefreshCombox and AddCheckEditorEvent then return at once, and no handlers are
            // wired.
            InitializeComponent();
        }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="props">属性集合</param>
        /// <param name="initalPropertyIndex">初始属性设置索引</param>
        public PictureSettingPropertyDlg(List<PictureSettingProperties> props, int initalPropertyIndex)
            : base(DialogCreateFlags.DefaultButton)
        {
            // The list is kept by reference, and the settings are reference objects (they are
            // compared with null). Every edit made through m_curProperties therefore changes the
            // caller's own setting objects.
            m_lstPropeties = props;
            // Order matters: InitializeComponent creates the controls that InitControlCollection
            // gathers, and Init fills cbSelectedType before an index is selected on it.
            InitializeComponent();
            InitControlCollection();
            Init();

            // A negative index skips RefreshCombox, so m_bDonotResponseEvents stays false and
            // every handler gated on it ignores input until RefreshCombox runs.
            if (initalPropertyIndex >= 0) //附加初始显示参数
            {
                PictureSettingProperties theProperty = null;
                if (initalPropertyIndex < m_lstPropeties.Count) //有选择的显示参数
                {
                    theProperty = m_lstPropeties[initalPropertyIndex];
                    // The ValueChanged handlers are only attached further down, so setting
                    // SelectedIndex here raises nothing and does not re-enter RefreshCombox.
                    cbSelectedType.SelectedIndex = initalPropertyIndex;
                }
                else
                {
                    // An index at or past the end of the list falls back to the first setting and
                    // the first combo entry.
                    theProperty = m_lstPropeties[0];
                    cbSelectedType.SelectedIndex = 0;
                }

                if (theProperty != null) //检查ComboxBox
                {
                    int nMode = theProperty.DisplayMode;
                    if ((nMode <= cmbDisplayMode.Items.Count) && (nMode >= 0))
                    {
                        cmbDisplayMode.SelectedIndex = nMode;
                    }
                    else
                    {
                        cmbDisplayMode.SelectedIndex = 0;
                    }
                    // Loads every control from the chosen setting and, once the flag is back on,
                    // raises OnPictureSettingChanged a first time. OnPictureSettingChanged has no
                    // subscribers yet inside the constructor, so no preview is rendered here.
                    RefreshCombox(theProperty);
                }
            }

            // The change handlers are attached only after the initial values are in place, so
            // setting up the dialog does not count as a user edit.
            AddCheckEditorEvent();
            cbSelectedType.ValueChanged += new EventHandler(cbType_ValueChanged);
            cmbDisplayMode.ValueChanged += new EventHandler(cmbTemperature_ValueChanged);

            // btnDefault comes from the base dialog (requested with
            // DialogCreateFlags.DefaultButton) and is checked for null before use.
            if (this.btnDefault != null)
            {
                // Must run before the Click subscription below. Otherwise the reflection removal
                // would also strip btnDefault_Click.
                ProcToolTipButton();
                this.btnDefault.Enabled = true;
                this.btnDefault.Visible = true;
                this.btnDefault.Click += new System.EventHandler(this.btnDefault_Click);
            }

            this.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            this.MaximizeBox = true;
            this.MinimizeBox = true;
            // The dialog is a resizable tool window that cannot shrink below 600 by 545 pixels.
            this.MinimumSize = new System.Drawing.Size(600, 545);

            ToolTips.SetToolTip(btn_ResetWorksPicture, ResourceHelper.GetString(AppStrId.IDS_WORKSPICTURE_TOOLTIP));
        }

        /// <summary>
        /// 刷新图片
        /// </summary>
        /// <param name="bitmap"></param>
        public void RefreshBitmap(Bitmap bitmap)
        {
            // A null bitmap leaves the current preview unchanged. Raise handlers that supply no
            // image therefore keep the last picture.
            if (bitmap == null) return;
            GetRidOf(this.bmpMain, bitmap);
        }

        /// <summary>
        /// Same as RefreshBitmap, but targets the second preview, bmpWorks, which is filled from
        /// OnWorksPictureNeeded.
        /// </summary>
        public void RefreshWorksBitmap(Bitmap bitmap) {
            if (bitmap == null) return;
            GetRidOf(this.bmpWorks, bitmap);
        }

        /// <summary>
        /// 新建图片并清理原图片
        /// </summary>
        /// <param name="Box"></param>
        /// <param name="bitmap"></param>
        private static void GetRidOf(UltraPictureBox Box, Bitmap bitmap)
        {
            if (bitmap == null)
            {
                return;
            }
            // The image currently shown is disposed before the new one is assigned, so the box
            // takes ownership of each bitmap it receives. A caller must not use a bitmap again
            // once a later one has replaced it.
            if (Box.DefaultImage != null)
            {
                Box.DefaultImage.Dispose();
                Box.DefaultImage = null;
            }
            Box.DefaultImage = bitmap;
        }

        #endregion

        #region EventHandler

        /// <summary>
        /// 加载
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void CyBaseDialog_Load(object sender, EventArgs e)
        {
            base.CyBaseDialog_Load(sender, e);

            // m_bLoaded gates the check box and button handlers. The two combo handlers do not
            // test it and can act before Load.
            m_bLoaded = true;
            this.Text = ResourceHelper.GetString(AppStrId.IDS_PSIHI_LEGEND);
        }

        /// <summary>
        /// 关闭
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void CyBaseDialog_Closed(object sender, EventArgs e)
        {
            base.CyBaseDialog_Closed(sender, e);

            // Removing with a new delegate works because delegates compare equal by target and
            // method. This pairs with the subscription made in the constructor.
            if (this.btnDefault != null) this.btnDefault.Click -= new System.EventHandler(this.btnDefault_Click);
        }

        /// <summary>
        /// 清理，本体资源
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// 针对每个属性Checkers做通用事件设定
        /// </summary>
        private void AddCheckEditorEvent()
        {
            // Null when the parameterless constructor was used; then no check box reports changes.
            if (m_lstCheckEditors == null) return;
            foreach (UltraCheckEditor theEditor in m_lstCheckEditors)
            {
                theEditor.CheckedChanged += new EventHandler(CheckEdit_CheckedChanged);
            }
        }

        /// <summary>
        /// 为所有属性标识通用事件
        /// </summary>
        private void InitControlCollection()
        {
            m_lstCheckEditors = new List<UltraCheckEditor>();
            // These seventeen editors each map to one boolean of the setting. Adding a check box
            // means updating this list, RefreshCombox and InitSingleProperty together.
            m_lstCheckEditors.AddRange(new UltraCheckEditor[] { cbApplyVisiSet, cbBoundary, cbIsoLine, cbNet, cbPsiArea, cbTemperatureArea, cbPsiIso, cbTemperature
                ,cbHeatIso, cbHeatArrow, cbColorBar, cbBoundaryLegend, cbMaterialLegend, cbBaseLine, cbBText, cbGuideLine, ucbMeasure});
        }

        /// <summary>
        /// 初始化人机界面
        /// </summary>
        private void Init()
        {
            // One combo entry is added per distinct BitmapType, taken from the first setting of
            // that type and in list order. cbType_ValueChanged maps the selected combo index back
            // to that first setting in m_lstPropeties.
            foreach (PictureSettingProperties setting in FirstSettingPerType())
            {
                cbSelectedType.Items.Add(setting.BitmapType.ToString());
            }
        }

        /// <summary>
        /// The first setting of each distinct BitmapType in m_lstPropeties, in list order: the
        /// settings behind the combo entries.
        /// </summary>
        private List<PictureSettingProperties> FirstSettingPerType()
        {
            List<PictureSettingProperties> firstSettings = new List<PictureSettingProperties>();
            List<PictureSetting.BitmapType> lstTypeAssi = new List<PictureSetting.BitmapType>();
            foreach (PictureSettingProperties setting in m_lstPropeties)
            {
                // Only the first setting of each type is kept. For types [A, B, A, C] the result
                // is the settings at positions 0, 1 and 3, which become combo entries 0, 1 and 2.
                if (!lstTypeAssi.Contains(setting.BitmapType))
                {
                    lstTypeAssi.Add(setting.BitmapType);

                    firstSettings.Add(setting);
                }

            }
            return firstSettings;
        }

        /// <summary>
        /// 移除默认按钮已有的点击事件
        /// </summary>
        private void ProcToolTipButton()
        {
            // Control keeps its Click handlers in a protected EventHandlerList under a private
            // static key. Reflection reads that key, and if it is not found the method leaves the
            // button untouched.
            FieldInfo fieldInfo = typeof(Control).GetField("EventClick", BindingFlags.Static | BindingFlags.NonPublic);
            if (fieldInfo == null) return;
            object eventClick = fieldInfo.GetValue(btnDefault);

            EventHandlerList stifsList = (EventHandlerList)btnDefault.GetType().GetProperty("Events", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(btnDefault, null);
            // The indexer returns the combined delegate stored under the key. Removing it drops
            // every Click handler attached so far, which leaves btnDefault_Click as the only one
            // once it is added.
            stifsList.RemoveHandler(eventClick, stifsList[eventClick]);
        }

        /// <summary>
        /// 设定类型
        /// </summary>
        /// <param name="prop"></param>
        private void RefreshCombox(PictureSettingProperties prop)
        {
            // Does nothing when InitControlCollection has not run, such as under the parameterless
            // constructor.
            if (prop == null || m_lstCheckEditors == null) return;
            
            m_curProperties = prop;

            // With the flag false, the CheckedChanged and ValueChanged events raised by the
            // assignments below return early. Without that, the first check box change would copy
            // all the not-yet-loaded check states back into the new setting.
            m_bDonotResponseEvents = false;
            lblPictureType.Text = ResourceHelper.GetString(string.Format(AppStrId.IDS_PICTURE_TO, prop.BitmapType.ToString()));
            //针对每个Check标识
            this.cbApplyVisiSet.Checked = m_curProperties.ApplyVisiFromCurrentView;
            this.cbBoundary.Checked = m_curProperties.BoundaryElement;
            this.cbIsoLine.Checked = m_curProperties.UvValueSectionElement;
            this.cbNet.Checked = m_curProperties.PsiNetElement;
            this.cbPsiArea.Checked = m_curProperties.PsiColorElement;
            this.cbTemperatureArea.Checked = m_curProperties.HeatFlowColorElement;
            this.cbPsiIso.Checked = m_curProperties.PsiIsoElement;
            this.cbTemperature.Checked = m_curProperties.TemperatureLabel;
            this.cbHeatIso.Checked = m_curProperties.HeatFlowIsoElement;
            this.cbHeatArrow.Checked = m_curProperties.HeatFlowArrowElement;
            this.cbColorBar.Checked = m_curProperties.ColorBarElement;
            this.cbBoundaryLegend.Checked = m_curProperties.BoundaryLegendElement;
            this.cbMaterialLegend.Checked = m_curProperties.MaterialLegendElement;
            this.cbBaseLine.Checked = m_curProperties.BaseLine;
            this.cbBText.Checked = m_curProperties.BText;
            this.cbGuideLine.Checked = m_curProperties.GuideLine;
            this.ucbMeasure.Checked = m_curProperties.Measure;

            // This also restores the display mode without running cmbTemperature_ValueChanged,
            // because the flag is still false here.
            this.cmbDisplayMode.SelectedIndex = m_curProperties.DisplayMode;

            RefreshToolTip();
            // Turning the flag on here is the first point at which the dialog starts to react to
            // user input. The single PropertyChanged call that follows renders the main preview
            // for the setting just loaded.
            m_bDonotResponseEvents = true;
            PropertyChanged();
        }

        /// <summary>
        /// 从界面更新属性
        /// </summary>
        private void InitSingleProperty()
        {
            // Copies all seventeen check states at once, whichever box changed. DisplayMode is
            // left to cmbTemperature_ValueChanged.
            if (m_curProperties == null) return;
            
            m_curProperties.ApplyVisiFromCurrentView = cbApplyVisiSet.Checked;
            m_curProperties.BoundaryElement = cbBoundary.Checked;
            m_curProperties.UvValueSectionElement = cbIsoLine.Checked;
            m_curProperties.PsiNetElement = cbNet.Checked;
            m_curProperties.PsiColorElement = cbPsiArea.Checked;
            m_curProperties.HeatFlowColorElement = cbTemperatureArea.Checked;
            m_curProperties.PsiIsoElement = cbPsiIso.Checked;
            m_curProperties.TemperatureLabel = cbTemperature.Checked;
            m_curProperties.HeatFlowIsoElement = cbHeatIso.Checked;
            m_curProperties.HeatFlowArrowElement = cbHeatArrow.Checked;
            m_curProperties.ColorBarElement = cbColorBar.Checked;
            m_curProperties.BoundaryLegendElement = cbBoundaryLegend.Checked;
            m_curProperties.MaterialLegendElement = cbMaterialLegend.Checked;
            m_curProperties.BaseLine = cbBaseLine.Checked;
            m_curProperties.BText = cbBText.Checked;
            m_curProperties.GuideLine = cbGuideLine.Checked;
            m_curProperties.Measure = ucbMeasure.Checked;
        }

        /// <summary>
        /// 刷新类型提示信息
        /// </summary>
        private void RefreshToolTip()
        {
            if (m_curProperties == null) return;
            
            base.ToolTips.SetToolTip(cbSelectedType, ResourceHelper.GetString(string.Format(AppStrId.IDS_PICTURE_TO, m_curProperties.BitmapType.ToString())));
        }

        /// <summary>
        /// 发出属性变化事件
        /// </summary>
        private void PropertyChanged()
        {
            // The event is raised only once RefreshCombox has finished. Without a subscriber
            // nothing is rendered, and the main preview keeps its current image.
            if (m_curProperties == null || !m_bDonotResponseEvents) return;
            
            if (this.OnPictureSettingChanged != null)
            {
                PictureSettingPropertyEventArgs e = new PictureSettingPropertyEventArgs();
                e.Properties = m_curProperties;
                this.OnPictureSettingChanged(this, e);
                RefreshBitmap(e.TheBitmap);
            }
        }

        private void PropertyChangedForWorks()
        {
            // Same gating as PropertyChanged, but the returned bitmap goes to the second preview.
            // It is raised only from a type change.
            if (m_curProperties == null || !m_bDonotResponseEvents) return;

            if (this.OnWorksPictureNeeded != null)
            {
                PictureSettingPropertyEventArgs e = new PictureSettingPropertyEventArgs();
                e.Properties = m_curProperties;
                this.OnWorksPictureNeeded(this, e);
                RefreshWorksBitmap(e.TheBitmap);
            }
        }
        #endregion

        #region UserInterfaceEventHandler

        //绘图类型改变
        void cbType_ValueChanged(object sender, EventArgs e)
        {
            if (!m_bDonotResponseEvents) return;
            // This bound uses the raw list size. The tighter check against the distinct-type
            // entries follows below.
            if (cbSelectedType.SelectedIndex < 0 || cbSelectedType.SelectedIndex > m_lstPropeties.Count)
            { return; }

            // Combo entry i maps to the i-th distinct type. With types [A, A, B], entry 1 selects
            // the third setting.
            List<PictureSettingProperties> firstSettings = FirstSettingPerType();
            if (cbSelectedType.SelectedIndex >= firstSettings.Count)
            {
                return;
            }
            PictureSettingProperties curSetting = firstSettings[cbSelectedType.SelectedIndex];

            // Reloads the controls and renders the main preview for the new type, then requests
            // the second preview for the same setting.
            RefreshCombox(curSetting);
            PropertyChangedForWorks();
            return;
        }

        //部件温度类型改变
        void cmbTemperature_ValueChanged(object sender, EventArgs e)
        {
            if (!m_bDonotResponseEvents) return;
            // The chosen index is stored directly as the setting's DisplayMode, so combo item
            // order and DisplayMode values must match.
            if (cmbDisplayMode.SelectedIndex < 0 || m_curProperties == null) return;
            
            m_curProperties.DisplayMode = cmbDisplayMode.SelectedIndex;
            PropertyChanged();
        }

        /// <summary>
        /// 可见性改变
        /// </summary>
        private void CheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // Besides the flag, this also waits for Load. Check changes made before the form is
            // shown are therefore ignored.
            if (!m_bDonotResponseEvents || !m_bLoaded) return;                  
            if (m_curProperties == null) return;
            
            InitSingleProperty();
            PropertyChanged();
            
        }

        //点击标准设置按钮事件
        private void btn_DefaultCopy_Click(object sender, EventArgs e)
        {
            if (!m_bDonotResponseEvents || !m_bLoaded) return;
            if (m_curProperties == null) { return; }

            if (OnApplyWorksSettings != null)
            {
                PictureSettingPropertyEventArgs eventArgs = new PictureSettingPropertyEventArgs();
                eventArgs.Properties = m_curProperties;
                // Subscribers may replace Properties. The controls are then reloaded from whatever
                // object comes back, and that object becomes the current setting. A null result
                // leaves everything as it was.
                OnApplyWorksSettings(this, eventArgs);
                //重新构建图像：
                RefreshCombox(eventArgs.Properties);
            }
        }

        /// <summary>
        /// 保存为标准
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnDefault_Click(object sender, EventArgs e)
        {
            // Passes the current setting as it stands, including unsaved check and mode edits. It
            // does nothing before Load or while controls are being loaded.
            if (m_curProperties == null) { return; }

            ///返回当前属性
            if (m_bDonotResponseEvents && m_bLoaded && this.OnSaveStandard != null)
            {
                PictureSettingPropertyEventArgs eventArgs = new PictureSettingPropertyEventArgs();
                eventArgs.Properties = m_curProperties;
                OnSaveStandard(this, eventArgs);

            }
        }
        #endregion

     
        /// <summary>
        /// Designer layout. The four cmbDisplayMode items are the range for DisplayMode, and both
        /// previews start on a resource sketch that GetRidOf disposes on their first refresh.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PictureSettingPropertyDlg));
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.bmpMain = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.cbTemperatureArea = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbColorBar = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbMaterialLegend = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbHeatArrow = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbBText = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbHeatIso = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbPsiIso = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbTemperature = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbPsiArea = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblWorksPicture = new Infragistics.Win.Misc.UltraLabel();
            this.cbIsoLine = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbNet = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbBoundary = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbSelectedType = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.cbApplyVisiSet = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.bmpWorks = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.lblDemo = new Infragistics.Win.Misc.UltraLabel();
            this.btn_ResetWorksPicture = new Infragistics.Win.Misc.UltraButton();
            this.cmbDisplayMode = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblTemperature = new Infragistics.Win.Misc.UltraLabel();
            this.lblPictureType = new Infragistics.Win.Misc.UltraLabel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.cbGuideLine = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbMeasure = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbBaseLine = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbBoundaryLegend = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblToolTips = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.cbTemperatureArea)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbColorBar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbMaterialLegend)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbHeatArrow)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbBText)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbHeatIso)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbPsiIso)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbTemperature)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbPsiArea)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbIsoLine)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbNet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbBoundary)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSelectedType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbApplyVisiSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbDisplayMode)).BeginInit();
            this.panel1.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbGuideLine)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbMeasure)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbBaseLine)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbBoundaryLegend)).BeginInit();
            this.SuspendLayout();
            // 
            // bmpMain
            // 
            this.bmpMain.BorderShadowColor = Color.Empty;
            this.bmpMain.DefaultImage = global::Brivelin.PlugIns.PsiTherm.Properties.Resources.SketchRect110;
            resources.ApplyResources(this.bmpMain, "bmpMain");
            this.bmpMain.Name = "bmpMain";
            this.bmpMain.ScaleImage = Infragistics.Win.ScaleImage.Always;
            // 
            // cbTemperatureArea
            // 
            resources.ApplyResources(this.cbTemperatureArea, "cbTemperatureArea");
            this.cbTemperatureArea.Name = "cbTemperatureArea";
            // 
            // cbColorBar
            // 
            resources.ApplyResources(this.cbColorBar, "cbColorBar");
            this.cbColorBar.Name = "cbColorBar";
            // 
            // cbMaterialLegend
            // 
            resources.ApplyResources(this.cbMaterialLegend, "cbMaterialLegend");
            this.cbMaterialLegend.Name = "cbMaterialLegend";
            // 
            // cbHeatArrow
            // 
            resources.ApplyResources(this.cbHeatArrow, "cbHeatArrow");
            this.cbHeatArrow.Name = "cbHeatArrow";
            // 
            // cbBText
            // 
            resources.ApplyResources(this.cbBText, "cbBText");
            this.cbBText.Name = "cbBText";
            // 
            // cbHeatIso
            // 
            resources.ApplyResources(this.cbHeatIso, "cbHeatIso");
            this.cbHeatIso.Name = "cbHeatIso";
            // 
            // cbPsiIso
            // 
            resources.ApplyResources(this.cbPsiIso, "cbPsiIso");
            this.cbPsiIso.Name = "cbPsiIso";
            // 
            // cbTemperature
            // 
            resources.ApplyResources(this.cbTemperature, "cbTemperature");
            this.cbTemperature.Name = "cbTemperature";
            // 
            // cbPsiArea
            // 
            resources.ApplyResources(this.cbPsiArea, "cbPsiArea");
            this.cbPsiArea.Name = "cbPsiArea";
            // 
            // lblWorksPicture
            // 
            resources.ApplyResources(appearance2, "Appearance2");
            resources.ApplyResources(appearance2.FontData, "Appearance.FontData2");
            appearance2.ForceApplyResources = "Appearance.FontData2";
            this.lblWorksPicture.Appearance = appearance2;
            resources.ApplyResources(this.lblWorksPicture, "lblWorksPicture");
            this.lblWorksPicture.Name = "lblWorksPicture";
            // 
            // cbIsoLine
            // 
            resources.ApplyResources(this.cbIsoLine, "cbIsoLine");
            this.cbIsoLine.Name = "cbIsoLine";
            // 
            // cbNet
            // 
            resources.ApplyResources(this.cbNet, "cbNet");
            this.cbNet.Name = "cbNet";
            // 
            // cbBoundary
            // 
            resources.ApplyResources(this.cbBoundary, "cbBoundary");
            this.cbBoundary.Name = "cbBoundary";
            // 
            // cbSelectedType
            // 
            this.cbSelectedType.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007;
            resources.ApplyResources(this.cbSelectedType, "cbSelectedType");
            this.cbSelectedType.Name = "cbSelectedType";
            // 
            // cbApplyVisiSet
            // 
            resources.ApplyResources(this.cbApplyVisiSet, "cbApplyVisiSet");
            this.cbApplyVisiSet.Name = "cbApplyVisiSet";
            // 
            // bmpWorks
            // 
            this.bmpWorks.BorderShadowColor = Color.Empty;
            this.bmpWorks.DefaultImage = global::Brivelin.PlugIns.PsiTherm.Properties.Resources.SketchRect110;
            resources.ApplyResources(this.bmpWorks, "bmpWorks");
            this.bmpWorks.Name = "bmpWorks";
            this.bmpWorks.ScaleImage = Infragistics.Win.ScaleImage.Always;
            // 
            // lblDemo
            // 
            resources.ApplyResources(appearance1, "Appearance3");
            resources.ApplyResources(appearance1.FontData, "Appearance.FontData3");
            appearance1.ForceApplyResources = "Appearance.FontData3";
            this.lblDemo.Appearance = appearance1;
            resources.ApplyResources(this.lblDemo, "lblDemo");
            this.lblDemo.Name = "lblDemo";
            // 
            // btn_ResetWorksPicture
            // 
            resources.ApplyResources(this.btn_ResetWorksPicture, "btn_ResetWorksPicture");
            this.btn_ResetWorksPicture.Name = "btn_ResetWorksPicture";
            this.btn_ResetWorksPicture.Click += new System.EventHandler(this.btn_DefaultCopy_Click);
            // 
            // cmbDisplayMode
            // 
            this.cmbDisplayMode.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007;
            valueListItem1.DataValue = "ValueListItem1";
            resources.ApplyResources(valueListItem1, "valueListItem1");
            valueListItem1.ForceApplyResources = "";
            valueListItem2.DataValue = "ValueListItem2";
            resources.ApplyResources(valueListItem2, "valueListItem2");
            valueListItem2.ForceApplyResources = "";
            valueListItem3.DataValue = "ValueListItem3";
            resources.ApplyResources(valueListItem3, "valueListItem3");
            valueListItem3.ForceApplyResources = "";
            valueListItem4.DataValue = "ValueListItem4";
            resources.ApplyResources(valueListItem4, "valueListItem4");
            valueListItem4.ForceApplyResources = "";
            this.cmbDisplayMode.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3,
            valueListItem4});
            resources.ApplyResources(this.cmbDisplayMode, "cmbDisplayMode");
            this.cmbDisplayMode.Name = "cmbDisplayMode";
            // 
            // lblTemperature
            // 
            resources.ApplyResources(appearance3, "Appearance");
            resources.ApplyResources(appearance3.FontData, "Appearance.FontData");
            appearance3.ForceApplyResources = "Appearance.FontData";
            this.lblTemperature.Appearance = appearance3;
            resources.ApplyResources(this.lblTemperature, "lblTemperature");
            this.lblTemperature.Name = "lblTemperature";
            // 
            // lblPictureType
            // 
            resources.ApplyResources(appearance4, "Appearance1");
            resources.ApplyResources(appearance4.FontData, "Appearance.FontData1");
            appearance4.ForceApplyResources = "Appearance.FontData1";
            this.lblPictureType.Appearance = appearance4;
            resources.ApplyResources(this.lblPictureType, "lblPictureType");
            this.lblPictureType.Name = "lblPictureType";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.splitContainer1);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.bmpMain);
            this.splitContainer1.Panel1.Controls.Add(this.lblPictureType);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.bmpWorks);
            this.splitContainer1.Panel2.Controls.Add(this.lblWorksPicture);
            // 
            // cbGuideLine
            // 
            resources.ApplyResources(this.cbGuideLine, "cbGuideLine");
            this.cbGuideLine.Name = "cbGuideLine";
            // 
            // ucbMeasure
            // 
            resources.ApplyResources(this.ucbMeasure, "ucbMeasure");
            this.ucbMeasure.Name = "ucbMeasure";
            // 
            // cbBaseLine
            // 
            resources.ApplyResources(this.cbBaseLine, "cbBaseLine");
            this.cbBaseLine.Name = "cbBaseLine";
            // 
            // cbBoundaryLegend
            // 
            resources.ApplyResources(this.cbBoundaryLegend, "cbBoundaryLegend");
            this.cbBoundaryLegend.Name = "cbBoundaryLegend";
            // 
            // lblToolTips
            // 
            this.lblToolTips.BackColor = System.Drawing.SystemColors.Info;
            resources.ApplyResources(this.lblToolTips, "lblToolTips");
            this.lblToolTips.Name = "lblToolTips";
            // 
            // PictureSettingPropertyDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblToolTips);
            this.Controls.Add(this.ucbMeasure);
            this.Controls.Add(this.cbGuideLine);
            this.Controls.Add(this.cbBText);
            this.Controls.Add(this.cbBaseLine);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.lblTemperature);
            this.Controls.Add(this.lblDemo);
            this.Controls.Add(this.cmbDisplayMode);
            this.Controls.Add(this.btn_ResetWorksPicture);
            this.Controls.Add(this.cbApplyVisiSet);
            this.Controls.Add(this.cbSelectedType);
            this.Controls.Add(this.cbTemperatureArea);
            this.Controls.Add(this.cbMaterialLegend);
            this.Controls.Add(this.cbBoundaryLegend);
            this.Controls.Add(this.cbHeatArrow);
            this.Controls.Add(this.cbColorBar);
            this.Controls.Add(this.cbHeatIso);
            this.Controls.Add(this.cbPsiIso);
            this.Controls.Add(this.cbTemperature);
            this.Controls.Add(this.cbPsiArea);
            this.Controls.Add(this.cbIsoLine);
            this.Controls.Add(this.cbNet);
            this.Controls.Add(this.cbBoundary);
            this.Name = "PictureSettingPropertyDlg";
            ((System.ComponentModel.ISupportInitialize)(this.cbTemperatureArea)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbColorBar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbMaterialLegend)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbHeatArrow)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbBText)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbHeatIso)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbPsiIso)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbTemperature)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbPsiArea)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbIsoLine)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbNet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbBoundary)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbSelectedType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbApplyVisiSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbDisplayMode)).EndInit();
            this.panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.cbGuideLine)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbMeasure)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbBaseLine)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbBoundaryLegend)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #region Private_Vars

        /// <summary>
        /// 当前图片
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraPictureBox bmpMain;
        /// <summary>
        /// 标准图片
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraPictureBox bmpWorks;
        /// <summary>
        /// Mirrors HeatFlowColorElement.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbTemperatureArea;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbColorBar;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbMaterialLegend;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbHeatArrow;
        /// <summary>
        /// Mirrors BText.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbBText;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbHeatIso;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbPsiIso;
        /// <summary>
        /// Mirrors TemperatureLabel.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbTemperature;
        /// <summary>
        /// Psi区域
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbPsiArea;
        /// <summary>
        /// 标准图标题
        /// </summary>
        private Infragistics.Win.Misc.UltraLabel lblWorksPicture;
        /// <summary>
        /// Mirrors UvValueSectionElement.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbIsoLine;
        /// <summary>
        /// Mirrors PsiNetElement.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbNet;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbBoundary;
        /// <summary>
        /// 图片类型
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cbSelectedType;
        /// <summary>
        /// Mirrors ApplyVisiFromCurrentView.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbApplyVisiSet;
        private Infragistics.Win.Misc.UltraLabel lblDemo;
        /// <summary>
        /// Wired in InitializeComponent to btn_DefaultCopy_Click, which raises
        /// OnApplyWorksSettings. Its tooltip is set in the constructor.
        /// </summary>
        private Infragistics.Win.Misc.UltraButton btn_ResetWorksPicture;
        /// <summary>
        /// 显示模式
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cmbDisplayMode;
        private Infragistics.Win.Misc.UltraLabel lblTemperature;
        /// <summary>
        /// Its text is rebuilt from the current bitmap type in RefreshCombox.
        /// </summary>
        private Infragistics.Win.Misc.UltraLabel lblPictureType;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.SplitContainer splitContainer1;
        /// <summary>
        /// 参考线
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbGuideLine;
        /// <summary>
        /// Mirrors Measure.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbMeasure;
        /// <summary>
        /// Mirrors BaseLine.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbBaseLine;
        /// <summary>
        /// Mirrors BoundaryLegendElement.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbBoundaryLegend;
        private System.Windows.Forms.Label lblToolTips;
        #endregion
    }
}
