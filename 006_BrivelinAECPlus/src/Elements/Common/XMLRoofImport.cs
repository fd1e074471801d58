/*
 * Imports a roof from a user-chosen XML file into the model. OpenAndCreate loads the file, and
 * ReadRoof walks Roof → Element → Section → Crease → Surface → Edge, each level built by its own
 * reader that returns an element for its caller to attach. Walls found under Wall nodes are not
 * attached to the roof but collected in myWallList, exposed as WallList. The roof result lands in
 * myRoofObject, exposed as RoofObject. Template properties loaded by the constructor seed every
 * roof shape and crease. Each reader logs exceptions and returns null, and callers skip null
 * children, so a bad node usually drops only itself, while a failed Crease drops its whole
 * Section.
 */
using System;
using Brivelin;
using Brivelin.AECPlus;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Windows.Forms;
using System.Xml;
using CyUtil = Brivelin.PrilaZo;

namespace Brivelin.AECPlus.Elements.Common
{
    /// <summary>
    /// Results stay in the fields between calls. A second OpenAndCreate on the same instance
    /// replaces RoofObject only when it finds a roof, and it appends to the same wall list.
    /// </summary>
    public class XMLRoofImport
    {
        #region member variables

        /// <summary>
        /// Holds either a single BaseRoofShape or a BaseRoofMergeGroup holding several shapes. It
        /// stays null until ReadRoof finds at least one shape.
        /// </summary>
        Brivelin.CyAEC.Elements.AECElement myRoofObject = null;
        /// <summary>
        /// Filled from Wall nodes at the Roof level and inside Element nodes alike; nothing in the
        /// class clears it.
        /// </summary>
        List<Brivelin.CyAEC.Elements.BaseWall> myWallList = new List<CyAEC.Elements.BaseWall>();
        /// <summary>
        /// The document and foil are handed to every created element, and the foil selects the
        /// story through AECManager.GetStoryFromFoil.
        /// </summary>
        CyCore.Document myDocument = null;
        CyCore.BFoil myFoil = null;
        /// <summary>
        /// Cloned for each imported roof shape. If it stays null, the Clone call in
        /// ReadSingleRoofShape throws and every shape read returns null.
        /// </summary>
        Elements.Roof.RoofShapeProperties templateRoofShapeProps = null;
        BatiRoof.Section templateSection = null;
        /// <summary>
        /// Its values are copied into each new crease before the XML values are applied. It is null
        /// when DefaultCrease is not a BatiRoof.Crease, and then creases start from their
        /// constructor values.
        /// </summary>
        BatiRoof.Crease templateCrease0 = null;

        #endregion
        #region constructor
        public XMLRoofImport(CyCore.Document document, CyCore.BFoil foil)
        {
            myDocument = document;
            myFoil = foil;
            // The empty catch leaves any field not yet assigned at null. templateCrease0 is
            // null-checked later, while a null templateRoofShapeProps makes each shape read fail.
            try
            {
                // Looks up the registered base properties for BaseRoofShape at index 0. It falls
                // back to fresh RoofShapeProperties when nothing is found or the result is another
                // type.
                templateRoofShapeProps = CyCore.Application.BaseProps.FindBaseProperties(typeof(Brivelin.AECPlus.Elements.Roof.BaseRoofShape), 0) as Elements.Roof.RoofShapeProperties;
                if (templateRoofShapeProps == null)
                    templateRoofShapeProps = new Elements.Roof.RoofShapeProperties();
                templateSection = templateRoofShapeProps.DefaultSection;
                templateCrease0 = templateRoofShapeProps.DefaultCrease as BatiRoof.Crease;
                // actually create the sections to have minimum data available
                templateSection.CalcCreases();
            }
            catch
            {
            }
        }
        #endregion

        #region import actions

        string GetAttribute(XmlTextReader reader, string name)
        {
            try { return reader.GetAttribute(name); }
            catch { return ""; }
        }

