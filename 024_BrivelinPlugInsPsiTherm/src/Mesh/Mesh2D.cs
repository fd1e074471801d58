/*
 * Turns the zones in Modules into one finite element mesh and prepares it for a 2D heat conduction
 * solver. Mesh() runs the steps in order: it stops if module symbols overlap, may scale every zone
 * by dModulelFaktor, triangulates each zone into the shared Elements list, merges nearby border
 * nodes of neighbouring zones, splits elements where border edges meet only in part, drops short,
 * degenerate and duplicate elements, relinks twin edges and finally scales back. All steps share
 * Elements, Knoten, Modules, isModule and the static dZoomFactor, and AssignElementsToModules must
 * follow any removal or split so each zone's Elements matches the mesh again. ReferenceNodes fills
 * Knoten and the node indices, which SetBoundaries and SetElement hand to the solver as 1-based
 * numbers. Progress messages and questions to the host go out through the SendeMeshInfo event.
 */
using System;
using System.Collections.Generic;
using DraraLio;
using Brivelin.CyCore;
using Brivelin;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath;
using Brivelin.PlugIns.PsiTherm;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using DraraLio.FVM;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using System.Windows.Forms;
using A;

namespace Brivelin.PlugIns.PsiTherm.Mesh
{
    internal partial class Mesh2D
    {
        /// <summary>
        /// Event zum Senden einer Lognachricht, wenn Temparorisch gemeshte Bereiche angezeigt werden soll.
        /// </summary>
        /// <param name="args"></param>
        public delegate void Mesh2DEventHandler(Mesh2DEventArgs args);
        /// <summary>
        /// Event zum Senden einer Lognachricht, wenn Temparorisch gemeshte Bereiche angezeigt werden soll.
        /// </summary>
        private Mesh2DEventHandler send;

        /// <summary>
        /// Event zum Senden einer Lognachricht, wenn Temparorisch gemeshte Bereiche angezeigt werden soll.
        /// </summary>
        public event Mesh2DEventHandler SendeMeshInfo
        {
            // Subscribing uses a lock-free compare-and-swap loop. It reads the current delegate,
            // builds the combined one and installs it only if the field still holds the value that
            // was read. If another thread changed the field in between, the loop retries with the
            // newer value, so no concurrent subscription is lost.
            add
            {
                var sm = this.send;
                Mesh2DEventHandler sn;
                do
                {
                    sn = sm;
                    Mesh2DEventHandler value2 = (Mesh2DEventHandler)Delegate.Combine(sn, value);
                    // CompareExchange returns the value the field held before the call. When that
                    // equals the snapshot sn, the swap took place and the loop ends. Otherwise sm
                    // carries the newer delegate into the next attempt.
                    sm = System.Threading.Interlocked.CompareExchange(ref this.send, value2, sn);
                }
                while ((object)sm != (object)sn);
            }
            // Unsubscribing uses the same retry loop with Delegate.Remove. Removing a handler that
            // was never added leaves the delegate as it is, so the exchange succeeds on the first
            // pass and the loop ends.
            remove
            {
                var sm = this.send;
                Mesh2DEventHandler sn;
                do
                {
                    sn = sm;
                    Mesh2DEventHandler value2 = (Mesh2DEventHandler)Delegate.Remove(sn, value);
                    sm = System.Threading.Interlocked.CompareExchange(ref this.send, value2, sn);
                }
                while ((object)sm != (object)sn);
            }
        }
            
        /// <summary>
        /// Liste der Meshmodule
        /// </summary>
        public List<MeshZone> Modules = new List<MeshZone>();
        /// <summary>
        /// Die Gesamtheit aller Finiten Elemente
        /// </summary>
        public List<MeshElement> Elements = new List<MeshElement>();
        /// <summary>
        /// Liste der eigentlichen Knoten
        /// </summary>
        public List<MeshNode> Knoten = new List<MeshNode>();
        /// <summary>
        /// Liste der Randbedingungen
        /// </summary>
        public List<BoundaryLine> Boundaries = new List<BoundaryLine>();
        /// <summary>
        /// Liste der Unterrandbedingungen
        /// </summary>
        public List<BoundaryLine> SubBoundaries = new List<BoundaryLine>();

        /// <summary>
        /// Detail element that supplies the module symbols, the properties read for Modus, and the
        /// target of Display. The constructor sets it, and Mesh, FixElements and RefineMesh read it
        /// without a null check, so they need a non-null value.
        /// </summary>
        protected PsiDetailElement psidetail;
        /// <summary>
        /// View passed to PrepareFemInput; Display returns without doing anything while this is
        /// null.
        /// </summary>
        protected IView view;
        
        /// <summary>
        /// Static, so every Mesh2D instance reads and writes the same value. Mesh resets it to 1.0
        /// and raises it to dModulelFaktor when the zones are scaled up. The ZOOM step of Mesh
        /// tests it to scale everything back by its inverse.
        /// </summary>
        internal static double dZoomFactor = 1.0;

        /// <summary>
        /// Halb-Logische Genauigkeit bei Bereichseinschränkungen - ist erstmal auf 1E-08 festgelegt!
        /// </summary>
        public const double mc_eps_lin = 0.00000001;
        /// <summary>
        /// Toleranz des kleinsten zulässigen Elements
        /// </summary>
        public  const double mc_min_eele = 0.0000001;
        /// <summary>
        /// Toleranz der Knotenzusammenlegung
        /// </summary>
        public  const double mc_tol_node = 0.00001;
        /// <summary>
        /// minimum nodes distanz for same node
        /// </summary>
        public const double dMinNodesDistanz = 0.00001;
        /// <summary>
        /// Faktor zur Skalierung von Größe Elemente in Moduls
        /// </summary>
        public const double dModulelFaktor = 100.0;

        /// <summary>
        /// Set in Mesh from HasModuleSymbols. It turns on the progress messages and makes LinkNodes
        /// and ReferenceNodes use their module variants: a forward-only twin search and node lookup
        /// through each zone's Nodes list.
        /// </summary>
        bool isModule;
        /// <summary>
        /// Constructor for 2D Mesh calculation
        /// </summary>
        /// <param name="mVM"></param>
        public Mesh2D(PsiDetailElement mVM)
        {
            psidetail = mVM;
        }

        /// <summary>
        /// Löscht alle, aktuell berechneten Meshinformationen ( Listen )
        /// </summary>
        public void Clear()
        {
            // Only the zones, elements and nodes are dropped; Boundaries and SubBoundaries keep
            // their entries.
            Modules.Clear();
            Elements.Clear();
            Knoten.Clear();
        }

        /// <summary>
        /// Event zum Senden einer Lognachricht mit den Daten die zuletzt übergeben wurden.<br/>
        /// Kann z.B. zur AKTIVIERUNG eines "ändernden" vorgangs verwendet werden.
        /// </summary>
        /// <param name="args"></param>
        public void SendMeshInfo(Mesh2DEventArgs args)
        {
            // Handlers receive the caller's args object itself, so a handler can write an answer
            // into it. Mesh relies on this after its control message, where it reads
            // args.description and args.data once the call returns.
            if (send != null) send(args);
        }

        /// <summary>
        /// Event zum Senden einer Lognachricht, wenn Temparorisch gemeshte Bereiche angezeigt werden soll.
        /// </summary>
        /// <param name="descr"></param>
        /// <param name="sendedData"></param>
        public void SendMeshInfo(string descr, object sendedData)
        {
            // Wraps the text and payload in new event args with this mesh as the sender; nothing
            // is sent while no handler is subscribed.
            if (send != null) send(new Mesh2DEventArgs(descr, this, sendedData));
        }

        /// <summary>
        /// Event zum Senden einer Lognachricht, wenn Temparorisch gemeshte Bereiche angezeigt werden soll.
        /// </summary>
        /// <param name="descr"></param>
        /// <param name="sendedData"></param>
        /// <param name="data2"></param>
        public void SendMeshInfo(string descr, object sendedData, string data2)
        {
            if (send != null) send(new Mesh2DEventArgs(descr, this, sendedData));
        }

        /// <summary>
        /// Zeigt das Netz im PSI-Detail an
        /// </summary>
        public virtual void Display()
        {
            // Both the detail element and the view must be present before the mesh can be handed
            // to PrepareFemInput.
            if (psidetail == null || view == null)
            {
                return;
            }
            psidetail.PrepareFemInput(this, view);
        }

