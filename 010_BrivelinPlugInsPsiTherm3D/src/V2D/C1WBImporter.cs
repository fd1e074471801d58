/*
 * Reads an XML file whose root is brivelin and turns it into slab elements and boundary faces for
 * the active view's document. The constructor loads the file once and keeps its version and its
 * SlabNcBase node, so it must run before CreateSuperSlabElementsFromFile. That method parses the
 * outer and hole polygons of each SuperSlabElement, snaps nearly axis-parallel and nearly
 * overlapping edges across all polygons, builds one slab per outer polygon with hole slabs
 * referenced from it, and adds vertical boundary faces. Finally every element is shifted so the
 * outer polygons' bounding box starts at the origin, turned into the chosen plane, and has its
 * solid geometry built.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using System.Threading;
using System.Globalization;
using System.Drawing;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

using Brivelin.CyAEC.Materials;

using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;

using DortaRo.Elements.SlabElements;

namespace Brivelin.PlugIns.PsiTherm3D.V2D
{
    /// <summary>
    /// Imports the slab elements from a wbm file.
    /// </summary>
    public class C1WBImporter
    {
        // ==============================================================================================================
        // Public constants.
        // ==============================================================================================================

        /// <summary>
        /// The minimal version of the WBM-File.
        /// </summary>
        public const int MIN_VERSION = 2;

        #region Private Fields

        // ==============================================================================================================
        // Private variables.
        // ==============================================================================================================

        /// <summary>
        /// The actual view.
        /// </summary>
        private IView myView = null;

        private XmlNode myConstructionsNode = null;

        /// <summary>
        /// SlabNcBase node under Construction. It stays null when loading failed or the version is
        /// below 2; with a version of 2 or more and a null node, CreateSuperSlabElementsFromFile
        /// returns null.
        /// </summary>
        private XmlNode mySlabElementsNode = null;

        /// <summary>
        /// Read from the Version node in LoadParameters. It stays 0 when the file cannot be loaded
        /// or has no readable value, which makes CreateSuperSlabElementsFromFile throw
        /// WrongFileVersionException.
        /// </summary>
        private int myFoundVersion = 0;

        /// <summary>
        /// Plane selector read by TransformElementsToFloatingCoordinateSystem: 1 and 2 pick their
        /// own cases, while 0 and any other value take the default rotation. Each call to
        /// CreateSuperSlabElementsFromFile overwrites it.
        /// </summary>
        private int myPlane =1; 

        #endregion Private Fields


        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="T:C1WBImporter"/> class.
        /// </summary>
        /// <param name="activeView">The active view.</param>
        /// <param name="fileName">Name of the file.</param>
        public C1WBImporter(IView activeView, string fileName)
        {
            myView = activeView;

            // Parsing happens here only once, and every later call reuses the nodes kept from this
            // load. Load errors are swallowed and show up only as version 0 or a null slab node.
            this.LoadParameters(fileName);
        }

        #endregion Constructors

        #region Public Properties

        /// <summary>
        /// Gets or sets the found version wbm-file.
        /// </summary>
        /// <value>The found version.</value>
        public int FoundVersion
        {
            get { return myFoundVersion; }
            private set { myFoundVersion = value; }
        }

        #endregion Public Properties

        #region Public Methods

        /// <summary>
        /// Creates the slab elements from file.
        /// </summary>
        /// <returns>BaseObjectCollList.</returns>
        public BaseObjectCollList CreateSuperSlabElementsFromFile(int plane, double thickness)
        {
            // Kept in a field because the final transformation step reads it instead of taking a
            // parameter.
            myPlane = plane;

            var backup = Thread.CurrentThread.CurrentCulture;

            try
            {
                // Set the culture used for reading the numbers of the file.
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE", false);

                if (FoundVersion >= 2)
                {
                    if (mySlabElementsNode != null)
                    {
                        Poly2List poly2List = new Poly2List();
                        BaseObjectCollList bocl = new BaseObjectCollList();

                        // Order matters. The slab step fills poly2List with the outer polygons,
                        // whose bounding box the transformation later uses, and both slabs and
                        // boundary faces must be in bocl before the shared transformation moves
                        // them together.
                        CreateSuperSlabElements(thickness, bocl, poly2List);

                        // Boundary faces are not added to poly2List, so they do not affect the
                        // bounding box used for the shift to the origin.
                        CreateBoundaryElements(thickness, bocl);

                        TransformElementsToFloatingCoordinateSystem(thickness, bocl, poly2List);

                        // An empty result is reported as null rather than as an empty list, for
                        // example when no SuperSlabElement has a PointList and no boundary face
                        // was built.
                        return bocl.Count > 0 ? bocl : null;
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    // A failed load leaves the version at 0 and also lands here, so a missing or
                    // unreadable file is reported as a wrong version.
                    throw new WrongFileVersionException( String.Format(ResourceHelper.GetString("Error_WrongFileVersionInfo"), Environment.NewLine));
                }

            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                // Reset culture.
                Thread.CurrentThread.CurrentCulture = backup;
            }
        }

        #endregion Public Methods

        #region Private Methods

        /// <summary>
        /// Expects a SuperSlabElements child under SlabNcBase. Without it SelectSingleNode returns
        /// null, and the SelectNodes call on that result throws out of
        /// CreateSuperSlabElementsFromFile.
        /// </summary>
        private void CreateSuperSlabElements(double thickness, BaseObjectCollList bocl, Poly2List plist)
        {
            XmlNodeList elements = mySlabElementsNode.SelectSingleNode("SuperSlabElements").SelectNodes("SuperSlabElement");
            if (elements != null)
            {
                this.CreateSuperSlabElements(elements, thickness, bocl, plist);
            }
        }

        private void CreateBoundaryElements(double thickness, BaseObjectCollList bocl)
        {
            // The face constructor needs the view's document. Without a document no faces are
            // created, but the slab elements already in bocl are kept.
            if (myView.Document == null) { return; }
            XmlNode boundaryElementsNode = mySlabElementsNode.SelectSingleNode("BoundaryElements");
            // A missing BoundaryElements node is allowed and simply yields no faces.
            XmlNodeList boundaryElements = boundaryElementsNode != null ? boundaryElementsNode.SelectNodes("BoundaryElement") : null;
            if (boundaryElements != null)
            {
                SlabNcBaseProperties props = C1WBImporter.PreSetSlabNcBaseProperties(0);
                BoundaryAreaProperties areaProps = GetBoundaryAreaProperties();
                
                BaseObjectCollList addConnectors = new BaseObjectCollList(boundaryElements.Count);

                Poly3List poly3List = new Poly3List();
                foreach (XmlNode element in boundaryElements)
                {
                    try
                    {
                        XmlNodeList il = GetPointList(element);
                        if (il != null)
                        {
                            Poly3 poly3 = new Poly3();
                            // Only the first two points are read, because the loop breaks once two
                            // are stored. They span the bottom edge of a vertical face at z = 0.
                            foreach (XmlNode point in il)
                            {
                                double x = GetDoubleValue(point, "X");
                                double y = GetDoubleValue(point, "Y");
                                poly3.Points.Add(new Vector3(x, y, 0));
                                if (poly3.Points.Count > 1) { break; }
                            }
                            // With fewer than two points, Points[1] throws and the empty catch
                            // below skips this element. The same happens when a required child
                            // such as Color or PsiRs is missing or is not a number.
                            Vector3 v = Vector3.Normalize(poly3.Points[1] - poly3.Points[0]);
                            Vector3 normal = new Vector3(-v.y, v.x, 0);
                            // For a unit v the cross product's z is v.x·v.x + v.y·v.y = 1, so this
                            // test flips the normal. For example v = (1, 0, 0) gives (0, 1, 0),
                            // flipped to (0, -1, 0), so the normal ends up as (v.y, -v.x, 0).
                            if (Vector3.CrossProduct(v, normal).z > 0.9999) { normal *= -1; }

                            // The top edge is appended in reverse order so the four points run
                            // around a rectangle. For example (0,0,0) and (2,0,0) with thickness
                            // 0.3 give (0,0,0), (2,0,0), (2,0,0.3), (0,0,0.3).
                            int i1 = poly3.Points.Add(new Vector3(poly3.Points[1].x, poly3.Points[1].y, thickness));
                            int i2 = poly3.Points.Add(new Vector3(poly3.Points[0].x, poly3.Points[0].y, thickness));

                            // ortho turns each 3D corner into 2D through MultPoint, relative to
                            // the plane through the first point with the chosen normal. Its
                            // inverse ortho2 is given to the element as placement, which ties the
                            // 2D outline back to its 3D position.
                            Matrix34 ortho = new PlanePN(poly3.Points[0], normal).CreateInverseMatrix();
                            Matrix34 ortho2 = Matrix34.Invert(ortho);

                            Poly2 poly2 = new Poly2();

                            foreach (Vector3 point3 in poly3.Points)
                            {
                                poly2.Points.Add(new Vector2(ortho.MultPoint(point3)));
                            }
                            poly2.Closed = true;

                            // Each face gets its own clone of the base properties, so the per-face
                            // values set below do not leak into other faces or into the looked-up
                            // instance.
                            var connector = new BoundaryAreaElement(myView.Document, ortho2, poly2, areaProps.Clone() as BoundaryAreaProperties);


                            BoundaryAreaProperties ap = connector.AreaProps;
                            ap.Data.color = Color.FromArgb(GetIntValue(element, "Color"));

                            // Adiabat takes precedence over InsideElement. When neither flag reads
                            // as true, the face is an outside free boundary.
                            bool adiabat = GetBooleanValue(element, "Adiabat");
                            bool insideelement = GetBooleanValue(element, "InsideElement");
                            if(adiabat)
                            {
                                ap.Data.type = BoundaryType.adiabat;
                            }
                            else if(insideelement)
                            {
                                ap.Data.type = BoundaryType.insideFree;
                            }
                            else
                            {
                                ap.Data.type = BoundaryType.outsideFree;
                            }
                            ap.Data.name = GetParticularValue(element, "Name");
                            ap.Data.psiRs = GetDoubleValue(element, "PsiRs");
                            ap.Data.fRs = GetDoubleValue(element, "FRs");
                            ap.Data.psiTemp = GetDoubleValue(element, "PsiTemp");
                            ap.Data.fTemp = GetDoubleValue(element, "FTemp");


                            bocl.Add(connector);
                        }
                    }
                    catch
                    {
                        // do nothing
                    }
                }
            }
        }

        /// <summary>
        /// Loads the file.
        /// </summary>
        /// <param name="fileName">File name.</param>
        private void LoadParameters(string fileName)
        {
            // ==========================================================================================================
            // Load the file into the XML structure.
            // ==========================================================================================================
            try
            {
                XmlDocument xmlDoc = new XmlDocument();
                // With the resolver set to null, the loader does not fetch external resources such
                // as a referenced DTD or external entities.
                xmlDoc.XmlResolver = null;
                xmlDoc.Load(fileName);

                // The root must be named brivelin. Otherwise brivelinNode is null, the next access
                // throws, and the catch below leaves the version at 0.
                XmlNode brivelinNode = xmlDoc.SelectSingleNode("brivelin");

                // Versioninformation.
                FoundVersion = GetVersion(brivelinNode.SelectSingleNode("Version"));

                // Construction and SlabNcBase are looked up only for version 2 or later. A missing
                // Construction node throws and is swallowed, which leaves mySlabElementsNode null.
                if (FoundVersion >= 2)
                {

                    XmlNode constructionsNode = brivelinNode.SelectSingleNode("Construction");
                    myConstructionsNode = constructionsNode;

                    XmlNode slabNcBaseNode = constructionsNode.SelectSingleNode("SlabNcBase");
                    mySlabElementsNode = slabNcBaseNode;
                }
            }
            catch
            {
                // do nothing.
            }
        }

        #region Methods - Helper

        /// <summary>
        /// Each Point carries a Type. A value equal to the bounding-poly resource text starts a new
        /// outer polygon, a value equal to the normal resource text starts a new hole of the
        /// current outer polygon, and any other value continues the current polygon. Each outer
        /// polygon's Tag holds its own hole list, while a second flat list per element collects all
        /// holes for the snapping pass.
        /// </summary>
        private void CreateSuperSlabElements(XmlNodeList nodeList, double thickness, BaseObjectCollList bocl, Poly2List plist)
        {
            if (nodeList == null) { return; }

            // The marker texts come from resources and are compared exactly against each Point's
            // Type text, case included.
            string normal = ResourceHelper.GetString("WBImporter_XmlNodeName_Normal");
            string boundingPoly2 = ResourceHelper.GetString("WBImporter_XmlNodeName_BoundingPoly2");

            var props = C1WBImporter.PreSetSlabNcBaseProperties(thickness);
            var elemProps = GetElementProperties();

            BaseObjectCollList addConnectors = bocl;

            bool changed;
            // Both dictionaries are keyed by the SuperSlabElement node, so the outer polygons and
            // holes of one element can be found together after snapping.
            DicPolyLists polyDictionary = new DicPolyLists();
            DicPolyLists polyDictionaryOleder = new DicPolyLists();
            foreach (XmlNode superElement in nodeList)
            {
                List<Poly2> polylist = new List<Poly2>();
                List<Poly2> polylistolder = new List<Poly2>();
                List<Poly2> polylistallolder = new List<Poly2>();

                // An element without a PointList gets empty lists and produces no slab.
                XmlNodeList il = GetPointList(superElement);
                if (il != null)
                {
                    // Points before the first Type marker go into this initial polygon, which is
                    // not stored in either list. A hole marker before any outer marker reaches
                    // only the flat hole list, because the initial polylistolder belongs to no
                    // outer polygon.
                    Poly2 poly = new Poly2();
                    foreach (XmlNode point in il)
                    {
                        // Every Point needs a Type child. Without one, type is null and reading
                        // InnerText throws out of the import.
                        XmlNode type = point.SelectSingleNode("Type");
                        if (type.InnerText == boundingPoly2)
                        {
                            poly = new Poly2();
                            polylistolder = new List<Poly2>();
                            poly.Tag = polylistolder;
                            polylist.Add(poly);
                        }
                        else if (type.InnerText == normal)
                        {
                            poly = new Poly2();
                            polylistolder.Add(poly);
                            polylistallolder.Add(poly);
                        }
                        double x = GetDoubleValue(point, "X");
                        double y = GetDoubleValue(point, "Y");
                        poly.Points.Add(new Vector2(x, y));
                    }
                }
                // Points are cleaned in place by RemoveUnnecessaryPoints and RemoveDuplicates
                // before snapping, which builds one edge from each pair of consecutive points.
                SimplyfyPoly2List(polylist);
                SimplyfyPoly2List(polylistallolder);
                polyDictionary.Add(superElement, polylist);
                polyDictionaryOleder.Add(superElement, polylistallolder);
            }

            changed = false;
            // At most two snapping passes run, and the second runs only when the first changed
            // something, so it re-examines edges whose endpoints moved. A failed pass returns
            // before any slab is added.
            for (int itter = 0; itter < 2; itter++)
            {
                if (!PreCheckPointTolerances(polyDictionary, polyDictionaryOleder, ref changed)) { return; }
                if (!changed) { break; }
            }
            foreach (XmlNode superElement in nodeList)
            {
                List<Poly2> polylist = polyDictionary[superElement];
                List<Poly2> polylistolder = polyDictionaryOleder[superElement];

                foreach (Poly2 poly in polylist)
                {
                    poly.Closed = true;

                    // Only outer polygons go into plist, whose bounding box later fixes the shift
                    // to the origin; holes are not added.
                    int pi = plist.Add(poly);


                    // Each outer polygon gets fresh clones of the slab and element properties.
                    // They are filled from the element's node with the material values, the same
                    // lambda in all three directions and the fill colour.
                    SuperSlabProperties props1 = props.Clone() as SuperSlabProperties;

                    var material = GetAECMaterial(superElement);

                    SuperElement3DProperties ap1 = elemProps.Clone() as SuperElement3DProperties;
                    (ap1.Material as AECMaterial).CopyValuesFrom(material);

                    SetPropsByElement(superElement, ap1);

                    ap1.FillProps.FillColor = Color.FromArgb(GetIntValue(superElement, "Color"));

                    ap1.Material.Name = material.Name;
                    
                    ap1.IsOrthotropic = false;

                    // Slabs are built in the file's own 2D coordinates with an identity placement.
                    // The shift and rotation are applied later to all elements at once.
                    SuperSlabElement ssle = new SuperSlabElement(myView.Document, new Matrix34(), poly, props1);
                    int b1 = ssle.Properties.Add(ap1);
                    ssle.universalTool3D = null;

                    int hAdd = addConnectors.Add(ssle);
                    // The Tag set during parsing links this outer polygon to its holes. Snapping
                    // wrote its results into the same Poly2 objects, so these holes already carry
                    // the adjusted points.
                    polylistolder = poly.Tag as List<Poly2>;
                    if (polylistolder != null && polylistolder.Count > 0)
                    {
                        BaseObjectCollList addElements = new BaseObjectCollList();
                        foreach (Poly2 polyOlder in polylistolder)
                        {
                            SuperSlabProperties props2 = props.Clone() as SuperSlabProperties;
                            // Hole slabs get 0.1 more thickness than the outer slab and a -0.05 z
                            // translation instead of the identity placement, with IsHole set on
                            // their element properties.
                            props2.Thickness += 0.1;

                            SuperElement3DProperties ap2 = elemProps.Clone() as SuperElement3DProperties;
                            ap2.IsHole = true;

                            Matrix34 trans2 = Matrix34.Translation(0, 0, -0.05);
                            SlabNcBaseElement se2 = new SuperSlabElement(myView.Document, trans2, polyOlder, props2);
                            int b2 = se2.Properties.Add(ap2);

                            int hAddOlder = addElements.Add(se2);
                            int hAdd2 = addConnectors.Add(se2);
                        }

                        // Once all holes of this polygon exist, each one is referenced from the
                        // outer slab. Its GUID is recorded in DiffElementGuids only when
                        // SetReferenceTo succeeds, and only once.
                        foreach (SlabNcBaseElement addElement in addElements)
                        {
                            if (ssle.SetReferenceTo(addElement))
                            {
                                if (!ssle.DiffElementGuids.Contains(addElement.ObjectGuid))
                                {
                                    ssle.DiffElementGuids.Add(addElement.ObjectGuid);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Cleans every polygon in place, so the same Poly2 objects stay in the lists and in the
        /// outer polygons' Tags.
        /// </summary>
        private static void SimplyfyPoly2List(List<Poly2> polyList)
        {
            foreach (Poly2 poly in polyList)
            {
                poly.RemoveUnnecessaryPoints();
                poly.RemoveDuplicates();
            }
        }

        /// <summary>
        /// Writes one LambdaXYZ value into all three conductivity properties, which makes the
        /// element isotropic; GetAECMaterial does the same for the material data.
        /// </summary>
        private static void SetPropsByElement(XmlNode superElement, SuperElement3DProperties ap1)
        {
            double lamdaValue = GetDoubleValue(superElement, "LambdaXYZ");
            ap1.Lambda = lamdaValue;
            ap1.LambdaY = lamdaValue;
            ap1.LambdaZ = lamdaValue;
        }

        /// <summary>
        /// Check for lines with a tolerance greater null and change them.
        /// </summary>
        /// <param name="polyDictionary"></param>
        /// <param name="polyDictionaryOld"></param>
        /// <param name="changed"></param>
        /// <returns></returns>
        private static bool PreCheckPointTolerances(DicPolyLists polyDictionary, DicPolyLists polyDictionaryOld, ref bool changed)
        {
            try
            {
                changed = false;
                List<DP2> pl2 = new List<DP2>();
                // Snapping works on cloned endpoints held in pl2, not on the polygons. The results
                // are copied back only at the end, and only when something changed.
                FillPolyLinesList(polyDictionary, polyDictionaryOld, pl2);

                changed = false;

                // rad = tan(0.01°) ≈ 1.745e-4. It serves both as the component tolerance for
                // near-axis edges and, as 1 - rad, as the dot-product threshold for near-parallel
                // edges.
                double rad = Math.Abs(Math.Tan(0.01*2*Math.PI / 360));
                // A direction component at or below 1e-10 counts as already on an axis and is left
                // alone.
                double vectorTol = 1e-10;

            // Largest offset allowed between two edges that PreChecklines merges.
            double posTolPrecheck = 1e-6;



            #region Searching for horizontal and vertical lines
            foreach (DP2 value in pl2)
                {
                    int iMax = value.l2.Count;
                    for (int i0 = 0; i0 < iMax; i0++)
                    {
                        // Neighbour indices wrap around, so the first edge's predecessor is the
                        // last edge of the same polygon.
                        int i1 = (i0 > 0) ? i0 - 1 : iMax - 1;
                        int i2 = (i0 + 1) % iMax;
                        Line2 L0 = value.l2[i0];
                        Line2 L1 = value.l2[i1];
                        Line2 L2 = value.l2[i2];

                        Vector2 v0 = Vector2.Normalize(L0.p2 - L0.p1);

                        if (Math.Abs(v0.x) > vectorTol)
                        {
                            // An edge whose x-component lies between 1e-10 and about 1.745e-4 is
                            // nearly vertical. For example, from (0, 0) to (0.0001, 1) both x
                            // values become 0.00005.
                            if (Math.Abs(v0.x) < rad)
                            {
                                changed = true;
                                Vector2 mp = (L0.p1 + L0.p2) * 0.5;
                                L0.p1.x = mp.x;
                                L0.p2.x = mp.x;

                                // The straightened edge is cut with its two neighbouring edges
                                // through InterSectionTwoRays, and those points become its new
                                // endpoints.
                                Vector2 i01 = Vector2.InterSectionTwoRays(L0.p1, L0.p2, L1.p1, L1.p2);
                                Vector2 i02 = Vector2.InterSectionTwoRays(L0.p1, L0.p2, L2.p1, L2.p2);

                                L0.p1.CopyValuesFrom(i01);
                                L0.p2.CopyValuesFrom(i02);

                                // The neighbouring edges hold their own clones of the shared
                                // corners, so their matching endpoints are updated too, which
                                // keeps the outline connected.
                                L1.p2.CopyValuesFrom(i01);
                                L2.p1.CopyValuesFrom(i02);
 
                            }
                        }
                        // Nearly horizontal edges get the same treatment using y and the
                        // midpoint's y. The test uses v0 as computed before any x adjustment.
                        if ((Math.Abs(v0.y) > vectorTol) && (Math.Abs(v0.y) < rad))
                        {
                            changed = true;
                            Vector2 mp = (L0.p1 + L0.p2) * 0.5;
                            L0.p1.y = mp.y;
                            L0.p2.y = mp.y;

                            Vector2 i01 = Vector2.InterSectionTwoRays(L0.p1, L0.p2, L1.p1, L1.p2);
                            Vector2 i02 = Vector2.InterSectionTwoRays(L0.p1, L0.p2, L2.p1, L2.p2);

                            L0.p1.CopyValuesFrom(i01);
                            L0.p2.CopyValuesFrom(i02);

                            L1.p2.CopyValuesFrom(i01);
                            L2.p1.CopyValuesFrom(i02);
                        }
                    }
                }
            #endregion
                // The xLines pass runs only after near-axis snapping changed something, while the
                // yLines pass runs every time; either pass may set changed.
                if (changed)
                {
                    PreChecklines(ref changed, pl2, rad, posTolPrecheck, CheckDirection.xLines);
                }
                PreChecklines(ref changed, pl2, rad, posTolPrecheck, CheckDirection.yLines);

                if (changed)
                {
                    // Write the adjusted lines back to the polygons.
                    foreach (DP2 value in pl2)
                    {
                        int iMax = value.pl.Points.Count;
                        for (int i = 0; i < iMax; i++)
                        {
                            // Edge i starts at point i, as built in FillPolyLines, so copying each
                            // edge's p1 back rebuilds the polygon with its point count unchanged.
                            value.pl.Points[i].CopyValuesFrom(value.l2[i].p1);
                        }
                    }
                }
                return true;
            }
            catch
            {
                // Any exception during snapping becomes a warning box and a false result. The
                // caller then stops creating slabs, while boundary faces are still built
                // afterwards.
                DialogResult dr = System.Windows.Forms.MessageBox.Show(ResourceHelper.GetString("ErrorLoadLine"), ResourceHelper.GetString("ERROR_Win"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
        }

        /// <summary>
        /// For each element, outer polygons are added with a null outer list and holes with the
        /// element's outer polygons, which is how DP2.ts tells holes from outer polygons.
        /// </summary>
        private static void FillPolyLinesList(DicPolyLists slabElementsDictionary, DicPolyLists slabElementsDictionaryOld, List<DP2> pl)
        {
            foreach (XmlNode key in slabElementsDictionary.Keys)
            {
                List<Poly2> polylist = slabElementsDictionary[key];
                List<Poly2> polylistold = slabElementsDictionaryOld[key];

                FillPolyLines(polylist, pl, null);
                FillPolyLines(polylistold, pl, polylist);
            }
        }

        /// <summary>
        /// Creates the lines of the given polys.
        /// </summary>
        /// <param name="polyList">The polys.</param>
        /// <param name="pl">The list receiving the lines of each poly.</param>
        /// <param name="outerList">The list of the outer polys or null.</param>
        private static void FillPolyLines(List<Poly2> polyList, List<DP2> pl, List<Poly2> outerList)
        {
            foreach (Poly2 poly in polyList)
            {
                DP2 dp = new DP2(poly);
                dp.ol = outerList;
                int iMax = poly.Points.Count;
                for (int i0 = 0; i0 < iMax; i0++)
                {
                    int i1 = (i0 + 1) % iMax;
                    // Endpoints are cloned so each edge owns its corners, and snapping edits only
                    // these copies until the write-back. Edge i runs from point i to point i+1,
                    // wrapping to point 0.
                    Vector2 p1 = poly.Points[i0].Clone() as Vector2;
                    Vector2 p2 = poly.Points[i1].Clone() as Vector2;
                    Line2 line = new Line2(p1, p2);
                    // The Tag points back to the DP2, so KF can find this edge's neighbours in its
                    // own polygon.
                    line.Tag = dp;
                    dp.l2.Add(line);
                }
                pl.Add(dp);
            }
        }

        /// <summary>
        /// Merge lines lying on top of each other.
        /// </summary>
        /// <param name="changed">Set to true if a line was changed.</param>
        /// <param name="linesList">The lines of the polys.</param>
        /// <param name="rad">The angle tolerance.</param>
        /// <param name="toleranceInM">The distance tolerance.</param>
        /// <param name="checkDir">The direction of the lines to check.</param>
        private static void PreChecklines(ref bool changed, List<DP2> linesList, double rad, double toleranceInM, CheckDirection checkDir)
        {
            // Edges of all polygons are pooled, so overlapping edges from different elements and
            // holes can be merged.
            List<Line2> lineList = new List<Line2>();
            foreach (DP2 lineMember in linesList)
            {
                lineList.AddRange(lineMember.l2);
            }

            List<KF> lines = new List<KF>();
            while (lineList.Count > 0)
            {
                // Groups form greedily. The first remaining edge seeds a group, matching edges
                // join it, and all members leave the pool, so each edge ends up in at most one
                // group and the loop ends when the pool is empty.
                Line2 checkNew = lineList[0];
                KF checkNew2 = new KF();
                checkNew2.Add(checkNew);
                Vector2 checkNewVector = Vector2.Normalize(checkNew.p2 - checkNew.p1);

                bool isCoordinateLine = false;
                // In xLines mode only axis-parallel seeds collect partners, meaning an x or y
                // component at or below 1e-10. For example (0, 1) and (1, 0) qualify, but (0.6,
                // 0.8) does not.
                if (checkDir == CheckDirection.xLines)
                {
                    if (Math.Abs(checkNewVector.x) > 1e-10)
                    {
                        if (Math.Abs(checkNewVector.y) > 1e-10)
                        {
                            isCoordinateLine = false;
                        }
                        else
                        {
                            isCoordinateLine = true;
                        }
                    }
                    else
                    {
                        isCoordinateLine = true;
                    }
                }
                else if (checkDir == CheckDirection.yLines)
                {
                    // In yLines mode it is the reverse: only seeds with both components above
                    // 1e-10, that is oblique edges, collect partners.
                    if (Math.Abs(checkNewVector.y) > 1e-10 && Math.Abs(checkNewVector.x) > 1e-10)
                    {
                        isCoordinateLine = true;
                    }
                }

                if (isCoordinateLine)
                {
                    int iMax = lineList.Count;
                    for (int i = 1; i < iMax; i++)
                    {
                        Line2 L = lineList[i];
                        Vector2 LVector = Vector2.Normalize(L.p2 - L.p1);

                        // Edges count as parallel in either direction when |dot| > 1 - 1.745e-4.
                        // This accepts angles up to about 1.07°, since cos 1.07° ≈ 0.999825.
                        if (Math.Abs(checkNewVector.DotProduct(LVector)) > 1 - rad)
                        {
                            // Both endpoints of the candidate must lie within 1e-6 of the seed
                            // edge's line, as computed by DistancePointLine.
                            double dist1New = Math.Abs(Vector2.DistancePointLine(L.p1, checkNew.p1, checkNew.p2));
                            double dist2New = Math.Abs(Vector2.DistancePointLine(L.p2, checkNew.p1, checkNew.p2));
                            if (dist1New < toleranceInM && dist2New < toleranceInM)
                            {
                                // A candidate whose first endpoint is within 1e-10 of the seed's
                                // line counts as already aligned and is not added.
                                if (Math.Abs(dist1New) > 1e-10)
                                {
                                    checkNew2.Add(L);
                                    changed = true;
                                }
                            }
                        }
                    }
                }

                // A seed without matches is removed on its own, which keeps the while loop
                // advancing.
                foreach (Line2 L in checkNew2)
                {
                    lineList.Remove(L);
                }

                // Only groups with partners are adjusted, since a single edge needs no change.
                if (checkNew2.Count > 1)
                {
                    lines.Add(checkNew2);
                }
            }
            // Adjustment runs after all grouping, so every group was found from the edge positions
            // as they stood before this pass.
            foreach (var line in lines)
            {
                line.SortAndAdjustLines();
            }
        }

        /// <summary>
        /// Transforms the elements to floating coordinate system.
        /// </summary>
        /// <param name="thickness">The thickness.</param>
        /// <param name="bocl">The bocl.</param>
        /// <param name="poly2List">The poly2 list.</param>
        private void TransformElementsToFloatingCoordinateSystem(double thickness, BaseObjectCollList bocl, Poly2List poly2List)
        {
            // The bounding box comes from the outer slab polygons only, in file coordinates, and
            // its minimum corner becomes the origin.
            BBox2 bBox = poly2List.GetBBox();
            Matrix34 m = Matrix34.Translation(-bBox.min.x, -bBox.min.y, 0);

            // Plane 0 and unknown values shift by -thickness in z and rotate by -90° about X.
            // Plane 1 rotates by -90° about X and by -90° about Z without the z shift. Plane 2
            // keeps only the translation, which it assigns again with the same value.
            switch (myPlane)
            {
                case 0: 
                default:
                    m *= Matrix34.Translation(0.0d, 0.0d, -thickness);
                    m *= Matrix34.RotationX(-Math.PI/2) ;
                    break;

                case 1: 
                    m *= Matrix34.RotationX(-Math.PI / 2);
                    m *= Matrix34.RotationZ(-Math.PI / 2);
                    break;

                case 2:
                    m = Matrix34.Translation(-bBox.min.x, -bBox.min.y, 0);              
                    break;
            }

            // The composed matrix is converted once and applied to every element in bocl, slabs
            // and boundary faces alike.
            Matrix4 m4 = new Matrix4(m);

            foreach (SlabNcBaseElement element in bocl)
            {
                ((DortaRo.Elements.NcElement)element).TransformCoordinates(m4);
            }
            // Solid geometry is built in a second loop, after every element has its final
            // coordinates.
            foreach (SlabNcBaseElement element in bocl)
            {
                ((BConstructionalElement)element).ConstructSolidGeometry();
            }
        }

        /// <summary>
        /// Gets a suitable material for the given &apos;element&apos;.
        /// </summary>
        /// <param name="element">Specifies an element from wbm-file.</param>
        /// <returns>A material.</returns>
        private static AECMaterial GetAECMaterial(XmlNode element)
        {
            // Name and Qualification are required children. A missing one throws during slab
            // creation and propagates out of the import.
            XmlNode descriptionNode = element.SelectSingleNode("Name");
            XmlNode qualificationNode = element.SelectSingleNode("Qualification");
            AECMaterialData materialData = new AECMaterialData(descriptionNode.InnerText);
            materialData.Token = qualificationNode.InnerText;

            double lamdaValue = GetDoubleValue(element, "LambdaXYZ");
            materialData.ThermalConductivity = lamdaValue;
            materialData.ThermalConductivityY = lamdaValue;
            materialData.ThermalConductivityZ = lamdaValue;

            // The fill colour is the Color value read as a number and used as an ARGB integer.
            return new AECMaterial(materialData){FillStyle = {FillColor = Color.FromArgb((int)GetDoubleValue(element, "Color"))}};
        }

        /// <summary>
        /// Gets the version.
        /// </summary>
        /// <param name="versionNode">The version node.</param>
        /// <returns>System.Int32.</returns>
        private static int GetVersion(XmlNode versionNode)
        {
            // The result is 0 when the node is missing, is not an element, or has an empty value
            // attribute.
            int foundVersion = 0;

            if (versionNode != null)
            {
                XmlElement versionElem = versionNode as XmlElement;
                if (versionElem != null)
                {
                    string version = versionElem.GetAttribute("value");
                    if (!string.IsNullOrEmpty(version))
                    {
                        // A non-numeric value throws here, and LoadParameters swallows the
                        // exception, which also leaves the version at 0.
                        foundVersion = System.Convert.ToInt32(version);
                    }
                }
            }
            return foundVersion;
        }

        /// <summary>
        /// Gets the point list.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <returns>XmlNodeList.</returns>
        private static XmlNodeList GetPointList(XmlNode element)
        {
            // Returns null only when the PointList child is missing; an empty PointList yields an
            // empty node list.
            XmlNode pointList = element.SelectSingleNode("PointList");
            if (pointList != null)
            {
                return pointList.SelectNodes("Point");
            }

            return null;
        }

        /// <summary>
        /// Gets the double value.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="childPath">The child path.</param>
        /// <returns>System.Double.</returns>
        private static double GetDoubleValue(XmlNode element, string childPath)
        {
            // Parsed with the current culture, which the import sets to de-DE, so "0,5" reads as
            // 0.5. A missing child throws a NullReferenceException.
            return System.Convert.ToDouble(element.SelectSingleNode(childPath).InnerText);
        }

        /// <summary>
        /// Gets the int value.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="childPath">The child path.</param>
        /// <returns>System.Int32.</returns>
        private static int GetIntValue(XmlNode element, string childPath)
        {
            // Same culture and missing-child behaviour as GetDoubleValue; the colour values read
            // through it are used as ARGB integers.
            return System.Convert.ToInt32(element.SelectSingleNode(childPath).InnerText);
        }

        /// <summary>
        /// Gets the boolean value.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="childPath">The child path.</param>
        /// <returns><c>true</c> if the value is "true", <c>false</c> otherwise.</returns>
        private static bool GetBooleanValue(XmlNode element, string childPath)
        {
            // The comparison ignores case, so True or TRUE also give true, and any other text
            // gives false. A missing child throws.
            return (String.Compare(element.SelectSingleNode(childPath).InnerText, "true", true) == 0) ? true : false;
        }

        /// <summary>
        /// Gets the particular value.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="childPath">The child path.</param>
        /// <returns>System.String.</returns>
        private static string GetParticularValue(XmlNode element, string childPath)
        {
            // Returns the raw inner text; a missing child throws.
            return element.SelectSingleNode(childPath).InnerText;
        }



        /// <summary>
        /// Gets the element properties.
        /// </summary>
        /// <returns>SuperElement3DProperties.</returns>
        private static SuperElement3DProperties GetElementProperties()
        {
            // Search properties
            SuperElement3DProperties props = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperBarElement), 0,
                typeof(SuperElement3DProperties)) as SuperElement3DProperties;
            // Registered base properties for SuperBarElement at index 0 are preferred, and a new
            // instance is made only when none is found. Callers clone the result before editing
            // it.
            if (props == null)
            {
                props = new SuperElement3DProperties(typeof(SuperBarElement), 0 /* 0  static*/);
            }
            return props;
        }

        /// <summary>
        /// Gets the boundary area properties.
        /// </summary>
        /// <returns>BoundaryAreaProperties.</returns>
        private static BoundaryAreaProperties GetBoundaryAreaProperties()
        {
            // Search properties
            BoundaryAreaProperties props = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(BoundaryAreaElement), 0,
                typeof(BoundaryAreaProperties)) as BoundaryAreaProperties;

            // Same lookup-or-create pattern for boundary faces; CreateBoundaryElements clones the
            // result for each face.
            if (props == null)
            {
                props = new BoundaryAreaProperties(typeof(BoundaryAreaElement), 2, false); // 2 static
            }

            return props;
        }

        /// <summary>
        /// Gets the slab nc base properties.
        /// </summary>
        /// <returns>SlabNcBaseProperties.</returns>
        private static SlabNcBaseProperties PreSetSlabNcBaseProperties(double height)
        {
            // Search properties
            SlabNcBaseProperties props = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperSlabElement), 1,
                typeof(SuperSlabProperties)) as SlabNcBaseProperties;
            // The lookup asks for index 1, while a new fallback instance uses 0.
            if (props == null)
            {
                props = new SuperSlabProperties(typeof(SuperSlabElement), 0, true);
            }

            // Thickness is written onto whichever object was returned, including one found by the
            // lookup; callers then clone it for each element.
            props.Thickness = height;
            return props;
        }

        #endregion Methods - Helper

        #endregion Private Methods

        // ==============================================================================================================
        // Nested types.
        #region Nested Types

        /// <summary>
        /// A wrong file version exception.
        /// </summary>
        public class WrongFileVersionException : Exception
        {
            /// <summary>
            /// Initializes a new instance of the class.
            /// </summary>
            /// <param name="message"></param>
            public WrongFileVersionException(string message) : base(message) {	}
        }

        /// <summary>
        /// Dictionary for XML-node and lists of polys.
        /// </summary>
        internal class DicPolyLists : Dictionary<XmlNode, List<Poly2>> { }

        /// <summary>
        /// A poly with its lines and the list of its outer polys.
        /// </summary>
        internal class DP2
        {
            public DP2(Poly2 pl) { this.pl = pl; }
            /// <summary>
            /// True for holes, whose outer list FillPolyLinesList sets, and false for outer
            /// polygons.
            /// </summary>
            public bool ts
            {
                get { return ol != null; }
            }
            /// <summary>
            /// Edges of pl in point order, where edge i starts at point i.
            /// </summary>
            public List<Line2> l2 = new List<Line2>();
            /// <summary>
            /// For a hole, the outer polygons of the same element; for an outer polygon, null.
            /// </summary>
            public List<Poly2> ol;
            /// <summary>
            /// Polygon whose points receive the adjusted edge starts on write-back.
            /// </summary>
            public Poly2 pl;

        }

        /// <summary>
        /// The direction of the lines to check.
        /// </summary>
        private enum CheckDirection
        {
            /// <summary>
            /// Selects axis-parallel seed edges in PreChecklines.
            /// </summary>
            xLines,
            /// <summary>
            /// Selects oblique seed edges in PreChecklines.
            /// </summary>
            yLines
        }

        /// <summary>
        /// A list of lines lying on top of each other.
        /// </summary>
        internal class KF : List<Line2>
        {
            /// <summary>
            /// Shell sort by length in descending order, with gaps halving from count/2 and a swap
            /// whenever the earlier line is shorter. For example, lengths 1, 3, 2 end as 3, 2, 1.
            /// </summary>
            private void SortThis()
            {
                int count = base.Count;
                for (int step = count / 2; step > 0; step /= 2)
                    for (int i = step; i < count; i++)
                        for (int j = i - step; j >= 0 && this[j].Length < this[j + step].Length; j -= step)
                        {
                            int nj = j + step;
                            Line2 l = this[j];
                            this[j] = this[nj];
                            this[nj] = l;
                        }
            }

            public void SortAndAdjustLines()
            {
                int count = base.Count;
                if (count < 1) { return; }
                SortThis();
                // The longest line becomes the reference and stays unchanged. Every other member
                // is moved onto its line by cutting the reference with the member's neighbouring
                // edges.
                Line2 tempP = this[0];
                for (int i = 1; i < count; i++)
                {
                    Line2 L = this[i];

                    // The Tag set in FillPolyLines gives the member's polygon, so its neighbours
                    // are found by index with wrap-around.
                    DP2 dp = L.Tag as DP2;
                    int iMax = dp.l2.Count;
                    int ix = dp.l2.IndexOf(L);
                    int i1 = (ix > 0) ? ix - 1 : iMax - 1;
                    int i2 = (ix + 1) % iMax;
                    Line2 L1 = dp.l2[i1];
                    Line2 L2 = dp.l2[i2];

                    Vector2 iX1 = Vector2.InterSectionTwoRays(tempP.p1, tempP.p2, L1.p1, L1.p2);
                    Vector2 iX2 = Vector2.InterSectionTwoRays(tempP.p1, tempP.p2, L2.p1, L2.p2);

                    L.p1.CopyValuesFrom(iX1);
                    L.p2.CopyValuesFrom(iX2);

                    // The neighbours' shared endpoints are updated as well, so the member's
                    // polygon stays connected.
                    L1.p2.CopyValuesFrom(iX1);
                    L2.p1.CopyValuesFrom(iX2);
                }
            }
        }
        #endregion Nested Types
    }
}
