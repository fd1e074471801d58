using System;
using System.ComponentModel;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;

namespace Brivelin.CyCore.Graphics3D {
	/// <summary>
	/// Die Objektbeschreibung in Form einer Liste von Properties.
	/// </summary>
	[Serializable()]
	public class MeshObjectProperties: BaseProperties, ICyDialogPageProvider, ICyDialogPreviewProvider {
		#region Private --------------------------------------------------------

		/// <summary>
		/// Die Artikelnummer.
		/// </summary>
		private string article;

		/// <summary>
		/// Der Hersteller.
		/// </summary>
		private string manufacturer;

		/// <summary>
		/// Der Internet Verweis.
		/// </summary>
		private string internet;

		/// <summary>
		/// Die Information.
		/// </summary>
		private string info;

		/// <summary>
		/// Der Dateiname.
		/// </summary>
		private string fileName;

		/// <summary>
		/// Die Tiefe.
		/// </summary>
		private double depth;

		/// <summary>
		/// Die Höhe.
		/// </summary>
		private double height;

		/// <summary>
		/// Die Breite.
		/// </summary>
		private double width;

		/// <summary>
		/// Die Gerät-Zieh-Höhe (HeightFloor).
		/// </summary>
		private double heightFloor;

		/// <summary>
		/// Der DropModus.
		/// </summary>
		private DropMode dropMode;

		/// <summary>
		/// Die Anzahl der Unterelemente.
		/// </summary>
		private int subobjectCount;

		/// <summary>
		/// Die Anzahl der Materialien.
		/// </summary>
		private int materialCount;

		/// <summary>
		/// Die Anzahl der Texturen.
		/// </summary>
		private int textureCount;

		/// <summary>
		/// Die Anzahl der Flächen.
		/// </summary>
		private int areaCount;

		/// <summary>
		/// Die Anzahl der Punkte.
		/// </summary>
		private int pointCount;

		/// <summary>
		/// Das Objektinfo.
		/// </summary>
		private IFileChunkList objectInfo;

		/// <summary>
		/// Die Maße entsprechen nicht dem Verhälntis des Objekts.
		/// </summary>
		private bool scaleDistorted;

		/// <summary>
		/// Das 3D-Preview-Control.
		/// </summary>
		private BrivelinPreview preview3D;

		/// <summary>
		/// Ein eingefügter Node.
		/// </summary>
		private ISceneNode previewNode;
		#endregion

		#region Construction and Destruction -----------------------------------

		/// <summary>
		/// Initialisiert eine neue Instanz der <see cref="Brivelin.CyCore.Graphics3D.MeshObjectProperties"></see> Klasse.
		/// </summary>
		public MeshObjectProperties() : base(typeof(BMeshObject), 0) {
		}

		/// <summary>
		/// Initialisiert eine neue Instanz der <see cref="Brivelin.CyCore.Graphics3D.MeshObjectProperties"></see> Klasse.
		/// </summary>
		/// <param name="source">Das zu kopierende MeshObjectProperties.</param>
		public MeshObjectProperties(MeshObjectProperties source) : base(source) {
			// base(source) has already run when this check is reached. The null check is still
			// needed before TransferValuesTo reads from source.
			if(source == null)
				throw new BaseArgumentNullException("MeshObjectProperties.source", "Default.BaseArgumentNullException");

			// All fields of this class are taken from source. The base part comes from
			// base(source).
			source.TransferValuesTo(this);
		}

		/// <summary>
		/// Der Konstruktor für den serialisierten Zugriff.
		/// </summary>
		/// <param name="info">Die serialisierten Daten.</param>
		/// <param name="context">Der Zusammenhang.</param>
		protected MeshObjectProperties(SerializationInfo info, StreamingContext context): base(info, context) {
			// Each name must match a key written in GetObjectData. A missing or renamed key makes
			// GetValue throw a SerializationException.
			this.article = (string) info.GetValue("article", typeof(string));
			this.manufacturer = (string) info.GetValue("manufacturer", typeof(string));
			this.internet = (string) info.GetValue("internet", typeof(string));
			this.info = (string) info.GetValue("info", typeof(string));
			this.fileName = (string) info.GetValue("fileName", typeof(string));
			this.depth = (double) info.GetValue("depth", typeof(double));
			this.height = (double) info.GetValue("height", typeof(double));
			this.width = (double) info.GetValue("width", typeof(double));
			this.heightFloor = (double) info.GetValue("heightFloor", typeof(double));
			this.dropMode = (DropMode) info.GetValue("dropMode", typeof(DropMode));
			// The model counts are never written by GetObjectData, so a restored instance always
			// starts with zero counts. The caller must fill them in again from the mesh.
			this.subobjectCount = 0;
			this.materialCount = 0;
			this.textureCount = 0;
			this.areaCount = 0;
			this.pointCount = 0;
			
			SerializationInfoEnumerator enumerator = info.GetEnumerator();
			this.scaleDistorted = false;

			while(enumerator.MoveNext())
				if (string.Compare(enumerator.Name, "scaleDistorted") == 0)
				{
					// Stops at the first "scaleDistorted" entry. Streams without that entry keep
					// false instead of throwing, which GetBoolean would do for a missing name.
					this.scaleDistorted = info.GetBoolean("scaleDistorted");
					break;
				}
		}
		#endregion Construction and Destruction