        /// <summary>
        /// Returns true after the first top-level Roof element that yields at least one shape. A
        /// Roof with no readable Element lets the loop finish and the method returns false.
        /// XmlDocument allows one document element, so at most one Roof is examined.
        /// </summary>
        bool ReadRoof(XmlDocument docXml)
        {
            try
            {
                if (docXml.HasChildNodes)
                {
                    foreach (XmlNode nodeFirst in docXml.ChildNodes)
                    {
                        if (XmlNodeType.Element == nodeFirst.NodeType)
                        {
                            /*
                            XML Document Structure
                            <Roof> ist die für BatiRoof spezifische Tagbezeichnung des äusseren container tags, der alle vorkommenden Elemente umfasst.
                                <Element> jede Dachfläche ist durch ein solches Element tag gekennzeichnet.
                                    <Section> horizontale Seite der Dachfläche, gehört zu einem Element
                                <Wall> Bezeichnet Wandelemente des Roofs. Diese Bereiche enthalten meist rechteckige Wände, die das Dach passend ausfüllen
                             */
                            if (nodeFirst.Name == "Roof")
                            {
                                List<Brivelin.AECPlus.Elements.Roof.BaseRoofShape> roofShapeList;
                                roofShapeList = ReadConnectedRoofShapes(nodeFirst);
                                if (roofShapeList != null)
                                {
                                    // With several shapes, e.g. three Element nodes, a
                                    // BaseRoofMergeGroup on the foil's story becomes the result
                                    // and each shape becomes its child. With exactly one shape,
                                    // the shape itself is the result. An empty list falls through
                                    // to false.
                                    if(roofShapeList.Count > 1)
                                    {
                                        CyAEC.Model.BStory newStory = CyAEC.AECManager.GetStoryFromFoil(myDocument, myFoil);
                                        Elements.Roof.BaseRoofMergeGroup rmgBase = new Elements.Roof.BaseRoofMergeGroup(myDocument, newStory);
                                        foreach(Elements.Roof.BaseRoofShape newObj in roofShapeList)
                                        {
                                            Brivelin.CyAEC.Elements.AECElement newAECElement = newObj as Brivelin.CyAEC.Elements.AECElement;
                                            rmgBase.AddChildElement(newAECElement as CyAEC.Elements.IAECElement, false);
                                        }
                                        myRoofObject = rmgBase;
                                        return true;
                                    }
                                    else
                                    if(roofShapeList.Count > 0)
                                    {
                                        myRoofObject = roofShapeList[0];
                                        return true;
                                    }
                                }

                            }
                        }
                    }
                }
                return false;
            }
            catch (Exception exc)
            {
                // Only the stack trace is logged; the exception message is not kept.
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Im XML können ja 2 oder mehrere Flächen ineinander übergehen.
        /// Deshalb wird hier ein List der BaseRoofShapes zurückgegeben.
        /// </summary>
        /// <returns>Liste der abhängigen Roof Objekte</returns>
        List<Brivelin.AECPlus.Elements.Roof.BaseRoofShape> ReadConnectedRoofShapes(XmlNode node)
        {
            try
            {
                // Returns an empty list when the Roof has no readable Element children, and null
                // only when an exception escapes. ReadRoof treats both cases as no roof.
                List<Elements.Roof.BaseRoofShape> myBaseRoofShapeList = new List<Elements.Roof.BaseRoofShape>();
                foreach(XmlNode cNode in node.ChildNodes)
                {
                    if(XmlNodeType.Element == cNode.NodeType)
                    {
                        if("Element" == cNode.Name)
                        {
                            Brivelin.AECPlus.Elements.Roof.BaseRoofShape singleRoofShape = ReadSingleRoofShape(cNode);
                            // A shape that failed to read is skipped, leaving the other shapes of
                            // the roof intact.
                            if (singleRoofShape == null)
                                continue;
                            myBaseRoofShapeList.Add(singleRoofShape);
                            continue;
                        }
                    }
                    // Element nodes not named Element fall through to this name check, so a Wall
                    // node contributes walls. Those walls stay out of the returned shape list.
                    if("Wall" == cNode.Name)
                    {// Wall objects don't live in the XML projects!
                        // has to be added explicitly as childs to
                        // the imported BaseRoofShape node
                        List<CyAEC.Elements.BaseWall> walls = ReadWallElement(cNode);
                        if (walls != null)
                            if (walls.Count > 0)
                                myWallList.AddRange(walls);
                    }
                }
                return myBaseRoofShapeList;
            }
            catch(Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }
        /// <summary>
        /// Builds one roof shape from an Element node. Each Section child becomes a section whose X
        /// and Y attributes give one corner, and the corners are chained into closed reference
        /// edges. The sections then become children of the shape before its shape properties are
        /// rebuilt. Any exception, including a malformed number, yields null for the whole shape.
        /// </summary>
        Brivelin.AECPlus.Elements.Roof.BaseRoofShape ReadSingleRoofShape(XmlNode node)
        {
            try
            {
                Trace.WriteLine("New RoofShape found");
                // AddRoofShape
                Brivelin.CyAEC.Model.BStory story = Brivelin.CyAEC.AECManager.GetStoryFromFoil(myDocument, myFoil);
                // Each shape gets its own Clone of the template properties instead of the shared
                // template object.
                Elements.Roof.BaseRoofShape objBaseRoofShape = new Brivelin.AECPlus.Elements.Roof.BaseRoofShape(myDocument, story, templateRoofShapeProps.Clone() as Elements.Roof.RoofShapeProperties);

                if (objBaseRoofShape == null)
                {
                    Trace.WriteLine("Can't add RoofShape object");
                    return null ;
                }
                // the RoofSections
                List<Elements.Roof.BaseRoofSection> finalSecList = new List<Elements.Roof.BaseRoofSection>();
                // additional Polygon definition stuff
                Brivelin.CyMath.Geo3D.Poly3 poly = new CyMath.Geo3D.Poly3();

                // poly serves only to collect corner points; its Points are indexed in step with
                // finalSecList.
                foreach (XmlNode cNode in node.ChildNodes)
                {
                    if (XmlNodeType.Element == cNode.NodeType)
                    {
                        if ("Section" == cNode.Name)
                        {
                            Elements.Roof.BaseRoofSection objBaseRoofSection = ReadSingleSection(cNode);
                            // A point is added only together with a successfully read section,
                            // which keeps poly.Points[i] the corner of finalSecList[i]. A section
                            // that failed to read adds no point.
                            if (objBaseRoofSection != null)
                            {
                                // A missing X or Y attribute leaves 0, and z is never read from
                                // the XML, so every corner lies at z = 0. Values parse with the
                                // invariant culture, so the decimal separator is '.' regardless of
                                // the machine's locale.
                                double x = 0;
                                double y = 0;
                                double z = 0;
                                XmlNode aX = cNode.Attributes.GetNamedItem("X");
                                if (aX != null)
                                    x = double.Parse(aX.Value, CultureInfo.InvariantCulture);
                                XmlNode aY = cNode.Attributes.GetNamedItem("Y");
                                if(aY != null)
                                    y = double.Parse(aY.Value, CultureInfo.InvariantCulture);
                                int xx = poly.Points.Add(new CyMath.Vector3(x, y, z));
                                finalSecList.Add(objBaseRoofSection);
                            }

                        }
                        else
                        if("Wall" == cNode.Name)
                        {// Wall objects don't live in the XML projects!
                            // has to be added explicitly as childs to
                            // the imported BaseRoofShape node
                            List<CyAEC.Elements.BaseWall> walls = ReadWallElement(cNode);
                            if (walls != null)
                                if (walls.Count > 0)
                                    myWallList.AddRange(walls);
                        }
                    }
                }

                // Chains the corners into a closed ring: section i runs from corner i to corner
                // i+1, and the last section wraps back to corner 0. With corners A, B, C this
                // gives A→B, B→C, C→A. With a single section, both ends are corner 0.
                for(int i = 0; i < finalSecList.Count; i++)
                {
                    if(i + 1 < finalSecList.Count)
                    {
                        finalSecList[i].SectionProperties.Data.ReferenceEdge.p1 = poly.Points[i];
                        finalSecList[i].SectionProperties.Data.ReferenceEdge.p2 = poly.Points[i + 1];
                    }
                    else
                    {
                        finalSecList[i].SectionProperties.Data.ReferenceEdge.p1 = poly.Points[i];
                        finalSecList[i].SectionProperties.Data.ReferenceEdge.p2 = poly.Points[0];
                    }

                    // Sections are attached only after their reference edges are set.
                    objBaseRoofShape.AddChildElement(finalSecList[i] as CyAEC.Elements.IAECElement, false);
                }

                // sets modified flag, hope this deletes all buffer calcs
                objBaseRoofShape.ShapeProps.ClearBuffer();
                // kopiert den Polygon 3D Line Eckpunkte Kanten-Set aus allen RoofSections into die
                // ShapeProps Prop, der initial angelegt sein sollte
                objBaseRoofShape.CopySectionPropertiesToTheRoofShapeStructure(objBaseRoofShape.ShapeProps);

                return objBaseRoofShape;
            }
            catch(Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Reads the Wall elements nested inside a Wall set node, skipping walls that fail. An
        /// empty set gives an empty list, and null comes back only on an exception, which both
        /// callers treat like an empty list.
        /// </summary>
        List<CyAEC.Elements.BaseWall> ReadWallElement(XmlNode node)
        {
            try
            {
                Trace.WriteLine("Found new Wall Set");
                List<CyAEC.Elements.BaseWall> allWalls = new List<CyAEC.Elements.BaseWall>();
                foreach(XmlNode cNode in node.ChildNodes)
                {
                    if(XmlNodeType.Element == cNode.NodeType)
                    {
                        // Only direct children named Wall count; any other children are ignored.
                        if ("Wall" == cNode.Name)
                        {
                            CyAEC.Elements.BaseWall wall = ReadWall(cNode);
                            if (wall != null)
                            {
                                allWalls.Add(wall);
                            }
                        }
                    }
                }
                Trace.WriteLine("End of Wall Set");
                return allWalls;
            }
            catch(Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Builds one BaseWall from the start and end point attributes, the orientation and the
        /// wall type, using the registered properties for that type. A missing story or a parse
        /// failure gives null.
        /// </summary>
        CyAEC.Elements.BaseWall ReadWall(XmlNode node)
        {
            try
            {
                Trace.WriteLine("New Wall Found");
                Brivelin.CyMath.Vector2 startPoint = new Brivelin.CyMath.Vector2();
                Brivelin.CyMath.Vector2 endPoint = new Brivelin.CyMath.Vector2();
                // Defaults apply when attributes are missing: points at the origin, left
                // orientation and nwSingleWall. Orientation and WallType are integers cast
                // straight to the enums, so the file must carry the enums' numeric values.
                eWallOrientation orientation = eWallOrientation.left;
                CyAEC.Elements.WallType wallType = CyAEC.Elements.WallType.nwSingleWall;

                // Start and End Point parameters
                XmlNode sX = node.Attributes.GetNamedItem("StartPointX");
                if (sX != null)
                    startPoint.x = double.Parse(sX.Value, CultureInfo.InvariantCulture);
                XmlNode sY = node.Attributes.GetNamedItem("StartPointY");
                if (sY != null)
                    startPoint.y = double.Parse(sY.Value, CultureInfo.InvariantCulture);
                XmlNode eX = node.Attributes.GetNamedItem("EndPointX");
                if (eX != null)
                    endPoint.x = double.Parse(eX.Value, CultureInfo.InvariantCulture);
                XmlNode eY = node.Attributes.GetNamedItem("EndPointY");
                if (eY != null)
                    endPoint.y = double.Parse(eY.Value, CultureInfo.InvariantCulture);

                XmlNode wThickness = node.Attributes.GetNamedItem("Thickness");
                if(wThickness != null)
                {
                    double wThick = double.Parse(wThickness.Value, CultureInfo.InvariantCulture);
                }

                XmlNode wOrientation = node.Attributes.GetNamedItem("Orientation");
                if (wOrientation != null)
                    orientation = (eWallOrientation)int.Parse(wOrientation.Value);
                XmlNode wType = node.Attributes.GetNamedItem("WallType");
                if (wType != null)
                    wallType = (CyAEC.Elements.WallType)int.Parse(wType.Value);

                // A foil with no story throws here, and the catch returns null, so this wall is
                // skipped.
                CyAEC.Model.BStory story = Brivelin.CyAEC.AECManager.GetStoryFromFoil(myDocument, myFoil);
                if (story == null)
                    throw new CyUtil.BaseNullReferenceException("No valid story found");
                // --- get default properties
                CyCore.Collections.BasePropertiesCollList proplist;
                // The wall type doubles as the properties index, so each wall type looks up its
                // own properties list.
                proplist = CyCore.Application.BaseProps.FindBasePropertiesList(typeof(CyAEC.Elements.BaseWall), (int)wallType);
                // An empty list is filled with fresh wall and layout properties, so the wall
                // constructor below receives a non-empty list.
                if (proplist.Count == 0)
                {
                    proplist.Add(new CyAEC.Elements.Wall.BaseWallProperties(typeof(CyAEC.Elements.BaseWall), (int)wallType, false));
                    proplist.Add(new CyAEC.Elements.Layer.BaseLayoutProperties(typeof(CyAEC.Elements.BaseWall), (int)wallType, false));
                }
                CyAEC.Elements.Wall.BaseWallProperties wallprops = proplist.GetTypedObject(typeof(CyAEC.Elements.Wall.BaseWallProperties)) as CyAEC.Elements.Wall.BaseWallProperties;
                CyAEC.Elements.Layer.BaseLayoutProperties layoutprops = proplist.GetTypedObject(typeof(CyAEC.Elements.Layer.BaseLayoutProperties)) as CyAEC.Elements.Layer.BaseLayoutProperties;
                // When the list holds no BaseWallProperties, a new object is created and filled
                // from the AEC configuration category that matches it. That object then supplies
                // the thickness and materials used below.
                if(wallprops == null)
                {
                    wallprops = new CyAEC.Elements.Wall.BaseWallProperties(typeof(CyAEC.Elements.BaseWall), (int)wallType, true);
                    Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs cyDiaDefArgs = new CyGUI.Base.CyDialogDefaultsEventArgs();
                    cyDiaDefArgs.ConfigCategory = Brivelin.PrilaZo.GlobalConfig.Categories[Brivelin.PrilaZo.GlobalConfig.GetCategoryName(Brivelin.PrilaZo.Configuration.CyConfigCategoryType.AEC, wallprops)];
                    wallprops.ReadDefaults(cyDiaDefArgs);
                }

                // A properties object without materials gets default ones before its visual
                // materials are instantiated.
                if (wallprops.Materials.Count == 0)
                    wallprops.CreateDefaultMaterials();
                wallprops.Materials.InstantiateVisuMaterials(true);
                if (layoutprops == null)
                {
                    layoutprops = new CyAEC.Elements.Layer.BaseLayoutProperties(typeof(CyAEC.Elements.BaseWall), (int)wallType, true);
                    Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs cyDiaDefArgs = new CyGUI.Base.CyDialogDefaultsEventArgs();
                    cyDiaDefArgs.ConfigCategory = CyUtil.GlobalConfig.Categories[CyUtil.GlobalConfig.GetCategoryName(Brivelin.PrilaZo.Configuration.CyConfigCategoryType.AEC, layoutprops)];
                    bool isReady = layoutprops.ReadDefaults(cyDiaDefArgs);
                }
                layoutprops.Materials.InstantiateVisuMaterials(true);

                // Moves the given line sideways by half of wallprops.Thickness; for example, a
                // thickness of 0.24 gives an offset of 0.12. Left and right use opposite signs,
                // and any other orientation keeps the line as given.
                double halfThickness = (wallprops.Thickness * 0.5);
                Brivelin.CyMath.Geo2D.Line2 wallAxis = new CyMath.Geo2D.Line2(startPoint, endPoint);
                if (orientation == eWallOrientation.left)
                    wallAxis = wallAxis.CreateParallel(-halfThickness);
                else
                if (orientation == eWallOrientation.right)
                    wallAxis = wallAxis.CreateParallel(halfThickness);


                // The shifted line's 2D end points are converted to Vector3 to give the wall's
                // start and end.
                CyAEC.Elements.BaseWall objBaseWall = new CyAEC.Elements.BaseWall(myDocument, story
                    , new Brivelin.CyMath.Vector3(wallAxis.p1)
                    , new Brivelin.CyMath.Vector3(wallAxis.p2)
                    , 0.0, 0.0
                    , proplist);
                return objBaseWall;
            }
            catch(Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }

        #endregion
        /// <summary>
        /// Creates one roof section with an empty reference line, which ReadSingleRoofShape later
        /// replaces with the corner-to-corner edge. Each Crease child is then attached to it.
        /// </summary>
        Elements.Roof.BaseRoofSection ReadSingleSection(XmlNode node)
        {
            try
            {
                Trace.WriteLine("Import Section found");

                Elements.Roof.RoofSectionProperties roofSecProps = new Brivelin.AECPlus.Elements.Roof.RoofSectionProperties(typeof(Elements.Roof.BaseRoofSection), new CyMath.Geo3D.Line3(), 0);
                Elements.Roof.BaseRoofSection poly = new Brivelin.AECPlus.Elements.Roof.BaseRoofSection(myDocument, roofSecProps);
                BatiRoof.Crease crease0 = null;
                foreach (XmlNode node2 in node.ChildNodes)
                {
                    if (XmlNodeType.Element == node2.NodeType)
                    {
                        if ("Crease" == node2.Name)
                        {
                            // Creases are built on this section's own Data, so each new crease
                            // belongs to this section.
                            Elements.Roof.BaseRoofCrease bRoofCrease = ReadRoofCrease(node2, poly.SectionProperties.Data);
                            // An unreadable crease aborts the whole section. The throw is caught
                            // below and the method returns null, so the caller drops the section
                            // together with its corner point.
                            if (bRoofCrease != null)
                            {
                                // Only the first crease that reads is remembered; later ones are
                                // attached but not inspected.
                                if (crease0 == null)
                                    crease0 = bRoofCrease.CreaseProperties.Data;
                                poly.AddChildElement(bRoofCrease, false);
                            }
                            else
                                throw new Exception("Given Roofsection Crease definition incomplete. Don't know how to handle this.");
                        }
                    }
                }
                if(crease0 != null)// the first then is the template for further ones
                {
                    // When the first crease is not a verge, the section's inferior purlin support
                    // height is derived from that crease. EavesHeightFix is always true for
                    // creases from ReadRoofCrease, so the inner test passes for every imported
                    // non-verge crease.
                    if(false == crease0.IsVerge)
                    {
                        BatiRoof.Section secTemp = poly.SectionProperties.Data;
                        if(crease0.EavesHeightFix)// adjust the eaves height
                            secTemp.InferiorPurlin.SuppHeight = crease0.GetSuppHeight(secTemp.InferiorPurlin);
                    }

                }
                return poly;
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }
        /// <summary>
        /// Builds one crease from the Ovhg, Pitch and Height attributes, each 0 when missing,
        /// starting from the template crease values. It then attaches the surfaces read from its
        /// Surface children.
        /// </summary>
        Elements.Roof.BaseRoofCrease ReadRoofCrease(XmlNode node, BatiRoof.Section section)
        {
            try
            {
                Trace.WriteLine("Import Crease found");
                double ovhg = 0.0;
                double ptch = 0.0;
                double hght = 0.0;

                XmlNode ohg = node.Attributes.GetNamedItem("Ovhg");
                if (ohg != null)
                    ovhg = double.Parse(ohg.Value, CultureInfo.InvariantCulture);
                XmlNode pitch = node.Attributes.GetNamedItem("Pitch");
                if (pitch != null)
                    ptch = double.Parse(pitch.Value, CultureInfo.InvariantCulture);
                XmlNode height = node.Attributes.GetNamedItem("Height");
                if (height != null)
                    hght = double.Parse(height.Value, CultureInfo.InvariantCulture);

                // Template values are copied first so that the XML values set below override them.
                BatiRoof.Crease newCrease = new BatiRoof.Crease(section);
                if(templateCrease0 != null)
                    newCrease.CopyValuesFrom(templateCrease0);
                // --- create the props obj
                Elements.Roof.RoofCreaseProperties bRoofCreaseProps = new Elements.Roof.RoofCreaseProperties(typeof(Elements.Roof.BaseRoofCrease), newCrease, 0);

                // Continues with the crease held by the properties object, so the values set next
                // land on the object the crease element uses.
                newCrease = bRoofCreaseProps.Data;
                newCrease.Overhang = ovhg;
                // Pitch is read in degrees and stored in radians: 30 becomes 30 × π / 180 ≈
                // 0.5236.
                newCrease.Pitch = ptch * Math.PI / 180.0;
                newCrease.Height = hght;
                // EavesHeight is derived from the height just read and then marked fixed.
                // ReadSingleSection relies on this flag when it adjusts the purlin height.
                newCrease.EavesHeight = newCrease.GetEavesHeight(hght);
                newCrease.EavesHeightFix = true;
                // --- create the crease obj
                Elements.Roof.BaseRoofCrease bRoofCrease = new Elements.Roof.BaseRoofCrease(myDocument, bRoofCreaseProps);

                foreach (XmlNode node2 in node.ChildNodes)
                {
                    if (XmlNodeType.Element == node2.NodeType)
                    {
                        if ("Surface" == node2.Name)
                        {
                            Elements.Roof.BaseRoofSurface bRoofSuf = ReadSurface(node2);
                            // Surfaces that fail to read are skipped; the crease is still
                            // returned.
                            if (bRoofSuf != null)
                            {
                                int ix = bRoofCrease.AddChildElement(bRoofSuf, false);
                            }
                        }
                    }
                }

                return bRoofCrease;

            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Collects the Edge children in document order into one surface and wraps it in a roof
        /// surface element. A surface with no readable edges is still created.
        /// </summary>
        Elements.Roof.BaseRoofSurface ReadSurface(XmlNode node)
        {
            try
            {
                Trace.WriteLine("Import Surface found");


                Elements.Roof.RoofSurfaceProperties rootSurfacesProps = new Brivelin.AECPlus.Elements.Roof.RoofSurfaceProperties(typeof(Elements.Roof.BaseRoofSurface), 0);
                GarmeZo.GarmeZoSurface c1Suf = new GarmeZo.GarmeZoSurface();
                foreach (XmlNode node2 in node.ChildNodes)
                {
                    if (XmlNodeType.Element == node2.NodeType)
                    {
                        if ("Edge" == node2.Name)
                        {
                            // The surface is passed into each edge, so the edge info refers to the
                            // surface the edge is added to.
                            GarmeZo.GarmeZoEdge c1Edge = ReadSurfaceEdge(node2, c1Suf);
                            if (c1Edge != null)
                            {
                                c1Suf.Add(c1Edge);
                            }
                        }
                    }

                }

                Elements.Roof.BaseRoofSurface bRootSurface = new Brivelin.AECPlus.Elements.Roof.BaseRoofSurface(myDocument, rootSurfacesProps, c1Suf);
                if (bRootSurface == null)
                {
                    Trace.WriteLine("Surface was expected to have any content?");
                    return null;
                }


                return bRootSurface;
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Surface Border definition
        /// NOTE: The surface shape changes while inserting additional Edge Points,
        /// so if you want to have a square surface you have to define either 4 Edges
        /// or insert the knee points outside (clockwise) to set the corners
        /// </summary>
        /// <param name="node"></param>
        /// <returns></returns>
        GarmeZo.GarmeZoEdge ReadSurfaceEdge(XmlNode node, GarmeZo.GarmeZoSurface c1Suf)
        {
            // Missing X, Y and Angle attributes default to 0.0, and a missing PointType defaults
            // to 0. A malformed value makes the method return null, and ReadSurface then leaves
            // that edge out.
            try
            {
                Trace.WriteLine("Import Surface Edge found");
                double sX = 0.0;
                double sY = 0.0;
                double angle = 0.0;
                int pType = 0;

                XmlNode att_sX = node.Attributes.GetNamedItem("X");
                if (att_sX != null)
                    sX = double.Parse(att_sX.Value, CultureInfo.InvariantCulture);
                XmlNode att_sY = node.Attributes.GetNamedItem("Y");
                if (att_sY != null)
                    sY = double.Parse(att_sY.Value, CultureInfo.InvariantCulture);
                XmlNode att_angle = node.Attributes.GetNamedItem("Angle");
                if (att_angle != null)
                    angle = double.Parse(att_angle.Value, CultureInfo.InvariantCulture);
                XmlNode att_pType = node.Attributes.GetNamedItem("PointType");
                if (att_pType != null)
                    pType = int.Parse(att_pType.Value);
                return new GarmeZo.GarmeZoEdge(sX, sY, angle, new GarmeZo.GarmeZoEdgeInfo(c1Suf, pType));
            }
            catch(Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }

        #region properties

        #region open and import XML action
        /// <summary>
        /// Returns false when the dialog is cancelled, when loading throws, or when ReadRoof finds
        /// no roof. Only the dialog or load path shows a message box with the exception text,
        /// because ReadRoof catches its own exceptions.
        /// </summary>
        public bool OpenAndCreate()
        {
            try
            {

                OpenFileDialog ofd = new OpenFileDialog();
                // The filter offers .rof and .xml files, and both are parsed as plain XML.
                ofd.Filter = "BatiRoof 4 file (*.rof)|*.rof|XML file (*.xml)|*.xml";
                ofd.RestoreDirectory = true;

                if (ofd.ShowDialog() != DialogResult.OK)
                    return false; // cancel or comon ...

                XmlDocument docXml = new XmlDocument();
                // With no resolver, external DTDs and entities referenced by the file are not
                // fetched during Load.
                docXml.XmlResolver = null;
                docXml.Load(ofd.FileName);

                return ReadRoof(docXml);
            }
            catch (Exception exc)
            {
                DialogResult result = MessageBox.Show("Can't create new BatiRoof from XML file!\n" + exc.Message);
                return false;
            }
        }
        #endregion
        /// <summary>
        /// Null until an import succeeds; after a failed import it keeps any earlier result.
        /// </summary>
        public Brivelin.CyAEC.Elements.AECElement RoofObject
        {
            get { return myRoofObject; }
        }

        /// <summary>
        /// Returns the live list, so changes the caller makes affect this instance, and later
        /// imports append to the same list.
        /// </summary>
        public List<CyAEC.Elements.BaseWall> WallList
        {
            get { return myWallList; }
        }
        #endregion
    }
}
