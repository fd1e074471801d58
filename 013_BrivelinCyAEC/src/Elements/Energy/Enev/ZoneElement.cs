using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Collections.Generic;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Settings;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.MeltaBex;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
    /// <summary>
    /// This element represents a NEC zone.
    /// </summary>
    [Serializable]
    public class ZoneElement : AECElement, ICloneable, ISerializable
    {
      private BRoom parentRoom;
      private Guid roomGuid;
      private Poly2Ex roomPoly;
      private  String title = ResourceHelper.GetString("strZoneElementHeading");
      private int drawingPrio = AECManager.wallDrawingPriority - 1;
      private static List<ZoneRecontructHelpElement> removedFloors = new List<ZoneRecontructHelpElement>();


        #region Constructors
        /// <summary>
        /// Initializes a new instance of the EnEV.ZoneElement class. 
        /// </summary>
        /// <param name="doc">document where the element is added</param>
        /// <param name="properties">The properties of a element.</param>
        public ZoneElement(Document doc, ZoneProperties properties,BRoom room)
            : base(doc)
        {
            // Both fields already carry these initializers; the assignments repeat them so this
            // constructor sets them explicitly.
            title = ResourceHelper.GetString("strZoneElementHeading");
            drawingPrio = AECManager.wallDrawingPriority - 1;

            // insert standard data
            if (properties != null)
                this.objectProps.Add(properties);
            parentRoom = room;
            if (room != null)
            {
                // The zone follows the room's floor, so the floor's notifications reach
                // OnBaseObjectNotification.
                AddReferenceTo(room.Floor);
                // A copy of the room contour is kept so the zone can be drawn and its room found
                // again when the room link is lost.
                roomPoly = new Poly2Ex( room.Contour );
            }
            // One below the wall priority, so the zone is ordered relative to walls in the view.
            this.drawingPriority = drawingPrio;
        }

        /// <summary>
        /// Used without a room; parentRoom and roomPoly stay null until set through the properties
        /// or deserialization.
        /// </summary>
        public ZoneElement(Document doc, ZoneProperties properties)
            : base(doc)
        {
            // insert standard data
            if (properties != null)
                this.objectProps.Add(properties);
            this.drawingPriority = drawingPrio;
        }
        #endregion

        #region Copy Constructors
  

        /// <summary>
        /// Initializes a new instance of the ZoneElement class, using an existing
        /// document object to configure the settings of the new instance. 
        /// </summary>
        /// <param name="source">The document object to clone from.</param>
        public ZoneElement(ZoneElement source)
            : base(source)
        {
            // The copy gets its own cloned room and contour so that changing the copy leaves the
            // source's geometry untouched.
            if (source.parentRoom != null)
                parentRoom = source.parentRoom.Clone() as BRoom;
            roomGuid = source.roomGuid;
            if (source.roomPoly != null)
                roomPoly = source.roomPoly.Clone() as Poly2Ex;

        }

        #endregion

        #region serialization

        /// <summary>
        /// Initializes a new instance of the ZoneElement class, 
        /// using serialization information.
        /// </summary>
        /// <param name="info">
        /// A System.Runtime.Serialization.SerializationInfo to populate with data.
        /// </param>
        /// <param name="context">
        /// The destination (see System.Runtime.Serialization.StreamingContext) for this serialization.
        /// </param>
        protected ZoneElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The saved value under "parentRoom" is the room's ObjectGuid, or Guid.Empty when no
            // room was attached; the room object itself is never stored, so the link is resolved
            // later in OnDeserializationFinished.
            roomGuid = (Guid)info.GetValue("parentRoom", typeof(Guid));
            // "roomPoly" may be absent from a saved stream; a failed read is swallowed and leaves
            // roomPoly null, which Insert2DRep and the room lookup must tolerate.
            try
            {
                roomPoly = info.GetValue("roomPoly", typeof(Poly2Ex)) as Poly2Ex;
            }
            catch
            {}
        }
        #region ISerializable Members

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            // Only the room's Guid is written, never the room, so a saved zone depends on the room
            // existing in the same document when it is read back.
            if (parentRoom == null)
                info.AddValue("parentRoom", Guid.Empty);
            else
                info.AddValue("parentRoom", parentRoom.ObjectGuid);
            info.AddValue("roomPoly", roomPoly);
        }

        public override void OnDeserializationFinished()
        {
            try
            {
                base.OnDeserializationFinished();
                
                // The room is looked up first by its saved Guid; only when that fails is the story
                // searched for a room matching the stored contour.
                if (roomGuid == Guid.Empty)
                    parentRoom = null;
                else
                    parentRoom = objectDocument.FindBaseObjectByGuid(roomGuid) as BRoom;

                if (parentRoom == null)
                {
                    // Fallback: locate the room by geometry on the story that owns this element's
                    // foil, using the contour saved with the zone.
                    BStory story = AECManager.GetStoryFromFoil(Document, Foil);
                    if (story != null)
                        ParentRoom = story.FindRoom(roomPoly);
                    // if no room is found, its dangerous to construct the solid geometry
                    if (parentRoom == null)
                        return;
                }

                // The reference is added only once so repeated deserialization passes do not
                // register the room twice.
                if (!HasReferenceTo(parentRoom))
                    AddReferenceTo(parentRoom);

            }
            catch (Exception ex)
            {
                // Any failure during reconnection is logged and swallowed, so a zone can stay
                // loaded with no parent room.
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }
        #endregion
        #endregion


        #region Properties

        /// <summary>
        /// Gets or sets a properties block containing all
        /// settings for the element.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strZoneProperties")]
        public ZoneProperties ZoneDataProps
        {
            get { return objectProps.GetTypedObject(typeof(ZoneProperties)) as ZoneProperties; }
        }
        public override string DialogTitle
        {
            get
            {
                return this.title;
            }
        }

        public static List<ZoneRecontructHelpElement> RemovedFloors
        {
            get { return removedFloors; }
        }

        /// <summary>
        /// Assigning a non-null room also adds a reference to its floor; assigning null leaves
        /// existing references as they are.
        /// </summary>
        public BRoom ParentRoom
        {
            get { return parentRoom; }
            set { parentRoom = value;
            if (value != null)
                SetReferenceTo(parentRoom.Floor);
            } 
        }

        public String Title         
        {
            get { return this.title;}
            set{this.title = value;}
        }

        public Poly2Ex RoomPoly
        {
            get { return roomPoly; }
            set{roomPoly = value;}
        }
        #endregion


        #region public static methods
        /// <summary>
        /// Any exception while building or inserting is logged and swallowed, so the caller cannot
        /// tell whether a zone was added.
        /// </summary>
        public static void CreateAndInsert(Document doc,BFoil foil ,String undoText,BRoom room, ZoneProperties properties)
        {
            try
            {
                ZoneElement element = new ZoneElement(doc, properties,room);
                // element is being inserted in document. Nothing more to do
                doc.Insert(element, foil, undoText);
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Returns true when every zone whose zone set is known to zdefprops uses the same energy
        /// standard as the currently selected norm, and also when there are no zones at all; false
        /// on the first mismatch, on missing document or environment, or on error.
        /// </summary>
        public static bool CheckZoneElementOfSameNormDIN(ZoneDefinitionProperties zdefprops)
        {
            try
            {
                bool same = false;
                Document doc = Brivelin.CyCore.Application.ActiveDocument;
                if (doc == null)
                    return same;
                BEnvironment be = AECManager.GetEnvironment(doc);
                if (be == null)
                    return same;

                // here we have to find out, if there is only one ZoneElement with same DIN as from 
                // ZoneDefinitionsProperties
                // use BEnvironment.get zone elements
                ZoneDataNorm selectedNorm = zdefprops.ZoneNormList[zdefprops.currentNormIndex];
                if (selectedNorm == null)
                    return same;
                BaseObjectCollList zonelist = be.GetObjects(ObjectSearchScope.Document, null, typeof(ZoneElement));
                // Starting at true means an empty zone list, or zones whose norm cannot be
                // resolved, count as all matching.
                same = true;
                foreach (IBaseObject bo in zonelist)
                {
                    ZoneElement ze = bo as ZoneElement;
                    if (ze != null)
                    {
                        ZoneProperties prop = ze.ZoneDataProps;
                        if (prop != null)
                        {
                            // Zones whose Guid is not found in zdefprops are skipped and neither
                            // confirm nor break the match.
                            ZoneDataNorm elemNorm = zdefprops.GetZoneDataNormByGuid(prop.ZoneGuid);
                            if (elemNorm != null)
                            {
                                ZoneDataNorm.eEnergyNorm elemNormEnum = elemNorm.EnergieNorm;
                                if (!elemNormEnum.Equals(selectedNorm.EnergieNorm))
                                {
                                    same = false;
                                    break;
                                }
                                same = true;
                            }
                        }
                    }
                }
                return same;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
                return false;
            }
        }

        /// <summary>
        /// Deletes all existing zones in the current document.
        /// </summary>
        public static bool DeleteZoneElements()
        {
            try
            {
                // Removes every zone in the document without an undo entry.
                return DeleteZoneElements(ObjectSearchScope.Document, false);
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
                return false;
            }
        }

        /// <summary>
        /// Deletes all existing zones in the current document.
        /// </summary>
        public static bool DeleteZoneElements(ObjectSearchScope objSeSc, bool undo)
        {
            try
            {
                Document doc = Brivelin.CyCore.Application.ActiveDocument;
                if (doc == null)
                    return false;
                BEnvironment be = AECManager.GetEnvironment(doc);
                if (be == null)
                    return false;
                // Undo is off unless asked for, so the parameterless overload's deletion cannot be
                // undone.
                Brivelin.CyCore.Document.UndoMode undomode = Brivelin.CyCore.Document.UndoMode.None;
                if (undo)
                    undomode = Document.UndoMode.CreateItem;

                // use BEnvironment.get zone elements
                BaseObjectCollList zonelist = be.GetObjects(objSeSc, null, typeof(ZoneElement));
                if (zonelist != null)
                    doc.Remove(zonelist, undomode);

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
                return false;
            }

        }

        /// <summary>
        /// Rebuild existing zones in the current document.
        /// </summary>
        public static bool RefreshZoneElements()
        {
            // Each zone is reset to properties rebuilt from its own zone Guid, which picks up the
            // current zone data set and colour, and is then redrawn; each reset is recorded for
            // undo.
            try
            {
                Document doc = Brivelin.CyCore.Application.ActiveDocument;
                if (doc == null)
                    return false;
                BEnvironment be = AECManager.GetEnvironment(doc);
                if (be == null)
                    return false;
                // use BEnvironment.get zone elements
                foreach (IBaseObject bo in be.GetObjects(ObjectSearchScope.Document, null, typeof(ZoneElement)))
                {
                    ZoneElement ze = bo as ZoneElement;
                    if (ze != null)
                    {
                        if (ze.ZoneDataProps != null)
                        {
                            // Only the zone Guid is carried over; every other property value of
                            // the zone is replaced by the defaults of a new ZoneProperties.
                            ZoneProperties zProps = new ZoneProperties(typeof(ZoneElement), 0, ze.ZoneDataProps.ZoneGuid);
                            ze.ReplaceZoneElement(zProps, true);

                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
                return false;
            }
        }


        /// <summary>
        /// Replaces a existing zone in the current document.
        /// </summary>
        public void ReplaceZoneElement(ZoneProperties zprops, bool undo)
        {
            try
            {
                // The undo entry is taken before the values change so the undo holds the previous
                // state.
                if (undo)
                {
                    bool done = Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.Changed, this);
                }
                this.ZoneDataProps.CopyValuesFrom(zprops);
                ViewManRefresch();
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Rebuild a zone element for all viewmen in the current document.
        /// </summary>
        public void ViewManRefresch()
        {
            // The default of true means that if disabling throws, the finally block still
            // re-enables the view managers.
            bool disabled = true;
            try
            {
                // View updates are suspended so the remove and re-insert below are not drawn as
                // two separate steps.
                disabled = Document.DisableAllViewMans(ViewManEnableToggleFlags.Visualize);

                // Removing and re-inserting forces Insert2DRep to run again with the new colour
                // and contour.
                Document.ViewManRemove(this, false);
                Document.ViewManInsert(this, false);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
            finally
            {
                // reenable viewmans
                if (disabled)
                    Document.EnableAllViewMans(true);
            }
        }
        #endregion


        #region public methods
        /// <summary>
        /// ICloneable implementation.
        /// </summary>
        public override object Clone()
        {
            // The source keeps its roomGuid; it is the copy whose roomGuid is replaced
            // with a fresh Guid.
            ZoneElement element = new ZoneElement(this);
            element.roomGuid = Guid.NewGuid();
            return element;
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);
            AECProperties props = ZoneDataProps;
            // update visualisation materials
            if (props is AECProperties)
                props.Materials.UpdateVisuMaterials(this.visualizationMaterials);

            // Without dialog event data the geometry is always rebuilt; Ok and Apply change
            // nothing here, and only Open also rebuilds the visualization object.
            if (eventArgs == null || eventArgs.EventArgs == null)
                ConstructSolidGeometry();
            else switch (eventArgs.EventArgs.Reason)
                {
                    case DialogChangeReason.Open:
                        ConstructSolidGeometry();
                        visualizationObject = CreateVisualizationObject();
                        break;
                    case DialogChangeReason.Ok:
                    case DialogChangeReason.Apply:
                        break;

                }

        }

        /// <summary>
        /// ICloneable implementation
        /// Undo clone generation
        /// </summary>
        /// <returns></returns>
        public override object CloneUndo()
        {
            return new ZoneElement(this);
        }

        /// <summary>
        /// IBaseObject implementation.
        /// Checks if the element is mutable by some operations.
        /// </summary>
        /// <param name="modification">Operation to check</param>
        /// <returns>True if the element is mutable by the operation, otherwise false</returns>
        public override bool IsMutableBy(Modifications modification)
        {
            try
            {
                // Only moving and rotating are accepted; every other modification is refused.
                if (modification.AnyFlagsSet(Modifications.Rotating))
                    return true;
                if (modification.AnyFlagsSet(Modifications.Moving))
                    return true;

                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
                return false;
            }

        }

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            try
            {
                base.UpdateModified(eventArgs);
                // Only a plain update with no specific description resets the zone's properties
                // from its zone Guid and redraws it, without undo.
                if (eventArgs.Description == BaseObjectEventDescription.None)
                {
                    ZoneProperties zProps = new ZoneProperties(typeof(ZoneElement), 0, ZoneDataProps.ZoneGuid);
                    ReplaceZoneElement(zProps, false);


                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Picks the first room of the new story whose contour overlaps the current parent room's
        /// contour and moves the zone's floor reference to it.
        /// </summary>
        public override void OnNewStoryInserted(BStory story, double offset)
        {
            base.OnNewStoryInserted(story, offset);
            BRoom containingRoom = null;
            if (parentRoom != null)
            foreach (BRoom newRoom in story.Rooms)
            {
                BRoom r = newRoom as BRoom;
                Poly2List intersections = Poly2Clipper.Clip(
                Poly2Clipper.OperationType.Intersection, r.Contour, ParentRoom.Contour);
                if (intersections != null)
                    if (intersections.Count > 0)
                    {
                        containingRoom = r;
                        break;
                    }
            }
            // The room link is cleared and references rebuilt before the overlapping room's floor
            // is added, so the old floor reference does not survive.
            parentRoom = null;
            ReAttachReferences();
            // When no overlapping room with a floor is found, parentRoom stays null.
            if (containingRoom != null)
                if (containingRoom.Floor != null)
                {
                    SetReferenceTo(containingRoom.Floor);
                    parentRoom = containingRoom;
                }


            // This reads parentRoom.Floor and needs a parent room to have been found above.
            bool check = parentRoom != null && (this.Foil).Equals( parentRoom.Floor.Foil);

        }


        /// <summary>
        /// IBaseObject Implementation
        /// </summary>
        /// <param name="eventArgs"></param>
        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            try
            {
                base.OnBaseObjectNotification(eventArgs);
                // if we updating this object
                // we do not react to a floor notification
                if (updatingObject)
                    return;

                // Only notifications sent by floors are handled; everything else is ignored after
                // the base call.
                if (!(eventArgs.Sender is BaseFloor))
                    return;

                // something has changed in a floor that is linked to this environment                
                switch (eventArgs.Description)
                {
                    case BaseObjectEventDescription.NameChanged:
                        break;
                    case BaseObjectEventDescription.AngleChanged:
                        break;
                    case BaseObjectEventDescription.LodChanged:
                        break;
                    case BaseObjectEventDescription.MaterialChanged:
                        break;
                    case BaseObjectEventDescription.ParentalOwnershipChanged:
                        break;
                    case BaseObjectEventDescription.RemoveObject:
                        // When the floor is removed, the reference is dropped and the zone is
                        // remembered with that floor in the shared removedFloors list, at most
                        // once per zone, so its room can be found again later with FindRoom.
                        DetachReferenceTo(eventArgs.Sender as BaseFloor);
                        if (ZoneRecontructHelpElement.Find(this, removedFloors) == null)
                            removedFloors.Add(new ZoneRecontructHelpElement(this, eventArgs.Sender as BaseFloor));

                        break;
                    case BaseObjectEventDescription.RemovingObject:
                        // When the floor is about to be removed, the zone removes itself as well,
                        // without an undo entry.
                        Document.Remove(this, Document.UndoMode.None);
                        break;
                    case BaseObjectEventDescription.None:
                    case BaseObjectEventDescription.MovedObject:
                    case BaseObjectEventDescription.ReplacedObject:
                    case BaseObjectEventDescription.TransformedObject:
                    case BaseObjectEventDescription.RotatedObject:
                        // Reactive notifications are skipped; only direct changes copy the room's
                        // current contour and redraw.
                        if (!eventArgs.Reactive)
                        {
                            bool Done = Document.DisableAllViewMans(ViewManEnableToggleFlags.Visualize);
                            try
                            {
                                Document.ViewManRemove(this, false);
                                // we take the parentRoom's contour
                                if (ParentRoom != null)
                                    roomPoly = new Poly2Ex(ParentRoom.Contour);

                    
                                Document.ViewManInsert(this, false);

                            }
                            catch { }
                            finally
                            {
                                if (Done)
                                    Document.EnableAllViewMans(true);
                            }
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }
        /// <summary>
        /// Builds the 2D representation of this element
        /// </summary>
        /// <param name="viewMan">The 2D view manager to insert the represenation to.</param>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                if (viewMan == null)
                    return;
                // The colour comes from the linked zone data set if there is one, otherwise from
                // the document's zone definitions by Guid, and stays light grey when neither is
                // found.
                Color definitionColor = Color.LightGray;
                LineProperties lineProps = new LineProperties();
                Color dataColor = definitionColor;
                if (ZoneDataProps != null)
                {
                    if (ZoneDataProps.ZoneDataRef != null)
                        dataColor = ZoneDataProps.ZoneDataRef.ZoneColor;
                    else if (ZoneDataProps.ZoneGuid != Guid.Empty)
                    {
                        ZoneDataSet zds = ZoneDefinitionElement.DocumentGetZoneDefinationProperties(Document).GetZoneDataSetByGuid(ZoneDataProps.ZoneGuid);
                        if (zds != null)
                            dataColor = zds.ZoneColor;
                    }
                }
                FillProperties fillProp = new FillProperties(FillStyle.Solid, dataColor);
                // check if top view
                if (viewMan is ViewManTopView)
                {
                    if (parentRoom != null)
                    {
                        // A floor with more than one contour is drawn as a multi-contour polygon;
                        // if reading the count fails, it is treated as one contour and the room
                        // contour is drawn.
                        int contourCount = 1;
                        try
                        {
                            contourCount = parentRoom.Floor.ContourEx.Contours.Count;
                        }
                        catch { }
                        if (contourCount > 1)
                            viewMan.InsertPoly3Ex(this, parentRoom.Floor.ContourEx, lineProps, fillProp, V2DObjectBehaviorFlags.All);
                        else
                            viewMan.InsertPoly2(this, parentRoom.Contour, lineProps, fillProp, V2DObjectBehaviorFlags.All);
                    }
                    else if (roomPoly != null)
                    {
                        fillProp = new FillProperties(FillStyle.Solid, definitionColor);
                        lineProps.Width = 3f;

                        viewMan.InsertPoly3Ex(this, new Poly3Ex(roomPoly, 0.0), lineProps, fillProp, V2DObjectBehaviorFlags.All);
                    }

                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }


        }


        /// <summary>
        /// Builds the 3D representation of this element
        /// </summary>
        /// <param name="viewMan">The 2D view manager to insert the represenation to.</param>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }
        public override String GetToolTipInfoObjectText()
        {
            try
            {
                if (ZoneDataProps == null)
                {
                    return ResourceHelper.GetString("strZoneElementHeading");
                }
                else
                {
                    // ZoneDataRef may be null even when the properties exist; the resulting
                    // exception is caught and the base tooltip text is returned.
                    return ResourceHelper.GetString("strZoneElementHeading") + " : " + ZoneDataProps.ZoneDataRef.Name;
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
                return base.GetToolTipInfoObjectText();
            }
        }
        /// <summary>
        /// Moves geometrically the element.
        /// </summary>
        /// <param name="translation">Translation vector</param>
        /// <param name="createUndoEntry">when true, an entry is being added to the undo stack</param>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            try
            {
                base.Move(translation, createUndoEntry);
                // The saved contour is moved in the plane only; the z part of the translation is
                // ignored. Without a saved contour the exception after the base move is logged.
                roomPoly.Translate( translation.x, translation.y );
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Rotates geometrically the element.
        /// </summary>
        /// <param name="center">Center of the transformation</param>
        /// <param name="axis">axis to rotate about</param>
        /// <param name="angles">angle to rotate</param>
        /// <param name="createUndoEntry">when true, an entry is being added to the undo stack</param>
        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            try
            {
                // Z-axis only pls
                if (axis.z != 1)
                    return;

                base.Rotate(center, axis, angle, createUndoEntry);
                roomPoly.Rotate( new Vector2(center.x, center.y), angle );
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Transforms the geometry, using a transfrom-matrix.
        /// </summary>
        /// <param name="matrix">Transformation matrix</param>
        /// <param name="createUndoEntry">when true, an entry is being added to the undo stack</param>
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            try
            {
                base.Transform(matrix, createUndoEntry);
                // The saved contour is transformed with the same matrix so it keeps matching the
                // moved geometry.
                roomPoly.Transform(matrix);
                ConstructSolidGeometry();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }
        #endregion
        public bool FindReferenceTo(BaseObject baseObj)
        {
            try
            {
    
                return HasReferenceTo(baseObj);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
                return false;
            }
        }

        public void SetReferenceTo(BaseFloor floor)
        {
            try
            {
                if (floor != null)
                 
                    AddReferenceTo(floor);

    
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }
    }



    /// <summary>
    /// Pairs a zone with the floor it lost, so the zone's room can be looked up again from that
    /// floor's story by the zone's saved contour.
    /// </summary>
    public class ZoneRecontructHelpElement
    {
        public ZoneElement zoneElement;
        public BaseFloor floor;

        public ZoneRecontructHelpElement(ZoneElement z, BaseFloor f)
        {
            zoneElement = z;
            floor = f;
        }


        public static ZoneRecontructHelpElement Find(ZoneElement z, List<ZoneRecontructHelpElement> helpList)
        {
            try
            {
                // Returns the first pair for the zone or null; a pair whose zoneElement is null
                // throws and also gives null.
                foreach (ZoneRecontructHelpElement pair in helpList)
                {
                    if (pair.zoneElement.Equals(z))
                    {
                        return pair;
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        public static ZoneRecontructHelpElement Find(BaseFloor z, List<ZoneRecontructHelpElement> helpList)
        {
            try
            {
                foreach (ZoneRecontructHelpElement pair in helpList)
                {
                    if (pair.floor.Equals( z))
                    {
                        return pair;
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Returns null unless the zone, its saved contour, the floor, the floor's room and its
        /// story are all present.
        /// </summary>
        public static BRoom FindRoom(ZoneRecontructHelpElement helpElem)
        {
            try
            {
                if (helpElem != null)
                    if (helpElem.zoneElement != null)
                    {
                        Poly2Ex poly = helpElem.zoneElement.RoomPoly;
                        if (poly != null)
                            if (helpElem.floor != null)
                                if (helpElem.floor.Room != null)
                                {
                                    BStory story = helpElem.floor.Room.Story;
                                    if (story != null)
                                        return story.FindRoom(poly);

                                }
                    }                
                return null;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
                return null;
            }
        }
    }

    /// <summary>
    /// A container of CyDialog-style properties for NEC zone elements.
    /// </summary>   
    [Serializable]
    public class ZoneProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        private ZoneDataSet dataRef;


        private Guid zoneGuid = Guid.Empty;

        #region Constructors and cloning
        /// <summary>
        /// Initializes a new instance of the EnEV.ZoneProperties class. 
        /// </summary>
        /// <param name="baseObjectType">Type of the base object.</param>
        /// <param name="subType">Type of the sub.</param>
        public ZoneProperties(Type baseObjectType, int subType, Guid zoneguid)
            : base(baseObjectType, subType)
        {
            zoneGuid = zoneguid;

            // The zone data set is first resolved from the standard definitions;
            // OnReconstructReferences later resolves it again from the document's own definitions.
            ZoneDefinitionProperties zdefProps = ZoneDefinitionElement.StandardGetZoneDefinationProperties();
            ZoneDataRef = zdefProps.GetZoneDataSetByGuid(zoneGuid);
        }

        /// <summary>
        /// Initializes a new instance of the EnEV.ZoneProperties class, 
        /// using an existing ZoneProperties to configure the settings of the new instance. 
        /// </summary>
        /// <param name="source">The EnEV.ZoneProperties to clone from.</param>
        public ZoneProperties(ZoneProperties source)
            : base(source)
        {
            CopyValuesFrom(source);
        }
        #endregion

        #region serialization
        /// <summary>
        /// Initializes a new instance of the EnEV.ZoneProperties class, 
        /// using serialization information.
        /// </summary>
        /// <param name="info">
        /// A System.Runtime.Serialization.SerializationInfo to populate with data.
        /// </param>
        /// <param name="context">
        /// The destination (see System.Runtime.Serialization.StreamingContext) for this serialization.
        /// </param>
        protected ZoneProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {           
            // Only the Guid is stored; ZoneDataRef stays null after reading until
            // OnReconstructReferences resolves it.
            this.zoneGuid = (Guid)info.GetValue("ZoneGuid", typeof(Guid)); 
        }

        #region ISerializable Members
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("ZoneGuid", this.zoneGuid);
        }
        #endregion
        #endregion


        #region properties

     
        [AssignableProperty(typeof(ResourceHelper), "strZoneGuid", AssignablePropertyType.AssignOnly)]
        public Guid ZoneGuid
        {
            get { return zoneGuid; }
            set { zoneGuid = value; }
        }
        public ZoneDataSet ZoneDataRef
        {
            get { return dataRef; }
            set { dataRef = value; }
        }

        #endregion

        #region public methods

        /// <summary>
        ///  ICloneable implementation
        /// </summary>
        /// <returns></returns>
        public override object Clone()
        {
            return new ZoneProperties(this);
        }


        /// <summary>
        /// Copies the values to destination.
        /// </summary>
        /// <param name="destination">The destination.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            #region assertions
            if (destination == null)
                throw new BaseArgumentNullException("destination");
            if (destination == this)
                return;

            // A destination of a different type yields null and is rejected by the null check.
            ZoneProperties target = destination as ZoneProperties;
            if (target == null)
                throw new BaseArgumentException("The destination has the wrong datatype, it is not an EnevProperties", "destination");
            #endregion assertions

            base.CopyValuesTo(destination);

            CopyZoneValues(target, this);


        }
        private static void CopyZoneValues(ZoneProperties target, ZoneProperties source)
        {
            target.zoneGuid = source.zoneGuid;
            // The data set reference is shared, not copied, so both properties point at the same
            // ZoneDataSet.
            target.ZoneDataRef = source.ZoneDataRef;
        }


        /// <summary>
        /// This object uses some foreign references to data objects in the ClipBoard. 
        /// After the basic cloning/serialization process has finished, often links to other
        /// objects have to be reconstructed. This method defines the method each object has to
        /// implement to work as expected. 
        /// 
        /// Usually, the body of this method contains a call to the object's Document.FindBaseObjectByGuid(someObject.Parent.ObjectGuid)
        /// to reconstruct the proper link. (ObjectGuid is preserved and has to be recreated.)
        /// </summary>
        public override void OnReconstructReferences()
        {

            try
            {
                base.OnReconstructReferences();
                // An empty Guid clears the link; otherwise it is resolved only when the parent is
                // a BaseObject and its document has zone definitions, and is left unchanged if
                // not.
                if (zoneGuid == Guid.Empty)
                    ZoneDataRef = null;
                else
                {
                    BaseObject bo = Parent as BaseObject;
                    if (bo == null)
                        return;
                    ZoneDefinitionProperties zdefProps = ZoneDefinitionElement.DocumentGetZoneDefinationProperties(bo.Document);
                    if (zdefProps == null)
                        return;

                    ZoneDataRef = zdefProps.GetZoneDataSetByGuid(zoneGuid);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }

        #region ICyDialogPageProvider members

        /// <summary>
        /// Adds the dialog pages.
        /// </summary>
        /// <param name="args">The args.</param>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs ee = new AddDialogPagesEventArgs(args);
            this.FireAddingDialogPages(ee);
            this.FireAddedDialogPages(ee);
            return true;
        }

        #endregion (ICyDialogPageProvider)

        #region ICyGUIDefaultsProvider members

        /// <summary>
        /// This method is being called, if the configuration of an element is changed programmatically.
        /// </summary>
        /// <param name="eventArgs"></param>
        /// <returns></returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                // Reports success whenever a configuration category is given; nothing is read.
                if (eventArgs.ConfigCategory != null)
                {
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
                return false;
            }
        }

        /// <summary>
        /// This method is being called, if the configuration of an element is changed programmatically.
        /// </summary>
        /// <param name="eventArgs"></param>
        /// <returns></returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                // Always returns false; nothing is written.
                if (eventArgs.ConfigCategory == null)
                {
                    return false;
                }
                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
                return false;
            }
        }
        #endregion (ICyGUIDefaultsProvider)



        #endregion
    }
}
