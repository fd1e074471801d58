/*
 * Rectangle drawing tool that creates polygon superelements in a PsiTherm detail. Points are
 * snapped in view coordinates to the nearest point on outlines collected from the detail element's
 * foil, both for the live cursor and for each accepted point. When the base tool reports the input
 * complete, CreateParameters shows a property dialog on a temporary SuperElementRect and copies
 * the accepted values into the shared superProps. Only then does CreateRect build the outline,
 * create a SuperElementPoly, link it to its detail element and insert it into the document; the
 * point list is then emptied.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Collections;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools 
{
   /// <summary> 
   /// Tool to draw rectangular superelements.
   /// </summary>
   internal class ToolRectangleEx : ToolRectangle
   {
      /// <summary>
      /// Fill and superelement properties shared by the dialog, the Properties list and every
      /// element this tool creates; the constructor reuses the application's stored defaults for
      /// SuperElementRect or makes new ones.
      /// </summary>
      private Filled2DProperties filled2DProps = null;
      private SuperElementBaseProperties superProps = null;
      /// <summary>
      /// Detail element the tool works in, and the outlines from its foil that points snap to; both
      /// are filled in the constructor.
      /// </summary>
      private PsiDetailElement detailElement = null;
      private Poly2List boundPolys = new Poly2List();
      
      /// <summary> Instantiate a new ToolRectangleEx tool 
      /// with the given parameters..
      /// </summary>
      public ToolRectangleEx(Document doc, BFoil bffoil, string undotitle,int countpoint,ToolRectangle.RectType rtype) : 
         base(doc, bffoil, undotitle, null, Tool.ExclusiveMode.Off, countpoint, rtype)
      {
         restrictToWorkingPlane = false;      

         filled2DProps = (Filled2DProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperElementRect), 0, typeof(Filled2DProperties));
         if (filled2DProps == null)
         {
            filled2DProps = new Filled2DProperties(typeof(SuperElementRect), 0, Filled2DType.Solid);
         }

         superProps = (SuperElementBaseProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperElementRect), 0, typeof(SuperElementBaseProperties));
         if (superProps == null)
         {
             superProps = new SuperElementBaseProperties(typeof(SuperElementRect), 0);
         }

         // In a 2D view that prefers view-specific objects the detail element is looked up on the
         // view's own foil, otherwise on the foil passed in; IsModule then follows that detail's
         // mode.
         bool prefersViewSpecific = false;
         ViewMan2D vm = startViewMap.ViewMan as ViewMan2D;
         if (vm != null)
         {
            prefersViewSpecific = vm.PrefersViewSpecific;            
         }
         if (prefersViewSpecific)
         {
            detailElement = PsiDetailElement.Find(currentViewMap.ViewFoil);
         }
         else
         {
            detailElement = PsiDetailElement.Find(bffoil);
         }
         superProps.IsModule = (detailElement.PsiProps.Modus == ePsiThermModus.psiTherm_Module);

         // Snap outlines are gathered here, so objects added to the foil later are not snapped to
         // unless GetBoundPolygons runs again.
         GetBoundPolygons();

         CreateDefaultCursor(false);
      }
            
      /// <summary>
      /// Builds a new list on each call holding the same two property objects, so edits made
      /// through it change the values later elements are created with.
      /// </summary>
      public override BasePropertiesCollList Properties
      {
         get
         {
             BasePropertiesCollList properties = new BasePropertiesCollList();
             properties.Add( filled2DProps );
             properties.Add( superProps );            
             return properties;
         }
      }      
      
      internal  void GetBoundPolygons()
      {
           // Converts the objects on the detail element's foil into 2D polygons appended to
           // boundPolys.
           LocationHelper.ToPoly2List(boundPolys, detailElement.Foil.BaseObjectList);   
      }

      /// <summary> Replaces the cursor for the tool. This method is called from the
      /// Document's Draw method.
      /// You can override this method to perform dynamic modifications to the cursor
      /// before it is drawn.
      /// </summary>
      public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
      {
         // Snap cursor if applicable.
         try
         {
            // Only x and y of the pointer move onto the snap result; z is kept. Any exception from
            // the lookup is swallowed so the cursor is still drawn, unsnapped.
            if (CurrentPoint != null)
            {
               Vector2 snapPoint = LocationHelper.GetClosetPointByMultiplePoly2List_InViewMapC(startViewMap, detailElement, boundPolys, CurrentPoint);
               if (snapPoint != null)
               {
                  CurrentPoint.x = snapPoint.x;
                  CurrentPoint.y = snapPoint.y;
               }
            }
         }
         catch
         {
            ;
         }

         base.ModifyCursorOnReplace(viewMap);
      }
      
      
      /// <summary>
      /// Snaps each incoming point like the cursor, then forwards it. EVENT_AS_HANDLED from the
      /// base means the input is complete: if the dialog is cancelled or fails, the points are kept
      /// and the handled result returned. Otherwise the element is created and the point list and
      /// Count reset whatever CreateRect returns, so the next click starts a new rectangle; that
      /// path and every ordinary point return EVENT_NOT_HANDLED.
      /// </summary>
      protected override Tool.Result TransferPoint(Vector3 point)
      {
         // Snap cursor if applicable.
         Vector2 snapPoint = LocationHelper.GetClosetPointByMultiplePoly2List_InViewMapC(startViewMap, detailElement, boundPolys, point);
         if (snapPoint != null)
         {
             point.x = snapPoint.x;
             point.y = snapPoint.y;
         }
        
        Tool.Result result = base.TransferPoint( point );
        if( result == Tool.Result.EVENT_AS_HANDLED )
        {
            bool success = CreateParameters();
            if( success == false )
                return( Tool.Result.EVENT_AS_HANDLED );

            CreateRect();
            Points.Clear();
            Count = 0;
        }
         
        return( Tool.Result.EVENT_NOT_HANDLED );
      }

      private bool CreateParameters()
      {
          // Unit-square corners are the fallback when the view is not 2D or the type is not Rect,
          // e.g. for Square; the dialog element then uses the unit square.
          Vector3 p0 = new Vector3(0,0,0);
          Vector3 p1 = new Vector3(1,0,0);
          Vector3 p2 = new Vector3(1,1,0);
          Vector3 p3 = new Vector3(0,1,0);

          ViewMan2D vm = currentViewMap.ViewMan as ViewMan2D;
          if (vm != null && Type == RectType.Rect)
          {
              // The two clicks are opposite corners in view coordinates, and the other two corners
              // share one coordinate with each. Clicks at (0,0) and (4,3) give p0 to p3 = (0,0),
              // (0,3), (4,3), (4,0), mapped back to world coordinates.
              Vector2 corner1 = new Vector2(vm.WCtoViewManC(this.Points[0]));
              Vector2 corner4 = new Vector2(vm.WCtoViewManC(this.Points[1]));
              Vector2 corner2 = new Vector2(corner1.x, corner4.y);
              Vector2 corner3 = new Vector2(corner4.x, corner1.y);
              p0 = vm.ViewManCtoWC(new Vector3 (corner1));
              p1 = vm.ViewManCtoWC(new Vector3 (corner2));
              p2 = vm.ViewManCtoWC(new Vector3 (corner4));
              p3 = vm.ViewManCtoWC(new Vector3 (corner3));
          }

          // The temporary element exists only to edit properties: its bound polygons are replaced
          // by its own 2D outline, and only OK copies its SuperProps into superProps and returns
          // true.
          SuperElementRect element4108 = CreateNewSuperElementRect(true, p0, p1, p2, p3, true);
          if (element4108 == null)
          {
              return false;
          }
          element4108.SuperProps.IsWindow4108 = false;
          element4108.SuperProps.IsHole = false;
          element4108.BoundPolys.Clear();
          int index = element4108.BoundPolys.Add(new Poly2Ex(element4108.GetPoly2D()));

          if (element4108.ShowDialog() == DialogResult.OK)
          {
              superProps.CopyValuesFrom(element4108.SuperProps);
          }

          else
          {
              return false;
          }

          return true;
      }
      
       protected virtual SuperElementRect CreateNewSuperElementRect(bool createInputs,Vector3 p0,Vector3 p1,Vector3 p2,Vector3 p3,bool handleExceptions)
       {
           // distance is the p0-p1 side and diagonal the p0-p3 side for the corner order above;
           // either near zero rejects the shape, e.g. clicks (0,0) and (4,0) make p1 equal p0. The
           // message box appears only when handleExceptions is true; null is returned either way.
           double distance = p0.GetDistanceTo(p1);
           double diagonal = p0.GetDistanceTo(p3);
           if (Brivelin.CyMath.Util.NearZero(distance) || Brivelin.CyMath.Util.NearZero(diagonal))
           {
               if (handleExceptions == true)
               {
                   MessageBox.Show(null, ResourceHelper.GetString("MsgCurveZeroLength"), ResourceHelper.GetString("TitleRectangle"), MessageBoxButtons.OK, MessageBoxIcon.Error);
               }
               return null;
           }
           return new SuperElementRect(document, createInputs, p0, p1, p2, p3, filled2DProps, superProps);
       }

       /// <summary>
       /// Create a new polygonal superelement and check lengths
       /// </summary>
       protected virtual SuperElementPoly CreateNewSuperElementPoly(bool createInputs,
           Vector3 p0, Vector3 p1, Vector3 p2, Vector3 p3, bool handleExceptions)
       {
           double distance = p0.GetDistanceTo(p1);
           double diagonal = p0.GetDistanceTo(p3);
           if (Brivelin.CyMath.Util.NearZero(distance) || Brivelin.CyMath.Util.NearZero(diagonal))
           {
               if (handleExceptions == true)
               {
                   MessageBox.Show(null, ResourceHelper.GetString("MsgCurveZeroLength"), 
                       ResourceHelper.GetString("TitleRectangle"), MessageBoxButtons.OK, MessageBoxIcon.Error);
               }
               return null;
           }

           // The outline holds copies of the four corners in the order given.
           Poly3 outline = new Poly3();
           outline.Points.Add(new Vector3(p0));
           int addsecond = outline.Points.Add(new Vector3(p1));
           int addthird = outline.Points.Add(new Vector3(p2));
           int addfourth = outline.Points.Add(new Vector3(p3));
           // Transfer FillProperties to new SuperelementPoly
           try
           {
                   // The chosen material's fill style is copied into the shared filled2DProps
                   // before the element is built; any exception here is ignored and creation goes
                   // on.
                   this.filled2DProps.FillProps.CopyValuesFrom(superProps.Material.FillStyle);
           }
           catch { }

           return new SuperElementPoly(document, createInputs, outline, filled2DProps, superProps);
       }

      private bool CreateRect()
      {        
         Brivelin.CyCore.ViewMan2D vm2D;

         try
         {
            // Only 2D views are handled; other views return false. The SuperElementPoly type is
            // made visible in this view so the new element shows.
            vm2D = currentViewMap.ViewMan as Brivelin.CyCore.ViewMan2D;
            if (vm2D == null)
            {
               return (false);
            }
            bool prefersViewSpecific = vm2D.PrefersViewSpecific;
         
            vm2D.ViewVisibilities.SetBaseObjectTypeVisible(typeof(SuperElementPoly));
         
            RectType type = this.Type;
            switch (type)
            {
            case Brivelin.CyCore.Tools.ToolRectangle.RectType.Rect: // Create the superelement
               {
                  // Same corner construction as in CreateParameters, so the element matches the
                  // outline shown in the dialog.
                  Vector2 corner1 = new Vector2(vm2D.WCtoViewManC(this.Points[0]));
                  Vector2 corner4 = new Vector2(vm2D.WCtoViewManC(this.Points[1]));
                  Vector2 corner2 = new Vector2(corner1.x, corner4.y);
                  Vector2 corner3 = new Vector2(corner4.x, corner1.y);
            
                  Vector3 p0 = vm2D.ViewManCtoWC(new Vector3 (corner1));
                  Vector3 p1 = vm2D.ViewManCtoWC(new Vector3 (corner2));
                  Vector3 p2 = vm2D.ViewManCtoWC(new Vector3 (corner4));
                  Vector3 p3 = vm2D.ViewManCtoWC(new Vector3 (corner3));
                  
                  // prefersViewSpecific is passed as createInputs. The element's IsViewSpecific
                  // then decides both where its detail element is found and how it is inserted:
                  // exclusively into the start view, or into the tool's foil, with undoText as the
                  // undo entry.
                  SuperElementPoly elementPoly =  this.CreateNewSuperElementPoly(prefersViewSpecific, p0, p1, p2, p3, true);
                  if (elementPoly == null)
                  {
                     return( false) ;
                  }

                  if (elementPoly.IsViewSpecific)
                  {
                     elementPoly.ParentObj = PsiDetailElement.Find(currentViewMap.ViewFoil);
                  }
                  else
                  {
                     elementPoly.ParentObj = PsiDetailElement.Find(elementPoly.Foil);
                  }
                  elementPoly.ParentObj.AddReferenceToSuperelement(elementPoly);

                  if (elementPoly.IsViewSpecific)
                  {
                     document.InsertExclusively(elementPoly, startViewMap, undoText);
                  }
                  else
                  {
                     document.Insert(elementPoly, foil, undoText);
                  }

                  return( true);
               }                           
            case Brivelin.CyCore.Tools.ToolRectangle.RectType.Square: 
               {                            
                  // Square uses three points: p is the foot of the perpendicular from Points[2]
                  // onto the line Points[0]-Points[1], and corner1 the offset from that foot to
                  // Points[2]. With (0,0), (4,0), (1,3) the offset is (0,3) and the corners are
                  // (0,0), (4,0), (4,3), (0,3), so the second side comes from the third point's
                  // distance.
                  Vector3 p = new Line3(this.Points[0], this.Points[1]).PerpendicularPoint(this.Points[2]);
                  Vector3 corner1 = this.Points[2] - p;
                  Vector3 corner2 = this.Points[1] + corner1;
                  Vector3 corner3 = this.Points[0] + corner1;
                  SuperElementPoly elementPoly = this.CreateNewSuperElementPoly(prefersViewSpecific, this.Points[0], this.Points[1], corner2, corner3, true);
                  if (elementPoly == null)
                  {
                     return( false) ;
                  }
                  if (elementPoly.IsViewSpecific)
                  {
                     elementPoly.ParentObj = PsiDetailElement.Find(currentViewMap.ViewFoil);
                  }
                  else
                  {
                     elementPoly.ParentObj = PsiDetailElement.Find(elementPoly.Foil);
                  }
                  elementPoly.ParentObj.AddReferenceToSuperelement(elementPoly);
                  if (elementPoly.IsViewSpecific)
                  {
                     document.InsertExclusively( elementPoly, startViewMap, undoText );
                  }
                  else
                  {
                     document.Insert(elementPoly, foil, undoText);
                  }
                  return( true);
                                 
               }
         
            // Any other rectangle type creates nothing.
            default:
               return( false);
            }            
         }
         catch( Exception e )
         {
            // Exceptions are logged as warnings with their stack trace and reported as false.
            Logging.Log( this, e.StackTrace, LoggingType.WARNING );
            return (false);
         }
   
      }
   }
}
