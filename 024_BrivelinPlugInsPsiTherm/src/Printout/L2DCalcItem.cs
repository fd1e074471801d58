using System.Collections.Generic;
using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm.Printout
{
    /// <summary>
    /// Klasse zum Speichern des Berechnungsschemas
    /// </summary>
    public class L2DCalcItem
    {
        /// <summary>
        /// Starts as a blank 32x32 ARGB bitmap, so the printout always has an image even when no
        /// room picture was assigned.
        /// </summary>
        private Bitmap pictureRoomDefiniton = new Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        private L2DMatrixItem l2dMatrix = new L2DMatrixItem();
        /// <summary>
        /// Starts empty, so a calculation without junctions prints no junction blocks and never
        /// hits a null list.
        /// </summary>
        private List<L2DPsiCalcLine> l2dPsiCalcList = new List<L2DPsiCalcLine>();

        /// <summary>
        /// Konstruktor
        /// </summary>
        public L2DCalcItem()
        {

        }

  /// <summary>
        /// Bild des Raumes
        /// </summary>
        public Bitmap PictureRoomDefiniton
        {
            get { return pictureRoomDefiniton; }
            set { pictureRoomDefiniton = value; }
        } 

        /// <summary>
        /// berechnete Matrixtabelle 
        /// </summary>
        public L2DMatrixItem L2dMatrix
        {
            get { return l2dMatrix; }
            set { l2dMatrix = value; }
        }

        /// <summary>
        /// List der Einzelberechnungen
        /// </summary>
        public  List<L2DPsiCalcLine> L2dPsiCalcList
        {
            get { return l2dPsiCalcList; }
            set { l2dPsiCalcList = value; }
        } 

    }
}
