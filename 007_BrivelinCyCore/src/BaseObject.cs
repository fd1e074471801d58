using System;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using System.Runtime.Serialization;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	/// <summary>
	/// Basisobjektklasse für alle Objekte im Dokument.
	/// Instanziierung nur via abgeleiteten Klassen.
	/// </summary>
	[Serializable]
	public abstract class BaseObject: IBaseObject, ICloneable, System.IComparable, IDisposable, ISerializable, IDeserializationCallback,
		ICyDialogObject, ICyDialogService
	{
		#region Felder

		/// <summary>
		/// Eindeutige GUID für jedes Objekt
		/// </summary>
		protected Guid objectGuid;
		
		/// <summary>
		/// Properties des Objektes
		/// </summary>
		protected BasePropertiesCollList objectProps;

		/// <summary>
		/// übergeordnetes Dokument
		/// </summary>
		protected Document objectDocument;

		/// <summary>
		/// zugehörige Baugruppe
		/// </summary>
		protected BGroup objectGroup;

		/// <summary>
		/// Ebene am übergeordneten Dokument
		/// </summary>
		protected internal BFoil objectFoil;

		/// <summary>
		/// GUID der zugehörenden Ebene am übergeordneten Dokument
		/// (hilfsfeld für das Einlesen (deserialisieren) von Objekten/Dokumenten)
		/// </summary>
		protected internal Guid objectFoilGuid;

		/// <summary>
		/// Objekt selektiert
		/// </summary>
		protected bool objectSelected;

		/// <summary>
		/// Objekt ist grafisch hervorgehoben
		/// </summary>
		protected bool objectHighlighted;

		/// <summary>
		/// Objekt ist i. d. R. viewspezifisch und gilt nur innerhalb der jeweils erzeugten ViewMap und ihren ViewMans
		/// </summary>
		protected bool objectViewSpecific;

		/// <summary>
		/// aktuelle Versions-ID der Objektimplementierung wird serialisiert
		/// </summary>
		private int objectVersion;

		/// <summary>
		/// Zeichenreihenfolgepriorität (kleiner ist früher zum zeichnen)
		/// </summary>
		protected int drawingPriority;
		
		/// <summary>
		/// Referenzierte BaseObject GUIDs
		/// </summary>
		private GuidCollList referencedGuids;
		
		/// <summary>
		/// Fellow Dialog Objects (tragen einen Anker- oder Stutzbereich)
		/// </summary>
		protected CyDialogFellowObjectList fellowObjects;

		/// <summary>
		/// Für den Austausch von Fellow Dialog Objects im Dokument-Browser
		/// </summary>
		private GuidCollList fellowObjectGuids;

		/// <summary>
		/// Befindet sich das Objekt im Zustand des Updates
		/// </summary>
		protected bool updatingObject;

		/// <summary>
		/// Transformation und Orientierung
		/// </summary>
		protected Transform3D transformation;

		/// <summary>
		/// Dispose wurde durchgeführt
		/// </summary>
		private bool disposed;

		/// <summary>
		/// weitere Flags (z. B. nicht schweißbar), die serialisiert werden müssen
		/// </summary>
		private uint objectFlags;

		/// <summary>
		/// zusätzliche Infos zu BaseObject (arbeitet create unspezifisch)
		/// z. B. können base objekte zwischengespeichert und aufgrund der GUID expliziert referenziert werden,
		/// was den Zugriff beschleunigt, falls viele basisobjekte im Dokument vorhanden sind.
		/// </summary>
		private object tag;

		/// <summary>
		/// Flag, dass Daten auf das Objekt angewendet wurden
		/// </summary>
		private bool dataApplied;
		#endregion

		#region Konstanten
		/// <summary>
		/// Objektflag, das angibt, ob die Operation "Zeichnung drehen" zulässig ist
		/// Nur für BDimension-Objekte.
		/// </summary>
		private const int flagDrawingRotatable = 0x00000001;
		/// <summary>
		/// Objektflag, das angibt, ob die Operation "Schweißen" (mittels BFoilClosed-Weld) zulässig ist
		/// </summary>
		private const int flagWeldable = 0x00000001;
		/// <summary>
		/// Sämtliche Änderungsmodifikatoren für die Verschiebeoperation.
		/// </summary>
		public const Modifications modificationsMove = Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ;
		/// <summary>
		/// Sämtliche Änderungsmodifikatoren für die Dreheoperation.
		/// </summary>
		public const Modifications modificationsRotate = Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ;
		/// <summary>
		/// Sämtliche Änderungsmodifikatoren für die Spiegeloperation.
		/// </summary>
		public const Modifications modificationsMirror = Modifications.MirrorByAxis | Modifications.MirrorByPlane | 
			Modifications.MirrowX | Modifications.MirrowY;
		/// <summary>
		/// Sämtliche Änderungsmodifikatoren.
		/// </summary>
		public const Modifications modificationsAll = Modifications.Delete | Modifications.Copy | 
			Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ |
			Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ |
			Modifications.MirrorByAxis | Modifications.MirrorByPlane | Modifications.Transform |
			Modifications.ChangeDrawingPriority |
			Modifications.AssignProperties |
			Modifications.MirrowX | Modifications.MirrowY;
		#endregion

		#region events
		/// <summary>
		/// Delegat, welches Ereignisse auslöst, die dafür sorgen, dass sich Dokumente an diesem Objekt
		/// anmelden, um über Änderungen an diesem Objekt informiert zu werden.
		/// </summary>
		private BaseObjectEventHandler BaseObjectModified;
		/// <summary>
		/// wird ausgelöst, wenn während des Toolmanagements eine Änderung der Cursorerscheinung bzw. vom Objekte-Ränder-Modus erforderlich wird.
		/// </summary>
		public static event CursorRequestEventHandler CursorRequest;
		
		#endregion
		
		#region Delegates
		/// <summary>
		/// Delegat für die Behandlung von BaseObject-Ereignissen.
		/// </summary>
		/// <param name="eventArg">erweiterte Argumente des Objektereignisses.</param>
		public delegate void BaseObjectEventHandler(BaseObjectEventArgs eventArg); 
		/// <summary>
		/// delegiert das erzeugte Ereignis an alle Cursormanager (Tools)
		/// </summary>
		/// <param name="sender">Absender-Objekt.</param>
		/// <param name="eventArgs">erweiterte Argumente für das Ereignis.</param>
		public delegate void CursorRequestEventHandler(BaseObject sender, CursorRequestEventArgs eventArgs);
		#endregion
		
		#region abstrakte Memberdefinitionen

		/// <summary>
		/// Wird aufgerufen, wenn eine Änderung am Objekt festgestellt wird.
		/// </summary>
		/// <param name="eventArgs">erweiterte Argumente des Ereignisses.</param>
		public abstract void UpdateModified(BaseObjectEventArgs eventArgs);

		/// <summary>
		/// Ermittelt, ob das Objekt durch die Änderungsmodifikation verändert werden kann.
		/// </summary>
		/// <param name="modification">Änderungstype.</param>
		/// <returns>zulässig falls true, sonst false.</returns>
		public abstract bool IsMutableBy(Modifications modification);

		/// <summary>
		/// Legt die 2D-Repräsentation des Objektes im 2D-Anzeigemanager an (inkl. aller Repräsentationsformen: z. Bsp für 'Modell', Stutzleisten, Stützen, Bogenschnitt-/Anskitzlinien etc).
		/// </summary>
		/// <param name="viewMan">Ansichtsmanager des Benutzers.</param>
		public abstract void Insert2DRep(ViewMan2D viewMan);
		/// <summary>
		/// Legt die 3D-Repräsentation des Objektes im 3D-Anzeigemanager an (inkl. aller Repräsentationsformen: z. Bsp für 'Modell', Stutzleisten, Stützen, Bogenschnitt-/Anskitzlinien etc).
		/// </summary>
		/// <param name="viewMan">Ansichtsmanager des Benutzers.</param>
		public abstract void Insert3DRep(ViewMan3D viewMan);

		/// <summary>
		/// Erzeugt eine Kopie des Objektes, jedoch mit Rücksetzen der Eltern-Objektreferenzen
		/// </summary>
		/// <returns>Kopie des BaseObjects.</returns>
		public abstract Object CloneUndo();

		/// <summary>
		/// Erzeugt eine komplette Kopie.
		/// </summary>
		/// <returns>Kopie des BaseObjects.</returns>
		public abstract Object Clone();
		#endregion
		
		#region Konstruktoren
		/// <summary>
		/// Normaler Konstruktor. 
		/// Benutzt eine neue GUID für jedes implementierte Objekt.
		/// </summary>
		/// <param name="doc">Übergeordnetes Dokument.</param>
		public BaseObject(Document doc)	{
			objectGuid = Guid.NewGuid();
			objectProps = new BasePropertiesCollList(this, 1);
			// Dokument zuweisen
			objectDocument = doc;
			// ReferenceGuids
			referencedGuids = new GuidCollList();
			// Marks the reference list unique, so each referenced object is listed once.
			referencedGuids.IsUnique = true;
			objectViewSpecific = false;
			// aktuelle ObjektVersion festlegen
			objectVersion	= 1;
			// The default priority of 10 is the middle of the allowed range [0; 20].
			drawingPriority = 10;
			fellowObjects = null;
			transformation = new Transform3D();
		}

		/// <summary>
		/// Copy-Konstruktor.
		/// Benutzt die GUID des übergebenen Objektes.
		/// </summary>
		/// <param name="source">zu klonendes Objekt.</param>
		public BaseObject(BaseObject source) {
			// A copy shares the source's GUID, so CompareTo returns 0 between them and lookups by
			// GUID cannot tell them apart.
			objectGuid = source.ObjectGuid;
			objectProps = source.objectProps.Copy();
			objectProps.GeneratedBy(this);
			objectDocument = source.objectDocument;
			// A new list is made so that reference edits on the copy do not change the source's
			// references.
			referencedGuids = new GuidCollList(source.referencedGuids);
			referencedGuids.IsUnique = true;
			objectViewSpecific = source.objectViewSpecific;
			objectVersion = source.objectVersion;
			drawingPriority = source.drawingPriority;
			// The copy receives the source's current subscribers. PrepareForCopying clears them
			// again when the copy is detached.
			BaseObjectModified = source.BaseObjectModified;
			if (source.fellowObjects != null) {
				fellowObjects = (CyDialogFellowObjectList) source.fellowObjects.Clone();
			} else {
				fellowObjects = null;
			}
			// The transformation is cloned so that moving the copy does not move the source.
			transformation = (Transform3D) source.transformation.Clone();
			objectFlags = source.objectFlags;
			tag = source.tag;
		}
		#endregion

		#region Serialisierung
		/// <summary>
		/// Der Deserialisierungskonstruktor.
		/// </summary>
		/// <param name="info">Der SerializationInfo Stream.</param>
		/// <param name="context">Der SerializationContext Stream.</param>
		protected BaseObject(SerializationInfo info, StreamingContext context) {
			// This constructor leaves the document, foil, group and change subscribers unset.
			// References are rewired later through OnReconstructReferences, which needs
			// objectDocument to have been assigned.
			objectGuid = (Guid) info.GetValue("BaseObjectGUID", typeof(Guid));
			objectProps = (BasePropertiesCollList) info.GetValue("BaseProps", typeof(BasePropertiesCollList));
			referencedGuids = (GuidCollList) info.GetValue("BaseRefList", typeof(GuidCollList));
			objectVersion = (int) info.GetValue("BaseObjectVersion", typeof(int));
			drawingPriority = (int) info.GetValue("BaseObjectDrawingPriority", typeof(int));
			// Fellow Objects
			fellowObjectGuids = (GuidCollList) info.GetValue("BaseObjectFellowObjectGuids", typeof(GuidCollList));
			// Transformation
			transformation = (Transform3D) info.GetValue("ObjectTransformation", typeof(Transform3D));
			// Flags
			objectFlags = (uint) info.GetValue("BaseObjectFlags", typeof(uint));
			// Version 0.1.9.3
			if (Serialization.DocumentLoader.CheckFileVersion(context, 0, 2)) {
				objectViewSpecific = (bool) info.GetValue("BaseObjectViewSpecific", typeof (bool));
				return;
			}
			// prüfe, ob Element ObjectViewSpecific (ViewSpecific) enthalten ist, da zw. Version 0.1.9.4 und 0.2.0.0 das Element ohne Änderung der
			// Version der Basisklasse eingefügt wurde
			try {
				bool found = false;
				SerializationInfoEnumerator infoEnum = info.GetEnumerator();
				while (infoEnum.MoveNext()) {
					if (String.Compare(infoEnum.Name, "BaseObjectViewSpecific") == 0) {
						found = true;
						break;
					}
				}
				// Objekt aus Dokument ist genau genommen der Vorgänger
				if (objectVersion >= 1 && found) {
					objectViewSpecific = (bool)info.GetValue("BaseObjectViewSpecific", typeof(bool));
				} else {
					objectViewSpecific = false;
				}
			} catch {
				objectViewSpecific = false;
			}
		}
		#endregion
		
		#region Destruktoren
		/// <summary>
		/// Bereinigt die reservierten Ressourcen.
		/// </summary>
		/// <param name="disposing">Schalter, der angibt, ob Ressourcen managed freigegeben werden müssen.</param>
		protected virtual void Dispose(bool disposing) {
			// Only the properties are disposed. Later calls do nothing.
			if (!disposed)
			{
				// Wenn disposing true ist, wurde die Methode direkt von Ihrem Code 
				// oder von einer anderen Methode aufgerufen
				if (disposing)
				{
					// Rufen Sie die Dispose-Methoden für von Ihnen enthaltene Member auf
					// Standarddatenelementen
					foreach(BaseProperties p in objectProps) {
						p.Dispose();
					}
				}
				// Festlegen des Flags, um späteren Aufruf aufzufangen.
				disposed = true;
			}
		}
		/// <summary>
		/// Diese Objektressourcen aufräumen und dann unregistrieren.
		/// </summary>
		public void Dispose() {
			// Dispose(Boolean)-Hilfsroutine aufrufen
			Dispose(true);
		}
		#endregion

		#region getter/setter
		/// <summary>
		/// Gibt an, ob die aktuellen Daten auf das Objekt übertragen/angewendet wurden.
		/// </summary>
		public bool DataApplied {
			get { return dataApplied; }
		}

		/// <summary>
		/// Gibt die eindeutige GUID des Objektes zurück.
		/// </summary>
		/// <value>objektbezogene GUID.</value>
		public Guid ObjectGuid {
			get { return objectGuid; }
		}
		/// <summary>
		/// Gibt die Properties des Objektes zurück.
		/// </summary>
		/// <value>referenziert Eigenschaften-Objekt.</value>
		public BasePropertiesCollList Properties {
			get { return objectProps; }
		}
		/// <summary>
		/// Gibt das übergeordnete Dokument zurück.
		/// Der Setter muss in der Regel von abgeleiteten Klassen überschrieben werden.
		/// </summary>
		/// <value>referenziert Dokument.</value>
		public virtual Document Document {
			get { return objectDocument; }
			set { objectDocument = value; }
		}
		/// <summary>
		/// Gibt die Baugruppe zurück, zu der das Objekt gehört.
		/// </summary>
		/// <value>referenziert Baugruppen-Objekt.</value>
		public virtual BGroup Group {
			// Follows the group chain up to the outermost group. Returns null if the object is in
			// no group.
			get {
				// durchsuche rekursiv nach höherliegendem Objekt
				BGroup next = objectGroup;
				while (next != null) {
					if (next.objectGroup == null) {
						// gefunden
						return next;
					}
					next = next.objectGroup;
				}
				// Objekt gehört zu keiner Baugruppe
				return next;
			}
		}
		/// <summary>
		/// Gibt die Ebene zurück, zu der das Objekt gehört.
		/// </summary>
		/// <value>referenziert Ebene.</value>
		public virtual BFoil Foil {
			get { return objectFoil; }
		}
		/// <summary>
		/// Gibt die eindeutige GUID der Ebene des Objektes zurück (falls vorhanden).
		/// </summary>
		/// <value>objektbezogene GUID.</value>
		public Guid FoilGuid {
			get { return objectFoilGuid; }
		}
		/// <summary>
		/// Gibt an, ob das Objekt selektiert ist.
		/// </summary>
		/// <value>selektiert falls true, sonst false.</value>
		public virtual bool IsSelected {
			get { return objectSelected; }
			set { objectSelected = value; }
		}
		/// <summary>
		/// Gibt an, ob das Objekt hervorgehoben wird oder zu setzen, ob es hervorgehoben werden soll.
		/// </summary>
		/// <value>hervorgehoben falls true, sonst false.</value>
		public virtual bool IsHighlighted {
			get { return objectHighlighted; }
			set { objectHighlighted = value; }
		}
		/// <summary>
		/// Gibt an, ob das Objekt i. d. R. viewspezifisch ist und nur innerhalb der jeweiligen ViewMap gilt.
		/// Dabei wird eine derartige ViewMap mit ihren ViewMans als übergeordnet verstanden, d. h., auch Objekte,
		/// die von diesem ViewSpecific-Objekt unmittelbar  abstammen, sind ViewSpecific.
		/// Beispiel für ViewSpecific-Objekte: Anschnitt, Anskitzlinie, Bogenschnitt.
		/// </summary>
		/// <value>ViewSpecific falls true, sonst false.</value>
		public virtual bool IsViewSpecific {
			get { return objectViewSpecific; }
			set { objectViewSpecific = value; }
		}
		/// <summary>
		/// Gibt die Zeichenreihenfolgepriorität zurück oder (z. Zt.) NUR! zu setzen.
		/// </summary>
		/// <value>Zahl im Bereich [0; 20], z. Zt. NUR! zu setzen</value>
		public virtual int DrawingPriority {
			get { return drawingPriority; }
			set {
				// Out-of-range values are clamped rather than rejected. For example, -5 becomes 0
				// and 25 becomes 20.
				if (value < 0) {
					drawingPriority = 0;
				} else if (value > 20) {
					drawingPriority = 20;
				} else {
					drawingPriority = value;
				}
			}
		}
		/// <summary>
		/// Gibt die GUIDs der referenzierten (anderen) BaseObjects zurück.
		/// </summary>
		/// <value>Liste referenzierter GUIDs.</value>
		public GuidCollList ReferencedGuids {
			// Callers get a read-only view. Changes go only through AddReferenceTo and
			// RemoveReferenceTo.
			get { return GuidCollList.ReadOnly(referencedGuids); }
		}
		/// <summary>
		/// Gibt die lokale Transformation des Objektes zurück (nur lesend)
		/// </summary>
		public Transform3D Transformation {
			get { return transformation; }
		}
		/// <summary>
		/// Ermittelt eine kurze sprechende Beschreibung für die Artikelposition. Eine Default-Bezeichnung wird hier generiert.
		/// </summary>
		public virtual string ItemDescription {
			get { return GetTypeName(TypeNameCase.UpperCase); }
		}
		/// <summary>
		/// Gibt eine zusätzliche Objektinfo zurück oder setzt sie.
		/// </summary>
		public object Tag {
			get { return tag; }
			set { tag = value; }
		}
		/// <summary>
		/// Gibt an, ob das Objekt in eine Symboldatei speicherbar ist.
		/// Generell ja.
		/// </summary>
		public virtual bool SaveToSymbolFile {
			get { return true; }
		}
		/// <summary>
		/// Baugruppe, zu der das Basisobjekt evtl. gehört (Hilfsfeld!)
		/// </summary>
		internal BGroup ObjectGroup {
			get { return objectGroup; }
			set { objectGroup = value; }
		}
		/// <summary>
		/// Gibt die aktuelle Versionsnummer des BaseObject objektes zurück.
		/// </summary>
		/// <value>referenzierter Versions-Identifikator.</value>
		protected int ObjectVersion {
			get { return objectVersion; }
			// The version only ever rises. Setting 1 while it is 1 keeps 1, and setting 0 never
			// lowers it.
			set { objectVersion = Math.Max(objectVersion, value); }
		}
		#endregion

		/// <summary>
		/// Konvertiert ggf. den übergebenen Dateinamen für die AutoCAD Extension von .cap nach .caa.
		/// </summary>
		/// <param name="filename">Dateiname.</param>
		public static void ConvertToCaadOne(ref string filename) {
			try {
				// Assumes a four-character extension including the dot. Names of four characters
				// or fewer are left unchanged. For "a.cap", the length is 5 and pos is 1, so
				// ".cap" is replaced. A null name throws inside the try, is swallowed, and the
				// name stays null.
				int pos = filename.Length - 4;
				if (pos < 1) {
					return;
				}
				string ending = filename.Substring(pos, 4);
				if (String.Compare(ending, ConstStrings.AcadSymbolFileEnding, true) == 0) {
					// alt: ist .cap
					filename = filename.Remove(pos, 4);
					filename = filename + ConstStrings.AcadOneSymbolFileEnding;
				} else if (String.Compare(ending, ConstStrings.AcadLightSymbolFileEnding, true) == 0) {
					// alt: ist .cal
					filename = filename.Remove(pos, 4);
					filename = filename + ConstStrings.AcadOneLightSymbolFileEnding;
				} else if (String.Compare(ending, ConstStrings.AcadProfileFileEnding, true) == 0) {
					filename = filename.Remove(pos, 4);
					filename = filename + ConstStrings.AcadOneProfileFileEnding;
				}
			} catch {}
		}
		
		// ====== sonstige Membermethoden ======
		
		/// <summary>
		/// Fügt sich selbst bzw. die Kind-Objekte in eine Liste von noch zu rückgängig machende Objekte hinzu.
		/// </summary>
		/// <param name="undoRedoObjects">UndoRedo-Listenreferenz</param>
		public virtual void GetUndoRedoObjects(BaseObjectCollList undoRedoObjects) {
			// Guards against the same object being recorded twice in one undo list.
			if (! undoRedoObjects.Contains(this)) {
				undoRedoObjects.Add(this);
			}
		}

		/// <summary>
		/// Berechnet, ob sich das Objekt auf einer blaßen Ebene befindet.
		/// </summary>
		/// <param name="viewMap">ViewMap.</param>
		/// <returns>true, falls blaß (grau) dargestellt, sonst false.</returns>
		public virtual bool IsPale(IViewMap viewMap) {
			if (viewMap == null) {
				return false;
			}
			BFoil foil = Foil;
			// The casts to object force reference comparison. The object is pale when its foil is
			// neither the active foil nor the view foil, including when it has no foil and the map
			// has both.
			return ((object)foil != (object)viewMap.ActiveFoil) && ((object)foil != (object)viewMap.ViewFoil);
		}
		
		#region Einfügen/Hinzufügen eines Base-Objektes zum Dokument
		/// <summary>
		/// Fügt das Objekt der Ebene hinzu und aktualisiert das Dokument.
		/// Im Gegensatz zum Undo-Mechanismus wird kein <see cref="UndoEntry" /> angelegt.
		/// </summary>
		/// <param name="doc">Dokument.</param>
		/// <param name="foil">Ebene.</param>
		public virtual void InsertToFoil(Document doc, BFoil foil) {
			if (doc == null) {
				return;
			}
			// An object with a foil goes into that foil. A foil without a foil goes into the
			// document group. Anything else throws.
			if (foil != null) {
				try {
					foil.AddBaseObject(this);
					doc.ViewManInsert(this, false);
				} catch (NotSupportedException exc) {
					Logging.Log(null, "BaseObject.InsertToFoil", exc.Message, LoggingType.Error);
				} finally {
					if (foil.IsSelected) {
						// This goes through this object's Document property, not the doc argument.
						Document.SelectObject(this, false);
					}
				}
			} else if (this is BFoil) {
				BFoil foilSelf = (BFoil)this;
				try {
					doc.DocumentGroup.AddBaseObject(foilSelf);
					doc.ViewManInsert(foilSelf, false);
				} catch (NotSupportedException exc) {
					Logging.Log(null, "BaseObject.InsertToFoil", exc.Message, LoggingType.Error);
				} finally {
					if (doc.DocumentGroup.IsSelected) {
						foilSelf.Document.SelectObject(this, false);
					}
				}
			} else {
				throw new BaseInvalidOperationException("BaseObject.NoFoilAssigned");
			}
		}
		#endregion

		#region Löschung eines BaseObjects aus dem Dokument
		/// <summary>
		/// Entfernt das Objekt aus der Ebene und aktualisiert das Dokument.
		/// Im Gegensatz zum Undo-Mechanismus wird kein <see cref="UndoEntry" /> angelegt.
		/// </summary>
		/// <param name="doc">Dokument.</param>
		public virtual void RemoveFromFoil(Document doc) {
			// Unlike InsertToFoil, a missing document is an error here, not a silent return.
			if (doc == null) {
				throw new BaseArgumentNullException("BaseObject.MissingDocRef");
			}
			if (Foil != null) {
				Foil.RemoveBaseObject(this);
			} else if (this is BFoil) {
				BFoil foilSelf = (BFoil)this;
				// wird zukünftig von jedem Any-ViewMan unterstützt
				if (foilSelf.IsSelectable) {
					// Benachrichtigung darüber, dass die Ebene das aktuell sichtbare ExternalZoom/ViewFoil ist, was nicht mehr angezeigt werden kann.
					foreach (ViewMan man in doc.ViewManContainer) {
						man.VisibilityFoilRemoved(foilSelf);
					}
				}
				doc.DocumentGroup.RemoveBaseObject(foilSelf);
			} else {
				throw new BaseInvalidOperationException("BaseObject.NoFoilAssigned");
			}
			// Removing from the views is the last step in both the object branch and the foil
			// branch.
			doc.ViewManRemove(this, false);
		}

		/// <summary>
		/// Löscht das Objekt und aktualisiert das Dokument.
		/// </summary>
		/// <param name="createUndoEntry">falls true, wird ein Eintrag erzeugt, der den Operationsvorgang kennzeichnet.</param>
		public virtual void Delete(bool createUndoEntry) {
			// The object is deselected before anything else, so a deleted object never stays
			// selected.
			IsSelected = false;
			// Undo-Eintrag für Objektoperation erzeugen
			if (createUndoEntry) {
				// The object joins the undo entry only when the open entry is of type Deleted.
				// Otherwise no undo data is recorded, even if createUndoEntry is true.
				if (objectDocument != null) {
					if (objectDocument.DocUndoManager.CurrentEntry != null) {
						// das (Eltern-)Objekt des eigentlichen Löschobjektes stellt die Informationen bereit (hier: Zeitpunkt)
						if (objectDocument.DocUndoManager.CurrentEntry.TheType == UndoManager.UndoType.Deleted) {
							objectDocument.DocUndoManager.AddElement(this);
						}
					}
				}
			}
			// Dependents are notified before the object's own update. Their
			// OnBaseObjectNotification drops this GUID from their reference lists.
			FireBaseObjectModifiedEvent(BaseObjectEventDescription.ObjectDeleted, null); 
			UpdateModified(new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectDeleted, null));
		}
		#endregion

		#region GetMutation... - Methoden: Vorgabe der Modifikationsoperationen
		/// <summary>
		/// Liefert den Objekttyp, auf welchem Operationen ausgeführt werden.
		/// Das Objekt-Interne Fremdobjekt- Selektion/Highlighting-Undo-Update kann so davor bewahrt werden,
		/// von einer Operation auf dessen Eltern-/Kind-Objekt betroffen zu werden und dann letztlich im Undo-Verfahren arbeiten
		/// zu müssen, obwohl das Objekt nicht mehr existiert.
		/// </summary>
		/// <returns>Selektierbarer Typ.</returns>
		public virtual Type GetSelectableType() {
			return GetType();
		}
		/// <summary>
		/// Ermittle Vektoren/Positionen dieses Typs, die für Modifikationsoperationen herangezogen werden.
		/// </summary>
		/// <param name="modification">Operationstype</param>
		/// <returns>Mutationsursprung (Ankovektor)</returns>
		public virtual Vector3 GetMutationOrigin(Modifications modification) {
			return transformation.Matrix.Origin;
		}
		/// <summary>
		/// Ermittelt eine zugehörige Operations-Constraint.
		/// </summary>
		/// <param name="tool">zu denkendes/behandelndes Tool</param>
		/// <param name="modification">Operationstype</param>
		/// <returns>Modifikations-Constraint/Nebenbedingung</returns>
		public virtual ToolConstraint GetMutationConstraint(Tool tool, Modifications modification) {
			return null;
		}
		/// <summary>
		/// Ermittelt das zugehörige Eltern-Objekt für die Mutationsoperation
		/// </summary>
		/// <param name="modification">Operationstype</param>
		/// <returns>Referenz auf das Eltern-Objekt.</returns>
		public virtual BaseObject GetMutationParent(Modifications modification) {
			return null;
		}
		/// <summary>
		/// Ermittelt den spezifischen Cursor.
		/// </summary>
		/// <param name="modification">Operationstype</param>
		/// <param name="tool">zu denkendes/behandelndes Tool</param>
		/// <param name="refPoint">3D-Vektor/-Punkt</param>
		/// <returns>Objekt-Cursor-Instanz</returns>
		public virtual Cursors.Cursor GetMutationCursor(Modifications modification, Tool tool, Vector3 refPoint) {
			return new CursorBaseObject(tool, this, refPoint);
		}
		/// <summary>
		/// Liefert für den obligatorischen Inputvektor den Mutationstypen (und sucht diesen im Tool).
		/// </summary>
		/// <param name="modification">Operationstype</param>
		/// <returns>zugehöriges Tool</returns>
		public virtual Tool GetMutationTool(Modifications modification) {
			return null;
		}
		/// <summary>
		/// Sendet Optionen an dieses Operationsobjekt zurück
		/// </summary>
		/// <param name="modification">Operationstyp</param>
		/// <param name="options">aktuelle Operationsoptionen</param>
		public virtual void ModifyMutationOptions(Modifications modification, object options) {
		}
		#endregion

		#region Ereignisbearbeitung
		/// <summary>
		/// Fügt einen anmeldewilligen Delegat der Liste der Objektreferenznehmer hinzu.
		/// </summary>
		/// <param name="eventHandler">Delegatobjekt.</param>
		public void DelegateAddToEvent(BaseObjectEventHandler eventHandler) {
			if (eventHandler != null) {
				BaseObjectModified += eventHandler;
			}
		}
		/// <summary>
		/// Entfernt einen abmeldewilligen Delegat der Liste der Objektreferenznehmer.
		/// </summary>
		/// <param name="eventHandler">Delegatobjekt.</param>
		public void DelegateRemoveFromEvent(BaseObjectEventHandler eventHandler) {
			if (eventHandler != null) {
				BaseObjectModified -= eventHandler;
			}
		}

		/// <summary>
		/// Reiche das AppliedData-Ereignis nach außen.
		/// </summary>
		/// <param name="eventArgs">Argumente des Ereignisses.</param>
		public void FireAppliedData(AppliedDataEventArgs eventArgs) {
			OnAppliedData(eventArgs);
		}

		#endregion

		#region Modifikations-Operationen
		/// <summary>
		/// Verschiebt ein Objekt in 3 Dimensionen und aktualisiert das Dokument.
		/// </summary>
		/// <param name="translation">Translationsvektor.</param>
		/// <param name="createUndoEntry">Falls true, wird ein Eintrag erzeugt, der den Operationsvorgang kennzeichnet.</param>
		public virtual void Move(Vector3 translation, bool createUndoEntry) {
			// The undo element is added before the change so that it captures the state before the
			// move.
			if (createUndoEntry) {
				// Statusinformationen vor Durchführung in den Undoeintrag abspeichern
				// Der entsprechende Eintrag wird im Dokument erzeugt (wenn der Undo Manager eingeschaltet ist).
				Document.DocUndoManager.AddElement(this);
			}
			// Verschiebung durchführen
			transformation.Move(translation);
			// abgeleitete Objekte
			if (this is IAnchorPointsProvider) {
				if (((IAnchorPointsProvider)this).AnchorPoints != null) {
					foreach(Vector3 aPoint in ((IAnchorPointsProvider)this).AnchorPoints) {
						aPoint.Translate(translation);
					}
				}
			}
			if (this is IMeasureIntersectionLinesProvider) {
				if (((IMeasureIntersectionLinesProvider)this).MeasureIntersectionLines != null) {
					foreach(Line3 mLine in ((IMeasureIntersectionLinesProvider)this).MeasureIntersectionLines) {
						mLine.Translate(translation);
					}
				}
			}
		}

		/// <summary>
		/// Rotiert ein Objekt (dreht es) und aktualisiert das Dokument.
		/// </summary>
		/// <param name="center">Drehzentrum.</param>
		/// <param name="axis">Rotationsachse.</param>
		/// <param name="angle">Drehwinkel.</param>
		/// <param name="createUndoEntry">Falls true, wird ein Eintrag erzeugt, der den Operationsvorgang kennzeichnet.</param>
		public virtual void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry) {
			// Same order as Move: the undo state is taken first, then the transformation, then the
			// anchor points and measure lines.
			if (createUndoEntry) {
				bool resultadd = Document.DocUndoManager.AddElement(this);
			}
			// Drehung durchführen
			transformation.Rotate(center, axis, angle);
			// abgeleitete Objekte
			if (this is IAnchorPointsProvider) {
				if (((IAnchorPointsProvider)this).AnchorPoints != null) {
					foreach(Vector3 aPoint in ((IAnchorPointsProvider)this).AnchorPoints) {
						aPoint.Rotate(center, axis, angle);
					}
				}
			}
			if (this is IMeasureIntersectionLinesProvider) {
				if (((IMeasureIntersectionLinesProvider)this).MeasureIntersectionLines != null) {
					foreach(Line3 mLine in ((IMeasureIntersectionLinesProvider)this).MeasureIntersectionLines) {
						mLine.Rotate(center, axis, angle);
					}
				}
			}
		}

		/// <summary>
		/// Spiegelt ein Objekt und aktualisiert das Dokument.
		/// </summary>
		/// <param name="center">Spiegelzentrum.</param>
		/// <param name="axis">Spiegelachse.</param>
		/// <param name="createUndoEntry">Falls true, wird ein Eintrag erzeugt, der den Operationsvorgang kennzeichnet.</param>
		public virtual void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry) {
			// Both mirror overloads route through Transform, so undo handling and derived points
			// are treated exactly as for any matrix.
			Matrix4 matrix4 = new Matrix4();
			matrix4.InitMirrored(center, axis);
			Transform(matrix4, createUndoEntry);
		}
		/// <summary>
		/// Spiegelt ein Objekt an einer Ebene und aktualisiert das Dokument.
		/// </summary>
		/// <param name="plane">Spiegelebene.</param>
		/// <param name="createUndoEntry">Falls true, wird ein Eintrag erzeugt, der den Operationsvorgang kennzeichnet.</param>
		public virtual void Mirror(Plane plane, bool createUndoEntry) {
			Matrix4 matrix4 = new Matrix4();
			matrix4.InitMirrored(plane);
			Transform(matrix4, createUndoEntry);
		}

		/// <summary>
		/// Führt eine beliebige Transformation durch.
		/// </summary>
		/// <param name="matrix">Transformationsmatrix.</param>
		/// <param name="createUndoEntry">Falls true, wird ein Eintrag erzeugt, der den Operationsvorgang kennzeichnet.</param>
		public virtual void Transform(Matrix4 matrix, bool createUndoEntry) {
			// The undo state is taken before the matrix is applied.
			if (createUndoEntry) {
				bool resultadd = Document.DocUndoManager.AddElement(this);
			}
			// Transformation anpassen
			transformation.Transform(matrix);
			// abgeleitete Objekte
			if (this is IAnchorPointsProvider) {
				if (((IAnchorPointsProvider)this).AnchorPoints != null) {
					foreach(Vector3 aPoint in ((IAnchorPointsProvider)this).AnchorPoints) {
						aPoint.Transform(matrix);
					}
				}
			}
			if (this is IMeasureIntersectionLinesProvider) {
				if (((IMeasureIntersectionLinesProvider)this).MeasureIntersectionLines != null) {
					foreach(Line3 mLine in ((IMeasureIntersectionLinesProvider)this).MeasureIntersectionLines) {
						mLine.Transform(matrix);
					}
				}
			}
		}

		/// <summary>
		/// Führt eine neue Änderung der Ausdehnung des Objektes (Resizing) durch.
		/// </summary>
		/// <param name="resizeData">neue Ausdehnung (Größe).</param>
		/// <param name="createUndoEntry">Falls true, wird ein Eintrag erzeugt, der den Operationsvorgang kennzeichnet.</param>
		public virtual void Resize(BaseObjectEventDataResized resizeData, bool createUndoEntry) {
			// The undo element is added even when the object turns out not to be resizable.
			if (createUndoEntry) {
				bool resultadd = Document.DocUndoManager.AddElement(this);
			}
			// Änderung anpassen
			IResizableObject resizable = this as IResizableObject;
			if (resizable == null) {
				return;
			}
			// The new geometry is copied into the existing instance, so holders of that instance
			// see the change. A new geometry of a different type reaches CopyValuesFrom as null.
			IGeo3D geo = resizable.ResizeData;
			if (geo is Line3) {
				((Line3)geo).CopyValuesFrom(resizeData.newGeo as Line3);
			} else if (geo is Poly3) {
				((Poly3)geo).CopyValuesFrom(resizeData.newGeo as Poly3);
			} else if ((geo as Vector3) != null) {
				((Vector3)geo).CopyValuesFrom(resizeData.newGeo as Vector3);
			}
		}
		#endregion
		#region ViewMan
		/// <summary>
		/// Entfernt alle Repräsentationen des Objektes aus dem ViewMan.
		/// </summary>
		/// <param name="viewMan">Referenz auf den ViewManager.</param>
		/// <param name="updateOnly">bei true, wird nur ein Aktualisieren eingeleitet. Bspw. bei Änderungen am Geometriemodell oder an irgendwelchen Properties,
		/// die in der Repräsentation gekapselt werden musst.</param>
		public virtual void RemoveRepresentation(ViewMan viewMan, bool updateOnly) {
				viewMan.RemoveBaseObject(this, updateOnly);
		}
		/// <summary>
		/// Ändert die Z-Position (Zeichenreihenfolge) aller Repräsentationen im ViewMan.
		/// </summary>
		/// <param name="viewMan">Referenz auf den ViewManager.</param>
		/// <param name="priority">Zeichenreihenfolgepriorität (0, 10, 20) (kleiner ist früher zum zeichnen).</param>
		public virtual void ChangeDrawingPriority(ViewMan viewMan, int priority) {
			viewMan.ChangeBaseObjectDrawingPriority(this, priority);
		}

		/// <summary>
		/// Holt die zugehörigen 2D-Objektrepräsentationen ab und erzeugt daraus Poly2s.
		/// </summary>
		/// <param name="viewMan">2D-Ansichsmanager.</param>
		/// <returns>2D-Poly-Instanz</returns>
		public virtual Poly2 GetPoly2D(ViewMan2D viewMan) {
			if (viewMan == null) {
				return null;
			}
			// Returns null when there is no view manager or there are no lines.
			Line2List l2s = viewMan.Get2DLines(this);
			if (l2s == null || l2s.Count == 0) {
				return null;
			}
			try {
				// The convex hull of all 2D lines is returned. If it fails, the lines' bounding
				// box is returned as a rectangle.
				return Poly2.ConvexHull(l2s);
			} catch (Exception exc) {
				Logging.Log(this, "BaseObject.GetPoly2D", exc.ToString(), LoggingType.Error);
				return new Poly2(l2s.GetBBox());
			}
		}

		/// <summary>
		/// Ermittelt ggf. eine ToolTipInfo im Bezug auf die Mausposition bzw. eines Mausklicks (bei Property-Klicktypangabe).
		/// </summary>
		/// <param name="point">Koordinate.</param>
		/// <param name="viewMap">lokale/kontextbezogene ViewMap.</param>
		/// <returns>Info-Objekt.</returns>
		public virtual ObjectToolTipInfo GetToolTipInfoCustomize(Point point, ViewMapGeo viewMap) {
			return null;
		}
		/// <summary>
		/// Ermittelt ggf. die Standard-Tooltip-Beschreibung für dieses Objekt.
		/// </summary>
		/// <returns>ToolTipInfo/Beschreibung für das ToolTip.</returns>
		public virtual ObjectToolTipInfo GetToolTipInfo() {
			// Falls back to a fixed text when the object has no foil.
			return new ObjectToolTipInfo() { ToolTipText = String.Format("BaseObject.DefaultToolTip", GetToolTipInfoObjectText(), objectFoil != null ? objectFoil.NameExtended : "BaseObject.NoFoil")};
		}
		/// <summary>
		/// Ermittelt ggf. die Standard-Tooltip-Beschreibung ExtraInfo-Informationen für dieses Objekt.
		/// </summary>
		/// <returns>ToolTipInfo/Beschreibung für das ToolTip.</returns>
		public virtual string GetToolTipInfoObjectText() {
			return GetTypeName(TypeNameCase.UpperCase);
		}
		#endregion
		
		/// <summary>
		/// Selektiert das Objekt und fügt sie ggf. der internen Selektionsliste im ViewMan hinzu.
		/// </summary>
		/// <param name="viewMan">ObjektViewMan.</param>
		public virtual void Select(ViewMan viewMan) {
			IsSelected = true;
			viewMan.SelectObject(this);
		}
		/// <summary>
		/// Deselektiert das Objekt und entfernt sie ggf. von der internen Selektionsliste im ViewMan.
		/// </summary>
		/// <param name="viewMan">ObjektViewMan.</param>
		public virtual void Deselect(ViewMan viewMan) {
			IsSelected = false;
			viewMan.DeselectObject(this);
		}

		#region Abhängigkeitsmechanismus

		/// <summary>
		/// Detaschiert die Referenz auf ein abhängiges BaseObject - das übergebene Objekt reagiert ab dem Zeitpunkt nicht mehr auf Änderungen am Eigentümer/Owner.
		/// </summary>
		/// <remarks>an diese Instanz angehängte Objecte müssen per se mit diesem Objekt serialisiert, gelöscht, rückgängig gemacht werden (Ersatz von Undo-AddReferenceTo)</remarks>
		/// <param name="baseObject">Referenzen.</param>
		public virtual void DetachReferenceTo(BaseObject baseObject) {
			// Only the subscription is removed. The GUID stays in referencedGuids, so
			// ReAttachReferences can restore the link.
			baseObject.BaseObjectModified -= OnBaseObjectNotification;
			BaseObjectEventArgs e = new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectReferenceDetached, null);
			baseObject.OnBaseObjectNotification(e);
		}

		/// <summary>
		/// Entfernt sämtliche Referenzbeziehungen.
		/// </summary>
		/// <remarks>entfernt sämtliche Referenzen auch im Objektsbaun-Browser (im Gegensatz zu den Undo-RemoveReferene)</remarks>
		public virtual void DetachReferences() {
			// GUIDs whose objects are no longer in the document are skipped.
			foreach(Guid guid in referencedGuids) {
				BaseObject resReference = Document.FindBaseObjectByGuid(guid) as BaseObject;
				if (resReference != null) {
					DetachReferenceTo(resReference);
				}
			}
		}

		/// <summary>
		/// Hängt die gelöste Referenz auf ein abhängiges BaseObject - das Parameterbasisobjekt reagiert danach wieder auf Änderungen am Eigentümer/Owner.
		/// </summary>
		/// <param name="baseObject">Referenzen.</param>
		public virtual void ReAttachReferenceTo(BaseObject baseObject) {
			// Re-subscribes and tells the referenced object that the link is active again.
			baseObject.BaseObjectModified += OnBaseObjectNotification;
			BaseObjectEventArgs e = new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectReferenceReAttached, null);
			baseObject.OnBaseObjectNotification(e);
		}
		/// <summary>
		/// Hängt die gelöste Referenz auf ein abhängiges BaseObject - alle Basisobjekte im Dokument reagieren danach wieder auf Änderungen am Eigentümer/Owner.
		/// </summary>
		public virtual void ReAttachReferences() {
			// Does nothing when there are no references or no document.
			if (referencedGuids.Count > 0) {
				ReAttachAllReferences();
			}
		}

		/// <summary>
		/// Löst eine bestehende ReferenceTo-Beziehung auf und baut bei Erfolg bzgl. anderem Basisobjekt einen neue ReferenceTo-Beziehung auf.
		/// </summary>
		/// <param name="removingObject">zu lösendes/entfernendes Basisobjekt.</param>
		/// <param name="insertingObject">einzufügendes/hinzuzufügendes Basisobjekt.</param>
		/// <remarks>Jeweilige Referenzen treten bereits im Objekt-Undo-Browser als Subreferenzen auf, wenn ein Objekt geändert wurde.</remarks>
		public virtual void ExChangeReference(BaseObject removingObject, BaseObject insertingObject) {
			if (removingObject == null) {
				throw new BaseArgumentNullException("removingObject");
			}
			if (insertingObject == null) {
				throw new BaseArgumentNullException("insertingObject");
			}
			// Both old links are removed before the new one is added. This way the inserting
			// object is never listed or subscribed twice.
			if (HasReferenceTo(insertingObject)) {
				RemoveReferenceTo(insertingObject);
			}
			if (HasReferenceTo(removingObject)) {
				RemoveReferenceTo(removingObject);
			}
			AddReferenceTo(insertingObject);
		}
		/// <summary>
		/// Ändert die GUIDs, auf die sich dieses Objekt bezieht.
		/// Bspw. beim Kopieren/Einfügen von Objekten notwendig.
		/// </summary>
		/// <param name="oldGuids">bisherige/alte GUIDs.</param>
		/// <param name="newGuids">neue GUIDs.</param>
		public virtual void ChangeReferencedGuids(GuidCollList oldGuids, GuidCollList newGuids) {
			// Übereinstimmung prüfen...
			if ((oldGuids == null) || (newGuids == null) || (oldGuids.Count != newGuids.Count)) {
				return;
			}
			// Aktion...
			for (int i = 0; i < referencedGuids.Count; ++i) {
				Guid g = referencedGuids[i];
				// enthalten?
				if (oldGuids.Contains(g)) {
					// an korresp. Position einen neuen Wert hineinsetzen
					int pos = oldGuids.IndexOf(g);
					referencedGuids[i] = newGuids[pos];
				}
			}
		}

		/// <summary>
		/// Baut die Referenzen des Objektes ab, d. h. das Objekt löst ReferenceTo-Verknüpfungen zu anderen Objekten auf.
		/// D. h., das Objekt wird bzgl. Änderungen an den jeweiligen Objekten nicht mehr benachrichtigt.
		/// </summary>
		/// <param name="notifyDereferencedObjects">true, falls auch die ReferenceTo-Entfernung an die jeweilig anderen Objekte weitergegeben werden soll (d. h. die anderen Objekte werden benachrichtigt, 
		/// dass die Referenz aufgelöst wurde - führt indirekt ggf. zum BValueNotify-UpdateDependencies), sonst false (wird in der Regel NUR beim Kopieren verwendet, 
		/// da der Code die anderen Objekte davon abhängig machen können müsste!)</param>
		/// <param name="origs">Originalobjekte (sind die Ursprungsobjekte, auf die nach der Prozedur verwiesen werden soll)</param>
		/// <param name="copies">Kopieobjekte (sind die Ursprungsobjekte, auf die nach der Prozedur verwiesen werden soll)</param>
		/// <returns>true, falls die Operation ohne Abbruch verlief, sonst false.</returns>
		public virtual bool PrepareForCopying(bool notifyDereferencedObjects, BaseObjectCollList origs, BaseObjectCollList copies) {
			// Requires objectDocument to be set. References are remapped only when their target is
			// among origs; origs and copies are parallel by index. All other references are
			// dropped from the copy.
			GuidCollList addTemp = new GuidCollList();
			foreach(Guid guid in referencedGuids) {
				BaseObject resObject = objectDocument.FindBaseObjectByGuid(guid) as BaseObject;
				if (resObject != null) {
					resObject.BaseObjectModified -= OnBaseObjectNotification;
					if (notifyDereferencedObjects) {
						BaseObjectEventArgs e = new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectReferenceRemoved, null);
						resObject.OnBaseObjectNotification(e);
					}
					// guid mappen, falls source-gui in orgs gefunden wird
					int index = origs.IndexOf(resObject);
					if (index >= 0) {
						addTemp.Add(copies[index].ObjectGuid);
					}
				}
			}
			// Unhooks the object from its document, foil and subscribers so that the copy is not
			// tied to the original's environment. The method always returns true.
			objectDocument = null;
			objectFoil = null;
			BaseObjectModified = null;
			referencedGuids.Clear();
			if (addTemp.Count > 0) {
				referencedGuids.AddRange(addTemp);
			};
			return true;
		}
		/// <summary>
		/// Bereitet das Objekt im Kopierprozess vor.
		/// </summary>
		/// <remarks>Die Existenz der ReferenceTo-Objekte muss überprüft werden, da einzelne Objekte auch aus der Objektauswahl heraus kopiert bzw eingefügt werden können.</remarks>
		/// <param name="document">Referenz auf das (aktuell) übergeordnete Dokument.</param>
		/// <param name="foil">Referenz zur Ebene, auf die das Objekt nach dem Einfügen abgelegt wird (wird zwingend vorgeschrieben).</param>
		/// <param name="copyObjects">Quellobjekte.</param>
		/// <param name="pasteObjects">Einfügeobjekte.</param>
		/// <returns>true, falls die Operation ohne Abbruch verlief, sonst false.</returns>
		public virtual bool PrepareForPasting(Document document, BFoil foil, BaseObjectCollList copyObjects, BaseObjectCollList pasteObjects) {
			// Both the document and the foil are required.
			if (document == null) {
				throw new BaseArgumentNullException("document");
			}
			if (foil == null) {
				throw new BaseArgumentNullException("foil");
			}
			// The document is set first, because later lookups and notifications rely on it.
			objectDocument = document;
			// copyObjects and pasteObjects are parallel by index. A reference to a copied object
			// is rewritten to its pasted counterpart and subscribed. Empty GUIDs are skipped.
			for (int i = 0; i < referencedGuids.Count; ++i) {
				Guid reference = referencedGuids[i];
				if (reference != Guid.Empty) {
					bool referenceFound = false;
					for (int j = 0; j < copyObjects.Count; ++j) {
						if (reference == copyObjects[j].ObjectGuid) {
							referenceFound = true;
							BaseObject reference2 = pasteObjects[j] as BaseObject;
							if (reference2 != null) {
								// Referenz aktualisieren
								referencedGuids[i] = reference2.ObjectGuid;
								reference2.BaseObjectModified += OnBaseObjectNotification;
								BaseObjectEventArgs e = new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectReferenceReAttached, null);
								reference2.OnBaseObjectNotification(e);
								break;
							}
						}
					}
					// falls zurückreferenziertes Objekt nicht in Kopiermenge enthalten ist - Referenz aus der Kopiermenge suchen
					if (!referenceFound) {
						for (int j = 0; j < pasteObjects.Count; ++j) {
							if (reference == pasteObjects[j].ObjectGuid) {
								BaseObject reference2 = pasteObjects[j] as BaseObject;
								if (reference2 != null) {
									// Referenz aktualisieren
									reference2.BaseObjectModified += OnBaseObjectNotification;
									BaseObjectEventArgs e = new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectReferenceReAttached, null);
									reference2.OnBaseObjectNotification(e);
									break;
								}
							}
						}
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Einmalige Zwischen-Funktion im Kopierprozess - hängt nach der Adresszuweisung (nicht in Objektkonstruktoren!)
		/// das komplette (gepastete remapped) Objekt vom refenzierten Objekt ab.
		/// </summary>
		/// <param name="eventArgs">Ereignisdaten.</param>
		public virtual void OnPastedObject(CopyObjectsEventArgs eventArgs) {
			// nur überscheiben
		}
		#endregion

		/// <summary>
		/// abstract-like - überschreiben bspw. für referenzierende Eigenschaften (wie Konnektor)
		/// </summary>
		public virtual void OnReconstructReferences() {
			// Rekonstruiere die Abhängigkeit für basisobjekt-interne Eigenschaften
			if (referencedGuids.Count > 0) {
				ReAttachAllReferences();
			}
			// Rekonstruiere FellowObjects-Bezug
			if (fellowObjectGuids != null) {
				if (fellowObjectGuids.Count > 0) {
					fellowObjects = new CyDialogFellowObjectList(this, fellowObjectGuids.Count);
					foreach(Guid guid in fellowObjectGuids) {
						ICyDialogFellowObject fellowObject = objectDocument.FindBaseObjectByGuid(guid) as ICyDialogFellowObject;
						if (fellowObject != null) {
							fellowObjects.Add(fellowObject);
						}
					}
				} else {
					fellowObjects = null;
				}
			} else {
				fellowObjects = null;
			}
			// ReferenceTo-Rekonstruktion basisobjekt-interner Eigenschaften
			foreach(BaseProperties basePropChild in objectProps) {
				basePropChild.OnReconstructReferences();				
			}
		}
		/// <summary>
		/// Callback für das Ende der Deserialisierung des gesamten Objektbaums
		/// NUR innerhalb der .NET-Deserialisierungsroutine verwenden!
		/// Initialisiert die an BBase.objectProps angebundene Properties.
		/// </summary>
		public virtual void OnDeserializationFinished() {
			foreach(BaseProperties basePropChild in objectProps) {
				basePropChild.OnDeserializationFinished();
			}
		}

		#region Insert/RemoveBaseObject-Methoden: werden die Objekteinfüge-/löschmethoden im Dokument aufgerufen, rufen diese ihrerseits folgende methoden um
		/// <summary>
		/// Initialisiert die Einfügeoperation des Objektes in eine beliebige Objektliste.
		/// </summary>
		/// <param name="sendEvents">Angabe, dass Ereignisse gefeuert werden. Bei der Umstrukturierung on Objekten sollten bei Inits/Finalizes keine Ereignisse gefeuert werden,
		/// da bereits ein Init/Finalize-Aufruf um denselben Zeitpunkt im selben Routinenablauf erfolgt.</param>
		public virtual void InitializeInsert(bool sendEvents) {
			/// abstrakt: nur überschreiben
		}
		/// <summary>
		/// Initialisiert die Einfügeoperation des Objektes in eine beliebige Objektliste.
		/// </summary>
		public virtual void InitializeInsert() {
			InitializeInsert(true);
		}
		/// <summary>
		/// Beendet die Einfügeoperation des Objektes in eine beliebige Objektliste.
		/// </summary>
		/// <param name="sendEvents">Angabe, dass Ereignisse gefeuert werden. Bei der Umstrukturierung on Objekten sollten bei Inits/Finalizes keine Ereignisse gefeuert werden,
		/// da bereits ein Init/Finalize-Aufruf um denselben Zeitpunkt im selben Routinenablauf erfolgt.</param>
		public virtual void FinalizeInsert(bool sendEvents) {
			/// abstrakt: nur überschreiben
		}
		/// <summary>
		/// Beendet die Einfügeoperation des Objektes in eine beliebige Objektliste.
		/// </summary>
		public virtual void FinalizeInsert() {
			FinalizeInsert(true);
		}
		/// <summary>
		/// Initialisiert die Löschoperation des Objektes in eine beliebige Objektliste.
		/// </summary>
		/// <param name="sendEvents">Angabe, dass Ereignisse gefeuert werden. Bei der Umstrukturierung on Objekten sollten bei Inits/Finalizes keine Ereignisse gefeuert werden,
		/// da bereits ein Init/Finalize-Aufruf um denselben Zeitpunkt im selben Routinenablauf erfolgt.</param>
		public virtual void InitializeRemove(bool sendEvents) {
			/// abstrakt: nur überschreiben
		}
		/// <summary>
		/// Initialisiert die Löschoperation des Objektes in eine beliebige Objektliste.
		/// </summary>
		public virtual void InitializeRemove() {
			InitializeRemove(true);
		}
		/// <summary>
		/// Beendet die Löschoperation des Objektes in eine beliebige Objektliste.
		/// </summary>
		/// <param name="sendEvents">Angabe, dass Ereignisse gefeuert werden. Bei der Umstrukturierung on Objekten sollten bei Inits/Finalizes keine Ereignisse gefeuert werden,
		/// da bereits ein Init/Finalize-Aufruf um denselben Zeitpunkt im selben Routinenablauf erfolgt.</param>
		/// <param name="foil">Ebene (Zugriff auf ViewFoil) - Referenz auf die Ebene, von welcher das Objekt entfernt wurde</param>
		public virtual void FinalizeRemove(bool sendEvents, BFoil foil) {
			/// abstrakt: nur überschreiben
		}
		/// <summary>
		/// Beendet die Löschoperation des Objektes in eine beliebige Objektliste.
		/// </summary>
		/// <param name="foil">Ebene (Zugriff auf ViewFoil) - Referenz auf die Ebene, von welcher das Objekt entfernt wurde</param>
		public virtual void FinalizeRemove(BFoil foil) {
			FinalizeRemove(true, foil);
		}
		#endregion

		#region Transform-Methoden
		/// <summary>
		/// Initialisiert eine Transformationsoperation des Objektes.
		/// </summary>
		/// <remarks>Fehlende Parameter sind hier nicht spezialisiert.</remarks>
		public virtual void InitializeTransform() {
			/// abstrakt: nur überschreiben
		}
		/// <summary>
		/// Beendet eine Transformationsoperation des Objektes.
		/// </summary>
		/// <remarks>Fehlende Parameter sind hier nicht spezialisiert.</remarks>
		public virtual void FinalizeTransform() {
			/// abstrakt: nur überschreiben
		}
		#endregion
		#region Resize-Methoden
		/// <summary>
		/// Initialisiert eine Änderungsoperation der Objektausdehnung (Resizing-Initialisierung).
		/// </summary>
		/// <remarks>Fehlende Parameter sind hier nicht spezialisiert.</remarks>
		public virtual void InitializeResize() {
			/// abstrakt: nur überschreiben
		}
		/// <summary>
		/// Beendet eine Änderungsoperation der Objektausdehnung (Resizing-Finalisierung).
		/// </summary>
		/// <remarks>Fehlende Parameter sind hier nicht spezialisiert.</remarks>
		public virtual void FinalizeResize() {
			/// abstrakt: nur überschreiben
		}
		#endregion
		#region IComparable-Schnittstelle
		/// <summary>
		/// Implementierung des <see cref="System.IComparable">IComparable-Interface.</see>
		/// </summary>
		/// <param name="obj">Vergleichsobjekt (besteht auf BaseObject).</param>
		/// <returns>0 (wenn identisch), &lt; 0 (wenn objekt kleiner als objektReference) oder &gt; 0 (wenn objekt größer als objektReference)</returns>
		public virtual int CompareTo(object obj) {
			// Objects are ordered by GUID, so a copy compares equal to its source. A
			// non-BaseObject argument throws.
			BaseObject bObject = obj as BaseObject;
			if (bObject != null) {
				// vergleiche nach GUID
				return(ObjectGuid.CompareTo(bObject.ObjectGuid));
			}
			// kein BaseObject übergeben
			throw new BaseArgumentException(ConstStrings.BaseObjectRequired);
		}
		#endregion
		#region ISerializable Member
		/// <summary>
		/// Der Surrogate-Interface, der unser Objekt über die Serialisierung zurückgibt.
		/// </summary>
		/// <param name="info">info.</param>
		/// <param name="context">context.</param>
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
			// Die BaseObject-Version auf den höchstmöglichen Wert setzen
			ObjectVersion = 1;

			// The key names written here must match those read in the deserialization constructor,
			// or older and newer files stop loading.
			info.AddValue("BaseObjectGUID", objectGuid);
			info.AddValue("BaseProps", objectProps);
			info.AddValue("BaseRefList", referencedGuids);
			info.AddValue("BaseObjectVersion", objectVersion);
			info.AddValue("BaseObjectDrawingPriority", drawingPriority);
			// Fellow Objects
			if (fellowObjectGuids == null) { 
				// The GUID list is rebuilt from the live fellow list on every save, so it always
				// reflects the current fellows. Fellows that are not BaseObjects are not written.
				fellowObjectGuids = new GuidCollList(); 
			} else { 
				fellowObjectGuids.Clear(); 
			}
			if (fellowObjects != null) {
				foreach(ICyDialogFellowObject fellowObject in fellowObjects) {
					if (fellowObject is BaseObject) {
						fellowObjectGuids.Add(((BaseObject)fellowObject).ObjectGuid);
					}
				}
			}
			info.AddValue("BaseObjectFellowObjectGuids", fellowObjectGuids);
			// Transformation
			info.AddValue("ObjectTransformation", transformation);
			// Flags
			info.AddValue("BaseObjectFlags", objectFlags);
			// Always written, so files saved here take the direct-read path or the key-scan path
			// on load.
			info.AddValue("BaseObjectViewSpecific", objectViewSpecific);
		}
		/// <summary>
		/// Die Implementierung der ISerializable-Schnittstelle: gibt dieses Objekt nach der Deserialisierung zurück.
		/// </summary>
		/// <param name="sender">sender.</param>
		public virtual void OnDeserialization(Object sender) {
			// Points the deserialized properties back at this object as their owner.
			objectProps.GeneratedBy(this);
		}
		#endregion

		#region implementierte ICyDialogObject-Methoden

		/// <summary>
		/// Gibt ein Formular an, das über den Dialogoperationsmechanismus zum Anzeigen, Ändern, Erstellen verwendet werden kann.
		/// </summary>
		public virtual Type DialogType {
			get { return null; }
		}
		/// <summary>
		/// Gibt den Hilfsdialog-Titel des Formulars JE ItemType an (NICHT DatenItem-abhängig, wie Property.PropertyText).
		/// </summary>
		public virtual string DialogTitle {
			get { return GetTypeName(TypeNameCase.UpperCase); }
		}
		/// <summary>
		/// Zeigt einen entsprechenden Dialog mit den registrierten Dialogobjekten.
		/// </summary>
		/// <returns>Benutzerinteraktionsergebnis.</returns>
		public DialogResult ShowDialog() {
			return ShowDialog(Application.MDIWindow, CyGUI.Base.DialogCreateFlags.HelpButton | CyGUI.Base.DialogCreateFlags.Preview3DButton);
		}
		/// <summary>
		/// Zeigt einen entsprechenden Dialog mit den registrierten Dialogobjekten.
		/// </summary>
		/// <param name="owner">Dialogowner.</param>
		/// <returns>Benutzerinteraktionsergebnis.</returns>
		public DialogResult ShowDialog(IWin32Window owner) {
			return ShowDialog(owner, CyGUI.Base.DialogCreateFlags.HelpButton | CyGUI.Base.DialogCreateFlags.Preview3DButton);
		}
		/// <summary>
		/// Zeigt einen entsprechenden Dialog mit den registrierten Dialogobjekten.
		/// </summary>
		/// <param name="owner">Dialogowner.</param>
		/// <param name="createFlags">Flags.</param>
		/// <returns>Benutzerinteraktionsergebnis.</returns>
		public DialogResult ShowDialog(IWin32Window owner, DialogCreateFlags createFlags) {
			// if the object doesn't contain fellowobjects but the parent object does, use the dialog object of the parent object
			BaseObject dlgObject;
			ICyDialogFellowObject fellowObject = this as ICyDialogFellowObject;
			CyDialogFellowObjectList dlgContainer = null;
			// Own fellows take priority. Next, a fellow object uses its parent dialog object and
			// that parent's fellows. Otherwise the object shows itself without a container.
			if (HasFellowObjects) {
				dlgObject = this;
				dlgContainer = fellowObjects;
			} else if (fellowObject != null) {
				dlgObject = fellowObject.ParentDialogObject as BaseObject;
				if (dlgObject != null) {
					dlgContainer = dlgObject.FellowObjects;
				} else {
					dlgObject = this;
				}
			} else {
				dlgObject = this;
			}
			CyPageDialog pageDialog;
			// Any fellow container forces the tree dialog. Otherwise the first property's
			// preference decides, and the list dialog is the default.
			if (dlgContainer != null) {
				// Verwende immer einen Tree- bzw. Aufrufinterfaces zur Bearbeitung der verschachtelten Objekte.
				pageDialog = new CyTreeDialog(createFlags);
			} else if (objectProps.Count > 0) {
				if (objectProps[0].PreferedPageDialog == PageDialogType.ListDialog) {
					pageDialog = new CyListDialog(createFlags);
				} else if (objectProps[0].PreferedPageDialog == PageDialogType.TreeDialog) {
					pageDialog = new CyTreeDialog(createFlags);
				} else {
					pageDialog = new CyListDialog(createFlags);
				}
			} else {
				pageDialog = new CyListDialog(createFlags);
			}

			if (dlgContainer != null) {
				return pageDialog.ShowDialog(owner, dlgObject, dlgContainer);
			} else {
				return pageDialog.ShowDialog(owner, dlgObject);
			}
		}
		/// <summary>
		/// Baut einen (Formular-Typen)Namen auf.
		/// </summary>
		/// <param name="nameCase">Namenskonvention.</param>
		/// <returns>Typname (i. d. R. kurz) des Objektes.</returns>
		public virtual string GetTypeName(TypeNameCase nameCase) {
			switch (nameCase) {
				case TypeNameCase.UpperCase:
					return ResourceHelper.GetString("BaseObject.TypeNameUp");
				case TypeNameCase.UpperFirstCase:
					return ResourceHelper.GetString("BaseObject.TypeName");
				case TypeNameCase.PluralAndUp:
					return ResourceHelper.GetString("BaseObject.TypeNames");
			}
			return ResourceHelper.GetString("BaseObject.TypeNameUp");
		}

		/// <summary>
		/// Baut nach außen (typabhngige?) Properties auf, die im CyPageDialog angezeigt werden.
		/// Seitentitel und editierbare Eigenschaften/Daten der zugehörigen(n) Seite(n) werden ermittelt - so können abgeleitete Objekte eigene Properties bereitstellen.
		/// Diese Methode arbeitet immer mit der als Parameter übergebenen Daten und nicht(!) mit den Objektdaten. 
		/// <seealso cref="GetDataFromObject(bool)">GetDataFromObject</seealso> arbeitet mit Objektdaten.
		/// </summary>
		/// <param name="args">prepare dialog arguments (enthält Referenzen auf die Aufrufer (d. h. den CyPageDialog) und auf die zu bereitenden Daten).</param>
		/// <returns>Liste bearbeiteter Daten.</returns>
		public virtual IList PreparePageDialog(CyDialogPageArgs args) {
			if ((args == null) || (args.PageDialog == null)) {
				Logging.Log(this, "BaseObject.PreparePageDialog", "BaseObject.MissingArgsOrPageDialog", LoggingType.Debug);
				return null;
			}
			return AddDialogPages(args);
		}

		/// <summary>
		/// Baut nach außen (typabhängige?) Eigenschaften auf, die im CyPageDialog angezeigt werden sollen .
		/// Methode wird von PreparePageDialog aufgerufen, welche den eigentlichen Operationsablauf durchführt.
		/// Diese Methode prepariert die Daten (für den Dialog), sie darf nicht im PreparePageDialog aufgerufen werden, um Kreuzaufrufe zu vermeiden.
		/// Diese Methode arbeitet immer mit der als Parameter übergebenen Daten und nicht(!) mit den Objektdaten. 
		/// <seealso cref="GetDataFromObject(bool)">GetDataFromObject</seealso> arbeitet mit Objektdaten.
		/// </summary>
		/// <param name="args">prepare dialog arguments (enthält Referenzen auf die Aufrufer (d. h. den CyPageDialog) und auf die zu bereitenden Daten).</param>
		/// <returns>Liste bearbeiteter Daten.</returns>
		public virtual IList AddDialogPages(CyDialogPageArgs args) {
			// The data comes from the object's properties, copied or cloned according to the flag.
			// The object itself is not edited here.
			IList result = GetDataFromObject(args.DeepCopyDataObjects);
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			OnAddingDialogPages(eventArgs);
			foreach(CyDialogData data in result) {
				// befüllt CyPageDialog
				if (data is ICyDialogPageProvider) {
					((ICyDialogPageProvider)data).AddDialogPages(args);
				}
			}
			OnAddedDialogPages(eventArgs);
			return result;
		}
			
		/// <summary>
		/// Gibt eine anwendungsbezogene (d. h. gewünschte) Form der Daten zurück.
		/// 
		/// Diese Methode arbeitet immer mit den Objektdaten und nicht(!) mit übergebenen Daten (s. <seealso cref="PreparePageDialog(CyDialogPageArgs)">PreparePageDialog</seealso>).
		/// Simultan soll hierbei NUR EIN BaseObject==ParentDlgObject.
		/// 
		/// Sinnvoll lassen sich mit dieser Methode die Daten der verbundenen Objekte sowie die eigenen ParentDlgObject-Daten ermitteln.
		/// </summary>
		/// <param name="deepCopyDataObjects">Flag, ob Eigenschaftendaten ggf. Objekte direkt übergeben werden sollen oder eine Kopie von ihnen.</param>
		/// <returns>Referenz auf die Liste mit den Dialogpropertys (CyDialogDatas).</returns>
		public virtual IList GetDataFromObject(bool deepCopyDataObjects) {
			// true gives Copy(), false gives Clone(). The distinction is defined by
			// BasePropertiesCollList.
			if (deepCopyDataObjects) {
				return objectProps.Copy();
			} else {				
				return (BasePropertiesCollList)objectProps.Clone();
			}
		}

		/// <summary>
		/// Wendet die übergebenen Daten (in den Objekten gekapselt) auf das Objekt an.
		/// </summary>
		/// <param name="dataObjects">Daten, die das Objekt verarbeiten soll.</param>
		/// <param name="eventArgs">wichtige Argumente.</param>
		/// <returns>true, falls alle Daten angewendet wurden, sonst false.</returns>
		public virtual bool ApplyDataToObject(IList dataObjects, CyDialogChangeEventArgs eventArgs) {
			// The data is matched to the properties by index, so the counts must be equal. On a
			// mismatch, null data or a cancel, nothing is applied and DataApplied becomes false.
			if ((dataObjects == null) || (dataObjects.Count != objectProps.Count)) {
				dataApplied = false;
				return false;
			}
			ApplyingDataCancelEventArgs eventArgsCancel = new ApplyingDataCancelEventArgs(dataObjects, eventArgs);
			OnApplyingData(eventArgsCancel);
			// Parameteroperationsabbruch
			if (eventArgsCancel.Cancel) {
				dataApplied = false;
				return false;
			}
			// Parametereinfügung
			for (int i = 0; i < dataObjects.Count; i++) {
				// Elements that are not CyDialogData reach CopyValuesFrom as null.
				objectProps[i].CopyValuesFrom(dataObjects[i] as CyDialogData);
			}
			// Erfolg der Parameteränderung
			OnAppliedData(new AppliedDataEventArgs(dataObjects, eventArgs));
			return true;
		}
		/// <summary>
		/// Wendet die übergebenen Daten (in den Objekten gekapselt) auf das Objekt an.
		/// </summary>
		/// <param name="data">Daten, die das Objekt verarbeiten soll.</param>
		/// <param name="eventArgs">wichtige Argumente.</param>
		/// <returns>true, falls alle Daten angewendet wurden, sonst false.</returns>
		public virtual bool ApplyDataToObject(CyDialogData data, CyDialogChangeEventArgs eventArgs) {
			// The index is checked only against the upper bound.
			if ((data == null) || (data.DataIndex >= objectProps.Count)) {
				dataApplied = false;
				return false;
			}
			ApplyingDataCancelEventArgs eventArgsCancel = new ApplyingDataCancelEventArgs(data, eventArgs);
			OnApplyingData(eventArgsCancel);
			// Parameteroperationsabbruch
			if (eventArgsCancel.Cancel) {
				dataApplied = false;
				return false;
			}
			// Parametereinfügung
			objectProps[data.DataIndex].CopyValuesFrom(data);
			// Erfolg der Parameteränderung
			OnAppliedData(new AppliedDataEventArgs(data, eventArgs));
			return true;
		}
		/// <summary>
		/// Initialisiert die Datenänderung eines Objektes.
		/// </summary>
		/// <returns>true, falls das Viewmanupdate gesetzt werden muss, sonst false</returns>
		public virtual bool InitializeUpdate() {
			// DataApplied is set to true at the start, whether or not the object is found.
			dataApplied = true;
			bool initializeResult = false;
			// Views are disabled and an undo entry is opened only when the object is in the
			// document. The return value tells whether this call disabled the views, and it must
			// be passed to FinalizeUpdate.
			if (objectDocument != null) {
				updatingObject = true;
				object foundObject = objectDocument.FindBaseObjectByGuid(objectGuid);
				if (foundObject != null) {
					// disable all viewmen
					initializeResult = Document.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
					// entferne aus Dokument
					objectDocument.ViewManRemove(this, false);
					// Platzhalter für zu rückgängig machende Objekte
					InitializeUpdateUndo();
				}
			}
			return initializeResult;
		}
		/// <summary>
		/// Finalisiert die Datenänderung eines Objektes.
		/// </summary>
		/// <param name="initializeResult">Ergebnis der Initialisierung wird hier übergeben.</param>
		public virtual void FinalizeUpdate(bool initializeResult) {
			if (objectDocument != null) {
				BaseObject foundObject = objectDocument.FindBaseObjectByGuid(ObjectGuid) as BaseObject;
				if (foundObject != null) {
					if (objectDocument.DocUndoManager != null) {
						// The undo entry is closed and change events are fired only while an undo
						// entry is open.
						if (objectDocument.DocUndoManager.CurrentEntry != null) {
							FinalizeUpdateUndo();
							FireBaseObjectModifiedEvent(BaseObjectEventDescription.ObjectChanged, null);
							UpdateModified(new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectChanged, null));
						}
					}

					// füge in Dokument ein
					objectDocument.ViewManInsert(this, false);
				}
				// Aktualisierung ermöglichen
				this.FireBaseObjectModifiedEvent(BaseObjectEventDescription.ObjectFinalizedUpdate, null);
				// Views are re-enabled only if InitializeUpdate disabled them, so nested updates
				// do not enable them early.
				if (initializeResult) {
					objectDocument.EnableAllViewMans(true);
				}
				updatingObject = false;
			}
		}
		#endregion ICyDialogObject

		#region ICyDialogService-Implementierungen

		/// <summary>
		/// Kennzeichnet das mit Fellow Dialog Objects
		/// </summary>
		public virtual bool HasFellowObjects {
			get { return fellowObjects != null && fellowObjects.Count > 0; }
		}
		/// <summary>
		/// Gibt die von diesem Objekt abhängigen Fellow Dialog Objects zurück.
		/// </summary>
		public virtual CyDialogFellowObjectList FellowObjects {
			get { 
				if (fellowObjects == null) {
					return null;
				}
				return CyDialogFellowObjectList.ReadOnly(fellowObjects);
			}
		}
		#endregion

		#region events einbinden

	    /// <summary>
	    /// Wird ausgelöst, bevor versucht wird, neue Dialogeinfügungen (durch das Objekt) anzufügen.
	    /// </summary>
	    public static event AddDialogPagesEventHandler AddingDialogPages;
		/// <summary>
		/// Wird ausgelöst, nachdem versucht wird, alle Dialogeinfügungen (durch das Objekt) anzufügen.
		/// </summary>
	    public static event AddDialogPagesEventHandler AddedDialogPages;
		/// <summary>
		/// These events are static, so handlers receive page events from every instance.
		/// </summary>
		private void OnAddingDialogPages(AddDialogPagesEventArgs ddca) {
			if (AddingDialogPages != null) {
				AddingDialogPages(this, ddca);
			}
		}
		private void OnAddedDialogPages(AddDialogPagesEventArgs ddca) {
			if (AddedDialogPages != null) {
				AddedDialogPages(this, ddca);
			}
		}

		#endregion

		// ================ Erweiterung ===============
		/// <summary>
		/// Handler des BaseObjectModified-Events.
		/// </summary>
		/// <param name="sender">Ereignis-Referenz auf das Dokument.</param>
		/// <param name="eventArgs">erweiterte Argumente des aufgetretenen Ereignisses.</param>
		protected internal virtual void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs) {
			if (eventArgs == null) {
				return;
			}
			// falls der Sender nicht gleich dem Ereignisauslöser - also dem Objekt selbst entspricht - gehen die gesendeten Ereignisinformationen am Empfänger vorbei
			if (eventArgs.Sender != this) {
				return;
			}
			if ((eventArgs.Description == BaseObjectEventDescription.ObjectDocInserted) || (eventArgs.Description == BaseObjectEventDescription.ObjectDocRemoved) ||
				(eventArgs.Description == BaseObjectEventDescription.ObjectUndoInserted) ||	(eventArgs.Description == BaseObjectEventDescription.ObjectUndoRemoved) ||
				(eventArgs.Description == BaseObjectEventDescription.ObjectUndoChanged)) {
				FireBaseObjectModifiedEvent(eventArgs.Description, eventArgs.Data, eventArgs.Reactive);
				UpdateModified(new BaseObjectEventArgs(this, eventArgs.Description, eventArgs.Data, eventArgs.Reactive));
			}
		}
		/// <summary>
		/// Handler für Ereignisauslöser bzw. für Objektanpassungen, da Objektreferenzen wegfielen oder sich änderten (Abhängigkeitsmechanismus).
		/// </summary>
		/// <param name="eventArgs">Argumente.</param>
		protected virtual void OnBaseObjectNotification(BaseObjectEventArgs eventArgs) {
			if (eventArgs == null) {
				return;
			}
			// das abhängige Objekt wird nur hierbei zquasi "informiert" dass das referenzierte Objekt nicht mehr existiert - nur die GUID bleibt genau genommen existent/vorhanden
			if (eventArgs.Description == BaseObjectEventDescription.ObjectDeleted) {
				BaseObject sender = eventArgs.Sender;
				if (sender != null) {
					Guid guid = sender.ObjectGuid;
					if (referencedGuids.IndexOf(guid) >= 0) {
						referencedGuids.Remove(guid);
					}
				}
			}
		}

		/// <summary>
		/// Hilfsmethode zum Feuern der BaseObjectModified-Delegate-Ereignisse.
		/// </summary>
		/// <param name="eventDescription">Beschreibung des Ereignisses.</param>
		/// <param name="eventData">Datenobjekt (zusätzliche Ereignisinformationen) des Ereignisses.</param>
		protected void FireBaseObjectModifiedEvent(BaseObjectEventDescription eventDescription, object eventData) {
			FireBaseObjectModifiedEvent(eventDescription, eventData, false);
		}
		/// <summary>
		/// Hilfsmethode zum Feuern der BaseObjectModified-Delegate-Ereignisse.
		/// </summary>
		/// <param name="eventDescription">Beschreibung des Ereignisses.</param>
		/// <param name="eventData">Datenobjekt (zusätzliche Ereignisinformationen) des Ereignisses.</param>
		/// <param name="reactive">Reaktivhinweis des Ereignisses.</param>
		protected void FireBaseObjectModifiedEvent(BaseObjectEventDescription eventDescription, object eventData, bool reactive) {
			// No event arguments are created when nobody is subscribed.
			if (BaseObjectModified != null) {
				BaseObjectEventArgs be = new BaseObjectEventArgs(this, eventDescription, eventData, reactive);
				BaseObjectModified(be);
			}
		}
		/// <summary>
		/// Hilfsmethode zum Feuern der BaseObjectModified-Delegate-Ereignisse.
		/// </summary>
		/// <param name="eventArg">Beschreibung des Ereignisses.</param>
		internal void RaiseBaseObjectModified(BaseObjectEventArgs eventArg) {
			if (BaseObjectModified != null) {
				BaseObjectModified(eventArg);
			}
		}

		/// <summary>
		/// Fügt einem BaseObject ein zweites hinzu.
		/// </summary>
		/// <param name="baseObject">das hinzuzufügende BaseObject.</param>
		protected void AddReferenceTo(BaseObject baseObject) {
			// Null, self-references and objects from another document are rejected before any
			// state changes.
			if (baseObject == null) {
				throw new BaseArgumentNullException("baseObject", "BaseObject.BaseObjectRequired");
			}
			if (baseObject == this) {
				throw new BaseInvalidOperationException("BaseObject.CyclicRecursionNotAllowed");
			}
			if (baseObject.Document != Document) {
				throw new BaseInvalidOperationException("BaseObject.NoReferenceToOtherDocumentsAllowed");
			}
			Guid resGuid = baseObject.ObjectGuid;
			try {
				// A NotSupportedException, for example from a read-only list, is only logged. Any
				// other failure is wrapped and rethrown.
				referencedGuids.Add(resGuid);
				baseObject.BaseObjectModified += OnBaseObjectNotification;
				BaseObjectEventArgs e = new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectReferenceAdded, null);
				baseObject.OnBaseObjectNotification(e);
			} catch(NotSupportedException exc) {
				// bspw. wenn Liste nur lesend ist
				string exceptionMsg = exc.Message + Environment.NewLine + "BaseObject.NotSupportedMsgHelper";
				Logging.Log(this, "BaseObject.AddReferenceTo", exceptionMsg, LoggingType.Error);
			} catch(Exception exc) {
				throw new BaseException("BaseObject.ExceptionAddingReferenceWithHelper", exc);
			}
		}
		/// <summary>
		/// Löst die Referenz auf ein BaseObjekt.
		/// </summary>
		/// <param name="baseObject">das zu entfernende BaseObject.</param>
		protected void RemoveReferenceTo(BaseObject baseObject) {
			if (baseObject == null) {
				throw new BaseArgumentNullException("baseObject", "BaseObject.BaseObjectRequired");
			}
			Guid resGuid = baseObject.ObjectGuid;
			// Unknown references are ignored. Unsubscribing and notifying happen only for GUIDs
			// that were actually listed.
			if (referencedGuids.IndexOf(resGuid) != -1) {
				baseObject.BaseObjectModified -= OnBaseObjectNotification;
				referencedGuids.Remove(resGuid);
				BaseObjectEventArgs e = new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectReferenceRemoved, null);
				baseObject.OnBaseObjectNotification(e);
			}
		}
		/// <summary>
		/// Ermittelt, ob eine Referenz auf einem BaseObject vorliegt.
		/// </summary>
		/// <param name="baseObject">zu prüfendes BaseObject.</param>
		/// <returns>true falls ja, sonst false.</returns>
		protected bool HasReferenceTo(BaseObject baseObject) {
			// Throws for a null argument.
			return referencedGuids.Contains(baseObject.ObjectGuid);
		}
		/// <summary>
		/// Startet ein Cursor-Request.
		/// </summary>
		/// <param name="eventArgs">erweiterte Argumente des Ereignisses.</param>
		protected void FireCursorRequest(CursorRequestEventArgs eventArgs) {
			if (CursorRequest != null) {
				CursorRequest(this, eventArgs);
			}
		}

		/// <summary>
		/// Wird vor der Änderungsdatenanwendung (Datenwechsel) aufgerufen.
		/// </summary>
		/// <param name="cancelEventArgs">Zusatzinfos für die Datenanwendungsauslösung.</param>
		protected virtual void OnApplyingData(ApplyingDataCancelEventArgs cancelEventArgs) {
			// Anwendungsstart
		}
		/// <summary>
		/// Wird nach der Änderungsdatenanwendung (Datenwechsel) aufgerufen.
		/// </summary>
		/// <param name="eventArgs">Zusatzinfos für die Datenwechselauslösung.</param>
		protected virtual void OnAppliedData(AppliedDataEventArgs eventArgs) {
			dataApplied = true;
		}

		/// <summary>
		/// Initialisiert die Update-Methode in einer Einfügeoperation im Undo-Speicher
		/// </summary>
		protected virtual void InitializeUpdateUndo() {
			// Im Undo/Redo-Mechanismus muss immer angelegt werden (Idee: wer immer dazu berufen ist, soll sich in die Liste einklinken)
			if (objectDocument != null) {
				if (objectDocument.DocUndoManager != null) {
					objectDocument.DocUndoManager.OpenEntry(UndoManager.UndoType.Changed, GetTypeName(TypeNameCase.UpperCase));
					// aktuellem Objekt-UndoEntry hinzufügen
					bool result = objectDocument.DocUndoManager.AddElement(this);
				}
			}
		}
		/// <summary>
		/// Beendet die Update-Methode in einer Einfügeoperation im Undo-Speicher
		/// </summary>
		protected virtual void FinalizeUpdateUndo() {
			// Im Undo/Redo-Mechanismus muss immer angelegt werden (Idee: wer immer dazu berufen ist, soll sich davon lösen)
			if (objectDocument != null) {
				if (objectDocument.DocUndoManager != null) {
					if (objectDocument.DocUndoManager.CurrentEntry != null) {
						objectDocument.DocUndoManager.CloseEntry();
					}
				}
			}
		}

		/// <summary>
		/// Hängt das Objekt wieder an alle referenzierten Objekte des Dokumentes an.
		/// </summary>
		private void ReAttachAllReferences() {
			// no document yet? return...
			if (objectDocument == null) {
				return;
			}
			foreach(Guid guid in referencedGuids) {
				BaseObject resReference = objectDocument.FindBaseObjectByGuid(guid) as BaseObject;
				if (resReference != null) {
					resReference.BaseObjectModified += OnBaseObjectNotification;
					BaseObjectEventArgs e = new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectReferenceReAttached, null);
					resReference.OnBaseObjectNotification(e);
				}
			}
		}
	}
}