		#region Properties -----------------------------------------------------
		
		/// <summary>
		/// Ruft die Artikelnummer ab oder legt sie fest.
		/// </summary>
		/// <value>Die Artikelnummer.</value>
		public string Article {
			get { return this.article; }
			set { this.article = value; }
		}

		/// <summary>
		/// Ruft den Hersteller ab oder legt ihn fest.
		/// </summary>
		/// <value>Der Hersteller.</value>
		public string Manufacturer {
			get { return this.manufacturer; }
			set { this.manufacturer = value; }
		}

		/// <summary>
		/// Ruft den Internet Verweis ab oder legt ihn fest.
		/// </summary>
		/// <value>Der Internet Verweis.</value>
		public string Internet {
			get { return this.internet; }
			set { this.internet = value; }
		}

		/// <summary>
		/// Ruft die Information ab oder legt sie fest.
		/// </summary>
		/// <value>Die Information.</value>
		public string Info {
			get { return this.info; }
			set { this.info = value; }
		}

		/// <summary>
		/// Ruft den Dateinamen ab oder legt ihn fest.
		/// </summary>
		/// <value>Der Dateiname.</value>
		public string FileName {
			get { return this.fileName; }
			set { this.fileName = value; }
		}

		/// <summary>
		/// Ruft die Tiefe ab oder legt sie fest.
		/// </summary>
		/// <value>Die Tiefe.</value>
		[AssignableProperty(typeof(ResourceHelper), "strMeshObjectDepth", AssignablePropertyType.DoubleType)]
		public double Depth {
			get { return this.depth; }
			set { this.depth = value; }
		}

		/// <summary>
		/// Ruft die Höhe ab oder legt sie fest.
		/// </summary>
		/// <value>Die Höhe.</value>
		[AssignableProperty(typeof(ResourceHelper), "strMeshObjectHeight", AssignablePropertyType.DoubleType)]
		public double Height {
			get { return this.height; }
			set { this.height = value; }
		}

		/// <summary>
		/// Ruft die Breite ab oder legt sie fest.
		/// </summary>
		/// <value>Die Breite.</value>
		[AssignableProperty(typeof(ResourceHelper), "strMeshObjectWidth", AssignablePropertyType.DoubleType)]
		public double Width {
			get { return this.width; }
			set { this.width = value; }
		}

		/// <summary>
		/// Ruft die Gerät-Zieh-Höhe (height Floor) ab oder legt sie fest.
		/// </summary>
		/// <value>Höhe des Gerätes über dem Boden.</value>
		[AssignableProperty(typeof(ResourceHelper), "strMeshObjectHeightFloor", AssignablePropertyType.DoubleType)]
		public double HeightFloor {
			get { return this.heightFloor; }
			set { this.heightFloor = value; }
		}

		/// <summary>
		/// Ruft den DropModus ab oder legt ihn fest.
		/// </summary>
		/// <value>Der DropModus.</value>
		[AssignableProperty(typeof(ResourceHelper), "strMeshObjectDropMode", AssignablePropertyType.DoubleType)]
		public DropMode DropMode {
			get { return this.dropMode; }
			set { this.dropMode = value; }
		}

		/// <summary>
		/// Ruft die Anzahl der Unterelemente ab oder legt sie fest.
		/// </summary>
		/// <value>Die Anzahl der Unterelemente.</value>
		public int SubobjectCount {
			get { return this.subobjectCount; }
			set { this.subobjectCount = value; }
		}

		/// <summary>
		/// Ruft die Anzahl der Materialen ab oder legt sie feset.
		/// </summary>
		/// <value>Die Anzahl der Materialen.</value>
		public int MaterialCount {
			get { return this.materialCount; }
			set { this.materialCount = value; }
		}

