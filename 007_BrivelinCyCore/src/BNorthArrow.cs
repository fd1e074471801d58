using System;
using System.IO;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.Diagnostics;

using Brivelin.CyMath;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	/// <summary>
	/// BNorthArrow
	/// </summary>
	[Serializable]
	public class BNorthArrow : BVisuObject
	{
		#region Protected Vars
		private V2DMeshObject meshObject;
		private double angle;
		private const string NorthArrowFileName = "NorthArrow.c1obj";
		#endregion

		#region Constructors / Destructor
		/// <summary>
		/// Standard constructor
		/// </summary>
		/// <param name="doc">Document</param>
		public BNorthArrow(Document doc)
			: base(doc, false)
		{
            // Version 3 is the current layout; OnDeserializationFinished converts files saved with
            // a lower version.
            ObjectVersion = 3;

            objectProps.Add(new NorthArrowProperties());

            

            // Set filename (resource-folder)
            fileName = Path.Combine(GlobalConfig.AppDataPath, "NorthArrow.c1obj");

            // create visu object
            LoadVisuObject();

            // show warning when visu object could not created
            this.ShowWarning();

            if (visualizationObject != null)
            {
                // The model is lifted by half its height so it rests on the plane instead of being
                // centred on it.
                visualizationObject.TransformControl.MoveBy(Props.Position.x, Props.Position.y, visualizationObject.GetWorldExtends().z / 2);
                this.Transformation.Move(Props.Position.x, Props.Position.y, visualizationObject.GetWorldExtends().z / 2);
                
                visualizationObject.TransformControl.RotateZ(Props.Rotation);
                // angle keeps the rotation already applied, so a later apply rotates only by the
                // difference.
                angle = Props.Rotation;
                this.Transformation.RotateZ(Props.Rotation);

                //Not modifiable, no snaps, 2D representation only
                visualizationObject.IsInternal = true;
                visualizationObject.Selectable = true;
            }
		}

		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="source"></param>
		public BNorthArrow(BNorthArrow source)
			: base(source)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected BNorthArrow(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
		
		private void ShowWarning()
		{
			try
			{
				// When the model file cannot be loaded, the user is warned and the arrow exists
				// without any geometry.
				if (visualizationObject == null)
				{
					string caption = ResourceHelper.GetString("Warning");
					DialogResult result = MessageBox.Show(ResourceHelper.GetString("NorthArrow.c1obj is missing at the following location:") + "\n" + fileName, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
			catch (Exception e)
			{
				// A failure while showing the warning is only logged, so construction and loading
				// go on.
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}
		#endregion

		#region IModify Members
		/// <summary>
		/// Object is mutable by specified modification
		/// </summary>
		/// <param name="modification"></param>
		/// <returns></returns>
		public override bool IsMutableBy(Modifications modification)
		{
			// can only be moved in x and y direction
			if (FlagSet.AnyFlagsSet(modification, Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ))
			{
				// Moving is allowed only while a 2D view is active.
				if (Application.ActiveViewMap is ViewMap2D)
				{
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// On modified
		/// </summary>
		/// <param name="eventArgs"></param>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		/// <summary>
		/// OnAppliedData
		/// </summary>
		/// <param name="eventArgs"></param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
			
			// update position and rotation
			if (visualizationObject != null)
			{
                // move
                Vector3 wPos = visualizationObject.GetWorldPosition();
                // Props hold the target position; moving by the difference to the current world
                // position, with no Z change, brings the model there.
                Move(new Vector3(Props.Position.x - wPos.x, Props.Position.y - wPos.y, 0), true);

                // rotate
                double angleDif = Props.Rotation - angle;
                // Rotation is about the arrow's own position and only by the change; for example
                // going from 30 to 45 degrees rotates by 15.
                Rotate(visualizationObject.GetWorldPosition(), Vector3.unitZ, angleDif, true);
                angle = Props.Rotation;
			}
		}

		#endregion

		#region IMovable Members
		/// <summary>
		/// Move
		/// </summary>
		/// <param name="translation">Translation</param>
		/// <param name="createUndoEntry">Create UndoEntry / Enable UndoRedo</param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			base.Move(translation, createUndoEntry);
			// Props are written back after every move so they match the model's real position;
			// this needs a loaded model.
			Props.Position.x = visualizationObject.GetWorldPosition().x;
			Props.Position.y = visualizationObject.GetWorldPosition().y;
		}

		#endregion

		#region IMirrorable Members
		/// <summary>
		/// Mirror
		/// </summary>
		/// <param name="center"></param>
		/// <param name="axis"></param>
		/// <param name="createUndoEntry"></param>
		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
		}
		/// <summary>
		/// Mirror
		/// </summary>
		/// <param name="plane"></param>
		/// <param name="createUndoEntry"></param>
		public override void Mirror(Plane plane, bool createUndoEntry)
		{
		}
		#endregion

		#region ITransformable Members

		/// <summary>
		/// Transform
		/// </summary>
		/// <param name="matrix"></param>
		/// <param name="createUndoEntry"></param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
		}
		#endregion

		#region IRepresentation2D Members
		/// <summary>
		/// Insert 2D representation
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// Only the top view shows the arrow in 2D.
			if (viewMan is ViewManTopView)
			{
				if (visualizationObject != null)
				{
					Matrix4 persProjMatrix = viewMan.Transform.Inverse();
					ViewMan2D.Representation2D repFlags = ViewMan2D.Representation2D.MeshObjectsContour | ViewMan2D.Representation2D.MeshObjectsExact;
                    meshObject = new V2DMeshObject(visualizationObject, visualizationObject.GetWorldPosition(), persProjMatrix,
                        LineProperties.Default, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable, repFlags);
                   
					viewMan.InsertV2DObject(this, meshObject);
				}
			}
		}
		#endregion

		#region IRepresentation3D Members
		/// <summary>
		/// Insert 3D representation
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			if (visualizationObject != null)
			{
				viewMan.InsertVisualizationObject(this, visualizationObject);
			}
		}
		#endregion

		#region ICloneable Members
		/// <summary>
		/// Clone this object
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			BNorthArrow cloneObject = new BNorthArrow(this);
			cloneObject.objectGuid = Guid.NewGuid();
			return cloneObject;
		}
		/// <summary>
		/// Clone this object (UndoRedo)
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			BNorthArrow cloneObject = new BNorthArrow(this);
			return cloneObject;
		}
		#endregion

		#region IIdentify Members

		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();

            // Set filename (resource-folder)
            fileName = Path.Combine(GlobalConfig.AppDataPath, "NorthArrow.c1obj");

            // create visu object
            LoadVisuObject();

            // show warning when visu object could not created
            this.ShowWarning();

            if (visualizationObject != null)
            {
                // The model is loaded fresh, so the saved position and rotation are applied to it
                // again here.
                visualizationObject.TransformControl.MoveBy(Props.Position.x, Props.Position.y, visualizationObject.GetWorldExtends().z / 2);
                visualizationObject.TransformControl.RotateZ(Props.Rotation);

                //Not modifiable, no snaps, 2D representation only
                visualizationObject.IsInternal = true;
                visualizationObject.Selectable = true;
            }
		}

		public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished();

			//
			// process details for backwards compatibility
			//
			if (this.ObjectVersion < 3)
			{
				// NorthArrow has to be part of the BFoilShell
				Application.DocManager.DocumentDeserialized += new DocumentEventHandler(DocumentManager_DocumentDeserialized);
			}
		}

		void DocumentManager_DocumentDeserialized(DocumentEventArgs e)
		{
			if (this.ObjectVersion < 3)
			{
				// Files older than version 3 may hold the arrow on another foil; it is moved to
				// the shell foil, which is created if missing.
				BFoilShell shell = Foil as BFoilShell;
				if (shell == null)
				{
					if (e.Document.FoilShell == null)
					{
						shell = new BFoilShell(e.Document, new WorkingPlane(ResourceHelper.GetString("Shell")));
						e.Document.AddFoil(shell, true);
					}

					// move object from its foil to the shell foil
					this.Foil.RemoveBaseObject(this);

					this.Document.FoilShell.AddBaseObject(this);
				}

				// detach event
				Application.DocManager.DocumentDeserialized -= new DocumentEventHandler(DocumentManager_DocumentDeserialized);

				Vector2 position = Props.Position;
				// The transformation is reset to just the stored position.
				this.Transformation.Reset();
				this.Transformation.MoveTo(position);
			}
		}

		/// <summary>
		/// Get type name
		/// </summary>
		/// <param name="nameCase">Name case</param>
		/// <returns>Typename</returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.UpperCase:
					return ResourceHelper.GetString("BorderL");
				case TypeNameCase.LowerCase:
					return ResourceHelper.GetString("borderL");
				case TypeNameCase.Plural:
					return ResourceHelper.GetString("Borders");
				default:
					return base.GetTypeName(nameCase);
			}
		}

		#endregion

		#region ISerializable Members
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
            // set initial version
            ObjectVersion = 3;

            // Setting the version first means every save writes version 3.
            base.GetObjectData(info, context);

            
		}
		#endregion

		#region Public Properties

		public NorthArrowProperties Props
		{
			get
			{
				return objectProps.GetTypedObject(typeof(NorthArrowProperties)) as NorthArrowProperties;
			}
		}

		#endregion

		public static BNorthArrow FindNorthArrow(Document doc)
		{
			if(doc == null)
				return null;

			// The shell foil is searched before the internal foil; the first arrow found is
			// returned, or null when there is none.
			if (doc.FoilShell != null)
			{
				foreach (IBaseObject obj in doc.FoilShell.BaseObjectList)
				{
					BaseObject baseObject = obj as BaseObject;
					if (baseObject is BNorthArrow)
						return baseObject as BNorthArrow;
				}
			}

			if (doc.FoilInternal != null)
			{
				foreach (IBaseObject obj in doc.FoilInternal.BaseObjectList)
				{
					BaseObject baseObject = obj as BaseObject;
					if (baseObject is BNorthArrow)
						return baseObject as BNorthArrow;
				}
			}


			return null;
		}
	}
}
