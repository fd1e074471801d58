/*
 * Provides a rectangle tool that creates BaseImage objects from four corner points. Every image it
 * creates receives the same Image2DProperties instance. That instance is taken from the
 * application's registered base properties for BaseImage, or created as a rectangle-type default.
 * GetFileName loads the chosen picture into that instance's fill properties, so later images use
 * it.
 */
using System;

using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI;
using Brivelin.CyNcStruct;
using Brivelin.CyCore;
using static Brivelin.CyCore.Application;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Graphics2D;
using System.Drawing;

namespace Brivelin.PlugIns.Graphics2D
{
    public class ImageTool : RectTool
    {
        private Image2DProperties ImageProps;

        public ImageTool(Document doc, BFoil foil, string undoText, int nPoints, ToolRectangle.RectType rectType) :
            base(doc, foil, undoText, nPoints, rectType)
        {
            restrictToWorkingPlane = false;
            // Looks up the registered properties for BaseImage at index 0; a fresh rectangle-type
            // set is made only when none is found.
            ImageProps = (Image2DProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(BaseImage), 0);
            if (ImageProps == null)
            {
                ImageProps = new Image2DProperties(typeof(BaseImage), 0, Filled2DType.Rect);
            }
            // Builds the default cursor only when the base class has not already provided one.
            if (cursor == null)
            {
                CreateDefaultCursor(false);
            }
        }

        /// <summary>
        /// Returns true only when a file was chosen and loaded. The previous image is disposed
        /// before loading, so a failed load leaves no image assigned.
        /// </summary>
        public bool GetFileName()
        {
            CyOpenFileDialog dialog = new CyOpenFileDialog(CyFileType.Image);

            if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                if (ImageProps.FillProps.Image != null)
                {
                    ImageProps.FillProps.Image.Dispose();
                    ImageProps.FillProps.Image = null;
                }
                try
                {
                    // Image.FromFile raises OutOfMemoryException for files it cannot read as an
                    // image, which gets its own message; any other exception logs its own message
                    // text.
                    ImageProps.FillProps.Image = System.Drawing.Image.FromFile(dialog.ChosenFile);
                }
                catch (OutOfMemoryException)
                {
                    Logging.Log(this, "err_Generic_internal_BitmapCreation",
                        "msg_ImageCreationFromUnknownFormat", LoggingType.Error);
                    return false;
                }
                catch (Exception e)
                {
                    Logging.Log(this, "err_Generic_internal_BitmapCreation", e.Message,
                        LoggingType.Error);
                    return false;
                }
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// p1 to p2 and p1 to p4 are the two edges from the first corner. If either is near zero
        /// the rectangle has no area, so null is returned and no object is built; a message box
        /// appears only when showUserMessage is set.
        /// </summary>
        protected override BaseRect CreateBaseRect(bool viewSpecific, Vector3 p1, Vector3 p2, 
            Vector3 p3, Vector3 p4, bool showUserMessage)
        {
            double distance1 = p1.GetDistanceTo(p2);
            double distance2 = p1.GetDistanceTo(p4);
            if (Util.NearZero(distance1) || Util.NearZero(distance2))
            {
                if (showUserMessage)
                {
                    System.Windows.Forms.MessageBox.Show(null, ResourceHelper.GetString("ui2D.ErrorSize"),
                                                          ResourceHelper.GetString("ui2D.ErrorCreateRect"),
                                                          System.Windows.Forms.MessageBoxButtons.OK,
                                                          System.Windows.Forms.MessageBoxIcon.Hand);
                }
                return null;
            }
            return new BaseImage(document, viewSpecific, p1, p2, p3, p4, ImageProps);
        }


    }
}
