/*
 * Defines the objects behind the simple preview: a geometry base that holds a material, an
 * accumulated transformation and a name, a colour material, face and plate objects, and the
 * argument type sent with click events. When the preview is shown, each object's FillNode creates
 * the geometry node at its material index and tags it with the object so clicks can be traced
 * back. Plates then add their polygons and outline edges to that node. A plate is built from its
 * contours, transformed on a copy, and extruded against its plane normal by its thickness into
 * front, side and back faces.
 */
using System;
using Brivelin.Preview;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex.Collections;
using Brivelin.PrilaZo.Threading;
using Brivelin.PrilaZo.Globalization;

namespace EasyPreview2
{
	#region EasyObjects
	/// <summary>
	/// Parent class for the preview objects.
	/// </summary>
	abstract class EasyGeometry : Brivelin.MeltaBex.EasyPreview.IVisuBaseObject
	{
		/// <summary>
		/// Stays null until the first Transform call; while null, plates use their contours
		/// untransformed.
		/// </summary>
		protected Matrix4 mTransformation;

		protected EasyGeometry()
		{
		}

		public EasyMaterial mMaterial;

		/// <summary>
		/// Set by the preview before FillNode is called; -1 until then.
		/// </summary>
		public int MatOffset = -1;
		
		/// <summary>
		/// Each object starts with a generated ID as its name.
		/// </summary>
		public string mName = (new BrivelinThreadManager()).GetUniqueID();

		/// <summary>
		/// Puts the objects in a given preview container.
		/// </summary>
		public virtual void FillNode(IMaterialList m, IGeometryNode[] nl, int offset)
		{
			try
			{
				// A node is made only for an empty slot, so a second object at the same offset
				// would add to the first one's node and keep its Tag; errors such as a bad index
				// are swallowed and leave the slot as it was.
				if (null == nl[offset])
				{
					// first time add a node
					nl[offset] = SceneManager.CreateGeometryNode();
					nl[offset].Material = m[offset];
					nl[offset].SolidMaterialIndex = offset;
					// This Tag links the node back to the object; the preview's click handler
					// relies on it.
					nl[offset].Tag = this;
				}
			}
			catch
			{ 
			}
		}

		/// <summary>
		/// Adds a transformation to current one.
		/// </summary>
		public virtual void Transform(Matrix4 m44)
		{
			if (null == this.mTransformation)
			{
				// The first matrix is cloned, so later changes the caller makes to m44 do not
				// reach this object; later matrices are multiplied onto the stored one.
				this.mTransformation = m44.Clone() as Matrix4;
			}
			else
			{
				this.mTransformation *= m44;
			}
		}

        /// <summary>
		/// Interfacce-method to get/set the material of the object.
		/// </summary>
		public virtual Brivelin.MeltaBex.EasyPreview.IVisuMaterial Material
		{
			get
			{
				return this.mMaterial;
			}
			set
			{
				this.mMaterial = value as EasyMaterial;
			}
		}

		public virtual string Name
		{
			get
			{
				return this.mName;
			}
			set
			{
				this.mName = value;
			}
		}
	}

	/// <summary>
	/// Simple material class. 
	/// Just stores colors and two sided-information.
	/// </summary>
	class EasyMaterial : Brivelin.MeltaBex.EasyPreview.IVisuMaterial
	{
		public double R;
		public double G;
		public double B;
		public double A = 1.0;

		public bool TwoSided = false;

		public EasyMaterial(System.Drawing.Color c)
		{
			// Channels 0..255 are scaled to 0..1, e.g. R = 128 gives about 0.502; alpha is scaled
			// the same way and replaces the default of 1.
			R = (double)c.R / 255.0;
			G = (double)c.G / 255.0;
			B = (double)c.B / 255.0;
			A = (double)c.A / 255.0;
		}

        #region IMaterial Members
        double Brivelin.MeltaBex.EasyPreview.IVisuMaterial.CR
        {
            get { return R; }
        }

        double Brivelin.MeltaBex.EasyPreview.IVisuMaterial.CG
        {
            get { return G; }
        }

        double Brivelin.MeltaBex.EasyPreview.IVisuMaterial.CB
        {
            get { return B; }
        }