        /// <summary>
        /// Erzeugt das Netz aller Meshmodule.
        /// Überschneiden sich bei Modulen zwei Symbole, wird eine Messagebox angezeigt und abgebrochen.
        /// </summary>
        /// <returns></returns>
        public virtual bool Mesh()
        {
            // Returns true when every step ran. It returns false when two module symbols overlap
            // or when any exception is caught. Elements and Knoten are emptied at the start, while
            // Modules is the input and is kept. The zones stay scaled in Modules only while the
            // mesh is being built; the ZOOM region scales them back at the end.
            bool bRc;
            List<PsiModuleSymbol> k;
            int i, k1;
            Poly2Ex p1, p2;
            List<Poly2Ex> p3;

            // Every exception inside the pipeline is caught below. Only its stack trace is logged,
            // and false is returned.
            try
            {
                #region Aufsetzen
                SendMeshInfo(TF.L(31524), null);

                /// clear elements and borderelements
                Elements.Clear();
                // Elements and Knoten are rebuilt from the zones on every call, so results from an
                // earlier run are dropped here.
                Knoten.Clear();
                

                /// check, union same layer per module            
                isModule = psidetail.HasModuleSymbols();
                if (isModule) /// work only for modules
                {
                    // Each unordered pair of module symbols is tested once, because the inner
                    // index starts at i + 1.
                    k = psidetail.GetModuleSymbols();
                    for (i = 0; i < k.Count; i++)
                    {
                        for (k1 = i + 1; k1 < k.Count; k1++)
                        {
                            if (i != k1)
                            {
                                // Only the first bounding contour of each symbol is compared, and
                                // a symbol without any contour takes part in no pair.
                                if (k[i].BoundContur.Count > 0)
                                    if (k[k1].BoundContur.Count > 0)
                                    {
                                        // The transformation matrices are applied to the clones,
                                        // which places both contours in common coordinates before
                                        // they are intersected.
                                        p1 = k[i].BoundContur[0].Clone() as Poly2Ex;
                                        p2 = k[k1].BoundContur[0].Clone() as Poly2Ex;
                                        p1.Transform(k[i].Transformation.Matrix);
                                        p2.Transform(k[k1].Transformation.Matrix);
                                        // Only a clipped piece with an absolute area above 1e-8
                                        // counts as an overlap. Two unit squares that share one
                                        // edge intersect in a piece of zero area, so they pass.
                                        // Two squares offset by half a side intersect in 0.5 and
                                        // stop the meshing.
                                        p3 = Poly2Ex.ClipPoly2Ex(Poly2Clipper.OperationType.Intersection, p1, p2);
                                        if (p3 != null)
                                        {
                                            foreach( var p3a in p3)
                                            if (Math.Abs(p3a.Area) > 0.00000001)
                                            {
                                                // The message box blocks until the user closes it.
                                                // Mesh then returns false with Elements and Knoten
                                                // already emptied.
                                                System.Windows.Forms.MessageBox.Show(TF.L(31571),
                                                    TF.L(31909),
                                                    MessageBoxButtons.OK,
                                                    MessageBoxIcon.Stop
                                                );
                                                return false;
                                            }
                                        }
                                    }
                            }
                        }
                    }
                }

                dZoomFactor = 1.0;
                #endregion

                #region Export
                // In module mode every zone is scaled by dModulelFaktor. The FixElements list in
                // each zone's properties is cleared before the transform.
                if (psidetail.PsiProps.Modus == ePsiThermModus.psiTherm_Module)
                {
                    /// bei Modulen Zwangsskalierung
                    dZoomFactor = dModulelFaktor;
                    Matrix4 zoom = Matrix4.Scaling(dZoomFactor, dZoomFactor, 1.0);
                    foreach (var mod in Modules)
                    {
                        mod.ZoneProperties.FixElements.Clear();
                        mod.Transform(zoom);

                    }
                }
                else
                {
                    // Bounding box over all polygons of all zones, started at the opposite
                    // extremes so that the first real box replaces both corners.
                    Vector2 vLow = new Vector2(double.MaxValue, double.MaxValue);
                    Vector2 vHigh = new Vector2(double.MinValue, double.MinValue);
                    foreach (MeshZone net2d in Modules)
                    {
                        foreach (Poly2Ex polygon in net2d.Polygons)
                        {
                            BBox2 box = polygon.GetBBox();
                            if (box != null)
                            {
                                vLow.x = Math.Min(vLow.x, box.min.x);
                                vLow.y = Math.Min(vLow.y, box.min.y);
                                vHigh.x = Math.Max(vHigh.x, box.max.x);
                                vHigh.y = Math.Max(vHigh.y, box.max.y);
                            }
                        }
                    }

                    /// check if geometry size are valid to expand to complete modulesize
                    if (vHigh.x > double.MinValue * 0.9)
                    {
                        // The surrounding test only passes if at least one polygon supplied a box.
                        // Otherwise vHigh.x is still double.MinValue, which is below MinValue *
                        // 0.9. A diagonal of this box under maxWide marks small geometry that gets
                        // scaled up.
                        double maxWide = 0.5;
                        Vector2 vw = vHigh - vLow;
                        // Example: a box of 0.2 by 0.1 has a diagonal of about 0.2236, which lies
                        // between 0.001 and 0.5. That sets bZoom, and every zone is scaled by 100
                        // to a diagonal of about 22.36. A box of 2 by 1 is left unscaled unless
                        // module symbols exist.
                        bool bZoom = vw.Length > 0.001d && vw.Length < maxWide;
                        if (bZoom || isModule)
                        {
                            dZoomFactor = dModulelFaktor;
                            Matrix4 zoom = Matrix4.Scaling(dZoomFactor, dZoomFactor, 1.0);
                            foreach (MeshZone net2d in Modules)
                            {
                                net2d.Transform(zoom);
                                // Every scaled zone is flagged as a module. Only when the size
                                // test triggered the scaling does the maximum element size become
                                // 0.005, set after the transform and so in scaled units.
                                net2d.ZoneProperties.IsModule = true;
                                if (bZoom)
                                {
                                    net2d.ZoneProperties.MaxElementSize = 0.005d;
                                }
                            }
                        }
                    }
                }
                // Runs after any scaling, so the zones are prepared in the coordinates used for
                // triangulation.
                PrepareZones();

                /// copy module
                List<MeshZone> mmul;

                // Triangulation walks a separate list holding the same zones, so the loop does not
                // depend on the Modules list staying unchanged while it runs.
                mmul = new List<MeshZone>();
                foreach (MeshZone m in this.Modules)
                {
                    mmul.Add(m);
                }

                SendMeshInfo(TF.L(31940), Modules.Count);
                foreach (MeshZone m in mmul)
                {
                    // Each zone appends its elements to the shared Elements list, and later steps
                    // work on that combined list.
                    m.Triangulate(Elements);
                }
                if (isModule)
                    SendMeshInfo(TF.L(31975), TF.L(32000) + Resources.Strings.meshCoordsTogether, TF.L(32009));

                // Border nodes of neighbouring zones are merged before border edges are collected,
                // so BorderElements below sees the merged positions.
                JoinModuleBorders();
                #endregion

                #region Determine BorderLine
                List<MeshEdge> bEle;
                List<BorderEdgeSplit> ExtraLine;
                bool bTransformElements = false;
                bEle = new List<MeshEdge>();
                ExtraLine = new List<BorderEdgeSplit>();
                // First pass: the edges without a twin, longest first, and the split records built
                // from them.
                BorderElements(out bEle, out ExtraLine);

                bRc = false;
                // RemoveShortEdges runs before and after SplitExLines, because splitting can leave
                // edges shorter than mc_min_eele or elements with near-zero area. bRc receives the
                // flag SplitExLines raises when a record could not be applied.
                RemoveShortEdges();
                SplitExLines(ExtraLine, out bRc);
                RemoveShortEdges();
                // Elements are reassigned before linking so that each module's Elements list matches the mesh's
                // Elements again after the removals and splits.
                AssignElementsToModules();
                // Twins are rebuilt over the whole list, so edges shared by elements of different
                // zones become linked.
                LinkNodes(Elements);

                // With the flag set here, the second border pass runs on every call.
                bTransformElements = true;
                if (bTransformElements)
                {
                    bEle.Clear();
                    ExtraLine.Clear();
                    // Second border scan after linking. Edges still without a twin are either true
                    // outer borders or edges that meet a neighbour only in part, and the records
                    // for the latter drive a further split.
                    BorderElements(out bEle, out ExtraLine);
                    if (ExtraLine.Count > 0)
                    {
                        List<MeshElement> tmpl = new List<MeshElement>();

                        foreach (BorderEdgeSplit rv in ExtraLine)
                        {
                            // Tag is used as scratch storage. It is cleared first and then holds
                            // the list of parts returned by Split, so that the two loops below can
                            // find each element's parts.
                            MeshElement e = rv.Edge.Element;
                            e.Tag = null;
                            List<MeshElement> lNeu = e.Split(rv.Edge, rv.EdgesOnIt);
                            if (lNeu != null & lNeu.Count > 0)
                            {
                                e.Tag = lNeu;
                                tmpl.Add(e);
                            }
                        }

                        // The first part takes the original element's slot in Elements, which
                        // keeps the list order. All replacements finish before the next loop
                        // appends the remaining parts, so IndexOf never meets a newly added part.
                        foreach (MeshElement first in tmpl)
                        {
                            int iIndex = Elements.IndexOf(first);
                            if (iIndex >= 0)
                            {
                                Elements[iIndex] = (first.Tag as List<MeshElement>)[0];
                            }
                        }
                        foreach (MeshElement first in tmpl)
                        {
                            List<MeshElement> l = (List<MeshElement>)first.Tag;
                            for (int iFirst = 1; iFirst < l.Count; iFirst++)
                            {
                                Elements.Add(l[iFirst]);
                            }
                        }

                        // After the split, short edges are removed and the zones regain their
                        // elements. ReferenceNodes then rebuilds Knoten with shared nodes and
                        // refills bEle with the edges that have no twin, and LinkNodes links the
                        // twins again over the result.
                        RemoveShortEdges();
                        AssignElementsToModules();
                        bEle.Clear();
                        ReferenceNodes(bEle);
                        LinkNodes(Elements);
                    }
                }
                #endregion

                #region Doppelte Elemente entfernen
                // Duplicate search over non-fixed elements with the same edge count. For every
                // pair of edges iCountSame counts how often their start nodes are equal. Triangles
                // A-B-C and C-A-B score 3, which equals the edge count, so the second is marked.
                // The element met first in Elements is kept, and each duplicate is recorded once.
                List<MeshElement> doubleElements = new List<MeshElement>();
                List<MeshElement> candidates = new List<MeshElement>(Elements);
                foreach (var ele1 in Elements)
                {
                    if (ele1.Fixed) continue;

                    // Removing ele1 from candidates before its inner loop means it is never
                    // compared with itself, and each pair is compared only once. Fixed elements
                    // stay in candidates, but the Fixed test in the inner loop skips them.
                    candidates.Remove(ele1);

                    foreach (MeshElement ele2 in candidates)
                    {
                        if (!ele2.Fixed && ele1.Edges.Length == ele2.Edges.Length)
                        {
                            int iCountSame = 0;
                            foreach (MeshEdge rpp1 in ele1.Edges)
                            {
                                foreach (MeshEdge rpp2 in ele2.Edges)
                                {
                                    if (rpp1.Start.Equals(rpp2.Start))
                                    {
                                        /// Beide Elementknoten liegen auf gleicher Stelle
                                        iCountSame++;
                                    }
                                }
                            }
                            if (iCountSame == ele1.Edges.Length)
                            {
                                if (!doubleElements.Contains(ele2))
                                {
                                    doubleElements.Add(ele2);
                                }
                            }
                        }
                    }
                }

                // After duplicates are dropped, the zones get their elements back and twins are
                // relinked, because removed elements may have held twin links.
                if (doubleElements.Count > 0)
                {
                    if (isModule)
                    {
                        SendMeshInfo(TF.L(31975), TF.L(32000) + Resources.Strings.meshRemoveDoubleEle, TF.L(32068));
                    }
                    foreach (MeshElement doubleElement in doubleElements)
                    {
                        Elements.Remove(doubleElement);
                    }
                    AssignElementsToModules();
                    LinkNodes(Elements);
                }
                #endregion

                #region Kontrolle
                int iCount1 = 0;
                // Outside module mode, GetInfoTriangles counts problem elements with limit 2.0 and
                // a count cap of 99. Any hit triggers one more pass of RemoveShortEdges.
                if (psidetail.PsiProps.Modus != ePsiThermModus.psiTherm_Module)
                {
                    iCount1 = GetInfoTriangles(false, 2.0, 99);
                }

                if (iCount1 > 0)
                {
                    RemoveShortEdges();
                }

                // The host is asked through the event. A handler that sets description to the
                // expected text and data to an int iLast makes Mesh cut elements from the end.
                // With 10 elements and iLast 5, RemoveRange starts at index 4 and removes 5 items,
                // indices 4 to 8.
                Mesh2DEventArgs args = new Mesh2DEventArgs(TF.L(32123), this, null);
                SendMeshInfo(args);
                if (args.description == TF.L(32176))
                {
                    int iLast = (int)args.data;
                    Elements.RemoveRange(iLast - 1, Elements.Count - iLast);
                    AssignElementsToModules();
                    LinkNodes(Elements);
                }
                #endregion

                #region ZOOM
                // Only a mesh scaled by dModulelFaktor (100) is scaled back; the 1.001 threshold
                // keeps a factor of exactly 1.0 from counting.
                if (dZoomFactor > 1.001)
                {
                    if (isModule)
                    {
                        SendMeshInfo(TF.L(31975), TF.L(32187) + Resources.Strings.meshTransform, TF.L(32194));
                    }
                    // The inverse factor, 1/100, restores the zone geometry and, through the loop
                    // below, the node coordinates.
                    Matrix4 zoom = Matrix4.Scaling(1.0 / dZoomFactor, 1.0 / dZoomFactor, 1.0);
                    foreach (MeshZone net2d in Modules)
                    {
                        net2d.Transform(zoom);
                    }

                    /// jeden Knoten nur einmal transformieren
                    int iCount = 0;
                    // Progress goes out about every tenth element. Math.Max keeps the modulus at
                    // least 1 when there are fewer than 10 elements.
                    int iPart = Math.Max(1, Elements.Count / 10);
                    // Nodes are shared by several edges and elements, so the list l guards against
                    // scaling one twice. A node at (50, 20) becomes (0.5, 0.2) after one pass, but
                    // a second pass would make it (0.005, 0.002). Each Contains check scans the
                    // whole list.
                    List<MeshNode> l = new List<MeshNode>();
                    foreach (MeshElement fitem2 in Elements)
                    {
                        if (isModule)
                        {
                            if ((iCount = iCount + 1) % iPart == 0)
                            {
                                SendMeshInfo(TF.L(31975), string.Format(TF.L(32233), iCount));
                            }
                        }

                        foreach (MeshEdge r in fitem2.Edges)
                        {
                            if (!l.Contains(r.Start))
                            {
                                r.Start.Transform(zoom);
                                l.Add(r.Start);
                            }
                            if (!l.Contains(r.End))
                            {
                                r.End.Transform(zoom);
                                l.Add(r.End);
                            }
                        }
                    }

                    // Stored edge lengths still hold the scaled values until they are recomputed
                    // here from the restored coordinates.
                    foreach (MeshElement itemni in Elements)
                    {
                        itemni.UpdateEdgeLengths();
                    }
                }
                #endregion

            }
            catch (Exception ikex)
            {
                Logging.Log(this, ikex.StackTrace, LoggingType.Error);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Überträgt bei Modulen die Elemente in die Fixelemente der Superelemente
        /// </summary>
        internal void FixElements()
        {
            // Only in module mode, and only for zones whose Element implements ISuperElement. The
            // super element's fixed elements are replaced by one polygon per element of that zone,
            // so this must run after Mesh has assigned elements to the zones.
            if (psidetail.PsiProps.Modus == ePsiThermModus.psiTherm_Module)
            {
                foreach (var m in this.Modules)
                {
                    if (m.Element is ISuperElement)
                    {
                        SuperElementBaseProperties sup = ((ISuperElement)m.Element).SuperProps;
                        sup.FixElements.Clear();
                        foreach (var e in m.Elements)
                        {
                            MeshElement ie1 = e;
                            sup.FixElements.Add(new FemEleCoords(ie1.ToPolygon()));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sammelt alle noch nicht verbundenen Randkanten und verbindet gleiche Kanten paarweise
        /// </summary>
        /// <param name="bEle"></param>
        private void LinkBorderNodes(List<MeshEdge> bEle)
        {
            // Collects every edge without a twin into bEle, which is cleared first. Each such edge
            // is paired with the first edge in open that runs the reverse way within 1e-7. A
            // matched pair leaves open, and an edge that an earlier match already gave a twin is
            // skipped.
            bEle.Clear();
            MeshEdge found;
            List<MeshEdge> open;
            foreach (MeshElement e in Elements)
            {
                foreach (MeshEdge xe in e.Edges)
                {
                    if (xe.Twin == null)
                    {
                        bEle.Add(xe);
                    }
                }
            }

            found = null;
            open = new List<MeshEdge>(bEle);
            foreach (MeshEdge node in bEle)
            {
                found = null;
                if (node.Twin == null)
                {
                    foreach (MeshEdge other in open)
                    {
                        if (node.IsReverseOf(other, 0.0000001))
                        {
                            found = other;
                            node.Twin = other;
                            other.Twin = node;
                            break;
                        }
                    }
                }
                if (found != null)
                {
                    open.Remove(node);
                    open.Remove(found);
                }
            }
        }

        /// <summary>
        /// Aktualisiert alle Meshmodule
        /// </summary>
        private void UpdateModules()
        {
            // Asks each zone to rebuild its border from its current state.
            foreach (MeshZone m in Modules)
            {
                m.RebuildBorder();
            }
        }

        /// <summary>
        /// Ordnet die Elemente wieder ihren Meshmodulen zu
        /// </summary>
        protected void AssignElementsToModules()
        {
            // Every module list is replaced first, then refilled from each element's Owner. The cast
            // requires every element's Owner to be a MeshZone.
            foreach (MeshZone m in Modules)
            {
                m.Elements = new List<MeshElement>();
            }
            // The order of elements within each zone follows their order in the mesh's Elements
            // list.
            foreach (MeshElement e in Elements)
            {
                ((MeshZone)e.Owner).Elements.Add(e);
            }
        }

        /// <summary>
        /// Sucht das erste andere Modul, das an der Kante p1-p2 anliegt
        /// </summary>
        private static MeshZone FindNeighbourModule(List<MeshZone> modules, MeshZone module, Vector2 p1, Vector2 p2)
        {
            // Returns the first other zone that has a segment on any polygon contour either
            // reversed to p1-p2 or overlapping it within the tolerances 0.001 and -0.0001.
            // Contours are treated as closed: for a contour of 4 points, index 3 pairs with index
            // 0. Returns null when no zone matches.
            foreach (MeshZone other in modules)
            {
                if (module.Equals(other)) continue;

                foreach (Poly2Ex polygon in other.Polygons)
                {
                    foreach (Poly2 contour in polygon.Contours)
                    {
                        for (int idx = 0; idx < contour.Points.Count; idx++)
                        {
                            int next = (idx + 1) % contour.Points.Count;
                            Vector2 a = contour.Points[idx];
                            Vector2 b = contour.Points[next];
                            if (p1.NearEqual(b) && p2.NearEqual(a))
                            {
                                return other;
                            }
                            if (Vector2.OverlapingTwoLines(p1, p2, a, b, 0.001, -0.0001))
                            {
                                return other;
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Sucht alle anderen Module, die an der Kante p1-p2 anliegen
        /// </summary>
        private static List<MeshZone> FindNeighbourModules(List<MeshZone> modules, MeshZone module, Vector2 p1, Vector2 p2)
        {
            // Unlike FindNeighbourModule, this checks only zones flagged IsModulePart, tests their
            // OriginalPolygon, and accepts a segment in the same direction as well as the reversed
            // one. The search in a zone stops at its first matching segment, so each zone appears
            // at most once in the result.
            List<MeshZone> result = new List<MeshZone>();
            foreach (MeshZone other in modules)
            {
                if (module.Equals(other)) continue;
                if (!other.IsModulePart) continue;

                MeshZone found = null;
                foreach (Poly2 contour in other.OriginalPolygon.Contours)
                {
                    for (int idx = 0; idx < contour.Points.Count; idx++)
                    {
                        int next = (idx + 1) % contour.Points.Count;
                        Vector2 a = contour.Points[idx];
                        Vector2 b = contour.Points[next];
                        if (p1.NearEqual(b) && p2.NearEqual(a))
                        {
                            found = other;
                        }
                        else if (p1.NearEqual(a) && p2.NearEqual(b))
                        {
                            found = other;
                        }
                        else if (Vector2.OverlapingTwoLines(p1, p2, a, b, 0.001, -0.0001))
                        {
                            found = other;
                        }

                        if (found != null)
                        {
                            if (!result.Contains(found))
                            {
                                result.Add(found);
                            }
                            break;
                        }
                    }
                    if (found != null)
                    {
                        break;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// After a node has moved, refreshes the stored length of the given edge and of every edge
        /// attached to the node; node.Edges must not be null.
        /// </summary>
        private static void RefixNode(MeshEdge edge, MeshNode node)
        {
            edge.UpdateLength();
            foreach (MeshEdge x in node.Edges)
            {
                x.UpdateLength();
            }
        }

        /// <summary>
        /// Moves target onto the position of source and then refreshes the lengths of targetEdge
        /// and of all edges at target; source itself is not moved.
        /// </summary>
        private static void MergeNodes(MeshEdge sourceEdge, MeshNode source, MeshEdge targetEdge, MeshNode target)
        {
            new MeshNode(target.X, target.Y);
            target.MoveTo(source);
            RefixNode(targetEdge, target);
        }

        /// <summary>
        /// Verbindet gegenläufige Randkanten benachbarter Module
        /// </summary>
        protected void JoinModuleBorders()
        {
            // Merges border nodes of different zones that nearly coincide. The start of a border
            // edge is compared with the end of every border edge of each other zone, and only
            // edges running in opposite directions qualify. Each pair is seen from both zones,
            // because the outer loop visits every zone in turn.
            List<MeshElement> touched = new List<MeshElement>();
            double dist;
            List<MeshElement> invalid;
            foreach (MeshZone module in Modules)
            {
                foreach (MeshEdge edge in module.BorderEdges)
                {
                    // Every element that owns a border edge is recorded, even when that edge is
                    // too short to test, so the validity check below covers all elements that may
                    // have had nodes moved.
                    if (!touched.Contains(edge.Element))
                    {
                        touched.Add(edge.Element);
                    }
                    // Edges shorter than 1e-8 are skipped, because their direction would come from
                    // dividing by a length near zero.
                    if (edge.Length < mc_eps_lin) continue;

                    Vector2 dir = edge.GetVector() / edge.Length;
                    foreach (MeshZone other in Modules)
                    {
                        if (module.Equals(other)) continue;

                        // Only node pairs closer than the smaller JoinDistance of the two modules, but
                        // farther apart than 1e-8, are merged.
                        double maxDist = Math.Min(module.JoinDistance, other.JoinDistance);
                        foreach (MeshEdge otherEdge in other.BorderEdges)
                        {
                            if (otherEdge.Length < mc_eps_lin) continue;

                            // Only this zone's start node is compared with the other zone's end
                            // node; the reverse pairing is covered when the outer loop reaches the
                            // other zone.
                            dist = edge.Start.DistanceTo(otherEdge.End);
                            if (dist > mc_eps_lin && dist < maxDist)
                            {
                                Vector2 otherDir = otherEdge.GetVector() / otherEdge.Length;
                                // The dot product of two unit vectors is -1 when they point
                                // opposite ways. A tolerance of 1e-6 on dot + 1, which is 1 - cos
                                // θ, allows about θ < 0.0014 rad. Directions (1,0) and (-1,0) give
                                // exactly 0 and pass.
                                if (Math.Abs(dir.DotProduct(otherDir) + 1.0) < 0.000001)
                                {
                                    // The branch depends on which edge is shorter, and decides
                                    // which module's node is tested first before merging. A node
                                    // is only moved when its module's IsZoneCorner check fails.
                                    if (otherEdge.Length < edge.Length + mc_eps_lin)
                                    {
                                        Vector2 vOther = otherEdge.End.ToVector2();
                                        Vector2 vOwn = edge.Start.ToVector2();
                                        // Each node has to lie on the neighbouring zone's contour,
                                        // not just near the node it would merge with.
                                        if (module.IsOnContour(vOther) && other.IsOnContour(vOwn))
                                        {
                                            if (!other.IsZoneCorner(vOther))
                                            {
                                                // The other zone's end node moves onto this zone's
                                                // start node, since it is not a corner of the other
                                                // zone. If both nodes are corners, neither is moved.
                                                MergeNodes(edge, edge.Start, otherEdge, otherEdge.End);
                                            }
                                            else if (!module.IsZoneCorner(vOwn))
                                            {
                                                MergeNodes(otherEdge, otherEdge.End, edge, edge.Start);
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // When this zone's edge is the shorter one, its own start
                                        // node is tested first and moved onto the other zone's end
                                        // node if it is not a zone corner.
                                        Vector2 vOwn = edge.Start.ToVector2();
                                        Vector2 vOther = otherEdge.End.ToVector2();
                                        if (other.IsOnContour(vOwn) && module.IsOnContour(vOther))
                                        {
                                            if (!module.IsZoneCorner(vOwn))
                                            {
                                                MergeNodes(otherEdge, otherEdge.End, edge, edge.Start);
                                            }
                                            else if (!other.IsZoneCorner(vOther))
                                            {
                                                MergeNodes(edge, edge.Start, otherEdge, otherEdge.End);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Every touched element is checked again. Fewer than 3 polygon points, an absolute
            // area below 1e-8 after duplicate points are removed, or any exception marks it
            // invalid. A triangle whose two nodes were merged keeps 2 distinct points, has zero
            // area and is dropped. Removal affects only Elements; the zone lists are
            // resynchronised by AssignElementsToModules in Mesh.
            invalid = new List<MeshElement>();
            foreach (MeshElement e in touched)
            {
                try
                {
                    e.UpdateEdgeLengths();
                    Poly2 poly = e.ToPolygon();
                    if (poly.Points.Count < 3)
                    {
                        invalid.Add(e);
                    }
                    else
                    {
                        poly.RemoveDuplicates();
                        if (Math.Abs(poly.Area) < mc_eps_lin)
                        {
                            invalid.Add(e);
                        }
                    }
                }
                catch
                {
                    invalid.Add(e);
                }
            }
            foreach (MeshElement e in invalid)
            {
                Elements.Remove(e);
            }
        }

        /// <summary>
        /// Verbindet gegenläufige Randkanten benachbarter Module, wenn beide Module nicht markiert sind
        /// </summary>
        protected void JoinPlainModuleBorders()
        {
            // Same matching as JoinModuleBorders, but a pair is skipped whenever either zone is
            // flagged IsModulePart, and nodes are moved directly instead of through MergeNodes.
            // When the preferred node is a corner, the other node moves without its own corner
            // test, so one of the two nodes always moves.
            List<MeshElement> touched = new List<MeshElement>();
            double dist;
            List<MeshElement> invalid;
            foreach (MeshZone module in Modules)
            {
                foreach (MeshEdge edge in module.BorderEdges)
                {
                    if (!touched.Contains(edge.Element))
                    {
                        touched.Add(edge.Element);
                    }
                    if (edge.Length < mc_eps_lin) continue;

                    Vector2 dir = edge.GetVector() / edge.Length;
                    foreach (MeshZone other in Modules)
                    {
                        if (module.Equals(other)) continue;
                        if (module.IsModulePart || other.IsModulePart) continue;

                        double maxDist = Math.Min(module.JoinDistance, other.JoinDistance);
                        foreach (MeshEdge otherEdge in other.BorderEdges)
                        {
                            if (otherEdge.Length < mc_eps_lin) continue;

                            dist = edge.Start.DistanceTo(otherEdge.End);
                            if (dist > mc_eps_lin && dist < maxDist)
                            {
                                Vector2 otherDir = otherEdge.GetVector() / otherEdge.Length;
                                if (Math.Abs(dir.DotProduct(otherDir) + 1.0) < 0.000001)
                                {
                                    if (otherEdge.Length < edge.Length + mc_eps_lin)
                                    {
                                        Vector2 vOther = otherEdge.End.ToVector2();
                                        if (module.IsOnContour(vOther) && other.IsOnContour(edge.Start.ToVector2()))
                                        {
                                            if (!other.IsZoneCorner(vOther))
                                            {
                                                // The other zone's end node takes this zone's start
                                                // position, and the lengths of all edges at the
                                                // moved node are refreshed.
                                                otherEdge.End.MoveTo(edge.Start);
                                                otherEdge.UpdateLength();
                                                foreach (MeshEdge x in otherEdge.End.Edges)
                                                {
                                                    x.UpdateLength();
                                                }
                                            }
                                            else
                                            {
                                                // The other zone's node is a corner, so this zone's
                                                // start node moves onto it instead.
                                                edge.Start.MoveTo(otherEdge.End);
                                                edge.UpdateLength();
                                                foreach (MeshEdge x in edge.Start.Edges)
                                                {
                                                    x.UpdateLength();
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Own edge is the shorter one: this zone's start node
                                        // moves unless it is a zone corner, in which case the
                                        // other zone's end node moves.
                                        Vector2 vOwn = edge.Start.ToVector2();
                                        if (other.IsOnContour(vOwn) && module.IsOnContour(otherEdge.End.ToVector2()))
                                        {
                                            if (!module.IsZoneCorner(vOwn))
                                            {
                                                edge.Start.MoveTo(otherEdge.End);
                                                edge.UpdateLength();
                                                foreach (MeshEdge x in edge.Start.Edges)
                                                {
                                                    x.UpdateLength();
                                                }
                                            }
                                            else
                                            {
                                                otherEdge.End.MoveTo(edge.Start);
                                                otherEdge.UpdateLength();
                                                foreach (MeshEdge x in otherEdge.Start.Edges)
                                                {
                                                    x.UpdateLength();
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Same validity check as in JoinModuleBorders: degenerate or failing elements are
            // removed from Elements only.
            invalid = new List<MeshElement>();
            foreach (MeshElement e in touched)
            {
                try
                {
                    e.UpdateEdgeLengths();
                    Poly2 poly = e.ToPolygon();
                    if (poly.Points.Count < 3)
                    {
                        invalid.Add(e);
                    }
                    else
                    {
                        poly.RemoveDuplicates();
                        if (Math.Abs(poly.Area) < mc_eps_lin)
                        {
                            invalid.Add(e);
                        }
                    }
                }
                catch
                {
                    invalid.Add(e);
                }
            }
            foreach (MeshElement e in invalid)
            {
                Elements.Remove(e);
            }
        }

        /// <summary>
        /// Verbindet gegenläufige Randkanten zu markierten Nachbarmodulen
        /// </summary>
        protected void JoinFlaggedModuleBorders()
        {
            // Joins border nodes only toward zones flagged IsModulePart. The corner test is
            // IsSymbolCorner instead of IsZoneCorner, and when the preferred node is a corner the
            // other node moves without a further check.
            List<MeshElement> touched = new List<MeshElement>();
            double dist;
            List<MeshElement> invalid;
            foreach (MeshZone module in Modules)
            {
                foreach (MeshEdge edge in module.BorderEdges)
                {
                    if (!touched.Contains(edge.Element))
                    {
                        touched.Add(edge.Element);
                    }
                    if (edge.Length < mc_eps_lin) continue;

                    Vector2 dir = edge.GetVector() / edge.Length;
                    foreach (MeshZone other in Modules)
                    {
                        if (module.Equals(other)) continue;
                        if (!other.IsModulePart) continue;

                        double maxDist = Math.Min(module.JoinDistance, other.JoinDistance);
                        foreach (MeshEdge otherEdge in other.BorderEdges)
                        {
                            if (otherEdge.Length < mc_eps_lin) continue;

                            dist = edge.Start.DistanceTo(otherEdge.End);
                            if (dist > mc_eps_lin && dist < maxDist)
                            {
                                Vector2 otherDir = otherEdge.GetVector() / otherEdge.Length;
                                if (Math.Abs(dir.DotProduct(otherDir) + 1.0) < 0.000001)
                                {
                                    if (otherEdge.Length < edge.Length + mc_eps_lin)
                                    {
                                        Vector2 vOther = otherEdge.End.ToVector2();
                                        if (module.IsOnContour(vOther) && other.IsOnContour(edge.Start.ToVector2()))
                                        {
                                            // The other zone's end node moves onto this zone's
                                            // start unless it is a symbol corner of the other
                                            // zone; otherwise this zone's start node moves.
                                            if (!other.IsSymbolCorner(vOther))
                                            {
                                                otherEdge.End.MoveTo(edge.Start);
                                                otherEdge.UpdateLength();
                                                foreach (MeshEdge x in otherEdge.End.Edges)
                                                {
                                                    x.UpdateLength();
                                                }
                                            }
                                            else
                                            {
                                                edge.Start.MoveTo(otherEdge.End);
                                                edge.UpdateLength();
                                                foreach (MeshEdge x in edge.Start.Edges)
                                                {
                                                    x.UpdateLength();
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Own edge shorter: this zone's start node moves unless it
                                        // is a symbol corner of this zone; otherwise the other
                                        // zone's end node moves.
                                        Vector2 vOwn = edge.Start.ToVector2();
                                        if (other.IsOnContour(vOwn) && module.IsOnContour(otherEdge.End.ToVector2()))
                                        {
                                            if (!module.IsSymbolCorner(vOwn))
                                            {
                                                edge.Start.MoveTo(otherEdge.End);
                                                edge.UpdateLength();
                                                foreach (MeshEdge x in edge.Start.Edges)
                                                {
                                                    x.UpdateLength();
                                                }
                                            }
                                            else
                                            {
                                                otherEdge.End.MoveTo(edge.Start);
                                                otherEdge.UpdateLength();
                                                foreach (MeshEdge x in otherEdge.Start.Edges)
                                                {
                                                    x.UpdateLength();
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Same validity check as the other join methods: elements left with fewer than 3
            // points, near-zero area or an exception are removed from Elements.
            invalid = new List<MeshElement>();
            foreach (MeshElement e in touched)
            {
                try
                {
                    e.UpdateEdgeLengths();
                    Poly2 poly = e.ToPolygon();
                    if (poly.Points.Count < 3)
                    {
                        invalid.Add(e);
                    }
                    else
                    {
                        poly.RemoveDuplicates();
                        if (Math.Abs(poly.Area) < mc_eps_lin)
                        {
                            invalid.Add(e);
                        }
                    }
                }
                catch
                {
                    invalid.Add(e);
                }
            }
            foreach (MeshElement e in invalid)
            {
                Elements.Remove(e);
            }
        }

        /// <summary>
        /// Zieht nahe Knoten der Randkanten an die Knoten markierter Nachbarmodule
        /// </summary>
        protected void SnapModuleBorders()
        {
            // Snaps nodes of this zone's border edges onto nodes of neighbouring zones flagged
            // IsModulePart. Only this zone's nodes move. Both ends of each edge are tested: start
            // against the neighbour's end, and end against the neighbour's start.
            List<MeshElement> touched = new List<MeshElement>();
            double dist;
            List<MeshElement> invalid;
            foreach (MeshZone module in Modules)
            {
                foreach (MeshEdge edge in module.BorderEdges)
                {
                    if (!touched.Contains(edge.Element))
                    {
                        touched.Add(edge.Element);
                    }
                    if (edge.Length < mc_eps_lin) continue;

                    Vector2 dir = edge.GetVector() / edge.Length;
                    foreach (MeshZone other in Modules)
                    {
                        if (module.Equals(other)) continue;
                        if (!other.IsModulePart) continue;

                        foreach (MeshEdge otherEdge in other.BorderEdges)
                        {
                            if (otherEdge.Length < mc_eps_lin) continue;

                            // The snap distance follows the edges rather than JoinDistance: a
                            // quarter of the shorter of the two edges. For edges of 0.4 and 0.2,
                            // nodes closer than 0.05 are snapped.
                            double maxDist = Math.Min(edge.Length / 4.0, otherEdge.Length / 4.0);

                            dist = edge.Start.DistanceTo(otherEdge.End);
                            if (dist > mc_eps_lin && dist < maxDist)
                            {
                                Vector2 otherDir = otherEdge.GetVector() / otherEdge.Length;
                                // Besides running in opposite directions, this zone's edge must be
                                // at least as long as the neighbour's edge, within 1e-8.
                                if (Math.Abs(dir.DotProduct(otherDir) + 1.0) < 0.000001 && edge.Length > otherEdge.Length - mc_eps_lin)
                                {
                                    Vector2 vOwn = edge.Start.ToVector2();
                                    Vector2 vOther = otherEdge.End.ToVector2();
                                    // A symbol corner of this zone is never moved here, and the
                                    // node must lie on this zone's contour while the target lies
                                    // on the neighbour's.
                                    if (module.IsOnContour(vOwn) && other.IsOnContour(vOther) && !module.IsSymbolCorner(vOwn))
                                    {
                                        edge.Start.MoveTo(otherEdge.End);
                                        edge.UpdateLength();
                                        foreach (MeshEdge x in edge.Start.Edges)
                                        {
                                            x.UpdateLength();
                                        }
                                        // vOwn still holds the position before the move. Any other
                                        // border edge of this zone whose end lies within 1e-5 of
                                        // that old position is moved along, so a node held by a
                                        // separate neighbouring edge follows the snap.
                                        foreach (MeshEdge second in module.BorderEdges)
                                        {
                                            if (!ReferenceEquals(edge, second) && second.End.IsNear(vOwn, 0.00001))
                                            {
                                                second.End.MoveTo(otherEdge.End);
                                                second.UpdateLength();
                                                foreach (MeshEdge x in second.End.Edges)
                                                {
                                                    x.UpdateLength();
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            // Second test for the other end: this zone's end node against the
                            // neighbour's start node, with the same distance and direction rules.
                            dist = edge.End.DistanceTo(otherEdge.Start);
                            if (dist > mc_eps_lin && dist < maxDist)
                            {
                                Vector2 otherDir = otherEdge.GetVector() / otherEdge.Length;
                                if (Math.Abs(dir.DotProduct(otherDir) + 1.0) < 0.000001 && edge.Length > otherEdge.Length - mc_eps_lin)
                                {
                                    Vector2 vOwn = edge.End.ToVector2();
                                    Vector2 vOther = otherEdge.Start.ToVector2();
                                    if (module.IsOnContour(vOwn) && other.IsOnContour(vOther))
                                    {
                                        if (!module.IsSymbolCorner(vOwn))
                                        {
                                            edge.End.MoveTo(otherEdge.Start);
                                            edge.UpdateLength();
                                            foreach (MeshEdge x in edge.End.Edges)
                                            {
                                                x.UpdateLength();
                                            }
                                            // Same follow-up for the end node. Here other border
                                            // edges whose start lies within the wider tolerance of
                                            // 0.005 of the old position are moved as well.
                                            foreach (MeshEdge second in module.BorderEdges)
                                            {
                                                if (!ReferenceEquals(edge, second) && second.Start.IsNear(vOwn, 0.005))
                                                {
                                                    second.Start.MoveTo(otherEdge.Start);
                                                    second.UpdateLength();
                                                    foreach (MeshEdge x in second.End.Edges)
                                                    {
                                                        x.UpdateLength();
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Same validity check as the join methods: elements left degenerate by the snapping
            // are removed from Elements.
            invalid = new List<MeshElement>();
            foreach (MeshElement e in touched)
            {
                try
                {
                    e.UpdateEdgeLengths();
                    Poly2 poly = e.ToPolygon();
                    if (poly.Points.Count < 3)
                    {
                        invalid.Add(e);
                    }
                    else
                    {
                        poly.RemoveDuplicates();
                        if (Math.Abs(poly.Area) < mc_eps_lin)
                        {
                            invalid.Add(e);
                        }
                    }
                }
                catch
                {
                    invalid.Add(e);
                }
            }
            foreach (MeshElement e in invalid)
            {
                Elements.Remove(e);
            }
        }

        /// <summary>
        /// Collects the edges without a twin and sorts them longest first. From that sorted list
        /// FindSplitBorderEdges builds the records of edges that other border edges meet only in
        /// part. Both outputs are replaced, so the caller's lists are not reused.
        /// </summary>
        private void BorderElements(out List<MeshEdge> bordNodes, out List<BorderEdgeSplit> ExtraLine)
        {
            if (isModule)
            {
                SendMeshInfo(TF.L(31975), TF.L(32000) + Resources.Strings.meshJoinBorder, TF.L(32248));
            }
            bordNodes = GetBorderElementsList();

            SortByLengthDescending(bordNodes);

            /// build extralines for each element and the records
            ExtraLine = FindSplitBorderEdges(bordNodes);
        }

        private List<MeshEdge> GetBorderElementsList()
        {
            // Walks Elements in order and keeps each edge that has no twin. Each owning element is
            // noted once and gets its edge lengths refreshed, so the later sort by length uses
            // current values.
            List<MeshElement> tmpRec = new List<MeshElement>();
            List<MeshEdge> bordNodes = new List<MeshEdge>();
            foreach( MeshElement e in Elements )
            { 
                foreach( MeshEdge elp in e.Edges )
                {
                    if (elp.Twin == null)
                    {
                        if (!tmpRec.Contains(elp.Element))
                        {
                            tmpRec.Add(elp.Element);
                        }        

                        bordNodes.Add(elp);
                    }
                }
            }

            foreach( MeshElement vre in tmpRec )
            {
                vre.UpdateEdgeLengths();
            }
            return bordNodes;
        }

        /// <summary>
        /// Teilt die Elemente an den Zusatzlinien
        /// </summary>
        /// <param name="ExtraLine"></param>
        /// <param name="atTime"></param>
        private void SplitExLines(  List<BorderEdgeSplit> ExtraLine, out bool atTime)
        {
            // Applies each split record to its element. If an earlier record already replaced that
            // element, a part created earlier is found through IndexU, IndexV and an overlapping
            // edge and split instead. atTime is set when a record cannot be placed.
            if (this.isModule)
            {
                SendMeshInfo( TF.L(31975), TF.L(32000) + Resources.Strings.meshBordersTogether ,TF.L(32281) );
            }
            atTime = false;

            List<MeshElement> tmpRec = new List<MeshElement>();
            List<MeshElement> atel = new List<MeshElement>();
            foreach( BorderEdgeSplit vr in ExtraLine )
            {
                MeshElement elem = vr.Edge.Element;

                // tmpRec gathers every element owning an edge of the record's element.
                foreach (MeshEdge p in elem.Edges)
                {
                    if (!tmpRec.Contains(p.Element))
                    {
                        tmpRec.Add(p.Element);
                    }
                }

                // An element no longer in Elements was replaced by an earlier split in this loop.
                // Its parts are in atel, so the search looks there for a part with the same IndexU
                // and IndexV whose edge overlaps the record's edge.
                if (Elements.IndexOf(elem) < 0)
                {
                    MeshEdge elpoint = null;
                    foreach (MeshElement rec in atel)
                    {
                        if (rec.IndexU == elem.IndexU && rec.IndexV == elem.IndexV)
                        {
                            foreach (MeshEdge point in rec.Edges)
                            {
                                if (vr.Edge.Overlaps(point))
                                {
                                    elpoint = point;
                                    break;
                                }
                            }

                            if (elpoint != null)
                                break;
                        }
                    }
                    
                    // If no part matched, elem stays null and the record is counted as not
                    // applied.
                    elem = null;
                    if (elpoint != null) 
                    {
                        elem = elpoint.Element;
                    }
                }

                if (elem == null)
                {
                    atTime = true;
                }
                else
                {
                    // Only a split yielding more than one part changes the mesh. The parts are
                    // kept in atel so later records for the same original can still find them.
                    List< MeshElement > lnew = elem.Split(vr.Edge, vr.EdgesOnIt) ;
                    
                    if(lnew.Count > 1 )
                    {
                        atel.AddRange(lnew);
                        
                            // The first part takes the element's slot and the rest are appended.
                            // If the element is not in Elements, nothing is inserted and atTime
                            // flags it.
                            int idx = Elements.IndexOf(elem);
                            if ( idx >= 0)
                            {
                                Elements[idx] = lnew[0];
                                for (int iFirst = 1; iFirst < lnew.Count; iFirst++)
                                {
                                    Elements.Add(lnew[iFirst]);
                                }
                            }
                            else
                            {
                                atTime = true;
                            }
                    }
                }
            }
        }

        /// <summary>
        /// Entfernt zu kurze Kanten und entartete Elemente
        /// </summary>
        protected bool RemoveShortEdges()
        {
            // Repairs or drops elements with very short edges or tiny area, and returns whether
            // anything changed. Edges below mc_min_eele (1e-7) are removed from an element. With
            // more than 2 edges left, the element keeps its shorter edge array unless its area
            // falls below 1e-8; with 2 or fewer it is dropped. Example: a quad with one edge of
            // 5e-8 becomes a 3-edge element.
            if ( isModule )
            {
                SendMeshInfo( TF.L(31975), TF.L(32000) + Resources.Strings.meshRemoveShortEdges, TF.L(32316) );
            }


            List<MeshElement> elementlist = new List<MeshElement>();

            bool bChange = false;
            foreach (MeshElement e in Elements)
            {
                try
                {
                    e.UpdateEdgeLengths();

                    bool bShortEle = false;
                    foreach (MeshEdge rdp in e.Edges)
                    {
                        if (rdp.Length < mc_min_eele)
                        {
                            bShortEle = true;
                            bChange = true;
                            break;
                        }
                    }

                    if (bShortEle)
                    {
                        List<MeshEdge> lpValid = new List<MeshEdge>();
                        foreach( MeshEdge p in e.Edges )
                        {
                            if (p.Length > mc_min_eele)
                            {
                                lpValid.Add(p);
                            }
                        }
                        if (lpValid.Count > 2)
                        {
                            if (lpValid.Count != e.Edges.Length)
                            {
                                e.Edges = new MeshEdge[lpValid.Count];
                                for (int ii = 0; ii < lpValid.Count; ii++)
                                {
                                    e.Edges[ii] = lpValid[ii];
                                }
                            }
                            if (Math.Abs(e.ToPolygon().Area) < mc_eps_lin)
                                elementlist.Add(e);
                        }
                        else
                        {
                            elementlist.Add(e);
                        }
                    }
                    else
                    {
                        // Elements without a short edge are checked by signed area. Anything under
                        // 1e-8 is dropped, including a negative signed area, not only a near-zero
                        // one.
                        e.Area = e.GetSignedArea();
                        if( e.Area < mc_eps_lin )
                            elementlist.Add(e);
                    }
                }
                catch
                {
                    // An element whose checks throw is dropped like a degenerate one.
                    elementlist.Add(e);
                }
            }

            foreach (MeshElement rd in elementlist)
            {
                // The removed element is also taken out of its module's Elements, so module lists never
                // keep dropped elements.
                if (rd.Owner != null &&  rd.Owner is MeshZone )
                {
                    ((MeshZone)rd.Owner).Elements.Remove(rd);
                }
                Elements.Remove(rd);
                
                bChange = true;
            }

            // Twins are relinked only when an element was changed or removed. Finding a short edge
            // counts as a change even if the element is kept.
            if (bChange)
                LinkNodes(Elements);

            return bChange;
        }


        /// <summary>
        /// Prüft die Dreiecke aller Elemente
        /// </summary>
        /// <param name="withTransform"></param>
        /// <param name="limitPoteleke"></param>
        /// <param name="maxCountEleAtLine"></param>
        /// <returns>Count of wrong elements</returns>
        public int GetInfoTriangles(bool withTransform, double limitPoteleke, int maxCountEleAtLine )
        {
            // Forwards to the overload that takes an element list, passing this mesh's Elements.
            return GetInfoTriangles( this.Elements, withTransform, limitPoteleke, maxCountEleAtLine );
        }

        /// <summary>
        /// Liefert für jedes auffällige Element dessen längste Kante
        /// </summary>
        private static List<MeshEdge> GetLongestEdges(List<MeshElement> elements, double limit, int maxCount)
        {
            // For each element that is elongated by IsElongated with the given limit and whose
            // Level is below maxCount, returns its longest edge. Elements that are Marked but not
            // Enabled are skipped, as are fixed elements, and Area is refreshed on every checked
            // element. With edges 3, 4 and 5 the edge of length 5 is returned; on a tie the first
            // edge wins, since only a strictly longer edge replaces it.
            List<MeshEdge> result = new List<MeshEdge>();
            foreach (MeshElement e in elements)
            {
                if (e.Marked && !e.Enabled) continue;

                if (!e.Fixed)
                {
                    e.Area = e.GetSignedArea();
                    if (e.IsElongated(limit, e.Area) && e.Level < maxCount)
                    {
                        MeshEdge longest = e.Edges[0];
                        for (int idx = 1; idx < e.Edges.Length; idx++)
                        {
                            if (e.Edges[idx].Length > longest.Length)
                            {
                                longest = e.Edges[idx];
                            }
                        }
                        result.Add(longest);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Liefert für jedes auffällige Element dessen längste Kante
        /// </summary>
        private static List<MeshEdge> GetLongestEdges(List<MeshElement> elements, double limit)
        {
            // Same as the overload above but without the Marked, Enabled or Level filters: only
            // fixed elements are skipped.
            List<MeshEdge> result = new List<MeshEdge>();
            foreach (MeshElement e in elements)
            {
                if (!e.Fixed)
                {
                    e.Area = e.GetSignedArea();
                    if (e.IsElongated(limit, e.Area))
                    {
                        MeshEdge longest = e.Edges[0];
                        for (int idx = 1; idx < e.Edges.Length; idx++)
                        {
                            if (e.Edges[idx].Length > longest.Length)
                            {
                                longest = e.Edges[idx];
                            }
                        }
                        result.Add(longest);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Sortiert die Kanten absteigend nach ihrer Länge (Shellsort)
        /// </summary>
        /// <param name="list"></param>
        private static void SortByLengthDescending(List<MeshEdge> list)
        {
            // Shellsort with gaps count/2, count/4, ... down to 1. For 5 edges the gaps are 2 and
            // then 1. A pair is swapped while the earlier edge is shorter, so the longest edge
            // ends first. The order of equal lengths is not kept, and an empty list does nothing.
            int count = list.Count;
            for (int gap = count / 2; gap > 0; gap /= 2)
            {
                for (int idx = gap; idx < count; idx++)
                {
                    int j = idx - gap;
                    while (j >= 0 && list[j].Length < list[j + gap].Length)
                    {
                        MeshEdge tmp = list[j];
                        list[j] = list[j + gap];
                        list[j + gap] = tmp;
                        j -= gap;
                    }
                }
            }
        }

        /// <summary>
        /// Nimmt die Linie auf, wenn genau ein Endpunkt innerhalb der Kante liegt
        /// </summary>
        private static void SortBorderLines( List<BorderEdgeSplit> lines, BorderEdgeSplit rv )
        {
            // The start and end of the first edge in EdgesOnIt are projected onto the record's
            // edge, and the parameters are scaled by its length to give distances along it. The
            // record is kept only if exactly one end of that span lies strictly inside the edge.
            // With length 1, a span of 0 to 0.4 is kept, 0.2 to 0.6 is rejected as fully inside,
            // and 0 to 1 is rejected as covering the edge.
            MeshEdge cliner = rv.Edge;
            MeshEdge cBRO = rv.EdgesOnIt[0];

            double CpRod = cliner.GetParameter(cBRO.Start) * cliner.Length;
            double CpRou = cliner.GetParameter(cBRO.End) * cliner.Length;

            double mc_min_precision = mc_eps_lin * 2.0;
            double a, e, lin_min, lin_max;
            lin_min = Math.Min(CpRod, CpRou);
            a = lin_min;
            lin_max = Math.Max(CpRod, CpRou);
            e = lin_max;
            // A span ending before the edge begins, or starting after it ends, within twice
            // mc_eps_lin, does not touch the edge at all.
            if (e < mc_min_precision) return;

            if (a > cliner.Length - mc_min_precision) return;

            if (a < mc_min_precision && e > cliner.Length - mc_min_precision )
            {
                return;
            }
            if (a > mc_min_precision && e < cliner.Length - mc_min_precision )
            {
                return;
            }
            lines.Add(rv);

        }

        /// <summary>
        /// Prüft, ob einer der Werte innerhalb der Kante liegt
        /// </summary>
        /// <param name="vr"></param>
        /// <param name="lin_min"></param>
        /// <param name="lin_max"></param>
        /// <returns></returns>
        private static bool Dims(MeshEdge vr, double lin_min, double lin_max)
        {
            // True if either value lies strictly inside the edge, with a margin of 1e-8 at both
            // ends. For length 1, the pair (0, 0.5) is true, while (0, 1) is false because both
            // values sit on the ends.
            if ((lin_min > mc_eps_lin) && (lin_min < vr.Length - mc_eps_lin) ||
                (lin_max > mc_eps_lin) && (lin_max < vr.Length - mc_eps_lin))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Sortiert die Elemente absteigend nach ihrer Höhe (Shellsort)
        /// </summary>
        /// <param name="list"></param>
        private static void SortElementsByHeight(List<MeshElement> list)
        {
            // Shellsort by Value, largest first. Values within 1e-9 of each other are not swapped.
            int count = list.Count;
            for (int gap = count / 2; gap > 0; gap /= 2)
            {
                for (int idx = gap; idx < count; idx++)
                {
                    int j = idx - gap;
                    while (j >= 0 && list[j].Value < list[j + gap].Value - 0.000000001)
                    {
                        MeshElement tmp = list[j];
                        list[j] = list[j + gap];
                        list[j + gap] = tmp;
                        j -= gap;
                    }
                }
            }
        }

        /// <summary>
        /// Sortiert Elemente und zugehörige Kanten absteigend nach der Kantenlänge (Shellsort)
        /// </summary>
        private static void SortPairsByLength(List<MeshElement> elements, List<MeshEdge> edges)
        {
            // Sorts two parallel lists by edge length, longest first, swapping elements and edges
            // together so that index i keeps pairing the same element and edge. The count comes
            // from elements, so edges must be at least as long. Lengths within 1e-6 are not
            // swapped.
            int count = elements.Count;
            for (int gap = count / 2; gap > 0; gap /= 2)
            {
                for (int idx = gap; idx < count; idx++)
                {
                    int j = idx - gap;
                    while (j >= 0 && edges[j].Length < edges[j + gap].Length - 0.000001)
                    {
                        MeshElement tmpElement = elements[j];
                        elements[j] = elements[j + gap];
                        elements[j + gap] = tmpElement;
                        MeshEdge tmpEdge = edges[j];
                        edges[j] = edges[j + gap];
                        edges[j + gap] = tmpEdge;
                        j -= gap;
                    }
                }
            }
        }

        /// <summary>
        /// Berechnet die Kantenlängen neu und verbindet gleiche Kanten verschiedener Elemente
        /// </summary>
        private void LinkNodes(List<MeshElement> elements)
        {
            // Rebuilds every twin link of the given elements. All twins are cleared and each
            // length is recomputed from the current node positions. Then each edge is paired with
            // the first edge that runs the reverse way within 1e-7. Both variants compare edges
            // pairwise, so the cost grows with the square of the edge count.
            List<MeshEdge> nodes;
            if (isModule)
            {
                string text = string.Format(TF.L(32480), Resources.Strings.meshMeshing, elements.Count, Resources.Strings.meshElements);
                SendMeshInfo(TF.L(31975), text);
            }

            nodes = new List<MeshEdge>();
            foreach( MeshElement vp in elements )
            {
                foreach( MeshEdge vpl in vp.Edges )
                {
                    // Clearing first ensures links to edges of removed or split elements do not
                    // survive the rebuild.
                    vpl.Twin = null;
                    vpl.Length = vpl.End.DistanceTo( vpl.Start );
                    nodes.Add(vpl);
                }
            }

            if (!isModule)
            {
                // list2 holds the edges not yet paired. A matched pair leaves it, so neither edge
                // can be matched again.
                MeshEdge ze = null;
                List<MeshEdge> list2 = new List<MeshEdge>(nodes);
                foreach( MeshEdge bn in nodes )
                {
                    ze = null;
                    if (bn.Twin == null)
                    {
                        foreach (MeshEdge zc in list2)
                        {
                            if (bn.IsReverseOf(zc, 0.0000001))
                            {
                                ze = zc;
                                bn.Twin = zc;
                                zc.Twin = bn;
                                break;
                            }
                        }
                    }

                    if (ze != null)
                    {
                        list2.Remove(bn);
                        list2.Remove(ze);
                    }
                }
            }
            else
            {
                // Module variant: each edge still without a twin searches only the edges after it
                // in the list, and progress goes out about every tenth edge. Math.Max keeps the
                // modulus at least 1.
                int iCount = 0, iMod = Math.Max(1, nodes.Count / 10);
                for (int idx = 0, cnt = nodes.Count; idx < cnt; idx++)
                {
                    if ((iCount = iCount + 1) % iMod == 0) 
                        SendMeshInfo(TF.L(31975), string.Format(TF.L(32233), iCount));

                    if (nodes[idx].Twin == null)
                    {
                        MeshEdge zp1 = nodes[idx];
                        for (int idx2 = idx + 1; idx2 < cnt; idx2++ )
                        {
                            MeshEdge zp2 = nodes[idx2];
                            if (zp1.IsReverseOf(zp2, 0.0000001))
                            {
                                zp1.Twin = zp2;
                                zp2.Twin = zp1;
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Verfeinert das Netz aller Module
        /// </summary>
        /// <returns></returns>
        public bool RefineMesh()
        {
            // Outside module mode, problem elements are first counted with withTransform true,
            // limit 6.0 and a cap of 99999. Then every zone bisects its long elements, and only
            // after all zones have done so does each zone smooth with 8 and 0.001. Any exception
            // is logged with its stack trace and returns false.
            try
            {
                SendMeshInfo(TF.L(32503), null);
                if (psidetail.PsiProps.Modus != ePsiThermModus.psiTherm_Module)
                {
                    GetInfoTriangles(true, 6.0, 99999);
                }
                foreach (MeshZone m in Modules)
                {
                    m.BisectLongElements();
                }
                foreach (MeshZone m in Modules)
                {
                    m.Smooth(8, 0.001);
                }
                SendMeshInfo(TF.L(32534), null);
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Liefert den vorhandenen gleichen Knoten oder nimmt den Knoten neu auf
        /// </summary>
        public MeshNode GetOrAddNode(MeshNode node)
        {
            // Returns the first node in Knoten for which IsSameAs holds; the argument is then
            // discarded. Each lookup scans the whole list, so referencing all nodes costs time
            // growing with the square of the node count.
            foreach (MeshNode k in Knoten)
            {
                if (k.IsSameAs(node))
                {
                    return k;
                }
            }
            // Index is the node's position in Knoten. The solver receives Index + 1, so node numbers are
            // 1-based there.
            node.Index = Knoten.Count;
            // A newly kept node starts with no attached edges, so links from earlier passes do not
            // carry over.
            if (node.Edges != null)
            {
                node.Edges.Clear();
            }
            Knoten.Add(node);
            return node;
        }

        /// <summary>
        /// Liefert den vorhandenen gleichen Knoten (zuerst im Modul des Elements) oder nimmt den Knoten neu auf
        /// </summary>
        public MeshNode GetOrAddNode(MeshElement element, MeshNode node)
        {
            // Nodes with Zone set, or IsFixed true, are always searched globally and never in the module
            // cache.
            if (node.Zone != null || node.IsFixed)
            {
                return GetOrAddNode(node);
            }
            // An element without a MeshZone owner falls back to the global lookup.
            MeshZone module = element.Owner as MeshZone;
            if (module == null)
            {
                return GetOrAddNode(node);
            }
            // The zone's own node list is searched first, then the global Knoten. A match found
            // only globally is returned but not added to the zone's Nodes.
            foreach (MeshNode k in module.Nodes)
            {
                if (k.IsSameAs(node))
                {
                    return k;
                }
            }
            foreach (MeshNode k in Knoten)
            {
                if (k.IsSameAs(node))
                {
                    return k;
                }
            }
            // A new node is numbered by its position in Knoten and recorded both globally and in
            // the zone's Nodes, so later elements of the same zone find it in the zone's list.
            node.Index = Knoten.Count;
            if (node.Edges != null)
            {
                node.Edges.Clear();
            }
            Knoten.Add(node);
            module.Nodes.Add(node);
            return node;
        }

        /// <summary>
        /// Liefert den vorhandenen Knoten innerhalb der Toleranz oder nimmt den Knoten neu auf
        /// </summary>
        public MeshNode GetOrAddNode(MeshNode node, double tolerance)
        {
            // Uses a distance tolerance instead of IsSameAs. The first node within tolerance wins,
            // so which node is kept depends on the order of Knoten.
            foreach (MeshNode k in Knoten)
            {
                if (k.IsNear(node, tolerance))
                {
                    return k;
                }
            }
            node.Index = Knoten.Count;
            if (node.Edges != null)
            {
                node.Edges.Clear();
            }
            Knoten.Add(node);
            return node;
        }

        /// <summary>
        /// Returns null in this class; being virtual, it can be overridden by a derived class.
        /// </summary>
        public virtual IFvmHeat2D CreateFvmHeat(SolverValue detail)
        {
            return null;
        }

        /// <summary>
        /// Forwards to the overload with the flag set to true and drops the list of border edges
        /// that overload returns.
        /// </summary>
        public virtual HeatConduction2D CreateHeatConduction(SolverValue detail)
        {
            List<MeshEdge> borderNodes = null;
            return CreateHeatConduction(detail, true, out borderNodes);
        }

        /// <summary>
        /// Überträgt die Randkanten als Randbedingungen an den Löser und beschriftet die Randelemente
        /// </summary>
        internal static void SetBoundaries(List<BoundaryLine> boundaries, HeatConduction2D heat, List<MeshEdge> borderNodes, bool lettering)
        {
            // Assigns each border edge to a boundary line and passes it to the solver. The edge
            // nodes need their Index set, as ReferenceNodes does. Edges on no boundary line go
            // into one boundary of their own, with type 2 and both values 0.
            List<MeshEdge> unassigned = new List<MeshEdge>();
            int boundaryNo, lineNo;
            foreach (BoundaryLine boundary in boundaries)
            {
                boundary.MeshEdges.Clear();
            }
            foreach (MeshEdge edge in borderNodes)
            {
                // The matching tolerance is 0.0005 but shrinks to half the edge length when 0.0005
                // exceeds 1.5 times that length. For an edge of 0.0002, 1.5 × 0.0002 = 0.0003 <
                // 0.0005, so the tolerance becomes 0.0001. For an edge of 0.001 it stays 0.0005.
                double tolerance = 0.0005;
                if (tolerance > edge.Length * 1.5)
                {
                    tolerance = edge.Length * 0.5;
                }
                Vector2 p1 = edge.Start.ToVector2();
                Vector2 p2 = edge.End.ToVector2();
                // FindBoundary returns the first match, so an edge lying on two boundary lines
                // goes to the one that comes first in the list.
                BoundaryLine found = FindBoundary(boundaries, p1, p2, tolerance);
                if (found != null)
                {
                    found.MeshEdges.Add(edge);
                }
                else
                {
                    unassigned.Add(edge);
                }
            }

            boundaryNo = 1;
            lineNo = 1;
            if (unassigned.Count > 0)
            {
                foreach (MeshEdge edge in unassigned)
                {
                    heat.ExternStep004_SetBoundary(lineNo++, boundaryNo, edge.Start.Index + 1, edge.End.Index + 1, 2, 0.0, 0.0);
                }
                boundaryNo++;
            }

            if (lettering)
            {
                // All lettering lists are cleared first. A boundary element shared by several
                // boundary lines is therefore initialised only once below, on its first visit.
                foreach (BoundaryLine boundary in boundaries)
                {
                    BoundaryElement element = boundary.Element as BoundaryElement;
                    if (element != null)
                    {
                        element.LetteringList.Clear();
                    }
                }
            }

            foreach (BoundaryLine boundary in boundaries)
            {
                BoundaryElement element = boundary.Element as BoundaryElement;
                if (element != null && lettering)
                {
                    if (element.LetteringList.Count < 1)
                    {
                        element.InitLettering();
                    }
                }
                // Only boundaries that received edges get a BoundaryNumber and lettering. Their
                // type and values go to the solver with each edge.
                if (boundary.MeshEdges.Count > 0)
                {
                    boundary.BoundaryNumber = boundaryNo;
                    foreach (MeshEdge edge in boundary.MeshEdges)
                    {
                        heat.ExternStep004_SetBoundary(lineNo++, boundaryNo, edge.Start.Index + 1, edge.End.Index + 1, boundary.Type, boundary.Value1, boundary.Value2);
                    }
                    if (element != null && lettering)
                    {
                        element.SetLettering(boundary.Line, boundaryNo);
                    }
                    boundaryNo++;
                }
            }
        }

        /// <summary>
        /// Referenziert alle Elementknoten global und zählt die Dreiecke
        /// </summary>
        private int ReferenceNodes(List<MeshEdge> bordNodes)
        {
            // Gives all elements shared node objects, collects the edges without a twin into
            // bordNodes, and returns the number of solver triangles. Knoten is rebuilt from
            // scratch, so node indices are reassigned on every call. Each triangle counts 1 and
            // each quad 2; for 10 triangles and 5 quads the result is 20. Any other edge count
            // throws.
            if (isModule)
            {
                SendMeshInfo(TF.L(31975), TF.L(32000) + Resources.Strings.meshGlobalRef, TF.L(32651));
            }
            Knoten.Clear();
            int triangles = 0;
            if (!isModule)
            {
                foreach (MeshElement e in Elements)
                {
                    foreach (MeshEdge xe in e.Edges)
                    {
                        // Each edge's start is replaced by the shared node. Then every edge's end
                        // is set to the next edge's start, and the last edge's end to the first
                        // edge's start. A triangle ends as A→B, B→C, C→A on shared nodes.
                        xe.Start = GetOrAddNode(xe.Start);
                        if (xe.Twin == null)
                        {
                            bordNodes.Add(xe);
                        }
                    }
                    for (int idx = 1; idx < e.Edges.Length; idx++)
                    {
                        e.Edges[idx - 1].End = e[idx].Start;
                    }
                    e.Edges[e.Edges.Length - 1].End = e.Edges[0].Start;
                    if (e.Edges.Length == 3)
                    {
                        triangles++;
                    }
                    else if (e.Edges.Length == 4)
                    {
                        triangles += 2;
                    }
                    else
                    {
                        throw new Exception(TF.L(32696) + e.Edges.Length.ToString());
                    }
                }
            }
            else
            {
                // Module variant: each zone's node list is emptied first, nodes are looked up
                // through the element's zone, and progress goes out about every tenth element.
                int iCount = 0;
                int iPart = Math.Max(1, Elements.Count / 10);
                foreach (MeshZone m in Modules)
                {
                    m.Nodes.Clear();
                }
                foreach (MeshElement e in Elements)
                {
                    foreach (MeshEdge xe in e.Edges)
                    {
                        xe.Start = GetOrAddNode(e, xe.Start);
                        if (xe.Twin == null)
                        {
                            bordNodes.Add(xe);
                        }
                    }
                    for (int idx = 1; idx < e.Edges.Length; idx++)
                    {
                        e.Edges[idx - 1].End = e[idx].Start;
                    }
                    e.Edges[e.Edges.Length - 1].End = e.Edges[0].Start;
                    if (e.Edges.Length == 3)
                    {
                        triangles++;
                    }
                    else if (e.Edges.Length == 4)
                    {
                        triangles += 2;
                    }
                    else
                    {
                        throw new Exception(TF.L(32696) + e.Edges.Length.ToString());
                    }
                    if ((iCount = iCount + 1) % iPart == 0)
                    {
                        SendMeshInfo(TF.L(31975), string.Format(TF.L(32233), iCount));
                    }
                }
            }
            return triangles;
        }

        /// <summary>
        /// Referenziert alle Elementknoten global mit Toleranz und zählt die Dreiecke
        /// </summary>
        private int ReferenceNodes(List<MeshEdge> bordNodes, double tolerance)
        {
            // Same as the other ReferenceNodes, but nodes within the given distance are merged
            // through GetOrAddNode with a tolerance. There is no zone cache and no progress
            // message.
            Knoten.Clear();
            int triangles = 0;
            foreach (MeshElement e in Elements)
            {
                foreach (MeshEdge xe in e.Edges)
                {
                    xe.Start = GetOrAddNode(xe.Start, tolerance);
                    if (xe.Twin == null)
                    {
                        bordNodes.Add(xe);
                    }
                }
                for (int idx = 1; idx < e.Edges.Length; idx++)
                {
                    e.Edges[idx - 1].End = e[idx].Start;
                }
                e.Edges[e.Edges.Length - 1].End = e.Edges[0].Start;
                if (e.Edges.Length == 3)
                {
                    triangles++;
                }
                else if (e.Edges.Length == 4)
                {
                    triangles += 2;
                }
                else
                {
                    throw new Exception(TF.L(32696) + e.Edges.Length.ToString());
                }
            }
            return triangles;
        }

        /// <summary>
        /// Sucht die Randbedingung, auf deren Linie die Kante p1-p2 liegt
        /// </summary>
        private static BoundaryLine FindBoundary(List<BoundaryLine> boundaries, Vector2 p1, Vector2 p2, double tolerance)
        {
            // A boundary matches if the edge overlaps its line within the tolerance, or if both
            // endpoints match the line's ends in either direction; the first matching boundary is
            // returned.
            foreach (BoundaryLine boundary in boundaries)
            {
                if (Vector2.OverlapingTwoLines(p1, p2, boundary.Line.p1, boundary.Line.p2, tolerance, -tolerance))
                {
                    return boundary;
                }
                if (p1.NearEqual(boundary.Line.p1, tolerance) && p2.NearEqual(boundary.Line.p2, tolerance))
                {
                    return boundary;
                }
                if (p1.NearEqual(boundary.Line.p2, tolerance) && p2.NearEqual(boundary.Line.p1, tolerance))
                {
                    return boundary;
                }
            }
            return null;
        }

        /// <summary>
        /// Überträgt ein Element als ein oder zwei Dreiecke an den Löser
        /// </summary>
        private static void SetElement(HeatConduction2D heat, int material, ref int index, MeshElement element, SolverValue detail, bool flag)
        {
            // index is passed by ref and advanced once per solver triangle, so the caller's
            // counter continues across elements. Tag records the solver numbers used for this
            // element. A triangle becomes one solver element numbered index - 1 after the
            // increment.
            if (element.Edges.Length == 3)
            {
                heat.ExternStep004_SetElement(index++, element.Edges[0].Start.Index + 1, element.Edges[1].Start.Index + 1, element.Edges[2].Start.Index + 1, material, flag);
                element.Tag = new SolverTriangles(index - 1);
                return;
            }
            if (element.Edges.Length == 4)
            {
                // The two diagonals are node 0 to node 2 and node 1 to node 3 (hd[0].End is node
                // 1). The shorter one splits the quad, and ties within 1e-4 go to the 0–2
                // diagonal.
                double diagonal1 = element.Edges[0].Start.DistanceTo(element.Edges[2].Start);
                double diagonal2 = element.Edges[0].End.DistanceTo(element.Edges[2].End);
                // A square of side 1 has two equal diagonals of about 1.414, so it splits along
                // 0–2 into triangles 0-1-2 and 2-3-0. A rhombus with diagonal 0–2 of length 2 and
                // diagonal 1–3 of length 1 splits into 0-1-3 and 1-2-3.
                if (diagonal1 < diagonal2 + 0.0001)
                {
                    heat.ExternStep004_SetElement(index++, element.Edges[0].Start.Index + 1, element.Edges[1].Start.Index + 1, element.Edges[2].Start.Index + 1, material, flag);
                    heat.ExternStep004_SetElement(index++, element.Edges[2].Start.Index + 1, element.Edges[3].Start.Index + 1, element.Edges[0].Start.Index + 1, material, flag);
                    element.Tag = new SolverTriangles(index - 2, index - 1);
                    return;
                }
                heat.ExternStep004_SetElement(index++, element.Edges[0].Start.Index + 1, element.Edges[1].Start.Index + 1, element.Edges[3].Start.Index + 1, material, flag);
                heat.ExternStep004_SetElement(index++, element.Edges[1].Start.Index + 1, element.Edges[2].Start.Index + 1, element.Edges[3].Start.Index + 1, material, flag);
                element.Tag = new SolverTriangles(index - 2, index - 1);
                return;
            }
            // Elements with other than 3 or 4 edges cannot be passed to the solver and raise an
            // exception.
            throw new Exception(TF.L(32696) + element.Edges.Length.ToString());
        }

        /// <summary>
        /// Holds a single bool that is read and written through the Value property.
        /// </summary>
        private class returnValues
        {
            private bool _ok;
            public bool Value
            {
                get { return _ok;}
                set { _ok = value; }
            }
        }
    }
}
