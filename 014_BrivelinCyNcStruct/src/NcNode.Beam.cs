namespace Brivelin.CyNcStruct
{
    using System;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo2D;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.CySolid;
    using Brivelin.CyNcStruct.Lib3D;
    using Brivelin.CyNcStruct.Solids;
    using Brivelin.PrilaZo;

    /// <summary>
    /// Balken- und Gruppenknoten: ein Balken ist ein Knoten, dessen Bewegung die Achslage ist und
    /// dessen Solid ein Quader (Länge, Breite, Höhe) ist, nach der Achslage (eAxisPosture) verschoben.
    /// </summary>
    public partial class NcNode
    {
        /// <summary>
        /// Logischer Knoten (nur Gruppe, ohne eigenes Solid) unter diesem Knoten.
        /// </summary>
        public NcNode CreateLogicalNode(string name)
        {
            NcNode node = new NcNode(this);
            node.Name = name;
            node.mLogical = true;
            return this.AddClient(node);
        }

        /// <summary>
        /// Logischer Knoten unter diesem Knoten, um matrix (zu diesem Knoten) gesetzt.
        /// </summary>
        public NcNode AddClient(Matrix34 matrix)
        {
            NcNode node = CreateLogicalNode("");
            node.Movements.Add(new NcMovementMatrix(matrix));
            return node;
        }

        /// <summary>
        /// Balken längs der Achse axis (Org bis End) unter diesem Knoten.
        /// </summary>
        public NcNode CreateBeamNode(bool withBeams, string name, RayXYZ axis, eAxisPosture posture, double width, double height, int matID)
        {
            if (axis == null || axis.Dir.Length < 1e-9) return null;
            return CreateBeamNode(withBeams, name, Matrix34.FromTwoPoints(axis.Org, axis.End), posture, axis.Dir.Length, width, height, matID);
        }

        /// <summary>
        /// Balken von p1 nach p2 unter diesem Knoten.
        /// </summary>
        public NcNode CreateBeamNode(bool withBeams, string name, Vector3 p1, Vector3 p2, eAxisPosture posture, double width, double height, int matID)
        {
            return CreateBeamNode(withBeams, name, new RayXYZ(true, p1, p2), posture, width, height, matID);
        }

        /// <summary>
        /// Balken von p1 nach p2, um rotX (Bogenmaß) um seine Achse gedreht.
        /// </summary>
        public NcNode CreateBeamNode(bool withBeams, string name, Vector3 p1, Vector3 p2, eAxisPosture posture, double width, double height, double rotX, int matID)
        {
            if (p1 == null || p2 == null || (p2 - p1).Length < 1e-9) return null;
            return CreateBeamNode(withBeams, name, Matrix34.RotationX(rotX) * Matrix34.FromTwoPoints(p1, p2), posture, (p2 - p1).Length, width, height, matID);
        }

        /// <summary>
        /// Balken längs der Achse axis, um rotX (Bogenmaß) um seine Achse gedreht.
        /// </summary>
        public NcNode CreateBeamNode(bool withBeams, string name, RayXYZ axis, eAxisPosture posture, double width, double height, double rotX, int matID)
        {
            if (axis == null) return null;
            return CreateBeamNode(withBeams, name, axis.Org, axis.End, posture, width, height, rotX, matID);
        }

        /// <summary>
        /// Balken der Länge length längs der x-Achse von matrix unter diesem Knoten.
        /// </summary>
        public NcNode CreateBeamNode(bool withBeams, string name, Matrix34 matrix, eAxisPosture posture, double length, double width, double height, int matID)
        {
            try
            {
                NcNode node = new NcNode(this);
                node.Name = name;
                node.MaterialID = matID;
                node.Movements.Add(new NcMovementMatrix(matrix));
                node.Parameter.Set(new NcPara(Grammar.LEN, length, null));
                node.Parameter.Set(new NcPara(Grammar.WDT, width, null));
                node.Parameter.Set(new NcPara(Grammar.HGT, height, null));

                SolidBrick brick = new SolidBrick(node, name, "&" + Grammar.LEN, "&" + Grammar.WDT, "&" + Grammar.HGT);
                brick.MaterialID = matID;
                string[] offset = PostureOffset(posture);
                brick.Movements.Add(new NcMovementTranslation("&" + Grammar.LEN + "*0.5", offset[0], offset[1]));
                node.Solids.Add(brick);
                this.AddClient(node);
                node.ComputeMovementsAndParameter();
                return node;
            }
            catch (Exception LogE)
            {
                Logging.Log(this, LogE.StackTrace);
            }
            return null;
        }

        /// <summary>
        /// Stab mit elliptischem Querschnitt width x height (aus segments Punkten) der Länge length
        /// längs der x-Achse von matrix, der Querschnitt mittig auf der Achse; mit wallThickness
        /// über 0 (und unter der halben Breite und Höhe) ein Rohr dieser Wanddicke.
        /// </summary>
        public NcNode CreateBeamNodeEllipse(bool withBeams, string name, Matrix34 matrix, eAxisPosture posture, double length, double width, double height, double wallThickness, int segments, int matID)
        {
            Solid tube = SweepCross(Ellipse(width, height, segments), 0.0, length, matID);
            if (wallThickness > 0.0 && 2.0 * wallThickness < Math.Min(width, height))
            {
                tube.Difference(SweepCross(Ellipse(width - 2.0 * wallThickness, height - 2.0 * wallThickness, segments), -0.01, length + 0.01, matID));
            }
            return CreateSectionBeam(name, matrix, length, width, height, tube, matID);
        }

        /// <summary>
        /// Stab mit Doppel-T-Querschnitt (Breite width, Höhe height, Flansche flange und Steg web
        /// dick) der Länge length längs der x-Achse von matrix, der Querschnitt mittig auf der Achse.
        /// </summary>
        public NcNode CreateBeamNodeDoubleT(bool withBeams, string name, Matrix34 matrix, eAxisPosture posture, double length, double width, double height, double flange, double web, int matID)
        {
            double w = 0.5 * width, h = 0.5 * height, t = 0.5 * web;
            double[] ys = { -w, w, w, t, t, w, w, -w, -w, -t, -t, -w };
            double[] zs = { -h, -h, flange - h, flange - h, h - flange, h - flange, h, h, h - flange, h - flange, flange - h, flange - h };
            Poly2 cross = new Poly2();
            for (int i = 0; i < ys.Length; i++) cross.Points.Add(new Vector2(ys[i], zs[i]));
            return CreateSectionBeam(name, matrix, length, width, height, SweepCross(cross, 0.0, length, matID), matID);
        }

        // Der Querschnitt cross (y, z) von x0 bis x1 längs x gezogen.
        private static Solid SweepCross(Poly2 cross, double x0, double x1, int matID)
        {
            Poly3 section = new Poly3();
            foreach (Vector2 v in cross.Points) section.Points.Add(new Vector3(x0, v.x, v.y));
            Solid sol = new Solid();
            sol.Sweep(section, new Vector3(x1 - x0, 0.0, 0.0), matID, matID, matID);
            return sol;
        }

        private static Poly2 Ellipse(double width, double height, int segments)
        {
            Poly2 poly = new Poly2();
            for (int i = 0; i < segments; i++)
            {
                double a = 2.0 * Math.PI * i / segments;
                poly.Points.Add(new Vector2(0.5 * width * Math.Cos(a), 0.5 * height * Math.Sin(a)));
            }
            return poly;
        }

        // Stab mit dem festen Solid sol (im System matrix), Länge, Breite und Höhe als Parameter
        // wie beim Quader.
        private NcNode CreateSectionBeam(string name, Matrix34 matrix, double length, double width, double height, Solid sol, int matID)
        {
            try
            {
                NcNode node = new NcNode(this);
                node.Name = name;
                node.MaterialID = matID;
                node.Movements.Add(new NcMovementMatrix(matrix));
                node.Parameter.Set(new NcPara(Grammar.LEN, length, null));
                node.Parameter.Set(new NcPara(Grammar.WDT, width, null));
                node.Parameter.Set(new NcPara(Grammar.HGT, height, null));
                SolidFix fix = new SolidFix(node, name, sol);
                fix.MaterialID = matID;
                node.Solids.Add(fix);
                this.AddClient(node);
                node.ComputeMovementsAndParameter();
                return node;
            }
            catch (Exception LogE)
            {
                Logging.Log(this, LogE.StackTrace);
            }
            return null;
        }

        /// <summary>
        /// Balken aus dem Querschnitt cross (in y, z seines Systems), von Punkt zu Punkt der Bahn
        /// points (Welt) gezogen; das System ist matrix (x längs des Balkens der Länge length), der
        /// Querschnitt steht in seiner y-z-Ebene.
        /// </summary>
        public NcNode CreateBeamNode(bool withBeams, string name, Matrix34 matrix, double length, Vector3List points, Poly2 cross, int matID)
        {
            Matrix34 toLocal = Matrix34.Invert(matrix);
            Vector3List local = new Vector3List();
            foreach (Vector3 p in points) local.Add(toLocal.MultPoint(p));
            return CreateSweptBeam(name, matrix, local, cross, null, matID);
        }

        /// <summary>
        /// Balken mit dem Rechteckquerschnitt width x height, nach posture an die Bahn gesetzt (wie
        /// der Quader der geraden Balken), längs der Bahn points (Welt) im System matrix.
        /// </summary>
        public NcNode CreateBeamNode(bool withBeams, string name, Matrix34 matrix, double length, Vector3List points, eAxisPosture posture, double width, double height, int matID, bool endLogicalNode)
        {
            double oy = 0.0, oz = 0.0;
            switch (posture)
            {
                case eAxisPosture.eYPos: oz = -0.5 * height; break;
                case eAxisPosture.eYNeg:
                case eAxisPosture.XL: oz = 0.5 * height; break;
                case eAxisPosture.eZPos: oy = 0.5 * width; oz = -0.5 * height; break;
                case eAxisPosture.eZNeg: oy = -0.5 * width; oz = -0.5 * height; break;
                case eAxisPosture.WYPosUpBinde: oy = 0.5 * width; oz = 0.5 * height; break;
                case eAxisPosture.WYNegUpBinde: oy = -0.5 * width; oz = 0.5 * height; break;
            }
            Poly2 cross = new Poly2();
            cross.Points.Add(new Vector2(oy - 0.5 * width, oz - 0.5 * height));
            cross.Points.Add(new Vector2(oy + 0.5 * width, oz - 0.5 * height));
            cross.Points.Add(new Vector2(oy + 0.5 * width, oz + 0.5 * height));
            cross.Points.Add(new Vector2(oy - 0.5 * width, oz + 0.5 * height));
            return CreateBeamNode(withBeams, name, matrix, length, points, cross, matID);
        }

        /// <summary>
        /// Balken aus dem Querschnitt cross längs der Bahn points (Welt); der Querschnitt steht
        /// senkrecht zur Grundrissrichtung von axis (y waagrecht quer, z nach oben).
        /// </summary>
        public NcNode CreateBeamNode(bool withBeams, string name, RayXYZ axis, Vector3List points, Poly2 cross, int matID)
        {
            Vector3 dir = new Vector3(axis.Dir.x, axis.Dir.y, 0.0);
            Matrix34 frame = dir.Length < 1e-9 ? new Matrix34() : Matrix34.FromTwoPoints(new Vector3(0, 0, 0), dir);
            return CreateSweptBeam(name, null, points, cross, frame, matID);
        }

        /// <summary>
        /// Balken aus dem Querschnitt cross längs der Bahn points (Welt), der Querschnitt an jedem
        /// Stück senkrecht zu ihm.
        /// </summary>
        public NcNode CreateBeamNode(bool endLogicalNode, string name, Vector3List points, Poly2 cross, int matID)
        {
            return CreateSweptBeam(name, null, points, cross, null, matID);
        }

        // Ein Stück (SolidFix) je Bahnabschnitt: der Querschnitt in der y-z-Ebene von frame (ohne
        // frame: das System des Abschnitts), an den Anfangspunkt gesetzt und zum Endpunkt gezogen.
        private NcNode CreateSweptBeam(string name, Matrix34 placement, Vector3List points, Poly2 cross, Matrix34 frame, int matID)
        {
            try
            {
                if (points == null || points.Count < 2 || cross == null || cross.Points.Count < 3) return null;
                NcNode node = new NcNode(this);
                node.Name = name;
                node.MaterialID = matID;
                if (placement != null) node.Movements.Add(new NcMovementMatrix(placement));
                for (int i = 0; i + 1 < points.Count; i++)
                {
                    Vector3 a = points[i], b = points[i + 1];
                    if ((b - a).Length < 1e-9) continue;
                    Matrix34 m = frame != null ? new Matrix34(frame) : Matrix34.FromTwoPoints(new Vector3(0, 0, 0), b - a);
                    m = m * Matrix34.Translation(a.x, a.y, a.z);
                    Poly3 section = new Poly3();
                    foreach (Vector2 v in cross.Points) section.Points.Add(m.MultPoint(0.0, v.x, v.y));
                    Solid piece = new Solid();
                    piece.Sweep(section, b - a, matID, matID, matID);
                    SolidFix fix = new SolidFix(node, name, piece);
                    fix.MaterialID = matID;
                    node.Solids.Add(fix);
                }
                return this.AddClient(node);
            }
            catch (Exception LogE)
            {
                Logging.Log(this, LogE.StackTrace);
            }
            return null;
        }

        /// <summary>
        /// Hängt eine Kopie des Vorlageknotens an, so dass seine Globalmatrix matrix ist.
        /// </summary>
        public NcNode PlaceTemplateNode(bool withBeams, NcNode template, Matrix34 matrix)
        {
            if (template == null || matrix == null) return null;
            NcNode copy = this.InsertBough(template);
            if (copy == null) return null;
            Matrix34 parent = this.ComputeGlobalMatrix();
            copy.Movements.Add(new NcMovementMatrix(parent == null ? matrix : matrix * Matrix34.Invert(parent)));
            copy.mMatrix = null;
            return copy;
        }

        /// <summary>
        /// Hängt eine Kopie des Vorlageknotens längs ray an (x der Vorlage auf ray, um angle um x gedreht).
        /// </summary>
        public NcNode PlaceTemplateNode(bool withBeams, NcNode template, RayXYZ ray, double angle)
        {
            if (ray == null || ray.Dir.Length < 1e-9) return null;
            return PlaceTemplateNode(withBeams, template, Matrix34.RotationX(angle) * Matrix34.FromTwoPoints(ray.Org, ray.End));
        }

        /// <summary>
        /// Sägt den Balken an plane ab (was auf der dem Balken abgewandten Seite liegt), die Ebene um
        /// offset nach außen verschoben; point ist das Balkenende dort.
        /// </summary>
        public bool BeamTrimOnPlane(Vector3 point, PlanePN plane, double offset)
        {
            double l, w, h;
            Matrix34 box;
            if (plane == null || !GetBeamBox(true, out l, out w, out h, out box)) return false;
            Vector3 normal = plane.Normal;
            if (Vector3.DotProduct(box.Origin - plane.Point, normal) > 0.0) normal = normal * -1.0;
            return Brivelin.CyNcStruct.CAM.CncSaws.CNC_PlaceSaw(this, plane.Point + normal, new PlanePN(plane.Point, normal), null, offset) != null;
        }

        /// <summary>
        /// Sägt den Balken an plane ab wie oben (ohne Versatz) und gibt den Schnitt als para zurück
        /// (neu, wenn null): locPt der Punkt in Koordinaten der Oberseite, RL 1 am Anfang, sonst 0.
        /// </summary>
        /// <returns>para, oder null, wenn nicht gesägt wurde.</returns>
        public Brivelin.CyNcStruct.CAM.CncSaws.ParaBaseSaw BeamTrimOnPlane(Vector3 point, PlanePN plane, Brivelin.CyNcStruct.CAM.CncSaws.ParaBaseSaw para)
        {
            if (point == null || !BeamTrimOnPlane(point, plane, 0.0)) return null;
            if (para == null) para = new Brivelin.CyNcStruct.CAM.CncSaws.ParaBaseSaw();
            para.locPt = new NcPage(this, eRefPageTyp.eTop).matrixInvers.MultPoint(point);
            para.RL = BeamIsPointOnBegin(point) ? 1 : 0;
            return para;
        }

        /// <summary>
        /// Platte: die Kontur contour (in x, y von matrix) um thickness in Richtung direction gezogen.
        /// </summary>
        public NcNode CreateSlabNode(bool withBeams, string name, Matrix34 matrix, Poly2 contour, Vector3 direction, double thickness, int matID)
        {
            try
            {
                NcNode node = new NcNode(this);
                node.Name = name;
                node.MaterialID = matID;
                node.Movements.Add(new NcMovementMatrix(matrix));
                Vector3 dir = Vector3.Normalize(direction);
                // The slab's thickness and sweep are node parameters (the slab properties and element read and set
                // them by these names), the solid's length and direction follow them.
                node.Parameter.Set(new NcPara("Height", thickness, null));
                node.Parameter.Set(new NcPara("SweepX", dir.x, null));
                node.Parameter.Set(new NcPara("SweepY", dir.y, null));
                node.Parameter.Set(new NcPara("SweepZ", dir.z, null));
                SolidSlab slab = new SolidSlab(node, name, "&Height", "&SweepX", "&SweepY", "&SweepZ", new NcParaCollection(), new NcParaCollection());
                slab.Parameter[0].mVal.dVal = thickness;
                slab.Parameter[1].mVal.dVal = dir.x;
                slab.Parameter[2].mVal.dVal = dir.y;
                slab.Parameter[3].mVal.dVal = dir.z;
                slab.MaterialID = matID;
                slab.SetBottomPolyKoords(contour);
                node.Solids.Add(slab);
                return this.AddClient(node);
            }
            catch (Exception LogE)
            {
                Logging.Log(this, LogE.StackTrace);
            }
            return null;
        }

        /// <returns>Mitte des Querschnitts (y, z) von der Achse aus, als Ausdrücke der Knotenparameter.</returns>
        private static string[] PostureOffset(eAxisPosture posture)
        {
            string halfW = "&" + Grammar.WDT + "*0.5", halfH = "&" + Grammar.HGT + "*0.5";
            switch (posture)
            {
                case eAxisPosture.eYPos: return new string[] { "0", "0-" + halfH };
                case eAxisPosture.eYNeg:
                case eAxisPosture.XL: return new string[] { "0", halfH };
                case eAxisPosture.eZPos: return new string[] { halfW, "0-" + halfH };
                case eAxisPosture.eZNeg: return new string[] { "0-" + halfW, "0-" + halfH };
                case eAxisPosture.WYPosUpBinde: return new string[] { halfW, halfH };
                case eAxisPosture.WYNegUpBinde: return new string[] { "0-" + halfW, halfH };
                default: return new string[] { "0", "0" };
            }
        }

        /// <summary>
        /// Quader des Balkens: Länge, Breite, Höhe und die Matrix seiner Mitte (global oder zum Vater).
        /// </summary>
        internal bool GetBeamBox(bool global, out double length, out double width, out double height, out Matrix34 boxMatrix)
        {
            length = width = height = 0.0;
            boxMatrix = null;
            SolidBrick brick = this.GetSolid(0) as SolidBrick;
            if (brick == null) return false;
            length = brick.Parameter[0].mVal.dVal;
            width = brick.Parameter[1].mVal.dVal;
            height = brick.Parameter[2].mVal.dVal;
            Matrix34 solidLocal, nodeLocal;
            int cnt;
            brick.ComputeLocalMatrix(out solidLocal, out cnt);
            if (global)
            {
                nodeLocal = this.ComputeGlobalMatrix();
            }
            else
            {
                this.ComputeLocalMatrix(out nodeLocal, out cnt);
            }
            boxMatrix = (solidLocal ?? new Matrix34()) * (nodeLocal ?? new Matrix34());
            return true;
        }

        /// <summary>
        /// Hängt einen Bearbeitungsknoten (Solid in Koordinaten seiner Bezugsseite) an diesen
        /// Balken, mit dem Ursprung bei locPt auf der Seite.
        /// </summary>
        /// <returns>Der eingehängte Knoten, oder null.</returns>
        public NcNode CNC_PlaceMachineOperation(NcNode operation, Vector3 locPt)
        {
            try
            {
                if (operation == null || locPt == null) return null;
                NcPage page = new NcPage(this, operation.RefPageTyp);
                Matrix34 toNode = Matrix34.Invert(this.ComputeGlobalMatrix());
                operation.Movements.Add(new NcMovementMatrix(Matrix34.Translation(locPt) * page.matrix * toNode));
                return this.AddClient(operation);
            }
            catch (Exception LogE)
            {
                Logging.Log(this, LogE.StackTrace);
            }
            return null;
        }

        /// <summary>
        /// Verschiebt den Knoten um matrix (nach seiner bisherigen Lage). Ohne withBeams behalten
        /// die Kindknoten ihre Lage.
        /// </summary>
        public bool TransformCoordinates(bool withBeams, Matrix34 matrix)
        {
            try
            {
                if (matrix == null) return false;
                this.Movements.Add(new NcMovementMatrix(matrix));
                this.mMatrix = null;
                if (!withBeams)
                {
                    Matrix34 inverse = Matrix34.Invert(matrix);
                    foreach (NcNode client in this.mClients)
                    {
                        client.Movements.Add(new NcMovementMatrix(inverse));
                        client.mMatrix = null;
                    }
                }
                return true;
            }
            catch (Exception LogE)
            {
                Logging.Log(this, LogE.StackTrace);
            }
            return false;
        }

        /// <summary>Das Solidobjekt des Balkenquaders, null solange es nicht gebaut ist.</summary>
        public SolidObj boxObject
        {
            get
            {
                NcBaseSolid box = this.GetSolid(0);
                return (box != null) ? box.SolidObject : null;
            }
        }

        /// <summary>
        /// Quader des Balkens in seinem eigenen System (Mitte im Ursprung) aus seinen Maßen, ob sein
        /// Solid gebaut ist oder nicht (noSolid); matrix führt ihn in Weltkoordinaten.
        /// </summary>
        public bool BeamGetLocalBox(bool noSolid, out Vector3 min, out Vector3 max, out Matrix34 matrix)
        {
            double l, w, h;
            min = max = null;
            if (!GetBeamBox(true, out l, out w, out h, out matrix)) return false;
            min = new Vector3(-0.5 * l, -0.5 * w, -0.5 * h);
            max = new Vector3(0.5 * l, 0.5 * w, 0.5 * h);
            return true;
        }

        /// <returns>true für einen Schnittknoten (Differenz mit dem Vaterknoten).</returns>
        /// <summary>
        /// Stellt die Balkenenden neu her: Bewegungen und Parameter (Länge) werden neu berechnet, so
        /// dass der Balken ohne die entfernten Bearbeitungen an seinen Enden steht.
        /// </summary>
        public bool CNC_InitBeamEnds()
        {
            return ComputeMovementsAndParameter();
        }

        public bool CNC_IsCutNode()
        {
            return this.BooleanOperation == eBooleanOperation.eDifference;
        }

        /// <returns>true für einen Schnittknoten am Balkenende end (0 Anfang, 1 Ende) seines Vaters.</returns>
        public bool CNC_IsCutNode(int end)
        {
            NcNode beam = this.ParentBaseObj as NcNode;
            if (!CNC_IsCutNode() || beam == null || beam.GetSolid(0) as SolidBrick == null) return false;
            Matrix34 m = this.ComputeGlobalMatrix();
            return beam.BeamIsPointOnBegin(new Vector3(m[9], m[10], m[11])) == (end == 0);
        }

        /// <returns>Die Kindknoten vom Typ typ.</returns>
        public NcBaseObjCollection FindNodes(int typ)
        {
            NcBaseObjCollection found = new NcBaseObjCollection();
            foreach (NcBaseObj client in this.mClients)
            {
                NcNode node = client as NcNode;
                if (node != null && node.Typ == typ) found.Add(node);
            }
            return found;
        }

        /// <returns>true, wenn point näher am Anfang als am Ende des Balkens liegt.</returns>
        public bool BeamIsPointOnBegin(Vector3 point)
        {
            RayXYZ axis = new NcPage(this, eRefPageTyp.eCenter).GetRay(0.0, 0.0);
            return (point - axis.Org).Length <= (point - axis.End).Length;
        }
    }
}