		/// <summary>
		/// Ruft die Anzahl der Texturen ab oder legt sie fest.
		/// </summary>
		/// <value>Die Anzahl der Texturen.</value>
		public int TextureCount {
			get { return this.textureCount; }
			set { this.textureCount = value; }
		}

		/// <summary>
		/// Ruft die Anzahl der Flächen ab oder legt sie fest.
		/// </summary>
		/// <value>Die Anzahl der Flächen.</value>
		public int AreaCount {
			get { return this.areaCount; }
			set { this.areaCount = value; }
		}

		/// <summary>
		/// Ruft die Anzahl der Punkte ab oder legt sie fest.
		/// </summary>
		/// <value>Die Anzahl der Punkte.</value>
		public int PointCount {
			get { return this.pointCount; }
			set { this.pointCount = value; }
		}

		/// <summary>
		/// Ruft das Objektinfo ab oder legt dieses fest.
		/// </summary>
		/// <value>Das Objektinfo.</value>
		public IFileChunkList ObjectInfo {
			get { return this.objectInfo; }
			set { this.objectInfo = value; }
		}

		/// <summary>
		/// Die Maße entsprechen nicht dem Verhälntis des Objekts.
		/// </summary>
		public bool ScaleDistorted {
			get { return this.scaleDistorted; }
			set { this.scaleDistorted = value; }
		}

		#endregion Properties

		#region Funktionen -----------------------------------------------------
		
		/// <summary>
		/// Kopiert die Daten in ein anderes <see cref="Brivelin.CyGUI.Base.CyDialogData">Objekt</see>.
		/// </summary>
		/// <param name="destination">Das Ziel in das die Daten kopiert werden sollen.</param>
		public override void CopyValuesTo(CyDialogData destination) {
			if(destination == null)
				throw new BaseArgumentNullException("MeshObjectProperties.destination");

			// Copying an instance onto itself needs no work, so it returns without touching any
			// field.
			if(destination == this)
				return;

			// Only another MeshObjectProperties can receive the values. Any other CyDialogData
			// type throws BaseArgumentException.
			MeshObjectProperties d = destination as MeshObjectProperties;
			if(d == null)
				throw new BaseArgumentException("MeshObjectProperties.destination.type");

			this.TransferValuesTo(d);
		}

		/// <summary>
		/// Erzeugt und fügt die Dialogseiten zur Anzeige der Objekteigenschaften in den Container ein.
		/// </summary>
		/// <param name="args">Die Argumente für die Erzeugung der Dialogseiten.</param>
		/// <returns>Liefert <c>true</c> falls die Dialogseiten aufgebaut wurden, ansonsten <c>false</c>.</returns>
		public bool AddDialogPages(CyDialogPageArgs args) {
			// A null argument means no page is built, which is reported as false rather than
			// thrown.
			if(args == null)
				return false;

			MeshObjectPropertiesPage page = new MeshObjectPropertiesPage();
			
			page.Text = (this.ObjectName);
			page.SetDataReference(this);
			// The page's list image is a 32 by 32 preview rendered from the parent mesh object's
			// visualization object.
			page.ListImage = SceneManager.CreatePreviewForObject((this.Parent as BMeshObject).GetVisualizationObject(), 32, 32);

			// The page goes under the given parent node if there is one, otherwise at the top
			// level of the container.
			if(args.ParentPageNode != null)
				args.ParentPageNode.PageNodes.Add(page);
			else
				args.PageContainer.PageNodes.Add(page);

			return true;
		}

		/// <summary>
		/// Ruft das 3D-Preview-Control ab oder legt dieses fest.
		/// </summary>
		public BrivelinPreview Preview3D {
			get { return this.preview3D; }	
			set { 
				this.preview3D = value;

                // Light source sub-pages share this preview control, so setting it here passes the
                // same control to each of them.
                foreach(BaseProperties properties in this.DialogDataObjects)
                    if(properties is LightSourceProperties)
                        (properties as LightSourceProperties).Preview3D = value;
			}
		}

		/// <summary>
		/// Liefert das Preview-Objekt im Preview-Control.
		/// </summary>
		public object PreviewObject {
			get { return this.previewNode; }
		}

