using System;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyNcStruct.Solids;
using Brivelin.PrilaZo;

namespace Brivelin.CyNcStruct.CAM
{
    /// <summary>
    /// Sägeschnitte an Balken: ein Schnitt ist ein Kindknoten mit Differenz-Operation, dessen Solid
    /// den weggesägten Raum füllt. Die wegfallende Seite einer Ebene ist die, auf der der Punkt
    /// liegt (bei CNC_PlaceSawValleyHipRidge die andere); liegt er in der Ebene, die Seite, in die
    /// ihre Normale zeigt.
    /// </summary>
    public class CncSaws
    {
        /// <summary>
        /// Art eines Schnitts: mit einer Ebene oder als Kerbe aus zweien.
        /// </summary>
        public enum eVCutTyp
        {
            SINGLE,
            DOUBLE
        }

        /// <summary>
        /// Wie CNC_PlaceSaw; cutType benennt die Art, die die gegebenen Ebenen schon festlegen.
        /// </summary>
        public static NcNode CNC_PlaceSaw(NcNode node, Vector3 point, PlanePN plane1, PlanePN plane2, double distance, bool addCut, eVCutTyp cutType)
        {
            return CNC_PlaceSaw(node, point, plane1, plane2, distance, addCut);
        }

        public static NcNode CNC_PlaceSaw(NcNode node, Vector3 point, PlanePN plane)
        {
            return CNC_PlaceSaw(node, point, plane, null, 0.0, false);
        }

        public static NcNode CNC_PlaceSaw(NcNode node, Vector3 point, PlanePN plane1, PlanePN plane2)
        {
            return CNC_PlaceSaw(node, point, plane1, plane2, 0.0, false);
        }

        public static NcNode CNC_PlaceSaw(NcNode node, Vector3 point, PlanePN plane1, PlanePN plane2, double distance)
        {
            return CNC_PlaceSaw(node, point, plane1, plane2, distance, false);
        }

        /// <summary>
        /// Ein Schnitt: mit zwei Ebenen fällt nur der Raum weg, der jenseits beider liegt (Kerbe,
        /// Gehrung). distance verschiebt die Ebenen zur wegfallenden Seite hin (der Balken bleibt
        /// länger), negativ in den Balken hinein.
        /// </summary>
        public static NcNode CNC_PlaceSaw(NcNode node, Vector3 point, PlanePN plane1, PlanePN plane2, double distance, bool addCut)
        {
            try
            {
                if (node == null || point == null || (plane1 == null && plane2 == null)) return null;
                Solid cut = null;
                foreach (PlanePN plane in new PlanePN[] { plane1, plane2 })
                {
                    if (plane == null) continue;
                    Solid half = HalfSpace(node, plane, point, true, distance);
                    cut = cut == null ? half : Solid.Intersection(cut, half);
                }
                return AddCut(node, cut);
            }
            catch (Exception LogE)
            {
                Logging.Log(null, LogE.StackTrace);
            }
            return null;
        }

        /// <summary>
        /// Zwei einzelne Schnitte (an Grat-, Kehl- und Firstbalken die beiden Enden bzw. Seiten):
        /// jede Ebene sägt für sich ab, was auf der dem Punkt abgewandten Seite liegt.
        /// </summary>
        public static NcNode CNC_PlaceSawValleyHipRidge(NcNode node, Vector3 point, PlanePN plane1, PlanePN plane2)
        {
            NcNode last = null;
            try
            {
                foreach (PlanePN plane in new PlanePN[] { plane1, plane2 })
                {
                    if (plane == null || node == null || point == null) continue;
                    NcNode cut = AddCut(node, HalfSpace(node, plane, point, false, 0.0));
                    if (cut != null) last = cut;
                }
            }
            catch (Exception LogE)
            {
                Logging.Log(null, LogE.StackTrace);
            }
            return last;
        }

        /// <summary>
        /// Freier Schnitt eines Elements (Stab oder Platte) mit einer oder zwei Ebenen wie
        /// CNC_PlaceSaw; mit changeSide fällt die andere Seite der Ebenen weg.
        /// </summary>
        public static NcNode CNC_PlaceFreeCutOnPlanes(NcNode node, Vector3 point, PlanePN plane1, PlanePN plane2, bool changeSide, double distance)
        {
            try
            {
                if (node == null || point == null || (plane1 == null && plane2 == null)) return null;
                Solid cut = null;
                foreach (PlanePN plane in new PlanePN[] { plane1, plane2 })
                {
                    if (plane == null) continue;
                    Solid half = HalfSpace(node, plane, point, !changeSide, distance);
                    cut = cut == null ? half : Solid.Intersection(cut, half);
                }
                return AddCut(node, cut);
            }
            catch (Exception LogE)
            {
                Logging.Log(null, LogE.StackTrace);
            }
            return null;
        }

