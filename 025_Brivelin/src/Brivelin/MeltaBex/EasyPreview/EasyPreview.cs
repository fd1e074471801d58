/*
 * Collects simple preview objects (faces and plates) made by the Create methods, then builds them
 * into a scene in one embedded Brivelin preview when ShowPreview is called. Each queued object
 * gets its own material slot and geometry node, and all nodes go under one group node. The queue
 * is emptied afterwards whether or not the build succeeded, so objects must be created again
 * before every ShowPreview. Clicks on rendered geometry are mapped back to the queued object
 * through the node's Tag and raised again as ObjectClicked.
 */
using System;
using System.Windows.Forms;
using Brivelin.Preview;
using System.Collections.Generic;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using EasyPreview2;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

namespace Brivelin.MeltaBex.EasyPreview
{
	public class EasyPreview : UserControl
	{
		#region Init
		/// <summary>
		/// Created on the first ShowPreview call and docked to fill this control; null until then.
		/// </summary>
		private BrivelinPreview mMyPreview;
		private System.ComponentModel.IContainer components = null;
		/// <summary>
		/// Objects queued by the Create methods since the last ShowPreview; a list index becomes
		/// that object's material and node index.
		/// </summary>
		private List<EasyPreview2.EasyGeometry> mMyObjects = new List<EasyPreview2.EasyGeometry>();
		#endregion

		#region Construction
		public EasyPreview()
		{
			InitializeComponent();
		}

		private void EasyPreview_Load(object sender, EventArgs e)
		{
		}

		private void EasyPreview_Layout(object sender, LayoutEventArgs e)
		{
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.SuspendLayout();
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "EasyPreview";
			this.Load += new System.EventHandler(this.EasyPreview_Load);
			this.Layout += new System.Windows.Forms.LayoutEventHandler(this.EasyPreview_Layout);
			this.ResumeLayout(false);
		}
		#endregion

		#region Events
		
		/// <summary>
		/// Event for clicked objects
		/// </summary>
		public event PreviewPickedEventFunc ObjectClicked;

		/// <summary>
		/// Handler for the picked - event
		/// </summary>
		private void MyPreview_ObjectPicked(object sender, IObjectPickedEventArgs e)
		{
		}

		/// <summary>
		/// Raises the clicked - event for a preview object.
		/// </summary>
		private void OnObjectClicked(object obj, ObjectPickedEventArgs e)
		{
			if (null != ObjectClicked)
			{
				PreviewObjectPickedEventArgs args = new PreviewObjectPickedEventArgs(obj, e);
				ObjectClicked(this, args);
			}
		}

