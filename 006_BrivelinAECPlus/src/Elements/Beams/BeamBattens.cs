/*
 * Builds the battens of one roof area as solids and needs a parent roof crease to do so. It stops
 * without solids when battens are disabled or the crease is a verge. Otherwise it places its
 * transformation at the crease's global matrix, raised when there is a double roof, and derives
 * batten axes from the batten profile list. Axes are clipped against the crease's local surfaces,
 * or the double roof's. The first batten is swept along the eaves with its profile and the regular
 * battens become boxes. Around openings found as roof-dragg children, extra battens are laid
 * downward from the first, and profile sweeps follow surface edges that line up with opening
 * edges. Errors are logged, and any solids already added remain.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.GeoTools;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using GarmeZo;

namespace Brivelin.AECPlus.Elements.Beams
{
  [Serializable]
  public class BeamBattens : AECRoofPartialElement
  {
    #region CTORS
    /// <summary>
    /// Registers the properties in the element's property set, then prepares their visual materials
    /// and pushes the material into the visualization materials.
    /// </summary>
    public BeamBattens(Document doc, BaseNcBeamProperties properties)
      : base(doc)
    {
      int idx;

      idx = this.objectProps.Add(properties);
      properties.Materials.CloneOrInstantiateVisuMaterials();
      properties.Material.UpdateVisuMaterials(visualizationMaterials);
    }

    public BeamBattens(BeamBattens src)
      : base(src) {}

    public BeamBattens(SerializationInfo info, StreamingContext context) : base(info, context) {}

    #endregion

    #region STUFF

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
    }


    /// <summary>
    /// The clone gets a new GUID; CloneUndo keeps whatever identity the copy constructor gives it.
    /// </summary>
    public override object Clone()
    {
      BeamBattens clone;

      clone = new BeamBattens(this);
      clone.objectGuid = Guid.NewGuid();

      return clone;
    }


    public override object CloneUndo()
    {
      return new BeamBattens(this);
    }


    public override string GetTypeName(TypeNameCase nameCase)
    {
      switch (nameCase)
      {
        case TypeNameCase.LowerCase: return ResourceHelper.GetString("unterkonstruktion");
        case TypeNameCase.UpperCase: return ResourceHelper.GetString("UNTERKONSTRUKTION");
      }
      return ResourceHelper.GetString("unterkonstruktion");
    }

    #endregion

    public static void CreateAndInsert(AECPlus.Tools.ToolMulti3D theTool, BeamValleyBoardProperties properties, GarmeZoEdge edge)
    {
      try
      {
        Document doc;
        BFoil foil;
        string undoText;

        doc = theTool.Document;
        foil = theTool.FoilRef;
        undoText = theTool.UndoTextRef;
      }
      catch (Exception ex)
      {
        Logging.Log(null, ex.StackTrace, LoggingType.Error);
      }
    }


    public override void ConstructSolidGeometry()
    {
      try
      {
        if (this.visualizationObject != null)
        {
          this.DisposeVisualizationObject(false);
        }

        this.ClearSolidGeometry();

        // Without a parent crease there is no roof data, so the element stays empty after the
        // clear above.
        BaseRoofCrease lond = this.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
        if (lond == null)
        {
          return;
        }
        Crease crease = lond.CreaseProperties.Data;
        Battens battens = crease.Battens;
        if (!battens.CreateBattens)
        {
          // Latten erstellen nicht aktiv
          return;
        }
        if (crease.IsVerge)
        {
          // Ortgang
          return;
        }

        Matrix34 globalMatrix;

        globalMatrix = lond.GetGlobalMatrix();
        if (crease.WithDoubleRoof)
        {
          double h;

          // With a double roof, the whole batten layer is lifted along local z by GetVertWood of
          // the double-roof height plus distance.
          h = crease.GetVertWood(crease.DoubleRoofHeight + crease.DoubleRoofDistance);
          globalMatrix *= Matrix34.Translation(0.0, 0.0, h);
        }
        this.Transformation.Matrix = new Matrix4(globalMatrix);

        Matrix34 localMatrix;
        {
          Matrix4 matrix4;

          matrix4 = this.Transformation.InverseMatrix;

          localMatrix = matrix4.GetMatrix34();
        }

        double firstLathingDistance;
        firstLathingDistance = battens.GetDistanceEavespointToSecendBatten();

        // ersten Wert suchen
        Poly2List battenProfil;
        battenProfil = new Poly2List();
        // CreateLocal fills battenProfil with one polygon per batten. Polygon 0 is the first
        // batten and the rest give the regular batten positions.
        battens.CreateLocal(battens.LathWidth, battens.LathHeight, battenProfil);

        double minx, miny;
        // The overhang is divided by the cosine of the pitch and negated, so the axes start beyond
        // the eaves. Example: overhang 0.5 with cosine 0.8 gives -0.625; adding 0.35 from
        // GetDistanceEavespointToSecendBatten and subtracting a FirstLathingDistance of 0.30 gives
        // minx -0.575.
        minx = -(crease.Overhang / Util.Cos(crease.Pitch));
        minx += firstLathingDistance - battens.FirstLathingDistance;
        miny = battens.RoofDistance;

        // create points
        RayXYZArray axisList;
        axisList = new RayXYZArray();
        // Profile 0 is the first batten; every later profile yields one regular batten axis along
        // local x, lifted by the roof distance when its box is placed.
        for (int i = 1; i < battenProfil.Count; ++i)
        {
          Vector2 vert;

          vert = battenProfil[i].Points[0];
          // The profile's first point maps to local y (shifted by minx) and z. The direction is
          // unit local x until clipping cuts each axis to the surfaces.
          axisList.Add(new RayXYZ(0, vert.x + minx, vert.y, 1, 0, 0));
        }

        Poly3List surfaces = lond.tempLocalSurfaceList;
        if (crease.WithDoubleRoof)
        {
          BaseDoubleRoofCrease dr;

          dr = lond.DoubleRoofCrease;
          if (dr != null)
          {
            surfaces = dr.tempLocalSurfaceList;
          }
        }
        // Each axis is clipped against every surface and all pieces are collected. With no
        // surfaces the axes keep their unclipped length.
        if (surfaces.Count > 0)
        {
          RayXYZArray nAxisList;
          nAxisList = new RayXYZArray();
          foreach (GarmeZoSurface surf in surfaces)
          {
            RayXYZArray clippAxisList = AxisClipping.ClippAxisList(axisList, surf);
            if (clippAxisList != null)
            {
              nAxisList.AddRange(clippAxisList);
            }
          }
          axisList = nAxisList;
        }

        // first solid
        EavesBoard eavesBoard = crease.EavesBoard;
        double firstSolidOffset = eavesBoard.Width;
        Vector2 p0 = battenProfil[0].Points[0];
        // The eaves-board width is added to y for clipping and subtracted again when the solid is
        // placed, so the first batten is clipped as if shifted but lies at its profile position.
        RayXYZ axis = new RayXYZ(0, p0.x + minx + firstSolidOffset, p0.y, 1, 0, 0);

        Poly3 profil = new Poly3();
        foreach (Vector2 vert in battenProfil[0].Points)
        {
          // The profile is laid in the local yz plane, so sweeping along the ray direction
          // extrudes it along local x.
          profil.Points.Add(new Vector3(0, vert.x, vert.y));
        }

        // clipp
        RayXYZArray clippedAxisList = new RayXYZArray();
        clippedAxisList.Add(axis);

        // The first batten and the edge battens are raised by the roof distance unless an eaves
        // board is created, in which case they sit at 0.
        double eavesBoardOffset = miny;

        if (eavesBoard.WithCreateEavesBoard)
        {
          eavesBoardOffset = 0.0;
        }

        Poly3List zuschnittListe;
        zuschnittListe = new Poly3List();
        // Each opening's 2D contour is tagged with its dragg and collected so the first batten can
        // be cut around openings.
        foreach (BaseRoofDragg rect in lond.FindChildren(typeof(BaseRoofDragg), false))
        {
          // Contour des Fensters in 2D.
          Poly2 poly2 = Brivelin.AECPlus.Elements.Roof.BaseRoofDragg.GetContourPoly(rect.DraggProps, lond, true);
          if (poly2 != null)
          {
            Poly3 poly3 = new Poly3(poly2);
            poly3.Tag = rect;
            int id = zuschnittListe.Add(poly3);
          }
        }
        if (surfaces.Count > 0)
        {
          RayXYZArray nAxisList;
          nAxisList = new RayXYZArray();
          foreach (GarmeZoSurface surf in surfaces)
          {
            RayXYZArray clippAxisList = AxisClipping.ClippAxisList(clippedAxisList, surf, zuschnittListe);
            if (clippAxisList != null)
            {
              nAxisList.AddRange(clippAxisList);
            }
          }
          clippedAxisList = nAxisList;
        }

        foreach (RayXYZ ray in clippedAxisList.Rays)
        {
          Solid solid = new Solid();
          solid.Sweep(profil, ray.Dir);
          Matrix4 m = new Matrix4(Matrix34.Translation(ray.Org.x, ray.Org.y - firstSolidOffset, ray.Org.z + eavesBoardOffset) * globalMatrix);
          solid.Transform(m);
          int idex = solids.Add(solid);
        }

        // Box size is per-ray length in x, lath height in y and lath width in z; x is overwritten
        // for every ray.
        Vector3 size = new Vector3(1.0, battens.LathHeight, battens.LathWidth);

        for (int i = 0; i < axisList.Count; ++i)
        {
          RayXYZ ray = axisList.Item(i);

          Solid solid = new Solid();

          size.x = ray.Dir.Length;

          // Axes shorter than 0.001 after clipping produce no box.
          if (size.x < 0.001)
          {
            continue;
          }

          solid.Box(size);
          // Regular battens are always lifted by the roof distance, independent of the eaves
          // board.
          Matrix4 mat = new Matrix4(Matrix34.Translation(ray.Org.x, ray.Org.y, ray.Org.z + miny) * globalMatrix);
          solid.Transform(mat);
          solids.Add(solid);
        }

        if (zuschnittListe.Count > 0)
        {
          // minDraggY ends as the lowest y of any opening's bounding box.
          double minDraggY = 1e+99;
          foreach (Poly3 poly in zuschnittListe)
          {
            BBox3 bb3 = poly.GetBBox();
            minDraggY = Util.Min(minDraggY, bb3.min.y);
          }

          double startY = axis.Org.y + battens.FirstLathingDistance - battens.LathingDistance - battens.LathHeight;
          // Example: first-batten y 0.1, FirstLathingDistance 0.3, LathingDistance 0.33 and
          // LathHeight 0.03 give startY 0.04. With minDraggY -1.0 the quotient is 3.15, so 4
          // battens are laid at 0.04, -0.29, -0.62 and -0.95. The int cast truncates toward zero,
          // so a quotient of -0.5 still gives 1.
          int lathCount = (int)((startY - minDraggY) / battens.LathingDistance) + 1;
          // If lathCount is not positive, no extra battens are laid.
          axisList = new RayXYZArray();
          if (lathCount > 0)
          {
            double y = startY;
            for (int i = 0; i < lathCount; ++i)
            {
              // These axes start at local x and z 0, unlike the profile-based axes above.
              axisList.Add(new RayXYZ(0, y, 0, 1, 0, 0));
              y -= battens.LathingDistance;
            }
          }
          if (surfaces.Count > 0)
          {
            RayXYZArray nAxisList;
            nAxisList = new RayXYZArray();
            foreach (GarmeZoSurface surf in surfaces)
            {
              RayXYZArray clippAxisList = AxisClipping.ClippAxisList(axisList, surf);
              if (clippAxisList != null)
              {
                nAxisList.AddRange(clippAxisList);
              }
            }
            axisList = nAxisList;
          }

          for (int i = 0; i < axisList.Count; ++i)
          {
            RayXYZ ray = axisList.Item(i);

            Solid solid = new Solid();

            size.x = ray.Dir.Length;

            if (size.x < 0.001)
            {
              continue;
            }

            solid.Box(size);
            Matrix4 mat = new Matrix4(Matrix34.Translation(ray.Org.x, ray.Org.y, ray.Org.z + miny) * globalMatrix);
            solid.Transform(mat);
            solids.Add(solid);
          }

          // Surface edges whose info type ID is 1 become candidate rays for battens that run along
          // opening edges.
          RayXYZArray edgeRays = new RayXYZArray();
          foreach (GarmeZoSurface surf in surfaces)
          {
            foreach (GarmeZoEdge edge in surf.GetEdgeList(false))
            {
              if (edge.Info.TypeID == 1)
              {
                edgeRays.Add(new RayXYZ(true, edge, edge.P2, edge));
              }
            }
          }

          double tolerance = 0.0001;
          double distance = 0.0;
          foreach (Poly3 poly in zuschnittListe)
          {
            for (int i = 0; i < poly.Points.Count; ++i)
            {
              // The index wraps to 0, so the closing edge from the last point back to the first is
              // tested as well.
              int next = i + 1;
              if (next >= poly.Points.Count)
              {
                next = 0;
              }
              // Only opening edges whose ends share y within the tolerance are matched against the
              // candidates.
              if (Util.Abs(poly.Points[i].y - poly.Points[next].y) < tolerance)
              {
                RayXYZ polyRay = new RayXYZ(true, poly.Points[i], poly.Points[next]);
                foreach (RayXYZ edgeRay in edgeRays.Rays)
                {
                  // Each matching candidate longer than 0.0001 gets a profile sweep along its own
                  // direction, lifted by the eaves-board offset.
                  if (edgeRay.Dir.Length > 0.0001 && RayXYZ.LineAboutLine(polyRay, edgeRay, tolerance, ref distance))
                  {
                    Solid solid = new Solid();
                    solid.Sweep(profil, edgeRay.Dir);
                    Matrix4 m = new Matrix4(Matrix34.Translation(edgeRay.Org.x, edgeRay.Org.y, edgeRay.Org.z + eavesBoardOffset) * globalMatrix);
                    solid.Transform(m);
                    solids.Add(solid);
                  }
                }
              }
            }
          }
        }
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }

    /// <summary>
    /// Top views get no 2D representation, and a null view manager is ignored.
    /// </summary>
    public override void Insert2DRep(ViewMan2D viewMan)
    {
      if (viewMan != null)
      {
        if (viewMan is ViewManTopView)
        {
          // nicht in TopView
        }
        else
        {
          base.Insert2DRep(viewMan);
        }
      }
    }

  }
}
