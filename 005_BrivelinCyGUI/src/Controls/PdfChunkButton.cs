namespace Brivelin.CyGUI.Controls
{
  using System;
  using System.ComponentModel;
  using System.Diagnostics;
  using System.IO;
  using System.Windows.Forms;
  using Brivelin.PrilaZo;
  using Brivelin.PrilaZo.IO;

  /// <summary>
  /// Button that opens the PDF document held in a file chunk. It is enabled only while it holds
  /// a chunk with data; a click writes the data to a temporary .pdf file and opens it through the
  /// shell.
  /// </summary>
  [ToolboxItem(true)]
  public class PdfChunkButton : Button
  {
    #region Fields (1)

    private FileChunk pdfChunk;

    #endregion Fields

    #region Constructors (1)

    public PdfChunkButton() : base()
    {
      Enabled = false;
    }

    #endregion Constructors

    #region Properties (1)

    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public FileChunk PdfChunk
    {
      get { return pdfChunk; }
      set
      {
        pdfChunk = value;
        Enabled = pdfChunk != null && pdfChunk.ChunkData != null && pdfChunk.ChunkData.Length > 0;
      }
    }

    #endregion Properties

    #region Overrides (1)

    protected override void OnClick(EventArgs e)
    {
      base.OnClick(e);
      if (pdfChunk == null || pdfChunk.ChunkData == null || pdfChunk.ChunkData.Length == 0)
      {
        return;
      }
      try
      {
        string pdfFile = Path.ChangeExtension(Path.GetTempFileName(), ".pdf");
        File.WriteAllBytes(pdfFile, pdfChunk.ChunkData);
        Process.Start(pdfFile);
      }
      catch (Exception ex)
      {
        Logging.Log(this, "Open pdf chunk", ex, LoggingType.ExceptionCaught);
      }
    }

    #endregion Overrides
  }
}
