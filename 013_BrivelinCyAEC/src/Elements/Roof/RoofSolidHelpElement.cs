/*
 * Records one roof solid together with the layer properties, distance and dormer flag it was built
 * with, and compares two such records. The constructor replaces null layer properties with a new
 * instance.
 */
using Brivelin.CyMath.Collections;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyMath.Geo2D;
using GarmeZo;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;

namespace Brivelin.CyAEC.Elements.Roof
{
   public class RoofSolidHelpElement {
      public Solid theSolid;
      public GarmeZoLayerProperties layerProps;
      public double distance;
      public bool withDormers;
      public object Tag;
      public eRoofSolidTyp type = eRoofSolidTyp.Nothing;

      public RoofSolidHelpElement(eRoofSolidTyp t, Solid s, GarmeZoLayerProperties p, double d, bool withDor) {
         this.type = t;
         this.theSolid = s;
         this.layerProps = p;
         if (this.layerProps == null) {
            this.layerProps = new GarmeZoLayerProperties();
         }
         this.distance = d;
         this.withDormers = withDor;
      }

      /// <summary>
      /// Returns true when either record is null, or when the two differ in type, in distance by
      /// more than 0.0001 (1.0 and 1.00005 count as equal), in the dormer flag, or in the
      /// wall-distance or cladding-layer settings. The last two settings are compared only when
      /// test2 has layer properties.
      /// </summary>
      public static bool TestCreate(RoofSolidHelpElement test1, RoofSolidHelpElement test2) {
         if (test1 == null || test2 == null) {
            return true;
         }
         if (test1.type != test2.type) {
            return true;
         }
         if (!Brivelin.CyMath.Util.NearEqual(test1.distance, test2.distance, 0.0001)) {
            return true;
         }
         if (test1.withDormers != test2.withDormers) {
            return true;
         }
         if (test2.layerProps != null) {
            if (test1.layerProps.withWallDistances != test2.layerProps.withWallDistances) {
               return true;
            }
            if (test1.layerProps.claddingLayer != test2.layerProps.claddingLayer) {
               return true;
            }
         }
         return false;
      }
   }



}