		/// <summary>
		/// Erzeugt ein neues Preview-Objekt im Preview-Control.
		/// </summary>
		public void CreatePreviewObject() {
			// No preview control means nothing to draw into. The call is a no-op, and previewNode
			// stays as it was.
			if(this.preview3D == null)
				return;

			// A clone is added, so scaling and deselecting the preview leave the object in the
			// real scene untouched.
			this.previewNode = (ISceneNode)((ICloneable)(this.Parent as BMeshObject).GetVisualizationObject()).Clone();
			// The clone carries the source object's selection state. It is cleared so the preview
			// does not draw the object as selected.
			this.previewNode.Selected = false;
			this.preview3D.Scene.AddObject(this.previewNode);
			this.preview3D.ShowAll();

            // Every light source sub-page gets the same preview node and refreshes its own
            // preview. After that the preview's internal lights are switched off.
            foreach(BaseProperties properties in this.DialogDataObjects)
                if(properties is LightSourceProperties) {
                    (properties as LightSourceProperties).PreviewNode = this.previewNode;
                    (properties as LightSourceProperties).UpdatePreviewObject(null);
                    this.preview3D.InternalLightsOn = false;
                }
		}

		/// <summary>
		/// Aktualisiert das Preview-Objekt anhand der Ereignis-Argumente.
		/// </summary>
		/// <param name="eventArgs">Das Ereignis mit den Veränderungsdaten.</param>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs) {
			// Without a preview control, changes from the dialog are ignored.
			if(this.preview3D == null)
				return;

			// The first update only creates the node at the model's own size. Scaling happens on
			// later updates.
			if(this.previewNode != null) {
				Vector3 extent = this.previewNode.GetWorldExtends();
				// ScaleBy is given the ratio of the entered size to the node's current world
				// extent, so it brings the node to the entered size. For example, Width 120 with
				// an x extent of 60 gives scaleX 2. Width maps to x, Depth to y and Height to z.
				double scaleX = this.Width / extent.x;
				double scaleY = this.Depth / extent.y;
				double scaleZ = this.Height / extent.z;
				
				// The three factors are independent, so the preview shows the entered sizes even
				// when they do not keep the model's proportions.
				this.previewNode.TransformControl.ScaleBy(scaleX, scaleY, scaleZ);
				this.preview3D.Refresh();
			}
			else
				this.CreatePreviewObject();
		}

		/// <summary>
		/// Erzeugt aus diesem Exemplar eine vollständige Kopie.
		/// </summary>
		/// <returns>Eine Kopie des <see cref="Brivelin.CyCore.Graphics3D.MeshObjectProperties">MeshObjectProperties-Objektes</see>.</returns>
		public override object Clone() {
			// The copy goes through the copy constructor, so Clone and CopyValuesTo share
			// TransferValuesTo. As a result, objectInfo is shared by the copy rather than
			// duplicated.
			return new MeshObjectProperties(this);
		}
		
		/// <summary>
		/// Gibt die serialisierten Daten zurück.
		/// </summary>
		/// <param name="info">Die zu serialisierenden Daten.</param>
		/// <param name="context">Der Zusammenhang.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			// The base data is written first, matching the constructor that calls base(info,
			// context) before it reads its own fields.
			base.GetObjectData(info, context);
			info.AddValue("article", this.article);
			info.AddValue("manufacturer", this.manufacturer);
			info.AddValue("internet", this.internet);
			info.AddValue("info", this.info);
			info.AddValue("fileName", this.fileName);
			info.AddValue("depth", this.depth);
			info.AddValue("height", this.height);
			info.AddValue("width", this.width);
			info.AddValue("heightFloor", this.heightFloor);
			info.AddValue("dropMode", this.dropMode);
			// "scaleDistorted" is the only entry the deserializing constructor treats as optional.
			// The counts and objectInfo are not written.
			info.AddValue("scaleDistorted", this.scaleDistorted);
		}
		
		/// <summary>
		/// Überträgt die Werte dieser Instanz in eine Ziel-Instanz.
		/// </summary>
		/// <param name="target">Das Ziel in das die Daten kopiert werden sollen.</param>
		private void TransferValuesTo(MeshObjectProperties target) {
			// objectName comes from the base class and is copied here too, because this method
			// backs both the copy constructor and CopyValuesTo.
			target.objectName = this.objectName;
			target.article = this.article;
			target.manufacturer = this.manufacturer;
			target.internet = this.internet;
			target.info = info;
			target.fileName = this.fileName;
			target.depth = this.depth;
			target.height = this.height;
			target.width = this.width;
			target.heightFloor = this.heightFloor;
			target.dropMode = this.dropMode;
			target.subobjectCount = this.subobjectCount;
			target.materialCount = this.materialCount;
			target.textureCount = this.textureCount;
			target.areaCount = this.areaCount;
			target.pointCount = this.pointCount;
			// objectInfo is assigned by reference, so source and target share the same chunk list.
			target.objectInfo = this.objectInfo;
			target.scaleDistorted = this.scaleDistorted;
		}

		#endregion Funktionen
	}
}
