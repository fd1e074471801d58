/*
 * Stores a PDF document as the raw bytes of a chunk and lets the user open it in an outside
 * program. ReadChunk keeps an existing chunk, and the open button writes its bytes to a temporary
 * file and starts that file with Process.Start. WriteChunk builds a new chunk from the file whose
 * path is shown in the path label. When the parent form closes, Form_Closed deletes the temporary
 * file and unhooks itself.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Drawing;
using System.Diagnostics;

namespace Brivelin.CyCatalog.ChunkData
{
    using CyGUI.Controls;
    using CyUtil;
    using CyUtil.IO;
    using ResourceHelper = Brivelin.CyCatalog.ResourceHelper;
    using Brivelin.CyGUI;


    public class PDFChunkPage : ChunkDataPage
    {
        private PathLabel _pathLabel;
        private Label _label1;
        private Infragistics.Win.Misc.UltraButton _buttonOpen;
        private FileChunk _chunk;
        /// <summary>
        /// Empty until the open button writes a temporary copy. Form_Closed skips deletion while it
        /// is empty.
        /// </summary>
        private string _tempPath = string.Empty;
        /// <summary>
        /// True until ReadChunk runs; the open button writes a temporary copy only for a chunk that
        /// was read.
        /// </summary>
        private bool _newChunk = true;
        private readonly Form _parentForm;

        #region -- Constructors --
        /// <summary>
        /// Default constructor.
        /// </summary>
        public PDFChunkPage( Form parent ) :
            base( BrivelinChunkIDs.CYG_CHUNK_ID_PDF, ResourceHelper.GetString( "PDFChunkPage.ChunkDescription" ) )
        {
            InitializeComponent();
            if (parent != null)
            {
                // Lets the page delete its temporary file when the parent form closes. Form_Closed
                // removes this handler again.
                parent.Closed += this.Form_Closed;
            }
            _parentForm = parent;
        }

        #endregion

        #region -- Main --

        /// <summary>
        /// Initializes GUI.
        /// </summary>
        public override void Initialize()
        {
        }

        public override void ReadChunk(FileChunk fileChunk)
        {
            _chunk = fileChunk;
            _buttonOpen.Enabled = true;
            // The label shows a resource text instead of a path, because the data is held in
            // _chunk and not in a file on disk.
            _pathLabel.Text = ResourceHelper.GetString("GenDocLabelSourceEmptyText");
            _newChunk = false;
        }

        public override FileChunk WriteChunk()
        {  
            FileChunk pdfChunk = null;

            try
            {
                pdfChunk = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_PDF );
                // The path comes from the label text, which holds a file name only after the user
                // picks one in OpenClicked. Any exception, such as label text that is not a
                // readable file, makes the method return null.
                FileInfo source = new FileInfo(_pathLabel.Text);
                using( FileStream fileStream = source.Open( FileMode.Open ) )
                {
                    BinaryReader binReader = new BinaryReader( fileStream );
                    // The buffer is sized to the whole file and filled by one Read call.
                    pdfChunk.ChunkData = new byte[(int) fileStream.Length];
                    int bytesRead = binReader.Read( pdfChunk.ChunkData, 0, (int) fileStream.Length );
                    fileStream.Close();
                }
            }
            catch
            {
                return null;
            }
            finally
            {
                // Close runs on the chunk whether reading succeeded or failed.
                if( pdfChunk != null )
                    pdfChunk.Close();
            }

            return pdfChunk;
        }


        #endregion

        #region -- Events --

        /// <summary>
        /// Event handler for OpenDialog call
        /// </summary>
        private void OpenClicked( object sender, EventArgs e )
        {
            // Clicking the path label picks the PDF. Cancelling keeps the previous text.
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Filter = ResourceHelper.GetString( "GenDocPDFFileFilter" );
            if( dialog.ShowDialog( this ) == System.Windows.Forms.DialogResult.OK )
            {
                _pathLabel.Text = dialog.FileName;
            }

            _buttonOpen.Enabled = true;
        }

        /// <summary>
        /// Event handler for Open button click. Saves chunk contents and opens it.
        /// </summary>
        private void OpenButtonClick( object sender, EventArgs e )
        {
            if (!_newChunk)
            {
                int i = 1;
                bool success = false;
                // A failure to write over an existing file adds a counter to the name and retries,
                // for example CIChunkPDFTempFile.pdf, then CIChunkPDFTempFile1.pdf, then
                // CIChunkPDFTempFile12.pdf; the loop ends on success or when a new name also fails.
                _tempPath = Path.Combine(Path.GetTempPath(), "CIChunkPDFTempFile.pdf");
                while (success == false)
                {
                    bool existed = File.Exists(_tempPath);
                    try
                    {
                        FileInfo fileInfo = new FileInfo(_tempPath);
                        using (FileStream fileStream = fileInfo.Open(FileMode.Create))
                        {
                            fileStream.Write(_chunk.ChunkData, 0 , _chunk.ChunkData.Length);
                            fileStream.Close();
                            success = true;
                            // FileStream.Name gives the full path actually written, which is the
                            // file launched below and the file Form_Closed deletes.
                            _tempPath = fileStream.Name;
                        }
                    }
                    catch (Exception exc)
                    {
                        // A name that did not exist before cannot be a leftover copy in use, so
                        // trying another name would not help. The error is shown and nothing is
                        // launched.
                        if (!existed)
                        {
                            MessageBox.Show(exc.Message);
                            return;
                        }
                        string fileName = Path.GetFileNameWithoutExtension(_tempPath) + (i++).ToString();
                        _tempPath = Path.Combine(Path.GetDirectoryName(_tempPath), fileName + Path.GetExtension(_tempPath));
                    }                    
                }
            }
            
            Process proc = new Process();
            // After a successful write _tempPath is absolute, and Path.Combine returns a rooted
            // second argument unchanged, so this launches exactly the file written above.
            proc.StartInfo.FileName = Path.Combine(Path.GetTempPath(), _tempPath);
            try
            {
                proc.Start();
            }
            catch (Exception exc)
            {
                // A failed launch is reported in a message box and not rethrown.
                DialogResult result = MessageBox.Show(exc.Message);
            }
            
        }

        private void Form_Closed(object sender, EventArgs e)
        {
            if (_tempPath != string.Empty)
            {
                try
                {
                    if(File.Exists(_tempPath))
                        File.Delete(_tempPath);
                }
                catch (Exception exc)
                {
                    // A failed delete is logged as a warning and not shown, because the form is
                    // already closing.
                    Logging.Log(this, "CIChunkPDFDeleteError", exc.Message, LoggingType.Warning);                    
                }
            }
            if (_parentForm != null)
            {
                // Unhooking lets the closed form drop its reference to this page.
                _parentForm.Closed -= this.Form_Closed;
            }
        }

        #endregion

        #region -- Component Designer generated code --
        
        private void InitializeComponent()
        {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(PDFChunkPage));
            this._pathLabel = new PathLabel();
            this._label1 = new System.Windows.Forms.Label();
            this._buttonOpen = new Infragistics.Win.Misc.UltraButton();
            this.SuspendLayout();
            // 
            // _pathLabel
            // 
            this._pathLabel.AccessibleDescription = resources.GetString("_pathLabel.AccessibleDescription");
            this._pathLabel.AccessibleName = resources.GetString("_pathLabel.AccessibleName");
            this._pathLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("_pathLabel.Anchor")));
            this._pathLabel.AutoSize = ((bool)(resources.GetObject("_pathLabel.AutoSize")));
            this._pathLabel.BackColor = SystemColors.ControlLightLight;
            this._pathLabel.BorderStyle = BorderStyle.Fixed3D;
            this._pathLabel.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("_pathLabel.Dock")));
            this._pathLabel.Enabled = ((bool)(resources.GetObject("_pathLabel.Enabled")));
            this._pathLabel.Font = ((System.Drawing.Font)(resources.GetObject("_pathLabel.Font")));
            this._pathLabel.Image = ((System.Drawing.Image)(resources.GetObject("_pathLabel.Image")));
            this._pathLabel.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("_pathLabel.ImageAlign")));
            this._pathLabel.ImageIndex = ((int)(resources.GetObject("_pathLabel.ImageIndex")));
            this._pathLabel.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("_pathLabel.ImeMode")));
            this._pathLabel.Location = ((System.Drawing.Point)(resources.GetObject("_pathLabel.Location")));
            this._pathLabel.Name = "_pathLabel";
            this._pathLabel.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("_pathLabel.RightToLeft")));
            this._pathLabel.Size = ((System.Drawing.Size)(resources.GetObject("_pathLabel.Size")));
            this._pathLabel.TabIndex = ((int)(resources.GetObject("_pathLabel.TabIndex")));
            this._pathLabel.Text = resources.GetString("_pathLabel.Text");
            this._pathLabel.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("_pathLabel.TextAlign")));
            this._pathLabel.Visible = ((bool)(resources.GetObject("_pathLabel.Visible")));
            this._pathLabel.Click += new System.EventHandler(this.OpenClicked);
            // 
            // _label1
            // 
            this._label1.AccessibleDescription = resources.GetString("_label1.AccessibleDescription");
            this._label1.AccessibleName = resources.GetString("_label1.AccessibleName");
            this._label1.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("_label1.Anchor")));
            this._label1.AutoSize = ((bool)(resources.GetObject("_label1.AutoSize")));
            this._label1.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("_label1.Dock")));
            this._label1.Enabled = ((bool)(resources.GetObject("_label1.Enabled")));
            this._label1.Font = ((System.Drawing.Font)(resources.GetObject("_label1.Font")));
            this._label1.Image = ((System.Drawing.Image)(resources.GetObject("_label1.Image")));
            this._label1.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("_label1.ImageAlign")));
            this._label1.ImageIndex = ((int)(resources.GetObject("_label1.ImageIndex")));
            this._label1.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("_label1.ImeMode")));
            this._label1.Location = ((System.Drawing.Point)(resources.GetObject("_label1.Location")));
            this._label1.Name = "_label1";
            this._label1.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("_label1.RightToLeft")));
            this._label1.Size = ((System.Drawing.Size)(resources.GetObject("_label1.Size")));
            this._label1.TabIndex = ((int)(resources.GetObject("_label1.TabIndex")));
            this._label1.Text = resources.GetString("_label1.Text");
            this._label1.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("_label1.TextAlign")));
            this._label1.Visible = ((bool)(resources.GetObject("_label1.Visible")));
            // 
            // _buttonOpen
            // 
            this._buttonOpen.AccessibleDescription = resources.GetString("_buttonOpen.AccessibleDescription");
            this._buttonOpen.AccessibleName = resources.GetString("_buttonOpen.AccessibleName");
            this._buttonOpen.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("_buttonOpen.Anchor")));
            this._buttonOpen.AutoSize = ((bool)(resources.GetObject("_buttonOpen.AutoSize")));
            this._buttonOpen.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("_buttonOpen.BackgroundImage")));
            this._buttonOpen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.VisualStudio2005Button;
            this._buttonOpen.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("_buttonOpen.Dock")));
            this._buttonOpen.Enabled = ((bool)(resources.GetObject("_buttonOpen.Enabled")));
            this._buttonOpen.Font = ((System.Drawing.Font)(resources.GetObject("_buttonOpen.Font")));
            this._buttonOpen.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("_buttonOpen.ImeMode")));
            this._buttonOpen.Location = ((System.Drawing.Point)(resources.GetObject("_buttonOpen.Location")));
            this._buttonOpen.Name = "_buttonOpen";
            this._buttonOpen.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("_buttonOpen.RightToLeft")));
            this._buttonOpen.Size = ((System.Drawing.Size)(resources.GetObject("_buttonOpen.Size")));
            this._buttonOpen.TabIndex = ((int)(resources.GetObject("_buttonOpen.TabIndex")));
            this._buttonOpen.Text = resources.GetString("_buttonOpen.Text");
            this._buttonOpen.Visible = ((bool)(resources.GetObject("_buttonOpen.Visible")));
            this._buttonOpen.Click += new System.EventHandler(this.OpenButtonClick);
            // 
            // PDFChunkPage
            // 
            this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
            this.AccessibleName = resources.GetString("$this.AccessibleName");
            this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
            this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
            this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
            this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
            this.Controls.Add(this._buttonOpen);
            this.Controls.Add(this._pathLabel);
            this.Controls.Add(this._label1);
            this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
            this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
            this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
            this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
            this.Name = "PDFChunkPage";
            this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
            this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
            this.ResumeLayout(false);
        }
        #endregion
    }
}