        double Brivelin.MeltaBex.EasyPreview.IVisuMaterial.CA
        {
            get { return A; }
        }

        bool Brivelin.MeltaBex.EasyPreview.IVisuMaterial.TwoSided
        {
            get { return TwoSided; }
        }

        /// <summary>
        /// Check if this material differ.
        /// </summary>
        public bool Compare(Brivelin.MeltaBex.EasyPreview.IVisuMaterial mat2)
        {
            // Returns true only when all four channels differ by at most 0.00001 and TwoSided
            // matches, so true means the materials are equal.
            const double epsilon = 0.00001;
            if (Math.Abs(this.R - mat2.CR) > epsilon)
                return false;
            if (Math.Abs(this.G - mat2.CG) > epsilon)
                return false;
            if (Math.Abs(this.B - mat2.CB) > epsilon)
                return false;
            if (Math.Abs(this.A - mat2.CA) > epsilon)
                return false;
            if (this.TwoSided != mat2.TwoSided)
                return false;
            return true;
        }
        #endregion
    }
	#endregion

	#region EasyPickEventArgs
	/// <summary>
	/// Container-Class for clicked objects.
	/// </summary>
	class PreviewObjectPickedEventArgs : Brivelin.MeltaBex.EasyPreview.IPreviewObjectPickedEventArgs
	{
		/// <summary>
		/// Holds the clicked object; the typed getters below cast it and return null where it is
		/// not that kind, so a handler can tell faces from plates.
		/// </summary>
		public object Object;
		public ObjectPickedEventArgs EventArgs2;

		public PreviewObjectPickedEventArgs(object obj, ObjectPickedEventArgs e)
		{
			this.Object = obj;
			this.EventArgs2 = e;
		}

        #region IPreviewObjectPickedEventArgs Members
        Brivelin.Preview.IObjectPickedEventArgs Brivelin.MeltaBex.EasyPreview.IPreviewObjectPickedEventArgs.EventArgs
        {
            get { return EventArgs2 as Brivelin.Preview.IObjectPickedEventArgs; }
        }

        Brivelin.MeltaBex.EasyPreview.IVisuFace Brivelin.MeltaBex.EasyPreview.IPreviewObjectPickedEventArgs.FaceObject
        {
            get { return Object as Brivelin.MeltaBex.EasyPreview.IVisuFace; }
        }

        Brivelin.MeltaBex.EasyPreview.IVisuPlate Brivelin.MeltaBex.EasyPreview.IPreviewObjectPickedEventArgs.PlateObject
        {
            get { return Object as Brivelin.MeltaBex.EasyPreview.IVisuPlate; }
        }

        Brivelin.MeltaBex.EasyPreview.IVisuBaseObject Brivelin.MeltaBex.EasyPreview.IPreviewObjectPickedEventArgs.BaseObject
        {
            get { return Object as Brivelin.MeltaBex.EasyPreview.IVisuBaseObject; }
        }
        #endregion
    }

    /// <summary>
	/// A simple face.
	/// </summary>
	class EasyFace : A.EasyFaceBase, Brivelin.MeltaBex.EasyPreview.IVisuFace
	{
        /// <summary>
		/// Interfacce-method to get/set the material of the face.
		/// </summary>
		public override Brivelin.MeltaBex.EasyPreview.IVisuMaterial Material
		{
			get
			{
				return this.mMaterial;
			}
			set
			{
				this.mMaterial = value as EasyMaterial;
			}
		}
    }
	#endregion

    #region EasyPlate
	/// <summary>
	/// A plate is represented by a polygon with its contours and its thickness.
	/// </summary>
	class EasyPlate : EasyGeometry, Brivelin.MeltaBex.EasyPreview.IVisuPlate
	{
		public EasyPlate(double thickness)
		{
			this.Thickness = thickness;
		}

		public double Thickness;

		public Poly3Ex ThePolygon = new Poly3Ex();

		/// <summary>
		/// Add a new contour to the polygon.
		/// </summary>
		public void AddContur(Poly3 con)
		{
			// The contour is cloned, so later edits to the caller's Poly3 leave the plate
			// unchanged.
			this.ThePolygon.AddContour(con.Clone() as Poly3);
		}