		/// <summary>
		/// Handler for the clicked - event
		/// </summary>
		private void MyPreview_ObjectClicked(object sender, IObjectPickedEventArgs e)
		{
			// Goes from the picked sub-node to its Tag, which EasyGeometry.FillNode sets to the
			// owning object; a missing sub-node or any other Tag raises nothing, and exceptions
			// are swallowed.
			try
			{
				if (null != e.SubNode)
				{
					if (null != e.SubNode.Tag)
					{
						EasyPreview2.EasyGeometry tObj = e.SubNode.Tag as EasyPreview2.EasyGeometry;
						if (null != tObj)
						{
							OnObjectClicked((object)tObj, e as ObjectPickedEventArgs);
						}
					}
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Clear all preview objects without deleting their material-references.
		/// </summary>
		public void ClearObjects()
		{
			this.mMyObjects.Clear();
		}

		public void ShowPreview()
		{
			try
			{
				bool firstCall = false;
				// Only the first call builds the preview and hooks its events, so the handlers are
				// attached once; later calls reuse it and just redraw.
				if (null == mMyPreview)
				{
					firstCall = true;
					mMyPreview = new BrivelinPreview();
					mMyPreview.Parent = this;
					mMyPreview.Dock = DockStyle.Fill;
					mMyPreview.ObjectPicked += new PickedEventFunc(MyPreview_ObjectPicked);
					mMyPreview.ObjectClicked += new PickedEventFunc(MyPreview_ObjectClicked);
				}

				IGroupNode father = SceneManager.CreateGroupNode();
				if (null == father)
					return;

				// The old scene is dropped before rebuilding, so an empty queue leaves the preview
				// blank.
				mMyPreview.Scene.ClearScene();

				if (this.mMyObjects.Count > 0)
				{
					List<EasyMaterial> internalMaterials = new List<EasyMaterial>();
					foreach (EasyGeometry obj in this.mMyObjects)
					{
						internalMaterials.Add(obj.mMaterial);
						// Each object gets the index of its own material, so with three objects
						// MatOffset becomes 0, 1 and 2 and no two objects share a material or
						// node.
						obj.MatOffset = internalMaterials.Count - 1;
					}

					// add material list to node
					IMaterialList tMatList = new MaterialList();
					foreach (EasyMaterial em in internalMaterials)
					{
						IMaterial tMat = SceneManager.CreateBaseMaterial();
						tMat.BaseColor = new Brivelin.MeltaBex.Color4(em.R, em.G, em.B, 1.0);
						// Alpha becomes transparency: A = 0.5 gives 0.5, which is set, while a
						// fully opaque A = 1 gives 0 and leaves the material's default
						// transparency.
						double tr = 1.0 - em.A;
						if (tr > 0.001 && tr < 1.00001)
						{
							tMat.Transparency = tr;
						}
						tMat.TwoSided = em.TwoSided;
						int tmp = tMatList.Add(tMat);
					}
					IGeometryNode[] nodes = new IGeometryNode[tMatList.Count];

					// Each slot is filled by the one object whose MatOffset matches it, so
					// nodes[i] holds the geometry of mMyObjects[i].
					for (int i = 0; i < tMatList.Count; i++)
					{
						foreach (EasyGeometry obj in this.mMyObjects)
						{
							if (obj.MatOffset == i)
							{
								obj.FillNode(tMatList, nodes, i);
							}
						}
					}

					for (int i = 0; i < tMatList.Count; i++)
					{
						int tmp2 = father.AddChild(nodes[i]);
					}

					mMyPreview.Scene.AddObject(father);
				}

				if (firstCall)
				{
					mMyPreview.ShowAll();
				}
				else
				{
					mMyPreview.Redraw();
				}
			}
			finally
			{
				// Runs after an early return or an exception too, so the queue never carries
				// objects into the next call.
				this.ClearObjects();
			}
		}
		#endregion

		#region Interface-Funktions

		/// <summary>
		/// Adds a new face to the given preview.
		/// </summary>
		public IVisuFace CreateFace()
		{
			EasyFace e = new EasyFace();
			// Without a given material the face is gray and one-sided.
			e.Material = new EasyMaterial(System.Drawing.Color.Gray);
			this.mMyObjects.Add(e);
			return e as IVisuFace;
		}

		/// <summary>
		/// Creates a new face an adds it to the preview.
		/// </summary>
		public IVisuFace CreateFace(string name, IVisuMaterial mat)
		{
			EasyFace e = new EasyFace();
			e.mName = name;
			// The cast yields null for any IVisuMaterial that is not an EasyMaterial.
			e.Material = mat as EasyMaterial;
			this.mMyObjects.Add(e);
			return e as IVisuFace;
		}

		/// <summary>
		/// Creates a new plate with the given parameters an adds it to the preview.
		/// </summary>
		public IVisuPlate CreatePlate(string name, double thickness, IVisuMaterial mat)
		{
			EasyPlate e = new EasyPlate(thickness);
			e.mName = name;
			e.Material = mat as EasyMaterial;
			this.mMyObjects.Add(e);
			return e as IVisuPlate;
		}

		/// <summary>
		/// Creates a new plate with the given parameters and adds it to the preview.
		/// </summary>
		public IVisuPlate CreatePlate(double thickness)
		{
			EasyPlate e = new EasyPlate(thickness);
			e.Material = new EasyMaterial(System.Drawing.Color.Gray);
			this.mMyObjects.Add(e);
			return e as IVisuPlate;
		}

		/// <summary>
		/// Creates a new material from the given parameters.
		/// </summary>
		public IVisuMaterial CreateMaterial(System.Drawing.Color col, bool twoSided)
		{
			// Only builds the material; nothing is queued until it is passed to a Create method,
			// and the colour's alpha becomes A.
			EasyMaterial mat = new EasyMaterial(col);
			mat.TwoSided = twoSided;
			return mat as IVisuMaterial;
		}
		#endregion
	}
}
