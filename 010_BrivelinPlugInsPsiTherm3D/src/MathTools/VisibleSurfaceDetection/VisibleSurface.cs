/*
 * Holds one visible piece found by visibility detection: the 3D contours of that piece and the
 * object it came from, plus a 2D view manager that callers may set afterwards.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
namespace Brivelin.PlugIns.PsiTherm3D.MathTools.VisibleSurfaceDetection
{
	public class VisibleSurface
	{
		#region Attributes

		private object _parentObject;
		private Poly3Ex _conturs;

		private ViewMan2D _viewMan2D;

		#endregion


		#region Constructors

		public VisibleSurface (object parentObject, Poly3Ex conturs)
		{
			_conturs = conturs;
		

			_parentObject = parentObject;
		}

		#endregion

		#region Properties

		public object ParentObject {
			get{return _parentObject;}
		}
		public Poly3Ex Conturs {
			get{return _conturs;}
		}

		/// <summary>
		/// Not set by the constructor, so it stays null until a caller assigns it.
		/// </summary>
		public ViewMan2D ViewMan2D {
			get {
				return _viewMan2D;
			}
			set {
				_viewMan2D = value;
			}
		}


		#endregion
	}
}
