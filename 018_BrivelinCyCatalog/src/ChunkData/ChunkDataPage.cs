/*
 * Defines the base for pages on the "Data" tab, a combo box item that wraps such a page, and the
 * page that edits the info chunk. Each page is built with a FourCC ID and a description. Callers
 * give it an existing chunk through ReadChunk, fill its controls through Initialize, and get a
 * chunk back from WriteChunk. InfoChunkPage keeps one decoded CygFileInfo between those calls:
 * ReadChunk decodes it, Initialize copies it into the controls, and WriteChunk copies the controls
 * back before encoding. A tooltip preview on one label follows the title, text and image as the
 * user edits them.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Brivelin.CyCatalog.ChunkData
{
    using CyGUI;
    using CyUtil;
    using CyUtil.IO;
    using ResourceHelper = Brivelin.CyCatalog.ResourceHelper;
    using MeltaBex.Files;

    /// <summary>
    /// Helper class containing reference to ChunkDataPage object and boolean
    /// flag signifying existing or newly created chunk. Used for combo box item.
    /// </summary>
    public class ChunkDataComboBoxItem
    {
        #region -- Member Variables --

        /// <summary>
        /// Marks the wrapped page as an existing chunk (true) or a newly created one (false). Only
        /// the two-argument constructor sets it, and it has no setter.
        /// </summary>
        private bool _existing;
        private ChunkDataPage _page;
        /// <summary>
        /// Holds the enum's zero value until a caller assigns Operation, because neither
        /// constructor sets it.
        /// </summary>
        private ChunkDataOperationType _operation;
        /// <summary>
        /// A slot the caller owns; this class stores and returns it and never reads it.
        /// </summary>
        private object _tag;

        #endregion

        #region -- Constructors --

        /// <summary>
        /// Leaves the page unset, so Text and ToString, which read the page's description, need an
        /// item built with the other constructor.
        /// </summary>
        public ChunkDataComboBoxItem()
        : base()
        {
        }

        /// <summary>
        /// This is the only way to attach a page and set Existing. The page is a reference type, so
        /// the item and the caller share the same page object.
        /// </summary>
        public ChunkDataComboBoxItem( ChunkDataPage page, bool existing )
        {
            _page = page;
            _existing = existing;
        }

        #endregion

        #region -- Public Properties --

        /// <summary>
        /// The text is read from the page on every call, so the combo box shows the
        /// ChunkDescription the page was built with.
        /// </summary>
        public string Text
        {
            get { return _page.ChunkDescription; }
        }

        public ChunkDataPage Page
        {
            get { return _page; }
        }

        /// <summary>
        /// Unlike Page and Existing, this property can be set, so callers can change the operation
        /// after the item is already in the combo box.
        /// </summary>
        public ChunkDataOperationType Operation
        {
            get { return _operation; }
            set { _operation = value; }
        }

        public bool Existing
        {
            get { return _existing; }
        } 

        public object Tag
        {
            get { return _tag; }
            set { _tag = value; }
        }

        #endregion

        #region -- Object Overrides --

        /// <summary>
        /// ComboBox shows each item by calling ToString, which is why this returns the page
        /// description and not the type name.
        /// </summary>
        public override string ToString()
        {
            return Text;
        }

        #endregion
    }

    /// <summary>
    /// Base class for chunk data pages of "Data" tab.
    /// </summary>
    public class ChunkDataPage : UserControl
    {
        #region -- Member Variables --

        /// <summary>
        /// Set once by the two-argument constructor and exposed only through getters. The
        /// parameterless constructor leaves the ID at its default and the description null.
        /// </summary>
        private FourCC _chunkID;
        private string _chunkDescription;

        #endregion

        #region -- Constructors --

        public ChunkDataPage()
        {
        }

        public ChunkDataPage( FourCC chunkID, string chunkDescription )
        {
            _chunkID = chunkID;
            _chunkDescription = chunkDescription;
        }

        #endregion

        #region -- Public Properties --

        public FourCC ChunkID
        {
            get { return _chunkID; }
        }

        public string ChunkDescription
        {
            get { return _chunkDescription; }
        }

        #endregion

        #region -- Public Methods --

        /// <summary>
        /// Must be ovrriden. Called for newly created page should initializes its own GUI.
        /// </summary>
        public virtual void Initialize()
        {
        }

        /// <summary>
        /// Must be overriden to read chunk data and fill page's GUI.
        /// </summary>
        public virtual void ReadChunk( FileChunk fileChunk )
        {
        }

        /// <summary>
        /// Must be overriden to write chunk data.
        /// </summary>
        /// <returns>Chunk data as FileChunk object</returns>
        public virtual FileChunk WriteChunk()
        {
            // The base page produces no chunk, so callers get null unless a subclass overrides
            // this.
            return null;
        }

        #endregion
    }

    /// <summary>
    /// Edits the info chunk: object type, comment and additional info, two groups of link fields,
    /// and a tooltip title, text and image. _fileInfo is the only state shared by ReadChunk,
    /// Initialize, WriteChunk and the image button. Controls and data are copied into each other
    /// only inside FillWithData.
    /// </summary>
    public class InfoChunkPage : ChunkDataPage
    {
        private System.Windows.Forms.GroupBox _grpbCompany;
        private System.Windows.Forms.GroupBox _grpbAdditional;
                private System.Windows.Forms.TextBox _txtbAdditionalLinkText;
                private System.Windows.Forms.Label _lblAdditionalLinkText;
                private System.Windows.Forms.TextBox _txtbAdditionalLink;
                private System.Windows.Forms.TextBox _txtbAdditionalText;
                private System.Windows.Forms.Label _lblAdditionalLink;
                private System.Windows.Forms.Label _lblAdditionalText;
                private System.Windows.Forms.GroupBox _grpbInfo;
                private System.Windows.Forms.Label _lblInfoAdditional;
                private System.Windows.Forms.TextBox _txtbInfoAdditional;
                private System.Windows.Forms.Label _lblInfoComment;
                private System.Windows.Forms.Label _lblInfoObjectType;
                private System.Windows.Forms.ComboBox _comboObjectType;
                private System.Windows.Forms.TextBox _txtbInfoComment;
                private System.Windows.Forms.GroupBox _grpbToolTip;
                private System.Windows.Forms.Label _lblToolTipImage;
                private System.Windows.Forms.TextBox _txtbToolTipText;
                private System.Windows.Forms.TextBox _txtbToolTipTitle;
                private System.Windows.Forms.Label _lblToolTipText;
                private System.Windows.Forms.Label _lblToolTipTitle;
                private System.Windows.Forms.Button _buttonToolTipOpenImage;
                private System.Windows.Forms.Label _lblToolTipImageInfo;
                private System.Windows.Forms.TextBox _txtbCompanyLink;
                        private System.Windows.Forms.TextBox _txtbCompanyLinkText;
                private System.Windows.Forms.Label _lblCompanyLinkText;
                        private System.Windows.Forms.TextBox _txtbCompany;
                private System.Windows.Forms.Label _lblCompanyLink;
                private System.Windows.Forms.Label _lblCompany;
        private Label _lblToolTipImageLabel;
        /// <summary>
        /// Shows the hover preview on _lblToolTipImageLabel. Its image is set on the manager-wide
        /// Appearance.
        /// </summary>
        private Infragistics.Win.UltraWinToolTip.UltraToolTipManager _ultraToolTipManager;
        private System.ComponentModel.IContainer _components;
        /// <summary>
        /// Null until ReadChunk decodes a chunk, the image button is used, or WriteChunk creates an
        /// empty object. Every reader below checks it for null first.
        /// </summary>
        private CygFileInfo _fileInfo;

        #region -- Constructors --
        /// <summary>
        /// Default constructor.
        /// </summary>
        public InfoChunkPage()
            : base( BrivelinChunkIDs.CYG_CHUNK_ID_INFO, ResourceHelper.GetString( "InfoChunkPage.ChunkDescription" ) )
        {
            // Builds all controls here, so the field references used by FillWithData and the
            // preview helpers exist before any other member runs.
            this.InitializeComponents();
        }

        #endregion

        #region -- Main --
        /// <summary>
        /// Initializes GUI.
        /// </summary>
        public override void Initialize()
        {
            // Loads _fileInfo into the controls. ReadChunk only stores data, so an existing chunk
            // appears in the controls only when Initialize runs after ReadChunk. With no data yet,
            // the object type combo just selects its first item.
            this.FillWithData(false);
        }

        public override void ReadChunk(FileChunk fileChunk)
        {
            // Only decodes; no control is touched here.
            _fileInfo = CygFile.DecodeInfoChunk( fileChunk );
        }

        public override FileChunk WriteChunk()
        {
            // Copies the current control values into _fileInfo before encoding, creating _fileInfo
            // if no chunk was read, so edits made since Initialize reach the chunk.
            FillWithData(true);
            return CygFile.CreateInfoChunk( _fileInfo );
        }
            

        #endregion

        #region -- Service Methods --

        /// <summary>
        /// Copies in one direction: save=true copies controls into _fileInfo, and save=false copies
        /// _fileInfo into controls. Both branches pair the same properties with the same controls.
        /// A field added or remapped in one branch must be mirrored in the other, or values will
        /// not survive a read and write.
        /// </summary>
        private void FillWithData(bool save)
        {
            if (_fileInfo == null)
            {
                // Saving with nothing loaded starts from a fresh CygFileInfo. Loading with nothing
                // loaded selects the first object type and leaves the text boxes as the designer
                // set them.
                if(save)
                    _fileInfo = new CygFileInfo();
                else
                {
                    _comboObjectType.SelectedIndex = 0;
                    return;
                }
            }

            if (save)
            {
                // SelectedIndex is -1 when nothing is selected, which stores NotSpecified.
                // Otherwise the index itself is cast to CygObjectType, so the combo's item order
                // must match the enum values. For example, selecting the third item stores the
                // enum member whose value is 2.
                if (_comboObjectType.SelectedIndex >= 0)
                    _fileInfo.ObjectType = (CygObjectType) _comboObjectType.SelectedIndex;
                else
                    _fileInfo.ObjectType = CygObjectType.NotSpecified;
                _fileInfo.AdditionalInfo = _txtbInfoAdditional.Text;               
                _fileInfo.Comment = _txtbInfoComment.Text;                 
                // The Product fields come from the _txtbCompany boxes, and the Company fields from
                // the _txtbAdditional boxes. The load branch below uses the same pairing.
                _fileInfo.Product = _txtbCompany.Text;
                _fileInfo.ProductLink = _txtbCompanyLink.Text;        
                _fileInfo.ProductLinkText = _txtbCompanyLinkText.Text;      
                _fileInfo.Company = _txtbAdditionalText.Text;              
                _fileInfo.CompanyLink = _txtbAdditionalLink.Text;               
                _fileInfo.CompanyLinkText = _txtbAdditionalLinkText.Text;        
                _fileInfo.ToolTipTitle = _txtbToolTipTitle.Text;              
                _fileInfo.ToolTipText = _txtbToolTipText.Text;              
            }
            else
            {
                // The reverse cast turns the stored enum value into the item index. ComboBox
                // throws ArgumentOutOfRangeException for an index outside -1 to Items.Count - 1,
                // so with the four designer items only values -1 through 3 load here.
                _comboObjectType.SelectedIndex = (int)_fileInfo.ObjectType;               
                _txtbInfoAdditional.Text = _fileInfo.AdditionalInfo;               
                _txtbInfoComment.Text = _fileInfo.Comment;                 
                _txtbCompany.Text = _fileInfo.Product;                      
                _txtbCompanyLink.Text = _fileInfo.ProductLink;                  
                _txtbCompanyLinkText.Text = _fileInfo.ProductLinkText;         
                _txtbAdditionalText.Text = _fileInfo.Company;                 
                _txtbAdditionalLink.Text = _fileInfo.CompanyLink;              
                _txtbAdditionalLinkText.Text = _fileInfo.CompanyLinkText;      
                _txtbToolTipTitle.Text = _fileInfo.ToolTipTitle;     
                _txtbToolTipText.Text = _fileInfo.ToolTipText;
                // TextChanged fires only when a box's text actually changes. These explicit calls
                // make sure the image label and the preview show the loaded image even when both
                // tooltip texts already matched the stored ones.
                UpdateImageInfoLabel();
                UpdateTooltipPreview();
            }
        }

        /// <summary>
        /// Shows either the "none" resource text or the formatted image details. The format string
        /// receives width, height and PixelFormat as arguments 0, 1 and 2; for example, a 64 by 32
        /// image passes 64, 32 and its pixel format. With no _fileInfo the label keeps its current
        /// text.
        /// </summary>
        private void UpdateImageInfoLabel()
        {
            if (_fileInfo != null)
            {
                if (_fileInfo.ToolTipImage == null)                
                    _lblToolTipImageInfo.Text = ResourceHelper.GetString("CIChunkTooltipImageNone");   
                else
                    _lblToolTipImageInfo.Text = string.Format(ResourceHelper.GetString("CIChunkTooltipImageInfo"), _fileInfo.ToolTipImage.Width,
                                                              _fileInfo.ToolTipImage.Height,
                                                              _fileInfo.ToolTipImage.PixelFormat);
            }
        }      

        private void UpdateTooltipPreview()
        {
            // The preview is the tooltip attached to _lblToolTipImageLabel, so hovering that label
            // shows how the stored tooltip will look. The same text goes into both the plain and
            // the formatted text properties.
            Infragistics.Win.UltraWinToolTip.UltraToolTipInfo ultraToolTipInfo = _ultraToolTipManager.GetUltraToolTip(_lblToolTipImageLabel);
            ultraToolTipInfo.ToolTipTitle = _txtbToolTipTitle.Text;
            ultraToolTipInfo.ToolTipText = _txtbToolTipText.Text;
            ultraToolTipInfo.ToolTipTextFormatted = _txtbToolTipText.Text;
            // With no _fileInfo the previous image stays on the manager.
            if(_fileInfo != null)
                _ultraToolTipManager.Appearance.Image = _fileInfo.ToolTipImage;
        }

        #endregion


        #region -- Events --
       
        /// <summary>
        /// Creates _fileInfo on demand, so a chosen image is kept even when no chunk was read.
        /// WriteChunk then reuses that object instead of creating a new one, so the image reaches
        /// the written chunk.
        /// </summary>
        private void OpenImage_Click(object sender, EventArgs e)
        {
            // Passes the loaders that IOManager registers for CyFileType.Image to the dialog.
            CyOpenFileDialog dialog = new CyOpenFileDialog( CyFileType.Image, IOManager.IORegistry[CyFileType.Image].Loaders);
            if ( dialog.ShowDialog( this ) == DialogResult.OK )
            {
                if (_fileInfo == null)
                    _fileInfo = new CygFileInfo();
                _fileInfo.ToolTipImage = System.Drawing.Image.FromFile( dialog.ChosenFile );
                UpdateImageInfoLabel();
                UpdateTooltipPreview();
            }  
        }

        /// <summary>
        /// Refreshes the preview on each change to the title box; Initialize loading a stored title
        /// triggers this too.
        /// </summary>
        private void _txtbToolTipTitle_TextChanged( object sender, EventArgs e )
        {
            UpdateTooltipPreview();
        }

       

        /// <summary>
        /// Event handler for text changed. Updates preview.
        /// </summary>
        private void _txtbToolTipText_TextChanged( object sender, EventArgs e )
        {
            UpdateTooltipPreview();
        }

        #endregion

        protected override void Dispose( bool disposing )
        {
            // _components holds the tooltip manager, so disposing it releases the manager. The
            // base UserControl disposes the child controls.
            if ( disposing && _components != null )
                _components.Dispose();
            base.Dispose( disposing );
        }

        #region -- Component Designer generated code --

        private void InitializeComponents()
        {
            // The container must exist before the tooltip manager is created below, because the
            // manager is added to it.
            this._components = new System.ComponentModel.Container();
            // Text, size and position come from this class's resources. Each ApplyResources call
            // below looks them up by the given control name.
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( InfoChunkPage ) );
            this._grpbCompany = new System.Windows.Forms.GroupBox();
            this._txtbCompanyLinkText = new System.Windows.Forms.TextBox();
            this._lblCompanyLinkText = new System.Windows.Forms.Label();
            this._txtbCompanyLink = new System.Windows.Forms.TextBox();
            this._txtbCompany = new System.Windows.Forms.TextBox();
            this._lblCompanyLink = new System.Windows.Forms.Label();
            this._lblCompany = new System.Windows.Forms.Label();
            this._grpbInfo = new System.Windows.Forms.GroupBox();
            this._txtbInfoAdditional = new System.Windows.Forms.TextBox();
            this._lblInfoAdditional = new System.Windows.Forms.Label();
            this._txtbInfoComment = new System.Windows.Forms.TextBox();
            this._comboObjectType = new System.Windows.Forms.ComboBox();
            this._lblInfoObjectType = new System.Windows.Forms.Label();
            this._lblInfoComment = new System.Windows.Forms.Label();
            this._grpbAdditional = new System.Windows.Forms.GroupBox();
            this._txtbAdditionalLinkText = new System.Windows.Forms.TextBox();
            this._lblAdditionalLinkText = new System.Windows.Forms.Label();
            this._txtbAdditionalLink = new System.Windows.Forms.TextBox();
            this._txtbAdditionalText = new System.Windows.Forms.TextBox();
            this._lblAdditionalLink = new System.Windows.Forms.Label();
            this._lblAdditionalText = new System.Windows.Forms.Label();
            this._grpbToolTip = new System.Windows.Forms.GroupBox();
            this._lblToolTipImageLabel = new System.Windows.Forms.Label();
            this._buttonToolTipOpenImage = new System.Windows.Forms.Button();
            this._lblToolTipImageInfo = new System.Windows.Forms.Label();
            this._lblToolTipImage = new System.Windows.Forms.Label();
            this._txtbToolTipText = new System.Windows.Forms.TextBox();
            this._txtbToolTipTitle = new System.Windows.Forms.TextBox();
            this._lblToolTipText = new System.Windows.Forms.Label();
            this._lblToolTipTitle = new System.Windows.Forms.Label();
            this._ultraToolTipManager = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(this._components);
            // Layout is suspended on the page and on every group box while children are added and
            // resources applied. It is resumed on the same set at the end, so layout does not run
            // after every single change.
            this._grpbCompany.SuspendLayout();
            this._grpbInfo.SuspendLayout();
            this._grpbAdditional.SuspendLayout();
            this._grpbToolTip.SuspendLayout();
            this.SuspendLayout();
            //
            // _grpbCompany
            //
            this._grpbCompany.BackColor = System.Drawing.Color.Transparent;
            this._grpbCompany.Controls.Add(this._txtbCompanyLinkText);
            this._grpbCompany.Controls.Add(this._lblCompanyLinkText);
            this._grpbCompany.Controls.Add(this._txtbCompanyLink);
            this._grpbCompany.Controls.Add(this._txtbCompany);
            this._grpbCompany.Controls.Add(this._lblCompanyLink);
            this._grpbCompany.Controls.Add(this._lblCompany);
            resources.ApplyResources(this._grpbCompany, "_grpbCompany");
            this._grpbCompany.Name = "_grpbCompany";
            this._grpbCompany.TabStop = false;
            //
            // _txtbCompanyLinkText
            //
            resources.ApplyResources(this._txtbCompanyLinkText, "_txtbCompanyLinkText");
            this._txtbCompanyLinkText.Name = "_txtbCompanyLinkText";
            //
            // _lblCompanyLinkText
            //
            resources.ApplyResources(this._lblCompanyLinkText, "_lblCompanyLinkText");
            this._lblCompanyLinkText.Name = "_lblCompanyLinkText";
            //
            // _txtbCompanyLink
            //
            resources.ApplyResources(this._txtbCompanyLink, "_txtbCompanyLink");
            this._txtbCompanyLink.Name = "_txtbCompanyLink";
            //
            // _txtbCompany
            //
            resources.ApplyResources(this._txtbCompany, "_txtbCompany");
            this._txtbCompany.Name = "_txtbCompany";
            //
            // _lblCompanyLink
            //
            resources.ApplyResources(this._lblCompanyLink, "_lblCompanyLink");
            this._lblCompanyLink.Name = "_lblCompanyLink";
            //
            // _lblCompany
            //
            resources.ApplyResources(this._lblCompany, "_lblCompany");
            this._lblCompany.Name = "_lblCompany";

            this._grpbInfo.Controls.Add(this._txtbInfoComment);
            this._grpbInfo.Controls.Add(this._txtbInfoAdditional);
            this._grpbInfo.Controls.Add(this._lblInfoComment);
            this._grpbInfo.Controls.Add(this._lblInfoAdditional);
            this._grpbInfo.Controls.Add(this._comboObjectType);
            this._grpbInfo.Controls.Add(this._lblInfoObjectType);
            resources.ApplyResources(this._grpbInfo, "_grpbInfo");
            this._grpbInfo.Name = "_grpbInfo";
            this._grpbInfo.TabStop = false;
            //
            // _txtbInfoAdditional
            //
            resources.ApplyResources(this._txtbInfoAdditional, "_txtbInfoAdditional");
            this._txtbInfoAdditional.Name = "_txtbInfoAdditional";
            //
            // _lblInfoAdditional
            //
            resources.ApplyResources(this._lblInfoAdditional, "_lblInfoAdditional");
            this._lblInfoAdditional.Name = "_lblInfoAdditional";
            //
            // _txtbInfoComment
            //
            resources.ApplyResources(this._txtbInfoComment, "_txtbInfoComment");
            this._txtbInfoComment.Name = "_txtbInfoComment";
            //
            // _comboObjectType
            //
            this._comboObjectType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this._comboObjectType, "_comboObjectType");
            // Four items in a fixed order. FillWithData casts the selected index to CygObjectType
            // and back, so adding, removing or reordering items changes which enum value each item
            // means.
            this._comboObjectType.Items.AddRange(new object[] {
            resources.GetString("_comboObjectType.Items"),
            resources.GetString("_comboObjectType.Items1"),
            resources.GetString("_comboObjectType.Items2"),
            resources.GetString("_comboObjectType.Items3")});
            this._comboObjectType.Name = "_comboObjectType";
            //
            // _lblInfoObjectType
            //
            resources.ApplyResources(this._lblInfoObjectType, "_lblInfoObjectType");
            this._lblInfoObjectType.Name = "_lblInfoObjectType";
            //
            // _lblInfoComment
            //
            resources.ApplyResources(this._lblInfoComment, "_lblInfoComment");
            this._lblInfoComment.Name = "_lblInfoComment";
            //
            // _grpbAdditional
            //
            this._grpbAdditional.BackColor = System.Drawing.Color.Transparent;
            this._grpbAdditional.Controls.Add(this._txtbAdditionalLinkText);
            this._grpbAdditional.Controls.Add(this._lblAdditionalLinkText);
            this._grpbAdditional.Controls.Add(this._txtbAdditionalLink);
            this._grpbAdditional.Controls.Add(this._txtbAdditionalText);
            this._grpbAdditional.Controls.Add(this._lblAdditionalLink);
            this._grpbAdditional.Controls.Add(this._lblAdditionalText);
            resources.ApplyResources(this._grpbAdditional, "_grpbAdditional");
            this._grpbAdditional.Name = "_grpbAdditional";
            this._grpbAdditional.TabStop = false;
            //
            // _txtbAdditionalLinkText
            //
            resources.ApplyResources(this._txtbAdditionalLinkText, "_txtbAdditionalLinkText");
            this._txtbAdditionalLinkText.Name = "_txtbAdditionalLinkText";
            //
            // _lblAdditionalLinkText
            //
            resources.ApplyResources(this._lblAdditionalLinkText, "_lblAdditionalLinkText");
            this._lblAdditionalLinkText.Name = "_lblAdditionalLinkText";
            //
            // _txtbAdditionalLink
            //
            resources.ApplyResources(this._txtbAdditionalLink, "_txtbAdditionalLink");
            this._txtbAdditionalLink.Name = "_txtbAdditionalLink";
            //
            // _txtbAdditionalText
            //
            resources.ApplyResources(this._txtbAdditionalText, "_txtbAdditionalText");
            this._txtbAdditionalText.Name = "_txtbAdditionalText";
            //
            // _lblAdditionalLink
            //
            resources.ApplyResources(this._lblAdditionalLink, "_lblAdditionalLink");
            this._lblAdditionalLink.Name = "_lblAdditionalLink";
            //
            // _lblAdditionalText
            //
            resources.ApplyResources(this._lblAdditionalText, "_lblAdditionalText");
            this._lblAdditionalText.Name = "_lblAdditionalText";
            //
            // _grpbToolTip
            //
            this._grpbToolTip.Controls.Add(this._lblToolTipImageLabel);
            this._grpbToolTip.Controls.Add(this._buttonToolTipOpenImage);
            this._grpbToolTip.Controls.Add(this._lblToolTipImageInfo);
            this._grpbToolTip.Controls.Add(this._lblToolTipImage);
            this._grpbToolTip.Controls.Add(this._txtbToolTipText);
            this._grpbToolTip.Controls.Add(this._txtbToolTipTitle);
            this._grpbToolTip.Controls.Add(this._lblToolTipText);
            this._grpbToolTip.Controls.Add(this._lblToolTipTitle);
            resources.ApplyResources(this._grpbToolTip, "_grpbToolTip");
            this._grpbToolTip.Name = "_grpbToolTip";
            this._grpbToolTip.TabStop = false;
            //
            // _lblToolTipImageLabel
            //
            this._lblToolTipImageLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this._lblToolTipImageLabel, "_lblToolTipImageLabel");
            this._lblToolTipImageLabel.Name = "_lblToolTipImageLabel";
            //
            // _buttonToolTipOpenImage
            //
            resources.ApplyResources(this._buttonToolTipOpenImage, "_buttonToolTipOpenImage");
            this._buttonToolTipOpenImage.Name = "_buttonToolTipOpenImage";
            this._buttonToolTipOpenImage.UseVisualStyleBackColor = true;
            // This button and the two tooltip text boxes below are the only controls whose events
            // this page handles.
            this._buttonToolTipOpenImage.Click += new System.EventHandler(this.OpenImage_Click);
            //
            // _lblToolTipImageInfo
            //
            resources.ApplyResources(this._lblToolTipImageInfo, "_lblToolTipImageInfo");
            this._lblToolTipImageInfo.Name = "_lblToolTipImageInfo";
            //
            // _lblToolTipImage
            //
            resources.ApplyResources(this._lblToolTipImage, "_lblToolTipImage");
            this._lblToolTipImage.Name = "_lblToolTipImage";
            //
            // _txtbToolTipText
            //
            resources.ApplyResources(this._txtbToolTipText, "_txtbToolTipText");
            this._txtbToolTipText.Name = "_txtbToolTipText";
            this._txtbToolTipText.TextChanged += new System.EventHandler(this._txtbToolTipText_TextChanged);
            //
            // _txtbToolTipTitle
            //
            resources.ApplyResources(this._txtbToolTipTitle, "_txtbToolTipTitle");
            this._txtbToolTipTitle.Name = "_txtbToolTipTitle";
            this._txtbToolTipTitle.TextChanged += new System.EventHandler(this._txtbToolTipTitle_TextChanged);
            //
            // _lblToolTipText
            //
            resources.ApplyResources(this._lblToolTipText, "_lblToolTipText");
            this._lblToolTipText.Name = "_lblToolTipText";
            //
            // _lblToolTipTitle
            //
            resources.ApplyResources(this._lblToolTipTitle, "_lblToolTipTitle");
            this._lblToolTipTitle.Name = "_lblToolTipTitle";

            // ContainingControl ties the tooltip manager to this page, so it can attach tooltips
            // to controls on it such as _lblToolTipImageLabel.
            this._ultraToolTipManager.ContainingControl = this;
            this._ultraToolTipManager.DisplayStyle = Infragistics.Win.ToolTipDisplayStyle.Office2007;

            //
            // InfoChunkPage
            //
            this.Controls.Add(this._grpbToolTip);
            this.Controls.Add(this._grpbAdditional);
            this.Controls.Add(this._grpbInfo);
            this.Controls.Add(this._grpbCompany);
            this.Name = "InfoChunkPage";
            resources.ApplyResources(this, "$this");
            this._grpbCompany.ResumeLayout(false);
            this._grpbCompany.PerformLayout();
            this._grpbInfo.ResumeLayout(false);
            this._grpbInfo.PerformLayout();
            this._grpbAdditional.ResumeLayout(false);
            this._grpbAdditional.PerformLayout();
            this._grpbToolTip.ResumeLayout(false);
            this._grpbToolTip.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion
    }
    
}
