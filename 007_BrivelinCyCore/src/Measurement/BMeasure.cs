/*
 * Models a dimension in a document. It keeps two measured points p1 and p2 (or a point list for
 * the N-point types), an offset distance and a side, and builds BMeasureLine children that enter
 * and leave the document together with it. When the measure is created or loaded, it looks for
 * objects under p1 and p2, records their anchor points and adds references to them. A change to
 * such an object reaches it through Document.ChangedObjects or OnBaseObjectNotification. Either
 * path removes the view representation and the lines, moves the points onto the anchors in
 * RecreateMeasure, rebuilds the lines and inserts everything again. RemoveLines must run before
 * CreateLines, because CreateLines clears the list and lines still in the document would become
 * unreachable. Height measures (Height1, Height2) never get lines; they draw a triangular marker
 * and supply their text through the IChildTextProvider methods.
 */
using System;
using System.Text;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Runtime.Serialization;
using System.Reflection.Emit;
using System.Windows.Forms;


using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.DalraVel;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Text;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.CyCore.Measurement
{
  // This class implements the measurements.
  // A measurement can have multiple lines BMeasureLine, so you get extremely control on all parts
  // of a measurements for later re-designing of the measurements.
  // MeasureType implements the following types:
  //   Single - measurement is the distance between 2 points
  //   MultiAuto - measurement between 2 points, split at the objects intersected by the measurement line
  //   MultiNPoints - measurement through N points
  //   CumulativeNPoints - measurement through N points, like MultiNPoints
  // MeasureLineList contains all lines the measuring is composed of.
  // Points of the measurement. In case of MeasureType.MultiNPoints and MeasureType.CumulativeNPoints these are the 
  // N Points which form the measurement.
  [Serializable]
  public class BMeasure : BaseObject, Text.IChildTextProvider, ICustomTaskProvider
  {
    public const double extensionLength = 0.15;
    public const double perpendicularLength = 0.5;
    /// <summary>
    /// Lengths used in 2D view-manager coordinates. diameter is the sideways half-width of the
    /// height marker's base, heightTextDistance is how far the marker base and the height text sit
    /// from p2, and distanceToText is how far the end tick rectangles reach along the measuring
    /// direction.
    /// </summary>
    public const double diameter = 0.15;
    public const double distanceToText = 0.1;
    public const double heightTextDistance = 0.3;

    /// <summary>
    /// Selects the branch CreateLines takes and, through IsHeightMeasure, whether lines exist at
    /// all.
    /// </summary>
    private readonly MeasureType type;
    /// <summary>
    /// Created empty by every constructor and never serialized, so a copied or loaded measure has
    /// no lines until CreateLines refills it from Insert2DRep, OnViewCreated, OnAppliedData or a
    /// notification.
    /// </summary>
    private readonly MeasureLineList lines;
    private bool linesBounded;
    private Vector3 p1;
    private Vector3 p2;
    /// <summary>
    /// Only the point-list constructors and deserialization set this; otherwise it stays null.
    /// CreateLines indexes it for MultiNPoints and CumulativeNPoints, so those types need it to be
    /// set.
    /// </summary>
    private Vector3List points;
    /// <summary>
    /// Offset of the dimension line from the segment p1–p2. It is applied in 2D view coordinates
    /// along the perpendicular picked by onLeftSide.
    /// </summary>
    private double distance;
    private bool onLeftSide;
    /// <summary>
    /// Written by Insert2DRep as the world midpoint of the offset dimension line. GetAutoPosition
    /// prefers it over the plain p1–p2 midpoint.
    /// </summary>
    private Vector3 lineMidPoint;
    /// <summary>
    /// Binds p1 or p2 to an anchor point index of another object. RecreateMeasure pulls the point
    /// back onto that anchor whenever the object changes.
    /// </summary>
    private BaseObjectAnchorPointIndex anchorObject1;
    private BaseObjectAnchorPointIndex anchorObject2;
    /// <summary>
    /// Only the serialization constructor fills these four fields. OnReconstructReferences turns
    /// them back into anchorObject1 and anchorObject2 once the document can look objects up by
    /// guid.
    /// </summary>
    private readonly Guid anchorObject1Guid;
    private readonly Guid anchorObject2Guid;
    private readonly int anchorObject1Index;
    private readonly int anchorObject2Index;
    /// <summary>
    /// Keeps Dispose from unsubscribing the event handlers a second time.
    /// </summary>
    private bool disposed;

    /// <summary>
    /// Constructs a two-point measure for a known view. For Single and MultiAuto the anchor search
    /// runs before CreateLines, so GetHeightFromAnchorObjects can already see the anchors when the
    /// lines get their drop levels. A height measure also gets its BMeasureText child here.
    /// </summary>
    public BMeasure(Document doc, IView view, bool viewSpecific,
                   Vector3 p1, Vector3 p2, double distance, bool onLeftSide, MeasureType type, MeasureProperties properties) : base(doc)
    {
      this.ObjectVersion = 2;

      this.type = type;
      this.distance = distance;
      this.onLeftSide = onLeftSide;
      this.lines = new MeasureLineList();
      this.linesBounded = true;

      {
        // The caller's properties are cloned and then registered in objectProps, where the Props
        // getter finds them again by type.
        MeasureProperties props = (MeasureProperties)properties.Clone();
        int ixProps = objectProps.Add(props);
      }

      this.p1 = (Vector3)p1.Clone();
      this.p2 = (Vector3)p2.Clone();

      if (this.type == MeasureType.Single || this.type == MeasureType.MultiAuto)
      {
        this.OnBaseObjectsModified();
      }

      this.objectViewSpecific = viewSpecific;

      // add the corresponding text elements
      if (this.IsHeightMeasure)
      {
        BMeasureText newText;

        IViewMap viewMap = view.ViewMap;
        TextProperties props = new TextProperties(this.Props.TextProps);
        // The text is created with this measure as its parent and child index 0. The GetAuto*
        // methods below answer for it and ignore the index.
        newText = new BMeasureText(this.objectDocument, this, view, props, 0);
      }

      this.CreateLines();
      // Subscribing lets a change to any anchored or referenced object rebuild this measure.
      // Dispose removes both handlers again.
      Document.ChangedObjects += new ChangeObjectsEventHandler(OnBaseObjectsModified);
      Application.DocManager.ViewCreated += new ViewEventHandler(OnViewCreated);
      this.drawingPriority = 12;
    }

    /// <summary>
    /// Point-list variant. p1 and p2 become the first and last point, so an empty list fails at
    /// points[0]. No anchor search is done, and every consecutive pair of points later becomes one
    /// line.
    /// </summary>
    public BMeasure(Document doc, IView view, bool viewSpecific,
                   Vector3List points, double distance,
                   bool onLeftSide, MeasureType type, MeasureProperties properties) : base(doc)
    {
      this.ObjectVersion = 2;

      this.type = type;
      this.distance = distance;
      this.onLeftSide = onLeftSide;
      this.lines = new MeasureLineList();
      this.linesBounded = true;

      {
        MeasureProperties props = (MeasureProperties)properties.Clone();
        int ixProps = objectProps.Add(props);
      }

      this.p1 = (Vector3)points[0].Clone();
      this.p2 = (Vector3)points[points.Count - 1].Clone();
      this.points = new Vector3List(points);
      this.objectViewSpecific = viewSpecific;

      this.CreateLines();
      Document.ChangedObjects += new ChangeObjectsEventHandler(OnBaseObjectsModified);
      Application.DocManager.ViewCreated += new ViewEventHandler(OnViewCreated);
      this.drawingPriority = 12;
    }


    /// <summary>
    /// Variant without a view. It runs the anchor search but builds no lines and no text. The lines
    /// appear later, when Insert2DRep or OnViewCreated finds the list empty.
    /// OnConvertToSingleMeasurements creates its pieces this way.
    /// </summary>
    public BMeasure(Document doc, bool viewSpecific,
                   Vector3 p1, Vector3 p2, double distance, bool onLeftSide, MeasureType type, MeasureProperties properties) : base(doc)
    {
      this.ObjectVersion = 2;

      this.type = type;
      this.distance = distance;
      this.onLeftSide = onLeftSide;
      this.lines = new MeasureLineList();
      this.linesBounded = true;

      {
        MeasureProperties props = (MeasureProperties)properties.Clone();
        int ixProps = objectProps.Add(props);
      }

      this.p1 = (Vector3)p1.Clone();
      this.p2 = (Vector3)p2.Clone();

      this.OnBaseObjectsModified();

      this.objectViewSpecific = viewSpecific;

      Document.ChangedObjects += new ChangeObjectsEventHandler(OnBaseObjectsModified);
      Application.DocManager.ViewCreated += new ViewEventHandler(OnViewCreated);
      this.drawingPriority = 12;
    }


    /// <summary>
    /// Point-list variant without a view. It keeps the point list but does no anchor search and
    /// builds no lines here.
    /// </summary>
    public BMeasure(Document doc, bool viewSpecific,
                   Vector3List points, double distance,
                   bool onLeftSide, MeasureType type, MeasureProperties properties) : base(doc)
    {
      this.ObjectVersion = 2;

      this.type = type;
      this.distance = distance;
      this.onLeftSide = onLeftSide;
      this.lines = new MeasureLineList();
      this.linesBounded = true;

      {
        MeasureProperties props = (MeasureProperties)properties.Clone();
        int ixProps = objectProps.Add(props);
      }

      this.p1 = (Vector3)points[0].Clone();
      this.p2 = (Vector3)points[points.Count - 1].Clone();
      this.points = new Vector3List(points);
      this.objectViewSpecific = viewSpecific;

      Document.ChangedObjects += new ChangeObjectsEventHandler(OnBaseObjectsModified);
      Application.DocManager.ViewCreated += new ViewEventHandler(OnViewCreated);
      this.drawingPriority = 12;
    }
  

    /// <summary>
    /// Copy constructor used by Clone and CloneUndo. It starts with an empty line list, copies
    /// neither anchor, and subscribes to no document events. Points and lineMidPoint are
    /// duplicated, so the copy does not share them with the source.
    /// </summary>
    public BMeasure(BMeasure source) : base(source)
    {
      this.type = source.type;
      this.lines = new MeasureLineList();
      this.linesBounded = source.LinesBounded;
      this.p1 = (Vector3)source.p1.Clone();
      this.p2 = (Vector3)source.p2.Clone();
      
      if (source.points != null )
      {
        this.points = new Vector3List( source.points);
      }
      this.distance = source.Distance;
      this.onLeftSide = source.OnLeftSide;
      if (source.lineMidPoint != null)
      {
        this.lineMidPoint = (Vector3)source.lineMidPoint.Clone();
      }
    }
  
    /// <summary>
    /// Restores the stored fields. Lines are not stored and are rebuilt on first drawing. Anchors
    /// come back only as guid and index pairs, which OnReconstructReferences resolves later.
    /// </summary>
    protected BMeasure(SerializationInfo info, StreamingContext context) : base(info, context) 
    {
      this.type = (MeasureType)info.GetValue("type", typeof(MeasureType));
      this.lines = new MeasureLineList();
      this.linesBounded = (bool)info.GetValue("linesBounded", typeof(bool));
      this.p1 = (Vector3)info.GetValue("p1", typeof(Vector3));
      this.p2 = (Vector3)info.GetValue("p2", typeof(Vector3));
      this.distance = (double)info.GetValue("distance", typeof(double));
      this.onLeftSide = (bool)info.GetValue("onLeftSide", typeof(bool));
      this.anchorObject1Guid = (Guid)info.GetValue("anchorObject1Guid", typeof(Guid));
      this.anchorObject1Index = (int)info.GetValue("anchorObject1Index", typeof(int));
      this.anchorObject2Guid = (Guid)info.GetValue("anchorObject2Guid", typeof(Guid));
      this.anchorObject2Index = (int)info.GetValue("anchorObject2Index", typeof(int));

      // Points are stored from object version 2 on. A read failure is logged and replaced by an
      // empty list, so loading still finishes.
      try
      {
        if (this.ObjectVersion >= 2)
        {
          this.points = (Vector3List)info.GetValue("points", typeof(Vector3List));
        }
      } 
      catch(Exception err) 
      {
        Logging.Log(this, "Inconsistent file structure detected in BMeasure.cs:393.", err, LoggingType.Error);
        this.points = new Vector3List();
      }
    }


    /// <summary>
    /// One shared solid black fill for the end tick rectangles of every measure.
    /// </summary>
    protected static readonly FillProperties fillProps = new FillProperties(FillStyle.Solid, System.Drawing.Color.Black);


    /// <summary>
    /// A newly created delegate can remove the subscription made earlier, because delegate equality
    /// compares target and method. Handlers are only detached when disposing is true, and
    /// base.Dispose runs in every case.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      try
      {
        if (! this.disposed)
        {
          if (disposing)
          {
            Document.ChangedObjects -= new ChangeObjectsEventHandler(OnBaseObjectsModified);
            Application.DocManager.ViewCreated -= new ViewEventHandler(OnViewCreated);
          }
          this.disposed = true;
        }
      }
      finally
      {
        base.Dispose (disposing); 
      }
    }


    /// <summary>
    /// Check if a recalculation of the measurement is necessary.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    void OnBaseObjectsModified(object sender, ChangeObjectsEventArgs e)
    {
      // Only changes in this measure's own document matter, and a measure not placed on a foil has
      // no lines in the document to rebuild.
      if (this.objectDocument != sender)
        return;

      if (this.Foil == null)
        return;

      bool needUpdate = false;
      {
        IIBaseObjectEnumerator enumerator = e.Objects.GetEnumerator();
        {
          // The scan stops at the first changed object that is an anchor or the sole reference,
          // because one hit is enough to require a full rebuild.
          while (enumerator.MoveNext())
          {
            BaseObject edited = (BaseObject)enumerator.Current;
            if (OnBaseObjectModified(edited))
            {
              needUpdate = true;
              break;
            }
          }
        }
      }
      if (!needUpdate)
        return;

      // View updates are gathered while the measure is taken apart and rebuilt. They are
      // re-enabled only if this call was the one that disabled them, which keeps an outer batch
      // intact.
      bool enableViewMans = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
      try
      {
        // Representation and lines leave first, so RecreateMeasure can clear the list and move the
        // points without leaving stale graphics or lines in the document.
        this.Document.ViewManRemove(this, false);
        this.RemoveLines(Document.UndoMode.None);

        this.RecreateMeasure();

        this.InsertLines(Document.UndoMode.None);
        
        this.Document.ViewManInsert(this, false);
        // Listeners hear ObjectChanged only once the new lines and representation are in place.
        this.FireBaseObjectModifiedEvent(BaseObjectEventDescription.ObjectChanged, null, true);
      }
      finally
      {
        if (enableViewMans)
          this.Document.EnableAllViewMans(true);
      }
    } // OnBaseObjectsModified


    /// <summary>
    /// Inserts the height marker of a height measurement.
    /// </summary>
    private void InsertHeightRep(ViewMan2D viewMan)
    {
      ViewManSection section = viewMan as ViewManSection;
      Vector2 pnt = new Vector2(viewMan.WCtoViewManC(this.p1));
      Vector2 pt2 = new Vector2(viewMan.WCtoViewManC(this.p2));
      Vector2 dir = new Vector2();

      if (this.IsViewSpecific && viewMan.PrefersViewSpecific)
      {
        // Setting pt2's y to pnt's y makes the direction horizontal in the view. The guide line
        // drawn below runs between the world images of these two view points.
        pt2.y = pnt.y;
        dir = pt2.SubtractNormalized(pnt);
        Vector3 guideStart = viewMan.ViewManCtoWC(new Vector3(pnt));
        Vector3 guideEnd = viewMan.ViewManCtoWC(new Vector3(pt2));
        // When p1 and p2 coincide there is no direction to take, so the view transform's X axis is
        // used instead and no guide line is drawn.
        if (this.p1.NearEqual(this.p2))
        {
          dir = new Vector2(viewMan.WCtoViewManC(viewMan.Transform.XAxis));
          dir.Normalize();
        }
        else if (section != null)
        {
          section.InsertLineSegmentNoClip(this, guideStart, guideEnd, this.Props.SectionGuideLineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
        }
        else
        {
          viewMan.InsertLineSegment(this, guideStart, guideEnd, this.Props.SectionGuideLineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
        }
      }

      if (this.onLeftSide)
        dir = dir.Perpendiculared();
      else
        dir = dir.PerpendicularedRight();

      // A measure that is not view-specific always points its marker straight up in the view,
      // whatever side was chosen.
      if (!this.IsViewSpecific)
        dir = new Vector2(0.0, 1.0);

      // The base of the triangle lies heightTextDistance (0.3) from the tip along dir, and its
      // corners lie diameter (0.15) to either side. With pt2 = (0,0) and dir = (0,1), the base
      // centre is (0,0.3) and the corners are 0.15 left and right of it.
      Poly2 marker = new Poly2();
      int ixTip = marker.Points.Add(pt2);
      Vector2 pointOut = pt2.AddedToPoint(BMeasure.heightTextDistance, dir);
      int ixLeft = marker.Points.Add(pointOut.AddedToPoint(BMeasure.diameter, dir.Perpendiculared()));
      int ixRight = marker.Points.Add(pointOut.AddedToPoint(BMeasure.diameter, dir.PerpendicularedRight()));
      marker.Closed = true;

      viewMan.InsertPoly2(this, marker, LineProperties.Default, this.Props.HeightFillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
    }
  
    
    // called when the measurement object was created or its references were reconstructed
    void OnBaseObjectsModified()
    {
      ViewMap2D activeViewMap = Application.ActiveViewMap as ViewMap2D;
      if (activeViewMap == null)
        return;

      ViewMan2D viewMan = activeViewMap.ViewMan as ViewMan2D;
      if (viewMan == null)
        return;

      // detect objects at the first measured point
      
      ObjectDetectionArgs args = new ObjectDetectionArgs();
#pragma warning disable 168
      int ixBConstructionalElementInArgs = args.IncludeTypes.Add(typeof(BConstructionalElement));
#pragma warning restore 168

      BaseObjectCollList allObjectsAtP1 = activeViewMap.ObjectsUnderCursor(this.p1, args);

      // detect objects at the second measured point

      BaseObjectCollList allObjectsAtP2 = activeViewMap.ObjectsUnderCursor(this.p2, args);

      if (allObjectsAtP1 == null && allObjectsAtP2 == null)
        return;
        
      // The lists are passed swapped in the second call, so each point's choice can favour an
      // object that also lies under the other point.
      BaseObject outObj_P1 = OnBaseObjectsModified(viewMan, allObjectsAtP1, allObjectsAtP2),
                 outObj_P2 = OnBaseObjectsModified(viewMan, allObjectsAtP2, allObjectsAtP1) ;

      // An anchor is kept only when the chosen object offers anchor points and one of them lies at
      // the measured point (index >= 0). The reference makes the object's notifications reach this
      // measure.
      if( outObj_P1 != null && outObj_P1 is IAnchorPointsProvider)
      {
        int ixPoint = activeViewMap.GetAnchorPointIndex(outObj_P1, this.p1);
        if( ixPoint >= 0)
        {
          this.anchorObject1 = new BaseObjectAnchorPointIndex(outObj_P1, ixPoint);
          if(! this.HasReferenceTo(this.anchorObject1.Obj))
            this.AddReferenceTo(this.anchorObject1.Obj);
        }
      }

      if (outObj_P2 != null && outObj_P2 is IAnchorPointsProvider)
      {
        int ixPoint = activeViewMap.GetAnchorPointIndex(outObj_P2, this.p2);
        if( ixPoint >= 0)
        {
          this.anchorObject2 = new BaseObjectAnchorPointIndex(outObj_P2, ixPoint);
          if(! this.HasReferenceTo(this.anchorObject2.Obj))
            this.AddReferenceTo(this.anchorObject2.Obj);
        }
      }
    } // OnBaseObjectsModified


    /// <summary>
    /// Determines the object which is measurement target. If more than one
    /// object is under cursor, an old measure target is preferred. If no
    /// old target exists the most upper object is used as target.
    /// </summary>
    BaseObject OnBaseObjectsModified(ViewMan2D viewMan, BaseObjectCollList allObjectsAtPt, BaseObjectCollList allObjectsAtPtOther)
    {
      if (allObjectsAtPt == null || allObjectsAtPt.Count == 0)
        return null;
        
      if (allObjectsAtPt.Count == 1)
        return (BaseObject)allObjectsAtPt[0];

      if( allObjectsAtPtOther != null )
      {
        IIBaseObjectEnumerator atPt = allObjectsAtPt.GetEnumerator();
        {
          while (atPt.MoveNext())
          {
            BaseObject checkAtPt = (BaseObject)atPt.Current;
            IIBaseObjectEnumerator atPtOther = allObjectsAtPtOther.GetEnumerator();
            {
              while (atPtOther.MoveNext())
              {
                BaseObject checkAtPtOther = (BaseObject)atPtOther.Current;
                // Same-object test by reference, so the object must be the identical instance in
                // both lists.
                if (checkAtPt == checkAtPtOther)
                {
                  if (checkAtPt is IAnchorPointsProvider && checkAtPtOther is IAnchorPointsProvider)
                  {
                    return checkAtPt;
                  }
                }
              }
            }
          }
        }
      }

      // check if one of the objects has an anchor point at a measured point
      {
        IIBaseObjectEnumerator enumerator2 = allObjectsAtPt.GetEnumerator();
        {
          while (enumerator2.MoveNext())
          {
            BaseObject checkLine = (BaseObject)enumerator2.Current;
            if (checkLine is IAnchorPointsProvider)
            {
              var enumerator3 = (checkLine as IAnchorPointsProvider).AnchorPoints.GetEnumerator();
              {
                while (enumerator3.MoveNext())
                {
                  Vector3 point = enumerator3.Current;
                  if (point.NearEqual(this.p1) || point.NearEqual(this.p2))
                  {
                    return checkLine;
                  }
                }
              }
            }
          }
        }
      }

      {
        IIBaseObjectEnumerator enumerator2 = allObjectsAtPt.GetEnumerator();
        {
          while (enumerator2.MoveNext())
          {
            BaseObject checkObj = (BaseObject)enumerator2.Current;

            Poly2 convHull = checkObj.GetPoly2D(viewMan);
            // The view plane's inverse maps world points into plane coordinates, so points and
            // intersection lines can be compared as 2D vectors.
            Matrix4 plInv = viewMan.ViewPlane.CreateInverseMatrix();
            Vector2 point1 = new Vector2(this.p1.Transformed(plInv));
            Vector2 point2 = new Vector2(this.p2.Transformed(plInv));
            if (checkObj is IMeasureIntersectionLinesProvider)
            {
              var enumLine3 = (checkObj as IMeasureIntersectionLinesProvider).MeasureIntersectionLines.GetEnumerator();
              {
                while (enumLine3.MoveNext())
                {
                  Line3 line = enumLine3.Current;
                  Vector2 linePt1 = new Vector2(line.p1.Transformed(plInv));
                  Vector2 linePt2 = new Vector2(line.p2.Transformed(plInv));
                  // Both ends of an intersection line must lie on the p1–p2 segment. A line that
                  // only crosses the segment does not select the object.
                  if (linePt1.OnLineSegment(point1, point2)
                   && linePt2.OnLineSegment(point1, point2))
                  {
                    return checkObj;
                  }
                }
              }
            }
            else if (convHull.IsPointInside(point1, true, true))
            {
              if (convHull.IsPointInside(point2, true, true))
              {
                return checkObj;
              }
            }
          }
        }
      }
      // Fallback when no rule matched: the first object under the point.
      return (BaseObject)allObjectsAtPt[0];
    }


    /// <summary>
    /// Moves the measured points to the anchor points of the anchor objects and recreates the lines.
    /// </summary>
    private void RecreateMeasure()
    {
      if (this.anchorObject1 == null && this.anchorObject2 == null)
      {
        this.CreateLines();
        return;
      }

      Vector3 translation;
      IAnchorPointsProvider provider1 = null;
      if (this.anchorObject1 != null)
        provider1 = this.anchorObject1.Obj as IAnchorPointsProvider;

      if (provider1 != null)
      {
        // An unanchored p2 is shifted by the same amount as p1, so the measure moves rigidly. For
        // example, with p1 (0,0,0), p2 (5,0,0) and the anchor now at (1,2,0), the translation is
        // (1,2,0), p1 becomes (1,2,0) and p2 becomes (6,2,0).
        translation = provider1.AnchorPoints[this.anchorObject1.Index] - this.p1;
        // CopyValuesFrom overwrites the existing vector in place, so holders of the P1 instance
        // see the new position.
        this.p1.CopyValuesFrom(provider1.AnchorPoints[this.anchorObject1.Index]);
        if (this.anchorObject2 == null)
          this.p2.Translate(translation);
      }

      IAnchorPointsProvider provider2 = null;
      if (this.anchorObject2 != null)
        provider2 = this.anchorObject2.Obj as IAnchorPointsProvider;

      if (provider2 != null)
      {
        // The same rule applies to p2. When both points are anchored, each one snaps to its own
        // anchor and neither is translated.
        translation = provider2.AnchorPoints[this.anchorObject2.Index] - this.p2;
        this.p2.CopyValuesFrom(provider2.AnchorPoints[this.anchorObject2.Index]);
        if (this.anchorObject1 == null)
          this.p1.Translate(translation);
      }

      Vector3 direction = this.p2 - this.p1;
      // The text angle follows the new direction of the measured segment.
      this.Props.TextProps.Angle = direction.Angle;
      this.CreateLines();
    }


    // called on any base object which changes and effects the generation of this measurement
    bool OnBaseObjectModified(BaseObject obj)
    {
      if (this.anchorObject1 != null)
      {
        if (this.anchorObject1.Obj == obj)
          return true;
      }

      if (this.anchorObject2 != null)
      {
        if (this.anchorObject2.Obj == obj)
          return true;
      }

      if (this.HasReferenceTo(obj))
      {
        if (this.ReferencedGuids.Count == 1)
          return true;
      }
      return false;
    }


    /// <summary>
    /// Determines the height for each measure section.
    /// </summary>
    private ArrayList GetHeightForSections(BaseObjectCollList allObjsIntrsctdByMesLine, 
      Vector3List intrsctPoints, 
      ViewMap2D viewMap)
    {
      ArrayList heights = new ArrayList();
      Vector3 tmpP1 = this.p1;
      Vector3 tmpP2 = this.p2;

      Line3 currentLine = null;
      for (int i = 0; i <= intrsctPoints.Count; i++)
      {
        // With no split points the single section is p1–p2. Otherwise section i runs from the
        // previous split point (p1 at first) to split point i, and the last section runs from the
        // final split point to p2.
        if (intrsctPoints.Count == 0)
        {
          currentLine = new Line3(tmpP1, tmpP2);
        }
        else if (i < intrsctPoints.Count)
        {
          currentLine = new Line3(tmpP1, intrsctPoints[i]);
        }
        else
        {
          currentLine = new Line3(intrsctPoints[i - 1], tmpP2);
        }

        BaseObject intersectedObj = null;
        {
          IIBaseObjectEnumerator enum2 = allObjsIntrsctdByMesLine.GetEnumerator();
          {
            while (enum2.MoveNext())
            {
              BaseObject currentObj = (BaseObject)enum2.Current;
              if (currentObj is IMeasureHeightProvider) {
                Vector3List pnts = new Vector3List();
                bool hasPnts = viewMap.GetMeasureIntersectionPoints(currentObj, currentLine, pnts);

                if (pnts.Count != 0)
                {
                  if ((pnts.Contains(currentLine.p1) && pnts.Contains(currentLine.p2)))
                  {
                    intersectedObj = currentObj;
                    break;
                  }
                }
              }
            }
          }
        }

        IMeasureHeightProvider intProv = intersectedObj as IMeasureHeightProvider;
        if (intProv != null)
        {
          int ixHeight = heights.Add(intProv.MeasureHeight);
        }
        else
        {
          heights.Add(-1.0);
        }

        // Advances the start of the next section to the split point just used.
        if (i < intrsctPoints.Count)
        {
          tmpP1 = intrsctPoints[i];
        }
      }

      return heights;
    }


    /// <summary>
    /// A height only applies when both anchors sit on the same object and that object provides one.
    /// Otherwise it returns -1, the same marker GetHeightForSections uses.
    /// </summary>
    protected double GetHeightFromAnchorObjects()
    {
      if (this.anchorObject1 != null && this.anchorObject2 != null)
      {
        if (this.anchorObject1.Obj == this.anchorObject2.Obj)
        {
          IMeasureHeightProvider prov1 = this.anchorObject1.Obj as IMeasureHeightProvider;
          if (prov1 != null)
            return prov1.MeasureHeight;
        }
      }
      return -1;
    }


    protected bool IsAlreadyReferenced(BaseObject obj)
    {
      if (this.HasReferenceTo(obj))
        return true;

      return false;
    }
    

    /// <summary>
    /// When a 2D view opens and this measure still has no lines, it adds its representation to that
    /// view's manager and inserts its lines into the document. Non-2D views are ignored.
    /// </summary>
    protected virtual void OnViewCreated(ViewEventArgs e)
    {
      ViewMap2D vm = e.View.ViewMap as ViewMap2D;
      if (vm == null)
        return;

      if (this.lines.Count == 0)
      {
        ViewMan2D viewMan = (ViewMan2D)vm.ViewMan;
        if (viewMan != null)
        {
          viewMan.InsertRepresentation(this);
        }
        this.InsertLines(Document.UndoMode.None);
      }
    }


    /// <summary>
    /// Insert the measurement lines in the document, but do not draw their representation.
    /// </summary>
    public void InsertLines(Document.UndoMode undoMode)
    {
      if (this.IsHeightMeasure)
        return;

      IMeasureLineEnumerator enumLines = this.lines.GetEnumerator();
      {
        while (enumLines.MoveNext())
        {
          BMeasureLine line = enumLines.Current;
          this.Document.Insert(line, this.Foil, undoMode, true, true);
        }
      }
    }


    /// <summary>
    /// Removes the measurement lines from the document itself and thus their representation, too.
    /// </summary>
    public void RemoveLines(Document.UndoMode undoMode)
    {
      IMeasureLineEnumerator enumLines = this.lines.GetEnumerator();
      {
        while (enumLines.MoveNext())
        {
          BMeasureLine line = enumLines.Current;     
          this.Document.Remove(line, undoMode, true, true);
        }
      }
    }
    

    /// <summary>
    /// Creates the measurement lines itself
    /// </summary>
    public virtual void CreateLines()
    {
      this.lines.Clear();

      ViewMan2D viewMan = null;
      ViewMap2D viewMap = Application.ActiveViewMap as ViewMap2D;
      if (viewMap == null)
      {
        IIViewEnumerator viewEnumerator = this.Document.Views.GetEnumerator();
        {
          while (viewEnumerator.MoveNext())
          {
            viewMap = viewEnumerator.Current.ViewMap as ViewMap2D;
            if (viewMap != null)
            {
              viewMan = viewMap.ViewMan as ViewMan2D;
              break;
            }
          }
        }
      }
      else
      {
        viewMan = viewMap.ViewMan as ViewMan2D;
      }

      if (viewMan == null)
        return;

      if (viewMan.PrefersViewSpecific)
      {
        if (!this.IsViewSpecific)
          return;
      }
      IView view = viewMap.View;

      if (this.IsHeightMeasure)
        return;

      // N-point types get one line per consecutive pair of points, so n points give n-1 lines.
      if (this.type == MeasureType.MultiNPoints || this.type == MeasureType.CumulativeNPoints)
      {
        for (int i = 0; i < this.points.Count - 1; i++)
        {
          double dropLevel = this.GetHeightFromAnchorObjects();

          this.lines.Add(new BMeasureLine(this, view, this.points[i], this.points[i + 1], dropLevel, this.Props));
        }
      }
      else if (this.type == MeasureType.Single)
      {
        double dropLevel = this.GetHeightFromAnchorObjects();
        int ixLine = this.lines.Add(new BMeasureLine(this, view, this.p1, this.p2, dropLevel, this.Props));
      }
      else
      {
        // MultiAuto, and any other non-height type not handled above: the segment p1–p2 is split
        // at every point where a measure-intersection provider crosses it.
        BaseObjectCollList allObjsIntrsctdByMesLine;
        BaseObjectCollList measuredObjects = new BaseObjectCollList();
        Vector3List allIntrsctPnts;
        Line3 meaLine = new Line3(p1, p2);

        // get all objects that are intersected by the measurement line
        allObjsIntrsctdByMesLine = viewMan.ObjectsIntersectedByLine(viewMap, meaLine, null);

        // get the height
        if (allObjsIntrsctdByMesLine == null)
        {
          double dropLevel = this.GetHeightFromAnchorObjects();

          int ixLine = this.lines.Add(new BMeasureLine(this, view, this.p1, this.p2, dropLevel, this.Props));
          return;
        }

        // all measure intersection points
        allIntrsctPnts = new Vector3List();

        foreach (BaseObject currentObj in allObjsIntrsctdByMesLine)
        {
          // With a foil, only objects on the same foil count. Without one, only objects on the
          // view's active foil count.
          if (this.Foil == null || currentObj.Foil == this.Foil)
          {
            if (this.Foil != null || currentObj.Foil == viewMap.ActiveFoil)
            {
              if (currentObj is IMeasureIntersectionLinesProvider)
              {
                Vector3List tmpPoints = new Vector3List();
                // Only objects whose intersection query succeeds are recorded, and they are
                // referenced at the end so their changes and removals notify this measure.
                if (viewMap.GetMeasureIntersectionPoints(currentObj, meaLine, tmpPoints))
                {
                  if (tmpPoints.Count > 0)
                  {
                    allIntrsctPnts.AddRange(tmpPoints);
                  }
                  if (!measuredObjects.Contains(currentObj))
                  {
                    measuredObjects.Add(currentObj);
                  }
                }
              }
            }
          }
        }

        // remove equal or nearly equal intersection points
        Vector3List allIntrsctPntsWoDupl = new Vector3List();
        {
          Vector2 p12D = new Vector2(viewMan.WCtoViewManC(this.p1));
          Vector2 pt22D = new Vector2(viewMan.WCtoViewManC(this.p2));
          bool withStartOrEndPoint;
          // Sorts the split points by their view distance from p1. Each pass removes one
          // candidate: one that coincides with p1 or p2 is dropped, and otherwise the nearest one
          // closer to p1 than the p1–p2 length is kept. For example, with p1 (0,0), p2 (10,0) and
          // candidates 7, 3, 10, 3 along x: 10 is dropped, then 3, 3 and 7 are kept, and
          // RemoveDuplicates leaves 3 and 7.
          while (allIntrsctPnts.Count > 0)
          {
            withStartOrEndPoint = false;
            double minDist = this.p1.GetDistanceTo(this.p2);
            int minPointIndex = -1;
            for( int i=0; i < allIntrsctPnts.Count; i++)
            {
              Vector2 current = new Vector2(viewMan.WCtoViewManC(allIntrsctPnts[i]));
              if( withStartOrEndPoint = ( 
                     current.NearEqual(p12D)
                  || current.NearEqual(pt22D)
                  ))
              {
                minPointIndex = i;
                break;
              }
              if (p12D.GetDistanceTo(current) < minDist)
              {
                minDist = p12D.GetDistanceTo(current);
                minPointIndex = i;
              }
            }
            // If no point is selected, the points left lie beyond p2 and the loop ends.
            if (minPointIndex != -1)
            {
              if (!withStartOrEndPoint)
              {
                allIntrsctPntsWoDupl.Add(allIntrsctPnts[minPointIndex]);
              }
              allIntrsctPnts.RemoveAt(minPointIndex);
            }
            else
              break;
          }

          allIntrsctPntsWoDupl.RemoveDuplicates();
        }

        // get the height
        ArrayList dropLevels = this.GetHeightForSections(allObjsIntrsctdByMesLine, allIntrsctPntsWoDupl, viewMap);
        Vector3 tmpP1 = this.p1;
        
        // k split points give k+1 lines chained from p1 to p2. dropLevels has k+1 entries, so
        // index i matches line i and the last entry belongs to the line ending at p2.
        for (int i = 0; i < allIntrsctPntsWoDupl.Count; i++)
        {
          int ixLine = this.lines.Add(new BMeasureLine(this, view, tmpP1, allIntrsctPntsWoDupl[i], (double)dropLevels[i], this.Props));
          tmpP1 = allIntrsctPntsWoDupl[i];
        }
        int pLine = this.lines.Add(new BMeasureLine(this, view, tmpP1, this.p2, (double)dropLevels[dropLevels.Count - 1], this.Props));

        IIBaseObjectEnumerator enum2 = measuredObjects.GetEnumerator();
        {
          while (enum2.MoveNext())
          {
            BaseObject current = (BaseObject)enum2.Current;
            if (!this.IsAlreadyReferenced(current))
              this.AddReferenceTo(current);
          }
        }
      }
    }


    /// <summary>
    /// Moves the distance of this measurement, not the 3D part
    /// </summary>
    /// <param name="translation"></param>
    public void MoveDistance(Vector3 translation)
    {
      // begin management of undo/redo sub-entries
      bool closeManagumentUndo = this.InitializeUpdate();
      try
      {
        ViewMan2D viewMan = Application.ActiveViewMan as ViewMan2D;
        if (viewMan != null)
        {
          Vector2 prtcPoint2D = new Vector2(viewMan.WCtoViewManC(p1));
          Vector2 pt2 = new Vector2(viewMan.WCtoViewManC(p2));

          // the perpendicular
          Vector2 points = pt2.SubtractNormalized(prtcPoint2D);

          Vector2 points2 = new Vector2(points);
          if (this.onLeftSide)
            points2.Perpendicular();
          else
            points2.PerpendicularRight();

          // Both ends are offset along the side's perpendicular. Their world midpoint is the
          // dimension line's centre, and the translation is applied to that centre.
          Vector2 pt1Trans = prtcPoint2D.AddedToPoint(this.distance, points2);
          Vector2 pt2Trans = pt2.AddedToPoint(this.distance, points2);
          Vector3 pt1TransWC = viewMan.ViewManCtoWC(new Vector3(pt1Trans));
          Vector3 pt2TransWC = viewMan.ViewManCtoWC(new Vector3(pt2Trans));
          Vector3 meaTranslation = pt1TransWC.MidPoint(pt2TransWC);
          meaTranslation.Translate(translation);

          Vector2 trans = new Vector2(viewMan.WCtoViewManC(meaTranslation));
          points.Invert();
          // Stepping back half the segment length along the reversed direction gives the moved
          // counterpart of p1. For example, with p1 (0,0), p2 (4,0), distance 1 and the
          // perpendicular taken as (0,1): the centre (2,1) moved by (0,2) gives (2,3), stepping
          // back gives (0,3), so the new distance is 3.
          Vector2 transformedPoint = trans + points * (0.5 * p1.GetDistanceTo(p2));
          Vector3 transformedPointWC = viewMan.ViewManCtoWC(new Vector3(transformedPoint));

          this.distance = transformedPointWC.GetDistanceTo(p1);
          // The side is recomputed, so a drag across the measured segment flips the dimension line
          // to the other side.
          this.onLeftSide = transformedPoint.OnLeftSide(prtcPoint2D, pt2);

          BaseObjectEventArgs eventArgs = 
            new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectMoved, translation);
          
          // update lines
          IMeasureLineEnumerator mle = this.lines.GetEnumerator();
          {
            while (mle.MoveNext())
            {
              mle.Current.UpdateModified(eventArgs);
            }
          }
        }
      }
      finally
      {
        this.FinalizeUpdate(closeManagumentUndo);
      }
    }


    #region IChildTextProvider Members

    public Vector3 GetAutoPosition(int childTextIndex)
    {
      // The height text sits heightTextDistance from p2. View-specific measures place it at p1's z
      // level, shifted down when p2 lies below p1 and up otherwise; other measures shift it up in
      // y.
      if (this.IsHeightMeasure)
      {
        Vector3 pos = new Vector3(this.p2);

        if (this.IsViewSpecific)
        {
          pos.z = this.p1.z;
          if (this.p2.z < this.p1.z)
            pos.z -= BMeasure.heightTextDistance;
          else
            pos.z += BMeasure.heightTextDistance;
        }
        else
        {
          pos.y += BMeasure.heightTextDistance;
        }
        return pos;
      }
      else
      {
        // lineMidPoint exists only after Insert2DRep has drawn the dimension line. Before that,
        // the plain midpoint of p1 and p2 is used.
        if (this.lineMidPoint != null)
        {
          return this.lineMidPoint;
        }
        else
        {
          return this.p1.MidPoint(this.p2);
        }
      }
    }
    
    public string GetAutoText(int childTextIndex)
    {
      if (this.Foil != null)
      {
        // The value shown is a level: the foil's drop level at p2's x and y, or p1's z for
        // view-specific measures. Height2 takes the working plane's z instead of the drop level.
        double dropLevel = (this.IsViewSpecific) == false ? Foil.GetDropLevel(this.p2.x, this.p2.y) : this.p1.z;
        if (this.type == MeasureType.Height2)
        {
          dropLevel = (this.IsViewSpecific) == false ? Foil.WorkingPlane.PlanePoint.z : this.p1.z;
        }

        return this.Props.GetFormatedText(dropLevel);
      }
      else
      {
        // Without a foil no level can be computed, so the stored text is returned as it is.
        return this.Props.TextProps.Text;
      }
    }
    
    public double GetAutoAngle(int childTextIndex)
    {
      return 0.0;
    }
      
    public HAlignment GetAutoHAlign(int childTextIndex)
    {
      return HAlignment.Left;
    }
    
    public VAlignment GetAutoVAlign(int childTextIndex)
    {
      if (this.IsHeightMeasure)
      {
        // Top alignment pairs with GetAutoPosition moving the text below when p2 lies under p1, so
        // the text hangs away from the marker.
        if (this.IsViewSpecific && this.p2.z < this.p1.z)
          return VAlignment.Top;
      }

      return VAlignment.Bottom;
    }
    #endregion

    #region BaseObject Members

    public override object Clone()
    {
      BMeasure result = new BMeasure(this);
      // A clone gets a fresh guid, so it is a separate document object. CloneUndo returns the copy
      // without assigning a new guid.
      result.objectGuid = Guid.NewGuid();
      return result;
    }
    
    public override void UpdateModified(BaseObjectEventArgs eventArgs)
    {
      
    }
    
    public override void Select(ViewMan viewMan)   
    {
      // Selection and deselection are passed on to every line, so the whole dimension highlights
      // together.
      base.Select(viewMan);
      IMeasureLineEnumerator enumLines = this.lines.GetEnumerator();
      {
        while (enumLines.MoveNext())
        {
          enumLines.Current.Select(viewMan);
        }
      }
    }
    
    public override void Deselect(ViewMan viewMan)
    {
      base.Deselect(viewMan);
      IMeasureLineEnumerator enumLines = this.lines.GetEnumerator();
      {
        while (enumLines.MoveNext())
        {
          enumLines.Current.Deselect(viewMan);
        }
      }
    }
    
    protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
    {
      // Applied dialog data can change the properties the lines were built from. The old lines
      // leave the document before CreateLines clears the list, and then the new ones are inserted.
      base.OnAppliedData(eventArgs);
      this.RemoveLines(Document.UndoMode.None);
      this.CreateLines();
      this.InsertLines(Document.UndoMode.None);
    }

    /// <summary>
    /// Can you change the base object with respect to the according modification parameter?
    /// </summary>
    /// <param name="modification">Which kind of modification should be conducted?</param>
    /// <returns>True, if this base object could be modified?</returns>
    public override bool IsMutableBy(Modifications modification)
    {
      // Deletion is always allowed. Moves are allowed only for non-height measures, and every
      // other modification is refused.
      if (FlagSet.AnyFlagsSet(modification, Modifications.Delete))
        return true;
      if (FlagSet.AnyFlagsSet(modification, Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ ))
      {
        if (!this.IsHeightMeasure)
          return true;
      }
      return false;
    }
    /// <summary>
    /// Determines the origin of the according modification. 
    /// This is useful for repositioning the tool with respect to the current cursor position.
    /// </summary>
    /// <param name="modification">The current modification</param>
    /// <returns>The origin of the base object with respect to the modification</returns>
    public override Vector3 GetMutationOrigin(Modifications modification)
    {
      // For moves the origin is the world midpoint of the offset dimension line, which
      // MoveDistance treats as the point being dragged. Without an active 2D manager, or for other
      // modifications, the base class decides.
      Vector3 refPoint = null;
      if (FlagSet.AnyFlagsSet(modification, Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ))
      {
        ViewMan2D viewMan = Application.ActiveViewMan as ViewMan2D;
        if (viewMan != null)
        {
          Vector2 prtcPoint2D = new Vector2(viewMan.WCtoViewManC(this.p1));
          Vector2 pt2 = new Vector2(viewMan.WCtoViewManC(this.p2));
          Vector2 points = pt2.SubtractNormalized(prtcPoint2D);
          if (this.onLeftSide)
            points.Perpendicular();
          else
            points.PerpendicularRight();

          prtcPoint2D = prtcPoint2D.AddedToPoint(this.distance, points);
          pt2 = pt2.AddedToPoint(this.distance, points);
          Vector3 pt1TransWC = viewMan.ViewManCtoWC(new Vector3(prtcPoint2D));
          Vector3 pt2TransWC = viewMan.ViewManCtoWC(new Vector3(pt2));
          refPoint = pt1TransWC.MidPoint(pt2TransWC);
        }
      }
      if (refPoint == null)
        refPoint = base.GetMutationOrigin(modification);
      return refPoint;
    }
    /// <summary>
    /// Determines the according tool constraint with respect to the modification parameter.
    /// The constraints are used to move the tool with respect to a given geometric precondition.
    /// </summary>
    /// <param name="tool">The current tool</param>
    /// <param name="modification">The modification</param>
    /// <returns>The according tool constraint</returns>
    public override ToolConstraint GetMutationConstraint(Tool tool, Modifications modification)
    {
      if (FlagSet.AnyFlagsSet(modification, Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ))
      {
        ViewMan2D viewMan = Application.ActiveViewMan as ViewMan2D;
        if (viewMan != null)
        {
          Vector3 meaMid = this.p1.MidPoint(this.p2);
          Vector2 prtcPoint2D = new Vector2(viewMan.WCtoViewManC(this.p1));
          Vector2 pt2 = new Vector2(viewMan.WCtoViewManC(this.p2));

          // the perpendicular
          Vector2 points = pt2.SubtractNormalized(prtcPoint2D);

          if (this.onLeftSide)
            points.Perpendicular();
          else
            points.PerpendicularRight();

          // A zero offset would make the constraint line collapse to a point, so a length of 1.0
          // is used for its direction only.
          double distance = this.distance;
          if (Brivelin.CyMath.Util.NearZero(distance))
            distance = 1.0d;

          prtcPoint2D = prtcPoint2D.AddedToPoint(distance, points);
          pt2 = pt2.AddedToPoint(distance, points);
          Vector3 pt1TransWC = viewMan.ViewManCtoWC(new Vector3(prtcPoint2D));
          Vector3 pt2TransWC = viewMan.ViewManCtoWC(new Vector3(pt2));
          Vector3 refPoint = pt1TransWC.MidPoint(pt2TransWC);
          // Constrains the drag to the line from the segment's midpoint through the dimension
          // line's midpoint, so the cursor moves at right angles to p1–p2.
          return new ToolConstraintLine(new Line3(meaMid, refPoint), true);
        }
      }
      return base.GetMutationConstraint(tool, modification);
    }
    /// <summary>
    /// Retrieves the according tool for a given modification.
    /// </summary>
    /// <param name="modification">The current modification</param>
    /// <returns>The tool responsible for the current modification</returns>
    public override Tool GetMutationTool(Modifications modification)
    {
      return new ToolMoveMeasure(this.objectDocument, this.objectFoil);
    }
    /// <summary>
    /// Retrieves the according cursor representation for a given modification, tool and reference point.
    /// </summary>
    /// <param name="modification"></param>
    /// <param name="tool"></param>
    /// <param name="refPoint"></param>
    /// <returns></returns>
    public override Brivelin.CyCore.Cursors.Cursor GetMutationCursor(Modifications modification, Tool tool, Vector3 refPoint)
    {
      if (FlagSet.AnyFlagsSet(modification, Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ))
      {
        // During a move the cursor shows the measure lines. For other modifications it shows the
        // measure itself.
        BaseObjectCollList lines = new BaseObjectCollList();
        IMeasureLineEnumerator enumer = this.Lines.GetEnumerator();
        {
          while (enumer.MoveNext())
          {
            BMeasureLine line = enumer.Current;
            lines.Add(line);
          }
        }
        return new CursorBaseObject(tool, lines, refPoint);
      }
      else
      {
        return new CursorBaseObject(tool, this, refPoint);
      }
    }
    /// <summary>
    /// Moves the base object and respects the move objects with respect to a given transformation 
    /// matrix and the central point.
    /// </summary>
    /// <param name="translation">The translation to be performed</param>
    /// <param name="createUndoEntry"></param>
    public override void Move(Vector3 translation, bool createUndoEntry)
    {
      // The undo manager gets this object before any coordinate changes.
      if (createUndoEntry)
      {
        bool openSubUndoEntry = this.Document.DocUndoManager.AddElement(this);
      }
      this.p1.Translate(translation);
      this.p2.Translate(translation);
      if (this.points != null)
      {
        // Each list entry is replaced by a translated clone. p1 and p2 are translated in place.
        for (int i = 0; i < this.points.Count; i++)
        {
          Vector3 moved = (Vector3)this.points[i].Clone();
          moved.Translate(translation);
          this.points[i] = moved;
        }
      }
    }
    /// <summary>
    /// Measurements are not rotated.
    /// </summary>
    /// <param name="center">The rotation center given in world coordinates</param>
    /// <param name="axis">The axis to rotate around</param>
    /// <param name="angle">The rotation angle</param>
    /// <param name="createUndoEntry"></param>
    public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
    {
    }
    /// <summary>
    /// Measurements are not mirrored.
    /// </summary>
    /// <param name="center">The point to mirror on given in world coordinates</param>
    /// <param name="axis">The axis to mirror on</param>
    /// <param name="createUndoEntry"></param>
    public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
    {
    }
    /// <summary>
    /// Measurements are not mirrored.
    /// </summary>
    /// <param name="plane">The plane to mirror on</param>
    /// <param name="createUndoEntry"></param>
    public override void Mirror(Brivelin.CyMath.Plane plane, bool createUndoEntry)
    {
    }
    /// <summary>
    /// Measurements are not transformed.
    /// </summary>
    /// <param name="matrix">The transformation matrix</param>
    /// <param name="createUndoEntry"></param>
    public override void Transform(Matrix4 matrix, bool createUndoEntry)
    {
    }
    /// <summary>
    /// Inserts the 2D representation of the base object in a layerview.
    /// </summary>
    /// <param name="viewMan">The layerview</param>
    public override void Insert2DRep(ViewMan2D viewMan)
    {
      // A measure appears only in managers whose view-specific preference matches its own flag.
      if ((viewMan.PrefersViewSpecific && !this.IsViewSpecific) ||
         (!viewMan.PrefersViewSpecific && this.IsViewSpecific))
        return;

      ViewManSection section = viewMan as ViewManSection;

      if (this.IsHeightMeasure)
      {
        this.InsertHeightRep(viewMan);
        return;
      }
      // lines does not exist at file opening session ( see measuremnets in pd files)
      // so they will regenerated here.
      if (this.lines.Count == 0)
      {
        // Lines are not serialized, so a freshly loaded measure builds them on first drawing. If
        // CreateLines still produces none, nothing is drawn.
        this.CreateLines();
      }

      // in the case that there are no lines till now, just leave this method.
      if (this.lines.Count == 0)
        return;

      Vector2 pnt2D = new Vector2(viewMan.WCtoViewManC(this.p1));
      Vector2 pt2 = new Vector2(viewMan.WCtoViewManC(this.p2));

      if (!pnt2D.NearEqual(pt2))
      {
        // the points p1 and p2 are not equal, so draw the line for the point p1.

        // the perpendicular
        Vector2 points = pt2.SubtractNormalized(pnt2D);

        Vector2 pControl1 = pnt2D.AddedToPoint(this.distance, points.Perpendiculared());
        Vector2 pControl2 = pt2.AddedToPoint(this.distance, points.Perpendiculared());
        if (!this.onLeftSide)
        {
          pControl1 = pnt2D.AddedToPoint(this.distance, points.PerpendicularedRight());
          pControl2 = pt2.AddedToPoint(this.distance, points.PerpendicularedRight());
        }
        Vector3 ptControl1 = viewMan.ViewManCtoWC(new Vector3(pControl1));
        Vector3 ptControl2 = viewMan.ViewManCtoWC(new Vector3(pControl2));

        // Stored so the text can be centred on the drawn dimension line rather than on the
        // measured points.
        this.lineMidPoint = ptControl1.MidPoint(ptControl2);

        if (section != null)
        {
          // The dimension line itself is only visible while the measure is selected.
          section.InsertLineSegmentNoClip(this, ptControl1, ptControl2, LineProperties.Default, V2DObjectBehaviorFlags.DrawSelectedOnly);
        }
        else
        {
          viewMan.InsertLineSegment(this, ptControl1, ptControl2, LineProperties.Default, V2DObjectBehaviorFlags.DrawSelectedOnly);
        }

        // q1
        for (int i = 0; i < this.lines.Count; i++)
        {
          // Each line's start gets a filled tick: 0.05 back against the direction, 0.05 to each
          // side, then distanceToText (0.1) forward. With a start at (0,0) and direction (1,0),
          // the corners are (-0.05,±0.05) and (0.05,±0.05), a 0.1 square centred on the point.
          Vector2 pq = new Vector2(viewMan.WCtoViewManC(this.lines[i].P1));
          pq.AddToPoint(0.05, points.Inverted());
          Poly2 exMark = new Poly2();
          int pnt1 = exMark.Points.Add(pq.AddedToPoint(0.05, points.Perpendiculared()));
          int pnt2 = exMark.Points.Add(pq.AddedToPoint(0.05, points.PerpendicularedRight()));
          // The corners are added left, right, right-forward, left-forward, so the closed polygon
          // does not cross itself.
          int pnt3 = exMark.Points.Add(exMark.Points[1].AddedToPoint(distanceToText, points));
          int pnt4 = exMark.Points.Add(exMark.Points[0].AddedToPoint(distanceToText, points));

          exMark.Closed = true;
          viewMan.InsertPoly2(this, exMark, LineProperties.Default, fillProps, V2DObjectBehaviorFlags.DrawSelectedOnly);
        }

        // q2
        Vector2 pq2 = new Vector2(viewMan.WCtoViewManC(this.lines[this.lines.Count - 1].P2));
        pq2.AddToPoint(0.05, points.Inverted());
        Poly2 convHullHt = new Poly2();
        int blht1Index = convHullHt.Points.Add(pq2.AddedToPoint(0.05, points.Perpendiculared()));
        int pnt2Index = convHullHt.Points.Add(pq2.AddedToPoint(0.05, points.PerpendicularedRight()));
        int pnt13Index = convHullHt.Points.Add(convHullHt.Points[1].AddedToPoint(distanceToText, points));
        int pnt4Index = convHullHt.Points.Add(convHullHt.Points[0].AddedToPoint(distanceToText, points));

        convHullHt.Closed = true;
        viewMan.InsertPoly2(this, convHullHt, LineProperties.Default, fillProps, V2DObjectBehaviorFlags.DrawSelectedOnly);

      }


      IMeasureLineEnumerator measureLines = this.lines.GetEnumerator();
      {
        while (measureLines.MoveNext())
        {
          // Each line then draws its own representation.
          measureLines.Current.Insert2DRep(viewMan);
        }
      }
    }

    public override void Insert3DRep(ViewMan3D viewMan)
    {
    }

    public override void RemoveRepresentation(ViewMan viewMan, bool updateOnly)
    {
      // Removing the measure's representation also removes its lines' representations from the
      // same manager.
      base.RemoveRepresentation(viewMan, updateOnly);
      IMeasureLineEnumerator lineEnumer = this.lines.GetEnumerator();
      {
        while (lineEnumer.MoveNext())
        {
          lineEnumer.Current.RemoveRepresentation(viewMan, updateOnly);
        }
      }
    }

    /// <summary>
    /// Outline used for hit testing. For a matching view-specific height measure it is the same
    /// triangle as InsertHeightRep. Other height measures use the start points of the cursor lines
    /// the manager keeps for this object. Other measures use the hull of the offset dimension line.
    /// </summary>
    public override Poly2 GetPoly2D(ViewMan2D viewMan)
    {
      if (viewMan == null)
      {
        return null;
      }

      if (this.IsHeightMeasure)
      {
        Vector2 pnt, pt2, pt3, pointOutR;

        if ((this.IsViewSpecific == true)
         && (viewMan.PrefersViewSpecific == true))
        {
          pnt = new Vector2(viewMan.WCtoViewManC(this.p1));
          pt2 = new Vector2(viewMan.WCtoViewManC(this.p2));
          pt2.y = pnt.y;
          pt3 = pt2.SubtractNormalized(pnt);
          if (this.p1.NearEqual(this.p2))
          {
            pt3 = new Vector2(viewMan.WCtoViewManC(viewMan.Transform.XAxis));
            double laenge2D = pt3.Normalize();
          }
          if (this.onLeftSide)
            pt3 = pt3.Perpendiculared();
          else
            pt3 = pt3.PerpendicularedRight();

          Poly2 convexHull = new Poly2();

          int ix0 = convexHull.Points.Add(pt2);
          pointOutR = pt2.AddedToPoint(BMeasure.heightTextDistance, pt3);

          int ix1 = convexHull.Points.Add(pointOutR.AddedToPoint(BMeasure.diameter, pt3.Perpendiculared()));
          int ix2 = convexHull.Points.Add(pointOutR.AddedToPoint(BMeasure.diameter, pt3.PerpendicularedRight()));
          convexHull.Closed = true;

          return convexHull;
        }
        else
        {
          Line2List lines = viewMan.GetCursorLines(this);
          Poly2 convexHull = new Poly2();
          ILine2Enumerator enumer = lines.GetEnumerator();
          {
            while (enumer.MoveNext())
            {
              Line2 line = enumer.Current;
              int ix1 = convexHull.Points.Add(line.p1);
            }
          }
          convexHull.Closed = true;
          return convexHull;
        }
      }

      

      Line2List measureLines = new Line2List();
      
      Vector2 pntStart = new Vector2(viewMan.WCtoViewManC(this.p1));
      Vector2 pntEnd = new Vector2(viewMan.WCtoViewManC(this.p2));

      // When p1 and p2 meet in the view, no line is added and the hull is built from an empty
      // list.
      if (!pntStart.NearEqual(pntEnd))
      {
        Vector2 points = pntEnd.SubtractNormalized(pntStart);
        
        Vector2 pControl1 = pntStart.AddedToPoint(this.distance, points.Perpendiculared());
        Vector2 pControl2 = pntEnd.AddedToPoint(this.distance, points.Perpendiculared());

        if (!this.onLeftSide)
        {
          pControl1 = pntStart.AddedToPoint(this.distance, points.PerpendicularedRight());
          pControl2 = pntEnd.AddedToPoint(this.distance, points.PerpendicularedRight());
        }
        int ixLineHull1 = measureLines.Add(new Line2(pControl1.x, pControl1.y, pControl2.x, pControl2.y));
      }

      Poly2 convHull;

      try
      {
        convHull = Poly2.ConvexHull(measureLines);
      }
      catch (Exception err)
      {
        // If the convex hull cannot be built, the bounding box of the same lines is used.
        Logging.Log(this, "Convex Hull could not be created in BMeasure.cs:6361", err.ToString(), LoggingType.Error);
        convHull = new Poly2(measureLines.GetBBox());
      }

      return convHull;
    }

    /// <summary>
    /// Reacts to notifications from referenced objects, with view updates batched. A deletion
    /// notice itself is ignored; removals are handled through ObjectDocRemoved and
    /// ObjectUndoRemoved.
    /// </summary>
    protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
    {
      base.OnBaseObjectNotification(eventArgs);
      
      if (eventArgs.Description == BaseObjectEventDescription.ObjectDeleted)
        return;

      bool enableViewMans = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
      try
      {
        switch (eventArgs.Description)
        {
          case BaseObjectEventDescription.ObjectChanged:
          case BaseObjectEventDescription.ObjectFinalizedUpdate:
          case BaseObjectEventDescription.ObjectFinalizedTransform:
            {
              // Only a change to an anchor or to the sole reference rebuilds the measure, and only
              // while it sits on a foil.
              if (this.OnBaseObjectModified(eventArgs.Sender ))
              {
                if (this.Foil != null)
                {
                  this.Document.ViewManRemove(this, false);
                  this.RemoveLines(Document.UndoMode.None);

                  this.RecreateMeasure();

                  this.InsertLines(Document.UndoMode.None);
                  this.Document.ViewManInsert(this, false);
                }
              }
              break;
            }
          case BaseObjectEventDescription.ObjectUndoChanged:
            {
              // An undo step that swaps the sender for a replacement object retargets both the
              // reference and any anchor that pointed at the sender.
              BaseObject repl = eventArgs.Data as BaseObject;
              if (repl != null)
              {
                this.ExChangeReference(eventArgs.Sender, repl);
                if (this.anchorObject1 != null && this.anchorObject1.Obj == eventArgs.Sender)
                {
                  this.anchorObject1.Obj = repl;
                }
                if (this.anchorObject2 != null && this.anchorObject2.Obj == eventArgs.Sender)
                {
                  this.anchorObject2.Obj = repl;
                }
              }
              break;
            }
          case BaseObjectEventDescription.ObjectUndoInserted:
            {
              // When a relevant object returns through undo, the lines are built and the measure
              // itself is inserted onto that object's foil. Otherwise only the lines are rebuilt.
              if (this.OnBaseObjectModified(eventArgs.Sender))
              {
                this.CreateLines();
                this.Document.Insert(this, eventArgs.Sender.Foil, Document.UndoMode.None);
              }
              else
              {
                if (this.Foil != null)
                {
                  this.Document.ViewManRemove(this, false);
                  this.RemoveLines(Document.UndoMode.None);
                  this.CreateLines();
                  this.InsertLines(Document.UndoMode.None);
                  this.Document.ViewManInsert(this, false);
                }
              }
              break;
            }
          case BaseObjectEventDescription.ObjectDocRemoved:
          case BaseObjectEventDescription.ObjectUndoRemoved:
            {
              // Losing an anchor or the sole reference removes the measure. Losing any other
              // referenced object only rebuilds the lines, so its split points disappear.
              if (this.OnBaseObjectModified(eventArgs.Sender))
              {
                this.Document.Remove(this, Document.UndoMode.None);
              }
              else
              {
                if (this.Foil != null)
                {
                  this.Document.ViewManRemove(this, false);
                  this.RemoveLines(Document.UndoMode.None);
                  this.CreateLines();
                  this.InsertLines(Document.UndoMode.None);
                  this.Document.ViewManInsert(this, false);
                }
              }
              break;
            }
          case BaseObjectEventDescription.ObjectUndoMaterialDropped:
          case BaseObjectEventDescription.ObjectReferenceDetached:
          case BaseObjectEventDescription.ObjectReferenceReAttached:
          case BaseObjectEventDescription.ObjectAutoUpdated:
            break;
        }// switch
      }
      finally
      {        
        if (enableViewMans)
          this.Document.EnableAllViewMans(true);
      }
    }

    /// <summary>
    /// Generates a clone into undo/redo stack.
    /// </summary>
    /// <returns></returns>
    public override object CloneUndo()
    {
      // Unlike Clone, the undo copy is returned without a new guid.
      return new BMeasure(this);
    }

    public override string GetTypeName(TypeNameCase nameCase)
    {
      switch (nameCase)
      {
        case TypeNameCase.Singular: return ResourceHelper.GetString("typeTitleMeasurement");
        case TypeNameCase.Plural: return ResourceHelper.GetString("typeFriendlyName");
        case TypeNameCase.Genitive: return ResourceHelper.GetString("typeTitle");
        default: return base.GetTypeName(nameCase);
      }
    }

    /// <summary>
    /// Sets the dialog title, adds the pages and chooses OnSelChangedApply handling. Returns null
    /// when no dialog is given.
    /// </summary>
    public override IList PreparePageDialog(CyDialogPageArgs args)
    {
      if (args.PageDialog != null)
      {
        args.PageDialog.Text = ResourceHelper.GetString("strInspectorText");
        IList newPages = AddDialogPages(args);
        args.PageDialog.DataEventHandling = PageEventHandlingType.OnSelChangedApply;
        return newPages;
      }
      return null;
    }

    /// <summary>
    /// After loading, turns the stored guid and index pairs back into anchors. A negative index or
    /// a guid the document cannot find leaves that anchor null.
    /// </summary>
    public override void OnReconstructReferences()
    {
      base.OnReconstructReferences();

      if (this.anchorObject1Guid != Guid.Empty)
      {
        if (this.anchorObject1Index >= 0)
        {
          BaseObject obj = this.objectDocument.FindBaseObjectByGuid(this.anchorObject1Guid) as BaseObject;
          if (obj != null)
          {
            this.anchorObject1 = new BaseObjectAnchorPointIndex(obj, this.anchorObject1Index);
          }
        }
      }

      if (this.anchorObject2Guid != Guid.Empty)
      {
        if (this.anchorObject2Index >= 0)
        {
          BaseObject obj = this.objectDocument.FindBaseObjectByGuid(this.anchorObject2Guid) as BaseObject;
          if (obj != null)
          {
            this.anchorObject2 = new BaseObjectAnchorPointIndex(obj, this.anchorObject2Index);
          }
        }
      }

      // case for old releases, before anchorPoints index were implemented.
      // search anchorPoints at first time.
      if (this.anchorObject1 == null && this.anchorObject2 == null)
      {
        this.OnBaseObjectsModified(); 
      }

      // The serialization constructor does not subscribe, so change tracking starts here.
      Document.ChangedObjects += new ChangeObjectsEventHandler(OnBaseObjectsModified);
    }

    public override void OnDeserializationFinished()
    {
      base.OnDeserializationFinished();

      if (this.points != null)
      {
        if (this.points.Count > 1)
        {
          // Removes any point that nearly equals an earlier one, scanning from the end. For
          // example, [A, B, A', C] with A' near A becomes [A, B, C].
          for (int i = this.points.Count - 1; i > 0; i--)
          {
            for (int j = 0; j < i; j++)
            {
              if (this.points[j].NearEqual(this.points[i]))
              {
                this.points.RemoveAt(i);
                break;
              }
            }
          }
          // Also removes point i (from i = 2 up) when it lies on the segment from the first point
          // to point i-1. For example, [(0,0), (2,0), (1,0)] drops (1,0).
          for (int i = this.points.Count - 1; i > 1; i--)
          {
            if (new Line3(this.points[0], this.points[i - 1]).OnLineSegment(this.points[i]))
            {
              this.points.RemoveAt(i);
            }
          }
        }
      }

      // When p1 and p2 coincide but points exist, the endpoints are taken from the first and last
      // point again.
      if (this.p1.NearEqual(this.p2) && this.points != null)
      {
        if (this.points.Count > 0)
        {
          this.p1 = (Vector3)this.points[0].Clone();
          this.p2 = (Vector3)this.points[this.points.Count - 1].Clone();
          bool p1Eqp2 = p1.NearEqual(p2);
        }
      }
    }

    /// <summary>
    /// Lines follow the measure into the document and out of it.
    /// </summary>
    public override void FinalizeInsert(bool sendEvents)
    {
      base.FinalizeInsert(sendEvents);
      this.InsertLines(Document.UndoMode.None);
    }

    public override void FinalizeRemove(bool sendEvents, BFoil foil)
    {
      base.FinalizeRemove(sendEvents,foil);
      this.RemoveLines(Document.UndoMode.None);
    }

    #endregion

    #region ISerializable Members
    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      // Version 2 is always written, so the reader takes the points branch.
      this.ObjectVersion = 2;
      base.GetObjectData(info, context);
      info.AddValue("type", this.type);
      info.AddValue("linesBounded", this.linesBounded);
      info.AddValue("p1", this.p1);
      info.AddValue("p2", this.p2);
      info.AddValue("distance", this.distance);
      info.AddValue("onLeftSide", this.onLeftSide);
      // A missing anchor is written as Guid.Empty with index -1. OnReconstructReferences requires
      // an index of 0 or more, so it skips such entries.
      if ( this.anchorObject1 != null)
      {
        info.AddValue("anchorObject1Guid", this.anchorObject1.Obj.ObjectGuid);
        info.AddValue("anchorObject1Index", this.anchorObject1.Index);
      }
      else
      {
        info.AddValue("anchorObject1Guid", Guid.Empty);
        info.AddValue("anchorObject1Index", -1);
      }
      if (this.anchorObject2 != null)
      {
        info.AddValue("anchorObject2Guid", this.anchorObject2.Obj.ObjectGuid);
        info.AddValue("anchorObject2Index", this.anchorObject2.Index);
      }
      else
      {
        info.AddValue("anchorObject2Guid", Guid.Empty);
        info.AddValue("anchorObject2Index", -1);
      }

      Vector3List pnts = null;
      // Points are stored only for the N-point types. Other types store null.
      if (this.type == MeasureType.MultiNPoints || this.type == MeasureType.CumulativeNPoints)
      {
        pnts = this.points;
      }

      info.AddValue("points", pnts);
    }
    #endregion

    #region ICustomTaskProvider Members

    /// <summary>
    /// Offers the convert-to-single task only for MultiAuto and MultiNPoints and returns whether
    /// one was added. A null list throws.
    /// </summary>
    public virtual bool AddCustomTasks(CustomTaskList customTasks)
    {
      if (customTasks == null)
        throw new BaseArgumentNullException("customTasks");

      if (this.Type != MeasureType.MultiAuto && this.Type != MeasureType.MultiNPoints) return false;

      string command = ResourceHelper.GetString("strCvtToSingleMeas");
      int ixMenuItem = customTasks.Add(new CustomTask(command, new EventHandler(OnConvertToSingleMeasurements), Shortcut.None));

      return true;
    }

    #endregion

    #region Properties

    /// <summary>
    /// The type of the measurement
    /// </summary>
    public MeasureType Type
    {
      get { return this.type; }
    }

    /// <summary>
    /// Contains all lines which are added to the measurement graphical representation
    /// </summary>
    public MeasureLineList Lines
    {
      get{ return this.lines; }
    }

    /// <summary>
    /// Contains the points which are added to the measurement.
    /// </summary>
    public Vector3List Points
    {
      get { return this.points; }
    }

    /// <summary>
    /// Determines if the measurement line should be bounded
    /// </summary>
    public bool LinesBounded
    {
      get { return this.linesBounded; }
      set { this.linesBounded = value; }
    }
  
    /// <summary>
    /// Measurement properties according to the text capabilities
    /// </summary>
    [ AssignableProperty(typeof(ResourceHelper), "strCommonProps", AssignablePropertyType.PropGroup)] 
    public MeasureProperties Props
    {
      // Finds the MeasureProperties object the constructors registered in objectProps.
      get
      {
        return this.objectProps.GetTypedObject(typeof(MeasureProperties)) as MeasureProperties;
      }
    }

    public double Distance
    {
      get { return distance; }
    }

    public bool OnLeftSide
    {
      get { return onLeftSide; }
    }

    public Vector3 P1 { get { return p1; } }

    public Vector3 P2 { get { return p2; } }

    #endregion

    #region Private Members
  
    private bool IsHeightMeasure
    {
      get
      {
        return this.type == MeasureType.Height1 || this.type == MeasureType.Height2;
      }
    }

    /// <summary>
    /// Replaces this measure with one Single measure per line, using the same offset, side and
    /// view-specific flag and a new copy of the properties, all inside one undo entry.
    /// View-specific pieces go exclusively into the view map of a BView2D foil; others go onto this
    /// foil.
    /// </summary>
    private void OnConvertToSingleMeasurements(object sender, EventArgs e)
    {
      if (this.Type != MeasureType.MultiAuto && this.Type != MeasureType.MultiNPoints) return;

      if (this.Document == null || this.Lines == null) return;

      string command = ResourceHelper.GetString("strCvtToSingleMeas");
      this.Document.DocUndoManager.OpenEntry(UndoManager.UndoType.Inserted, command);

      ViewMap2D viewMap = null;
      if (this.IsViewSpecific == true)
      {
        if (this.Foil != null)
        {
          BView2D view = this.Foil as BView2D;
          if (view != null)
          {
            if (view.View != null)
            {
              viewMap = view.View.ViewMap as ViewMap2D;
            }
          }
        }
      }
        
      int insertedCount = 0;
      IMeasureLineEnumerator enumMeasurement = this.Lines.GetEnumerator();
      {
        while (enumMeasurement.MoveNext())
        {
          BMeasureLine current = enumMeasurement.Current;
          BMeasure newMeasurement = null;
          bool inserted = false;
          try
          {
            if (current == null) continue;
            Vector3 p1 = new Vector3(current.P1);
            Vector3 p2 = new Vector3(current.P2);
            newMeasurement = new BMeasure(Document, this.IsViewSpecific, p1, p2, this.Distance, this.OnLeftSide, MeasureType.Single, new MeasureProperties(this.Props));
            if (newMeasurement.IsViewSpecific == true)
            {
              if (viewMap != null)
              {
                Document.InsertExclusively(newMeasurement, viewMap, Document.UndoMode.CreateItem);
                inserted = true;
              }
            }
            else
            {
              this.Document.Insert(newMeasurement, this.Foil, Document.UndoMode.CreateItem);
              inserted = true;
            }
          }
          catch (Exception ex)
          {
            // A failure is logged and the loop continues with the next line. A piece that was
            // built but never inserted is disposed below.
            Logging.Log(this, "Error on splitting measurement lines into different ones. Maybe an object in the view is locked", ex.Message, LoggingType.Error);
          }
          if (inserted)
            insertedCount++;
          else if (newMeasurement != null)
            newMeasurement.Dispose();
        }
      }
    
      Document.DocUndoManager.CloseEntry();
      // The original is removed only if at least one replacement was inserted, so a complete
      // failure leaves it in place.
      if (insertedCount > 0)
        Document.Remove(this);
    }

    #endregion
  }
}