        /// <returns>Ein großer Quader auf der wegfallenden Seite der Ebene, in Koordinaten des Knotens.</returns>
        private static Solid HalfSpace(NcNode node, PlanePN plane, Vector3 point, bool pointSide, double distance)
        {
            Vector3 n = Vector3.Normalize(plane.Normal);
            double side = Vector3.DotProduct(point - plane.Point, n);
            if (Math.Abs(side) > 1e-6 && (side > 0) != pointSide) n = n * -1.0;

            // Größe und Mitte: der Balkenquader, sonst der Punkt.
            double l, w, h;
            Matrix34 box;
            Vector3 centre = point;
            double size = 10.0;
            if (node.GetBeamBox(true, out l, out w, out h, out box))
            {
                centre = box.Origin;
                size = 2.0 * (l + w + h) + 1.0;
            }
            Vector3 org = plane.Point + n * distance;
            org = centre - n * Vector3.DotProduct(centre - org, n);

            Vector3 u = Vector3.CrossProduct(n, Math.Abs(n.z) < 0.9 ? new Vector3(0, 0, 1) : new Vector3(1, 0, 0));
            u = Vector3.Normalize(u);
            Vector3 v = Vector3.CrossProduct(n, u);
            Matrix34 frame = new Matrix34();
            for (int i = 0; i < 3; i++)
            {
                frame[i] = u[i]; frame[3 + i] = v[i]; frame[6 + i] = n[i]; frame[9 + i] = org[i];
            }
            Matrix34 toNode = Matrix34.Invert(node.ComputeGlobalMatrix());
            Solid sol = new Solid();
            sol.Box(new Vector3(2.0 * size, 2.0 * size, size), node.MaterialID, node.MaterialID, node.MaterialID);
            sol.Transform(new Matrix4(Matrix34.Translation(-size, -size, 0.0) * frame * toNode));
            return sol;
        }

        /// <summary>Grundlage der Sägeschnitte (006's Nutschnitt): der Ort locPt.</summary>
        public class ParaBaseSaw : CncBasePara
        {
            /// <summary>Seite des Schnitts: 1 am Anfang des Balkens, sonst am Ende.</summary>
            public int RL;
        }

        /// <summary>
        /// Konvexes Profil am Balkenkopf (Pfettenkopf): gerundet durch einen Zylinder vom Radius
        /// dRadius quer zum Balken, der die Stirn in halber Profilhöhe berührt; weggesägt wird,
        /// was auf dDepth + dBackCut vor der Stirn außerhalb liegt. Seitenkoordinaten von refPage,
        /// Ursprung locPt; RL 1: der Balken liegt in +x (Anfang), sonst in -x (Ende).
        /// </summary>
        public class ParaSawConvexProfile : CncBasePara
        {
            public double dDepth;
            public double dRadius;
            public double dBackCut;
            public eRefPageTyp refPage = eRefPageTyp.BeamY_Z;
            public int RL;

            /// <returns>Der Schnittknoten (Solid in Seitenkoordinaten um locPt), oder null.</returns>
            public NcNode New_CNC()
            {
                try
                {
                    if (dRadius <= 0.0) return null;
                    // Mitte des Profils: der Aufrufer bemisst den Radius als Höhe weniger vier Tiefen.
                    double zc = -(0.5 * dRadius + 2.0 * dDepth);
                    double big = 10.0;
                    Solid cut = new Solid();
                    cut.Box(new Vector3(0.5 + dDepth + dBackCut, 2.0 * big, big + 1.0), 0, 0, 0);
                    cut.Transform(new Matrix4(Matrix34.Translation(-0.5, -big, -big)));
                    Solid round = new Solid();
                    round.Cylinder(dRadius, 2.0 * big, 64, 0, 0, 0);
                    round.Transform(new Matrix4(Matrix34.Translation(0.0, 0.0, -big) * Matrix34.RotationX(0.0, 1.0) * Matrix34.Translation(dRadius, 0.0, zc)));
                    cut.Difference(round);
                    if (RL != 1) cut.Transform(new Matrix4(Matrix34.RotationZ(-1.0, 0.0)));

                    NcNode node = CncBase.New_CNC();
                    node.Name = "ConvexProfile";
                    node.RefPageTyp = refPage;
                    node.Parameter.Add(new NcPara("dDepth", dDepth));
                    node.Parameter.Add(new NcPara("dRadius", dRadius));
                    node.Parameter.Add(new NcPara("dBackCut", dBackCut));
                    node.Parameter.Add(new NcPara("RL", (double)RL));
                    node.Solids.Add(new SolidFix(node, "ConvexProfile", cut));
                    return node;
                }
                catch (Exception LogE)
                {
                    Logging.Log(null, LogE.StackTrace);
                }
                return null;
            }
        }

        private static NcNode AddCut(NcNode node, Solid cut)
        {
            if (cut == null) return null;
            NcNode saw = CncBase.New_CNC();
            saw.Name = "Saw";
            saw.Solids.Add(new SolidFix(saw, "Saw", cut));
            return node.AddClient(saw);
        }
    }
}
