using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm.Printout
{
    /// <summary>
    /// Klasse zu einer Zeile der Matrixtabelle
    /// </summary>
    public class L2DMatrixLine
    {
        /// <summary>
        /// Blank 32x32 ARGB placeholder, so a row printed without a gradient still has an image.
        /// </summary>
        private Bitmap pictureGradientColor = new Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        private string name="";
        /// <summary>
        /// Always eight slots, backing Value1..Value8; unused columns stay "" rather than null.
        /// Changing the length breaks the fixed index of each ValueN property.
        /// </summary>
        internal string[] values = { "", "", "", "", "", "", "", "" };

        /// <summary>
        /// Konstruktor
        /// </summary>
        public L2DMatrixLine()
        {

        }

        /// <summary>
        /// Bild des Farbgradienten 
        /// </summary>
        public Bitmap PictureGradientColor
        {
            get { return pictureGradientColor; }
            set { pictureGradientColor = value;  }
        }



        /// <summary>
        /// Name für die Überschrift zu diesen Wert
        /// </summary>
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        // optionale Werte
        /// <summary>
        /// berechneter Wert 1
        /// </summary>
        public string Value1
        {
            get { return values[0]; }
            set { values[0] = value; }
        }
        /// <summary>
        /// berechneter Wert 2
        /// </summary>
        public string Value2
        {
            get { return values[1]; }
            set { values[1] = value; }
        }
        /// <summary>
        /// berechneter Wert 3
        /// </summary>
        public string Value3
        {
            get { return values[2]; }
            set { values[2] = value; }
        }
        /// <summary>
        /// berechneter Wert 4
        /// </summary>
        public string Value4
        {
            get { return values[3]; }
            set { values[3] = value; }
        }
        /// <summary>
        /// berechneter Wert 5
        /// </summary>
        public string Value5
        {
            get { return values[4]; }
            set { values[4] = value; }
        }
        /// <summary>
        /// berechneter Wert 6
        /// </summary>
        public string Value6
        {
            get { return values[5]; }
            set { values[5] = value; }
        }
        /// <summary>
        /// berechneter Wert 7
        /// </summary>
        public string Value7
        {
            get { return values[6]; }
            set { values[6] = value; }
        }
        /// <summary>
        /// berechneter Wert 8
        /// </summary>
        public string Value8
        {
            get { return values[7]; }
            set { values[7] = value; }
        }

        /// <summary>
        /// Starteinstellungen
        /// </summary>
        public void Init()
        {
            name = "";
            for (int i = 0; i < values.Length; i++)
            {
                values[i] = "";
            }


        }
    }
}
