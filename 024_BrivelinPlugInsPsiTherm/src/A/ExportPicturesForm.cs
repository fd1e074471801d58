/*
 * Builds a fixed preview window. On Load, four pictures of the owner's current view (layout,
 * thermal mesh, measure, psi results) are requested from PsiExportController.CreatePicture and
 * placed in the 2×2 grid of large boxes. InitializeComponent creates and places every box and
 * wires FormLoad to Load.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Brivelin.PlugIns.PsiTherm;
using Brivelin.PlugIns.PsiTherm.Forms.FuExport;
using System.Resources;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
namespace A{
/// <summary>
/// Form that previews four images of the owner's current view. Each PictureBox keeps its designer
/// image when the matching image is null.
/// </summary>
internal class ExportPicturesForm : Form
{
 /// <summary>
 /// Set only by the owner-taking constructor.
 /// </summary>
 private PsiExportController owner;
 private System.ComponentModel.IContainer components;
 private PictureBox pictureTopLeft;
 private PictureBox pictureTopRight;
 private PictureBox pictureBottomLeft;
 private PictureBox pictureBottomRight;
 private PictureBox pictureSide1;
 private PictureBox pictureSide2;
 private PictureBox pictureSide3;
 private PictureBox pictureSide4;
 private PictureBox pictureSide5;
 private PictureBox pictureSide6;
 private PictureBox pictureSide7;
 public ExportPicturesForm() { InitializeComponent(); }
 /// <summary>
 /// The owner must be set before Load fires, because FormLoad reads owner.MainControl. The parameterless
 /// constructor leaves it null.
 /// </summary>
 public ExportPicturesForm(PsiExportController owner):this(){this.owner=owner;}
 /// <summary>
 /// Fills the four large boxes only. The seven side boxes are never assigned an image here.
 /// </summary>
 private void FormLoad(object sender, System.EventArgs e){IView view=owner.MainControl.TheViewRef;Bitmap bitmap=PsiExportController.CreatePicture(PrintoutPicture.Layout,view);
 // One bitmap variable is reused for each request in turn. Every call uses the same view.
 if(bitmap!=null)pictureTopLeft.Image=bitmap;if((bitmap=PsiExportController.CreatePicture(PrintoutPicture.ThermalMesh,view))!=null)this.pictureTopRight.Image=bitmap;if((bitmap=PsiExportController.CreatePicture(PrintoutPicture.Measure,view))!=null)this.pictureBottomLeft.Image=bitmap;
 if((bitmap=PsiExportController.CreatePicture(PrintoutPicture.PsiResults,view))!=null)this.pictureBottomRight.Image=bitmap;}
 /// <summary>
 /// Disposes the designer container, then lets the base form dispose its child controls.
 /// </summary>
 protected override void Dispose( bool disposing ){if( disposing && components != null )components.Dispose();base.Dispose( disposing );}
 /// <summary>
 /// The large boxes are 300 pixels wide at x 5 and 311, leaving a 6-pixel gap; the side boxes sit
 /// at x 800, each 81 pixels below the last (75 high plus 6). The client width of 892 is 800 + 80 +
 /// 12.
 /// </summary>
 private void InitializeComponent(){this.pictureTopLeft = new PictureBox();this.pictureTopRight = new PictureBox();this.pictureBottomLeft = new PictureBox();this.pictureBottomRight = new PictureBox();
 this.pictureSide1 = new PictureBox();this.pictureSide2 = new PictureBox();this.pictureSide3 = new PictureBox();this.pictureSide4 = new PictureBox();
 this.pictureSide5 = new PictureBox();this.pictureSide6 = new PictureBox();this.pictureSide7 = new PictureBox();
 ((System.ComponentModel.ISupportInitialize)(this.pictureTopLeft)).BeginInit();((System.ComponentModel.ISupportInitialize)(this.pictureTopRight)).BeginInit();
 ((System.ComponentModel.ISupportInitialize)(this.pictureBottomLeft)).BeginInit();((System.ComponentModel.ISupportInitialize)(this.pictureBottomRight)).BeginInit();
 ((System.ComponentModel.ISupportInitialize)(this.pictureSide1)).BeginInit();((System.ComponentModel.ISupportInitialize)(this.pictureSide2)).BeginInit();
 ((System.ComponentModel.ISupportInitialize)(this.pictureSide3)).BeginInit();((System.ComponentModel.ISupportInitialize)(this.pictureSide4)).BeginInit();
 ((System.ComponentModel.ISupportInitialize)(this.pictureSide5)).BeginInit();((System.ComponentModel.ISupportInitialize)(this.pictureSide6)).BeginInit();((System.ComponentModel.ISupportInitialize)(this.pictureSide7)).BeginInit();
 this.SuspendLayout();this.pictureTopLeft.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureTopLeft.Location = new System.Drawing.Point(5, 3);
 this.pictureTopLeft.Name = TF.L(51368); this.pictureTopLeft.Size = new System.Drawing.Size(300, 300);this.pictureTopLeft.TabIndex = 0;this.pictureTopLeft.TabStop = false;
 this.pictureTopRight.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureTopRight.Location = new System.Drawing.Point(311, 3);
 this.pictureTopRight.Name = TF.L(51391);this.pictureTopRight.Size = new System.Drawing.Size(300, 300);this.pictureTopRight.TabIndex = 2;this.pictureTopRight.TabStop = false;
 this.pictureBottomLeft.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureBottomLeft.Location = new System.Drawing.Point(5, 309);
 this.pictureBottomLeft.Name = TF.L(51414);this.pictureBottomLeft.Size = new System.Drawing.Size(300, 300);this.pictureBottomLeft.TabIndex = 0;this.pictureBottomLeft.TabStop = false;
 this.pictureBottomRight.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureBottomRight.Location = new System.Drawing.Point(311, 309);
 this.pictureBottomRight.Name = TF.L(51437);this.pictureBottomRight.Size = new System.Drawing.Size(300, 300);this.pictureBottomRight.TabIndex = 2;this.pictureBottomRight.TabStop = false;
 this.pictureSide1.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureSide1.Location = new System.Drawing.Point(800, 3);
 this.pictureSide1.Name = TF.L(51460);this.pictureSide1.Size = new System.Drawing.Size(80, 75);this.pictureSide1.TabIndex = 3;this.pictureSide1.TabStop = false;
 this.pictureSide2.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureSide2.Location = new System.Drawing.Point(800, 84);
 this.pictureSide2.Name = TF.L(51483);this.pictureSide2.Size = new System.Drawing.Size(80, 75);this.pictureSide2.TabIndex = 3;this.pictureSide2.TabStop = false;
 this.pictureSide3.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureSide3.Location = new System.Drawing.Point(800, 165);
 this.pictureSide3.Name = TF.L(51506);this.pictureSide3.Size = new System.Drawing.Size(80, 75);this.pictureSide3.TabIndex = 3;this.pictureSide3.TabStop = false;
 this.pictureSide4.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureSide4.Location = new System.Drawing.Point(800, 246);
 this.pictureSide4.Name = TF.L(51529);this.pictureSide4.Size = new System.Drawing.Size(80, 75);this.pictureSide4.TabIndex = 3;this.pictureSide4.TabStop = false;
 this.pictureSide5.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureSide5.Location = new System.Drawing.Point(800, 327);
 this.pictureSide5.Name = TF.L(51552);this.pictureSide5.Size = new System.Drawing.Size(80, 75);this.pictureSide5.TabIndex = 3;this.pictureSide5.TabStop = false;
 this.pictureSide6.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureSide6.Location = new System.Drawing.Point(800, 408);
 this.pictureSide6.Name = TF.L(51575);this.pictureSide6.Size = new System.Drawing.Size(80, 75);this.pictureSide6.TabIndex = 3;this.pictureSide6.TabStop = false;
 this.pictureSide7.Anchor = ((AnchorStyles)((AnchorStyles.Top)));this.pictureSide7.Location = new System.Drawing.Point(800, 489);
 this.pictureSide7.Name = TF.L(51600);this.pictureSide7.Size = new System.Drawing.Size(80, 75);this.pictureSide7.TabIndex = 3;this.pictureSide7.TabStop = false;
 this.AutoScaleDimensions = new System.Drawing.SizeF(6, 13);this.AutoScaleMode = ((AutoScaleMode)((AutoScaleMode.Font)));
 this.ClientSize = new Size(892, 611);
 this.Controls.Add(this.pictureSide7);this.Controls.Add(this.pictureSide6);this.Controls.Add(this.pictureSide5);this.Controls.Add(this.pictureSide4);
 this.Controls.Add(this.pictureSide3);this.Controls.Add(this.pictureSide2);this.Controls.Add(this.pictureSide1);this.Controls.Add(this.pictureBottomRight);
 this.Controls.Add(this.pictureTopRight);this.Controls.Add(this.pictureBottomLeft);this.Controls.Add(this.pictureTopLeft);this.Name = TF.L(51625); this.Text = TF.L(51625);
 this.Load += new System.EventHandler(FormLoad);((System.ComponentModel.ISupportInitialize)(this.pictureTopLeft)).EndInit();
 ((System.ComponentModel.ISupportInitialize)(this.pictureTopRight)).EndInit();((System.ComponentModel.ISupportInitialize)(this.pictureBottomLeft)).EndInit();
 ((System.ComponentModel.ISupportInitialize)(this.pictureBottomRight)).EndInit();((System.ComponentModel.ISupportInitialize)(this.pictureSide1)).EndInit();
 ((System.ComponentModel.ISupportInitialize)(this.pictureSide2)).EndInit();((System.ComponentModel.ISupportInitialize)(this.pictureSide3)).EndInit();
 ((System.ComponentModel.ISupportInitialize)(this.pictureSide4)).EndInit();((System.ComponentModel.ISupportInitialize)(this.pictureSide5)).EndInit();
 ((System.ComponentModel.ISupportInitialize)(this.pictureSide6)).EndInit();((System.ComponentModel.ISupportInitialize)(this.pictureSide7)).EndInit();this.ResumeLayout(false); } } }