		/// <summary>
		/// Create a real polygon with the given properties.
		/// </summary>
		private Poly3ExList CreatePolygonList()
		{
			Poly3ExList retVal = new Poly3ExList();
			// calc polygon with transformation
			Poly3Ex newPoly = this.ThePolygon;

			// The transformation is applied to a clone, so ThePolygon keeps its untransformed
			// contours and repeated builds never transform twice.
			if (null != this.mTransformation)
			{
				newPoly = this.ThePolygon.Clone() as Poly3Ex;
				newPoly.Transform(this.mTransformation);
			}

			// The back face is offset against the plane normal: with normal (0,0,1) and Thickness
			// 2 it is shifted by (0,0,-2), and a negative thickness moves it the other way.
			Vector3 normal = (newPoly.GetPolygonPlane().Normal) * -1.0;
			int i0 = retVal.Add(newPoly);

			Poly3Ex newPoly2 = newPoly.Clone() as Poly3Ex;
			newPoly2.Translate(normal * this.Thickness);

			// A plate with thickness no greater than 0.0001 in either sign yields only its front
			// face.
			if (Math.Abs(this.Thickness) > 0.0001)
			{

				for (int j = 0; j < newPoly.Contours.Count; j++)
				{
					// Loop through each contour
					Poly3 contour1 = newPoly[j];
					Poly3 contour2 = newPoly2[j];

					// sides
					for (int i = 0; i < contour1.Points.Count; i++)
					{
						// The modulo closes each contour, so the last point joins the first; a
						// square contour gives four side quads and, with the front and back faces,
						// six polygons in all.
						int i2 = (i + 1) % contour1.Points.Count;

						// Each quad runs front i, front i2, back i2, back i, so it follows the
						// same edge on both faces.
						Poly3 sidePoly = new Poly3();
						sidePoly.Points.Add(contour1.Points[i]);
						sidePoly.Points.Add(contour1.Points[i2]);
						sidePoly.Points.Add(contour2.Points[i2]);
						sidePoly.Points.Add(contour2.Points[i]);
						retVal.Add(new Poly3Ex(sidePoly));
					}
				}

				Poly3Ex tmpPoly = newPoly2.Clone() as Poly3Ex;
				// The copy of the back face is reversed so it faces the opposite way from the
				// front face. The back cap is added after the sides.
				tmpPoly.Revert();
				i0 = retVal.Add(tmpPoly);
			}
			return retVal;
		}

		/// <summary>
		/// Here the object is added to the container.
		/// </summary>
		public override void FillNode(IMaterialList m, IGeometryNode[] nl, int offset)
		{
			// The base call creates the node at this offset and sets its material and Tag before
			// any polygon is added to it.
			base.FillNode(m, nl, offset);
			IPoly3ExEnumerator en = CreatePolygonList().GetEnumerator();

			while(en.MoveNext())
			{
				Poly3Ex k = en.Current;
				nl[offset].AddPolygon(k);
				// For every polygon with contours, each contour edge is also added as a finite
				// line in the node material's base colour, so the front, sides and back are drawn
				// with outlines.
				if (k.ContourCount > 0)
				{
					IGeometryNode tmpGeo = nl[offset];
					foreach (var item in k.Contours)
					{
						foreach (var line in item.GetEdges())
						{
							Brivelin.MeltaBex.Public.ColoredLine3 cl = new Brivelin.MeltaBex.Public.ColoredLine3();
							cl.Color = new Brivelin.MeltaBex.Color4(tmpGeo.Material.BaseColor.r, tmpGeo.Material.BaseColor.g, tmpGeo.Material.BaseColor.b);
							cl.Line.p1 = line.p1;
							cl.Line.p2 = line.p2;
							cl.Endless = false;
							cl.ParentNode = tmpGeo;
							tmpGeo.Lines3D.Add(cl);
						}
					}
				}
			}
		}


        #region IPlate Members
        public override string Name
        {
            get
            {
                return this.mName;
            }
            set
            {
                this.mName = value;
            }
        }

        public override Brivelin.MeltaBex.EasyPreview.IVisuMaterial Material
        {
            get
            {
                return this.mMaterial;
            }
            set
            {
                // Any value that is not an EasyMaterial is stored as null.
                this.mMaterial = value as EasyMaterial;
            }
        }
        #endregion
    }
	#endregion
}
