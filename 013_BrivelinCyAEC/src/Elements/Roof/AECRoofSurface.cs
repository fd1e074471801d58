/*
 * Defines an abstract serializable roof-surface element whose surface and parent-section accessors
 * return null unless a subclass overrides them. It also provides a static helper that builds a
 * copy of a surface with every outline, hole and rung point mapped through a matrix. Each copied
 * edge links back to its source edge. Tags, rung indices and the crease setting are copied across.
 * An exception during copying is logged and yields null.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;
using Brivelin.CyMath.Geo3D;
using GarmeZo;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex.Public;


namespace Brivelin.CyAEC.Elements.Roof
{
	[Serializable()]
	public abstract class AECRoofSurface : AECElement, ISerializable
	{
		public AECRoofSurface(Document doc)
			: base(doc)
		{
		}
		public AECRoofSurface(AECRoofSurface src)
			: base(src)
		{
		}
		public AECRoofSurface(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		/// <summary>
		/// The base version returns null and ignores assignments, so callers must expect null
		/// unless a subclass overrides it.
		/// </summary>
		public virtual GarmeZoSurface RoofSurface
		{
			get
			{
				return null;
			}
			set
			{}
		}

		/// <summary>
		/// 所属の屋根データへの参照
		/// </summary>
		public virtual RoofSection ParentRoofSectionData
		{
			get
			{return null;}
		}

        /// <summary>
        /// Returns null for a null source. Each new edge gets fresh info owned by the new surface,
        /// with TypeID and IsActive copied and CrossReference set to the source edge.
        /// </summary>
        public static GarmeZoSurface SurfacePolyCloneFrom( GarmeZoSurface source, Matrix34 matrixInv)
        {
            try
            {
                if (source == null)
                {
                    return null;
                }
                GarmeZoSurface surface = new GarmeZoSurface();
                foreach (GarmeZoEdge edge in source.Points)
                {
                    // Outline edges read Info without a null check, so an edge lacking Info
                    // throws, and the catch below returns null.
                    Vector3 point = matrixInv.MultPoint(new Vector3((Vector3)edge));
                    GarmeZoEdgeInfo info = new GarmeZoEdgeInfo(surface);
                    info.TypeID = edge.Info.TypeID;
                    info.IsActive = edge.Info.IsActive;
                    info.CrossReference = edge;
                    surface.Add(new GarmeZoEdge(point.x, point.y, point.z, info));
                }
                if (source.Holes != null)
                {	// 穴
                    foreach (GarmeZoSurface surface2 in source.Holes)
                    {
                        GarmeZoSurface surface3 = new GarmeZoSurface();
                        foreach (GarmeZoEdge edge2 in surface2.Points)
                        {
                            Vector3 vector2 = matrixInv.MultPoint(new Vector3((Vector3)edge2));
                            GarmeZoEdgeInfo info2 = new GarmeZoEdgeInfo(surface3);
                            // Only hole edges tolerate missing Info; the new info then keeps its
                            // default TypeID and IsActive.
                            if (edge2.Info != null)
                            {
                                info2.TypeID = edge2.Info.TypeID;
                                info2.IsActive = edge2.Info.IsActive;
                            }
                            info2.CrossReference = edge2;
                            surface3.Add(new GarmeZoEdge(vector2.x, vector2.y, vector2.z, info2));
                        }
                        surface3.Tag = surface2.Tag;
                        surface.AddHole(surface3);
                    }
                }
                if (source.Rungs != null)
                {	// 桟
                    foreach (GarmeZoSurface surface4 in source.Rungs)
                    {
                        GarmeZoSurface surface5 = new GarmeZoSurface();
                        foreach (GarmeZoEdge edge3 in surface4.Points)
                        {
                            Vector3 vector3 = matrixInv.MultPoint(new Vector3((Vector3)edge3));
                            GarmeZoEdgeInfo info3 = new GarmeZoEdgeInfo(surface5);
                            info3.TypeID = edge3.Info.TypeID;
                            info3.IsActive = edge3.Info.IsActive;
                            info3.CrossReference = edge3;
                            surface5.Add(new GarmeZoEdge(vector3.x, vector3.y, vector3.z, info3));
                        }
                        surface5.RungIndex = surface4.RungIndex;
                        surface5.Tag = surface4.Tag;
                        surface.AddRung(surface5);
                    }
                }
                // Crease and Tag are set only after all geometry is copied, so a throw midway
                // gives null rather than a partial surface.
                surface.Crease = source.Crease;
                surface.Tag = source.Tag;
                return surface;
            }
            catch (Exception e)
            {
                // Only the stack trace is logged; the method then falls through to return null.
                Logging.Log(null, e.StackTrace, LoggingType.Error);
            }
            return null;
        }
    }
}
