/*
 * Stores two 3D points as a document object and shows them as one distance measurement in a 3D
 * viewport. The points are copied when the object is built or copied, and they are written to and
 * read from serialization under "P1" and "P2". Insert3DRep builds a scene group node holding one
 * Measurement3D the first time it is called. Move, the IsSelected setter and Dispose then keep
 * that node in step with the points and the selection. Rotation, mirroring, transformation and 2D
 * insertion return without doing anything.
 */
using System;
using System.Text;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;

using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Measurement
{
	[Serializable()]
	public class BMeasure3D : BaseObject
	{
		#region private fields
		/// <summary>
		/// Scene group node that is null until the first Insert3DRep call and is set back to null
		/// on disposal.
		/// </summary>
		private ISceneNode visuContainer;
		private Vector3 p1;
		private Vector3 p2;
		private bool disposed;
		#endregion

		#region public interfaces
		public BMeasure3D(Document doc, 
			ViewMap3D viewMap, 
			Vector3 pt1, Vector3 pt2) 
			: base(doc)
		{
			// Cloning means later changes to the caller's vectors do not move this measurement.
			p1 = (Vector3)pt1.Clone();
			p2 = (Vector3)pt2.Clone();
		}
		public BMeasure3D(BMeasure3D source)
			: base(source)
		{
			// The scene node is not copied, so the new object builds its own node when Insert3DRep
			// is called.
			p1 = (Vector3)source.p1.Clone();
			p2 = (Vector3)source.p2.Clone();
        }
        #endregion

		#region protected interfaces
		protected BMeasure3D(SerializationInfo info, StreamingContext context) : base(info,context)
		{
			p1 = (Vector3)info.GetValue("P1",typeof(Vector3));
			p2 = (Vector3)info.GetValue("P2",typeof(Vector3));
		}

		/// <summary>
		/// Disposes the object.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose (bool disposing)
		{
			try
			{
				// The flag ensures the node is released at most once, while the finally block
				// still runs base.Dispose on every call.
				if (!disposed)
				{
					// Remove the item from the visual container.
					if (disposing && visuContainer != null)
					{
						// Clears the lock set in Insert3DRep before SceneManager disposes of the
						// node.
						visuContainer.LockDispose = false;
						SceneManager.DisposeSceneNode(visuContainer);
						visuContainer = null;
					}

					disposed = true;
				}
			}
			finally
			{
				base.Dispose (disposing);
			}
		}
		#endregion

		#region Public interface
		public override object Clone()
		{
			BMeasure3D measure = new BMeasure3D(this);

			// Clone gives the copy a new GUID, while CloneUndo leaves it unchanged.
			measure.objectGuid = Guid.NewGuid();

			return measure;
		}
		public override void GetObjectData(SerializationInfo info,StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("P1", p1);
			info.AddValue("P2", p2);
		}
		public override bool IsMutableBy(Modifications modification)
		{
			// This is a bitwise test, so it returns true whenever the Delete flag is present, even
			// if other flags are set as well.
			return (modification & Modifications.Delete) != 0;
		}
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}
		public override void Move(Vector3 translation,bool createUndoEntry)
		{
			// The undo entry is added before any coordinate changes.
			if (createUndoEntry)
				this.Document.DocUndoManager.AddElement(this);

			p1.Translate(translation);
			p2.Translate(translation);

			// The scene measurement was given copied values, so its positions must be translated
			// separately to stay aligned with p1 and p2.
			if ( visuContainer != null )
			{
				foreach ( Measurement3D meas in visuContainer.Measures )
				{
					meas.Position1.Translate(translation);
					meas.Position2.Translate(translation);
				}
			}
		}
		public override void Rotate(Vector3 center,Vector3 axis,double angle,bool createUndoEntry)
		{
			return;
		}
		public override void Mirror(Vector3 center,Vector3 axis,bool createUndoEntry)
		{
			return;
		}
		public override void Mirror (Plane plane,bool createUndoEntry)
		{
			return;
		}
		public override void Transform(Matrix4 matrix,bool createUndoEntry)
		{
			return;
		}
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			return;
		}
		/// <summary>
		/// Inserts the 3D represenation of the source into the 3D viewport.
		/// </summary>
		/// <param name="viewMan">The 3D viewport.</param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			// The node is built only once, and later calls insert the same container into the
			// given viewport.
			if (visuContainer == null)
			{
				visuContainer = SceneManager.CreateGroupNode();
				visuContainer.GUID = this.ObjectGuid;
				visuContainer.LockDispose = true;

				Measurement3D measurement = new Measurement3D();

				measurement.Node1 = visuContainer;
				measurement.Node2 = visuContainer;
				measurement.Position1.CopyValuesFrom(p1);
				measurement.Position2.CopyValuesFrom(p2);
				measurement.Label = "";
				// The factor is the presentation value of 1.0 in the unit at index 1 of the global
				// configuration.
				measurement.Factor = GlobalConfig.Units[1].GetPresentationValue(1.0);
				// This sets only the initial selection, and the IsSelected setter keeps it updated
				// afterwards.
				measurement.Selected = this.IsSelected;

				int ind = visuContainer.Measures.Add(measurement);
			}

			viewMan.InsertVisualizationObject(this,visuContainer);
		}
		#endregion

		#region Public properties
		public override bool IsSelected
		{
			get	{ return base.IsSelected; }
			set
			{
				// The base state is updated first, and the change then reaches the scene
				// measurements if a node exists.
				base.IsSelected = value;

				if ( visuContainer != null )
					foreach ( Measurement3D meas in visuContainer.Measures )
						meas.Selected = value;
			}
		}
		public override object CloneUndo()
		{
			BMeasure3D source = new BMeasure3D(this);

			return source;
		}
		/// <summary>
		/// Returns the name of the component.
		/// </summary>
		/// <param name="nameCase">
		/// The letter case of the object name.
		/// </param>
		/// <returns>
		/// The name of the object.
		/// </returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
			// Three cases map to resource keys, and any other case falls back to the base name.
			case TypeNameCase.Singular: return ResourceHelper.GetString("BMeasure3D.Name");
			case TypeNameCase.Genitive: return ResourceHelper.GetString("BMeasure3D.NameLower");
			case TypeNameCase.Plural: return ResourceHelper.GetString("BMeasure3D.PluralName");
			default: return base.GetTypeName(nameCase);
			}
		}
		/// <summary>
		/// Returns the first node of the measurement
		/// </summary>
		public Vector3 P1 
		{
			// Returns the stored vector itself rather than a copy.
			get { return p1; }
		}
		/// <summary>
		/// Returns the second node of the measurement
		/// </summary>
		public Vector3 P2
		{
			get { return p2; }
		}
		#endregion
	}
}
