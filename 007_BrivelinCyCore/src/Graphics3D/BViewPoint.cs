/*
 * Stores a saved camera for a document: position, target, up direction, orthographic flag and
 * field of view, plus view-point, render and raytrace property objects attached at construction.
 * The camera values travel three ways. The copy constructor copies them for Clone and CloneUndo.
 * GetObjectData writes them and the serialization constructor reads them back. SaveAsPicture feeds
 * them into a scene-manager camera node, renders through the active 3D view, and writes the image
 * to a file or the clipboard. Equality is tolerant, using near-equal vectors and a rounded field
 * of view.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyCore.Settings;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
namespace Brivelin.CyCore.Graphics3D
{
	[Serializable]
	public class BViewPoint : BaseObject
	{
		/// <summary>
		/// Registers one object of each property type; Props, RenderProps and RaytraceProps later
		/// find them by type through GetTypedObject.
		/// </summary>
		public BViewPoint(Document doc) : base(doc)
		{
			this.objectProps.Add(new ViewPointProperties());
			this.objectProps.Add(new RenderSettings());
			this.objectProps.Add(new RaytraceSettings());
		}

		/// <summary>
		/// Copies each camera vector into a new Vector3 so the copy and the source do not share
		/// vector instances.
		/// </summary>
		public BViewPoint(BViewPoint source) : base(source)
		{
			this.ortho = source.Ortho;
			this.position = new Vector3(source.Position);
			this.target = new Vector3(source.Target);
			this.up = new Vector3(source.Up);
			this.FieldOfView = source.FieldOfView;
		}

		/// <summary>
		/// Reads back the keys written by GetObjectData; the key strings in both places must match
		/// exactly, including "Field of View" with its spaces.
		/// </summary>
		protected BViewPoint(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			this.fieldOfView = (double)info.GetValue("Field of View", typeof(double));
			this.ortho = (bool)info.GetValue("Ortho", typeof(bool));
			this.position = (Vector3)info.GetValue("Position", typeof(Vector3));
			this.target = (Vector3)info.GetValue("Target", typeof(Vector3));
			this.up = (Vector3)info.GetValue("Up", typeof(Vector3));
		}

		/// <summary>
		/// Only copying and deleting are allowed; every other modification is refused.
		/// </summary>
		public override bool IsMutableBy(Modifications modification)
		{
			return modification == Modifications.Copy || modification == Modifications.Delete;
		}

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		/// <summary>
		/// These overrides are empty, so moving, rotating, mirroring or transforming leaves the
		/// stored camera unchanged.
		/// </summary>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
		}

		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
		}

		public override void Mirror(Plane plane, bool createUndoEntry)
		{
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		public override void RemoveRepresentation(ViewMan viewMan, bool updateOnly)
		{
		}

		/// <summary>
		/// Unlike CloneUndo, assigns a fresh objectGuid so the clone counts as a separate object.
		/// </summary>
		public override object Clone()
		{
			return new BViewPoint(this)
			{
				objectGuid = Guid.NewGuid()
			};
		}

		public override object CloneUndo()
		{
			return new BViewPoint(this);
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("Position", this.position);
			info.AddValue("Target", this.target);
			info.AddValue("Up", this.up);
			info.AddValue("Ortho", this.ortho);
			info.AddValue("Field of View", this.fieldOfView);
		}

		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if (args.PageDialog == null)
			{
				return null;
			}
			args.PageDialog.Text = ResourceHelper.GetString("CyCore_TABLEEDIT_ViewPointPropertyPageCaption");
			IList result = base.AddDialogPages(args);
			args.PageDialog.DataEventHandling = (PageEventHandlingType.EachDataObjectOnce);
			return result;
		}

		public bool SaveAsPicture()
		{
			ViewMap3D viewMap3D = Application.ActiveView.ViewMap as ViewMap3D;
			if (viewMap3D == null)
			{
				return false;
			}
			Bitmap bitmap;
			// Camera setup and rendering happen under a lock on the view map, and the rendered
			// image is wrapped in a new Bitmap before the lock is released.
			lock (viewMap3D)
			{
				ICameraNode cameraNode = SceneManager.CreateCameraNode();
				cameraNode.Position = this.position;
				cameraNode.Target = this.target;
				cameraNode.Up = this.up;
				cameraNode.Ortho = this.ortho;
				cameraNode.FieldOfView = this.fieldOfView;
				bitmap = new Bitmap(viewMap3D.SavePicture(cameraNode, this.RenderProps.ImageWidth, this.RenderProps.ImageHeight));
			}
			try
			{
				// Opening an existing file for writing and closing it at once probes that it can
				// be overwritten; on failure the error is logged and false is returned before
				// anything is saved.
				if (File.Exists(this.RenderProps.FileName))
				{
					File.OpenWrite(this.RenderProps.FileName).Close();
				}
			}
			catch (Exception exception)
			{
				Logging.Log(this, "CyCore_FILE_Info24", exception, LoggingType.Error);
				return false;
			}
			// MemoryBmp acts as the clipboard choice: any other format saves to FileName, while
			// MemoryBmp puts a copy of the image on the clipboard instead.
			if (this.RenderProps.CurrentFileFormat.Guid != ImageFormat.MemoryBmp.Guid)
			{
				bitmap.Save(this.RenderProps.FileName, this.RenderProps.CurrentFileFormat);
			}
			else
			{
				Clipboard.SetDataObject(new Bitmap(bitmap));
			}
			bitmap.Dispose();
			return true;
		}

		public Vector3 Position
		{
			get
			{
				return this.position;
			}
			set
			{
				// Copies into the existing vector instead of replacing it, since the field is
				// readonly.
				this.position.CopyValuesFrom(value);
			}
		}

		public Vector3 Target
		{
			get
			{
				return this.target;
			}
			set
			{
				this.target.CopyValuesFrom(value);
			}
		}

		public Vector3 Up
		{
			get
			{
				return this.up;
			}
			set
			{
				// Normalizes before storing, so Up holds the unit-length direction of the assigned
				// vector.
				this.up.CopyValuesFrom(value.Normalized());
			}
		}

		public double FieldOfView
		{
			get
			{
				return this.fieldOfView;
			}
			set
			{
				this.fieldOfView = value;
			}
		}

		public bool Ortho
		{
			get
			{
				return this.ortho;
			}
			set
			{
				this.ortho = value;
			}
		}

		public ViewPointProperties Props
		{
			get
			{
				return (ViewPointProperties)this.objectProps.GetTypedObject(typeof(ViewPointProperties));
			}
		}

		public RenderSettings RenderProps
		{
			get
			{
				return (RenderSettings)this.objectProps.GetTypedObject(typeof(RenderSettings));
			}
		}

		public RaytraceSettings RaytraceProps
		{
			get
			{
				return (RaytraceSettings)this.objectProps.GetTypedObject(typeof(RaytraceSettings));
			}
		}

		public static bool operator ==(BViewPoint left, BViewPoint right)
		{
			// Reference checks come first because Equals tests its argument against null with this
			// operator; without them that test would recurse back into Equals.
			if (object.ReferenceEquals(left, right))
			{
				return true;
			}
			if (object.ReferenceEquals(left, null) || object.ReferenceEquals(right, null))
			{
				return false;
			}
			return left.Equals(right);
		}

		public static bool operator !=(BViewPoint left, BViewPoint right)
		{
			return !(left == right);
		}

		public override bool Equals(object obj)
		{
			BViewPoint viewPoint = obj as BViewPoint;
			// Vectors are compared with NearEqual and the field of view after Util.Round(..., 4)
			// on both sides, so tiny floating-point differences do not make two view points
			// unequal.
			return !(viewPoint == null) && this.position.NearEqual(viewPoint.Position) && this.target.NearEqual(viewPoint.Target) && this.up.NearEqual(viewPoint.up) && this.ortho == viewPoint.Ortho && Util.Round(this.fieldOfView, 4) == Util.Round(viewPoint.FieldOfView, 4);
		}

		public override int GetHashCode()
		{
			return this.position.GetHashCode() ^ this.target.GetHashCode() ^ this.up.GetHashCode() ^ this.ortho.GetHashCode() ^ this.fieldOfView.GetHashCode();
		}

		private bool ortho;

		private double fieldOfView;

		/// <summary>
		/// Position defaults to (0, 1, 0); target and up use the parameterless Vector3 constructor.
		/// </summary>
		private readonly Vector3 position = new Vector3(0.0, 1.0, 0.0);

		private readonly Vector3 target = new Vector3();

		private readonly Vector3 up = new Vector3();
	}
}
