/*
 * Carries one view of a 3D detail into the printout: its name, four renderings (boundary, hatched,
 * gradient, isotherm) and the isoline step distance. PsiTherm3DItem.ConvertDetail creates one of
 * these per view and fills every member through the setters.
 */
using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm3D.Printout {
    /// <summary>
    /// Helper class for printing
    /// </summary>
    public class PerspectiveView {

        // members
        private string name = "";
        /// <summary>
        /// Each picture starts as a blank 32 by 32 ARGB bitmap, so a getter returns a usable image
        /// before ConvertDetail sets it; setting replaces the reference and does not dispose the
        /// previous bitmap.
        /// </summary>
        private Bitmap pictureBoundary = new Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        private Bitmap pictureHatch = new Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        private Bitmap pictureGradient = new Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        private Bitmap pictureIsotherm = new Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        /// <summary>
        /// Stays at 1.0 when ConvertDetail finds no plot data in the view, because it copies
        /// DrawIsoStepDistance only when a Plot2DElement is found.
        /// </summary>
        private double isoStepDistance = 1.0;

		/// <summary>
		/// Standard contructor
		/// </summary>
        public PerspectiveView() {
        }

		/// <summary>
		/// Name
		/// </summary>
        public string Name {
            get {
                return name;
            }
            set {
                name = value;
            }
        }

		/// <summary>
		/// Boundary
		/// </summary>
        public Bitmap PictureBoundary {
            get {
                return pictureBoundary;
            }
            set {
                pictureBoundary = value;
            }
        }

		/// <summary>
		/// Hatched
		/// </summary>
        public Bitmap PictureHatched {
            get {
                return pictureHatch;
            }
            set {
                pictureHatch = value;
            }
        }

		/// <summary>
		/// Gradient
		/// </summary>
        public Bitmap PictureGradient {
            get {
                return pictureGradient;
            }
            set {
                pictureGradient = value;
            }
        }

		/// <summary>
		/// Isotherm
		/// </summary>
        public Bitmap PictureIsotherm {
            get {
                return pictureIsotherm;
            }
            set {
                pictureIsotherm = value;
            }
        }

		/// <summary>
		/// Distance of the Isolines
		/// </summary>
        public double IsoStepDistance {
            get {
                return isoStepDistance;
            }
            set {
                isoStepDistance = value;
            }
        }
    }
}
