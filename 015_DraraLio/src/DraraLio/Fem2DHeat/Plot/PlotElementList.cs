/*
 * Holds the plot data of a 2D heat model: the main elements with their temperatures, extra
 * boundary-condition elements, isotherm polylines and text boxes, and the model's extent and
 * temperature range. The fields minT and scaleT turn a temperature into a color step for
 * PlotManager.GetColor, and the lists answer point hit tests. CalcIsoThermes chooses isotherm
 * levels between minT and maxT and passes each one to CalcIsoTherm. CalcIsoTherm collects the cut
 * segments of every element, joins them through shared nodes with importLinear into polylines, and
 * then splits those polylines at sharp turns. Serialization goes through GetObjectData and the
 * protected constructor, which falls back to defaults for optional entries that are missing.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Drawing;
using _QIELEM = DraraLio.Isoterms.QueueItem;

namespace DraraLio.Fem2DHeat.Plot
{
    /// <summary>
    /// List with elements to plot
    /// </summary>
    [Serializable]
    public class PlotElementList : ISerializable
    {
        /// <summary>
        /// Upper end of the temperature range; CalcIsoThermes generates levels only below it.
        /// </summary>
        public float maxT = 1; // maximum temperatur
        /// <summary>
        /// Turns a temperature offset above minT into a color step: CalcColor computes (T - minT) *
        /// scaleT, and GetColor clamps that step to 1..999.
        /// </summary>
        public float scaleT = 1; // temperature scaling
        /// <summary>
        /// Model extent, together with the lower-left corner minX/minY; PlotHeatFlow uses these
        /// four values to lay out its grid of flow arrows.
        /// </summary>
        public float sizeX; // Model size
        public float sizeY;
        /// <summary>
        /// Lower end of the temperature range; CalcColor measures its steps from here, and
        /// CalcIsoThermes starts its levels above it.
        /// </summary>
        public float minT; // Minimal temperature of model
        public float minX;
        public float minY;
        public int fillColorType; // 0 - no filling, 1 - filling by temperature
        /// <summary>
        /// Main elements; FindNearestNode, FindElement and CalcIsoTherm search them, and
        /// Translate2D moves their nodes.
        /// </summary>
        PlotList<PlotElementBase> eleList = new PlotList<PlotElementBase>();
        /// <summary>
        /// Boundary-condition elements; in this class only Translate2D and ElementsSetParent touch
        /// them.
        /// </summary>
        PlotList<PlotElementBase> eleListBC = new PlotList<PlotElementBase>();
        PlotList<PlotIsoThermPoly> isoThermList = new PlotList<PlotIsoThermPoly>();
        PlotList<PlotIsoThermPoly> isoLetteringList = new PlotList<PlotIsoThermPoly>();
        PlotList<PlotIsoThermPoly> isoThermListFix = new PlotList<PlotIsoThermPoly>();
        /// <summary>
        /// Text boxes checked by FindOverlappedTextBox. GetObjectData does not write this list, so
        /// after deserialization it is the empty list from this initializer.
        /// </summary>
        PlotList<PlotTextBox> isoTextBoxList = new PlotList<PlotTextBox>();

        /// <summary>
        /// Version read from a serialized stream, or -1 when the stream has none. GetObjectData
        /// sets it to 2 before writing.
        /// </summary>
        int dataVersion = -1;

        #region load, construct, save

        /// <summary>
        /// Public empty constructor of elementList
        /// </summary>
        public PlotElementList() { }

        /// <summary>
        /// Protected constructor (needed for serialisation)
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected PlotElementList(SerializationInfo info, StreamingContext context)
        {
            // Read data version, if there is one
            try
            {
                // A stream without a dataVersion entry throws here, and the catch falls back to
                // -1.
                dataVersion = (int)info.GetValue("dataVersion", typeof(int));
            }
            catch
            {
                dataVersion = -1;
            }

            // These seven scalars are read without a guard, so a stream missing any one of them
            // fails deserialization.
            sizeX = (float)info.GetValue("sizeX", typeof(float));
            sizeY = (float)info.GetValue("sizeY", typeof(float));
            minT = (float)info.GetValue("minT", typeof(float));
            maxT = (float)info.GetValue("maxT", typeof(float));
            scaleT = (float)info.GetValue("scaleT", typeof(float));
            minX = (float)info.GetValue("minX", typeof(float));
            minY = (float)info.GetValue("minY", typeof(float));

            // The element and isotherm lists are read only when the version is below this
            // threshold. Both -1 and the 2 that GetObjectData writes are below it.
            if (dataVersion < 2222222)
            {
                eleList = (PlotList<PlotElementBase>)info.GetValue("eleList", typeof(PlotList<PlotElementBase>));
                eleListBC = (PlotList<PlotElementBase>)info.GetValue("eleListBC", typeof(PlotList<PlotElementBase>));

                // The isotherm lists are optional; if an entry is absent, the empty list from the
                // field initializer stays.
                try
                {
                    isoThermList = (PlotList<PlotIsoThermPoly>)
                         info.GetValue("isoThermList", typeof(PlotList<PlotIsoThermPoly>));
                }
                catch { }
                try
                {
                    isoThermListFix = (PlotList<PlotIsoThermPoly>)
                         info.GetValue("isoThermListFix", typeof(PlotList<PlotIsoThermPoly>));
                }
                catch { }
            }
            // Optional entry: if it is missing, fillColorType keeps its default of 0.
            try
            {
                fillColorType = (int)info.GetValue("fillColorType", typeof(int));
            }
            catch { }
            try
            {
                isoLetteringList = (PlotList<PlotIsoThermPoly>)info.GetValue("isoLetteringList", typeof(PlotList<PlotIsoThermPoly>));
            }
            catch { }
        }

        /// <summary>
        /// Constructor with element list which has to be plotted
        /// </summary>
        /// <param name="eleList">list with elements</param>
        public PlotElementList(PlotList<PlotElementBase> eleList)
        {
            // The given list is unlocked and then adopted as it is, not copied. Every element gets
            // this object as its parent.
            eleList.Unlock();
            this.eleList = eleList;
            // assign parent to all elements
            foreach (PlotElementBase ele in this.eleList)
                ele.parent = this;
        }

        /// <summary>
        /// List which contains the plot elements
        /// </summary>
        public PlotList<PlotElementBase> EleList
        {
            get { return eleList; }
            set { eleList = value; }
        }

        /// <summary>
        /// Additional BC list which are not in the original Model (Only for Dxf exports)
        /// </summary>
        public PlotList<PlotElementBase> EleListBC
        {
            get { return eleListBC; }
            set { eleListBC = value; }
        }

        /// <summary>
        /// List for isothermes
        /// </summary>
        public PlotList<PlotIsoThermPoly> IsoThermList
        {
            get { return isoThermList; }
            set { isoThermList = value; }
        }

        /// <summary>
        /// List for isotherm lettering
        /// </summary>
        public PlotList<PlotIsoThermPoly> IsoLetteringList
        {
            get { return isoLetteringList; }
            set { isoLetteringList = value; }
        }

        /// <summary>
        /// List of fix isotherms
        /// </summary>
        public PlotList<PlotIsoThermPoly> IsoThermListFix
        {
            get { return isoThermListFix; }
            set { isoThermListFix = value; }
        }

        /// <summary>
        /// List for isotherm textboxes
        /// </summary>
        public PlotList<PlotTextBox> IsoTextBoxList
        {
            get { return isoTextBoxList; }
            set { isoTextBoxList = value; }
        }

        #endregion

        #region Serialisierung

        /// <summary>
        /// ISerializable implementation
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Writes version 2, and as a side effect also stores it in the field.
            dataVersion = 2;
            info.AddValue("dataVersion", dataVersion);

            info.AddValue("sizeX", sizeX);
            info.AddValue("sizeY", sizeY);
            info.AddValue("minT", minT);
            info.AddValue("maxT", maxT);
            info.AddValue("scaleT", scaleT);
            info.AddValue("minX", minX);
            info.AddValue("minY", minY);
            info.AddValue("eleList", eleList);
            info.AddValue("eleListBC", eleListBC);
            info.AddValue("isoThermList", isoThermList);
            info.AddValue("isoLetteringList", isoLetteringList);
            info.AddValue("isoThermListFix", isoThermListFix);
            info.AddValue("fillColorType", fillColorType);
        }

        /// <summary>
        /// Method for setting the parent to all elements
        /// </summary>
        public void ElementsSetParent()
        {
            // All six lists are unlocked, but only the elements of eleList get their parent set.
            eleList.Unlock();
            eleListBC.Unlock();
            isoThermList.Unlock();
            isoLetteringList.Unlock();
            isoThermListFix.Unlock();
            IsoTextBoxList.Unlock();
            foreach (PlotElementBase ele in eleList)
                ele.parent = this;
        }
        #endregion

        /// <summary>
        /// Find the nearest node to specified coords
        /// </summary>
        /// <param name="x">x-Coord</param>
        /// <param name="y">y-Coord</param>
        /// <param name="catchRadius">only node within this radius will be search for</param>
        /// <returns></returns>
        public HeatNode FindNearestNode(double x, double y, double catchRadius)
        {
            // Linear scan over every node of every main element. A node counts only if it is
            // strictly closer than catchRadius; among those the nearest wins, and on equal
            // distance the first one found is kept. Returns null when no node is in range, and
            // never looks at eleListBC.
            HeatNode nearestNode = null;
            double nearestDist = double.MaxValue;
            foreach (PlotElementBase pBase in eleList)
                foreach (HeatNode node in pBase.nodes)
                {
                    double xx = node.coords[0] - x;
                    double yy = node.coords[1] - y;
                    double distance = Math.Sqrt(xx * xx + yy * yy);
                    if (distance < catchRadius)
                    {
                        if (distance < nearestDist)
                        {
                            nearestNode = node;
                            nearestDist = distance;
                        }
                    }
                }
            return nearestNode;
        }

        /// <summary>
        /// Calculates the color for a temperature
        /// </summary>
        /// <param name="temperature">temperature of the element</param>
        public Color CalcColor(float temperature)
        {
            // Example: with minT 0, scaleT 10 and T 30, the step is 300, which falls in the
            // cyan-to-green band of GetColor. That gives R 0, G 1 and B 1 - 50/249 ≈ 0.799, so the
            // color is (0, 255, 203). The fractional part of the step is cut off by the int cast.
            float step = (temperature - minT) * scaleT;

            float red = PlotManager.GetColor(PlotManager.eColor.R, (int)step);
            float green = PlotManager.GetColor(PlotManager.eColor.G, (int)step);
            float blue = PlotManager.GetColor(PlotManager.eColor.B, (int)step);

            int r = (int)(255.0f * red);
            int g = (int)(255.0f * green);
            int b = (int)(255.0f * blue);

            return Color.FromArgb(r, g, b);
        }

        /// <summary>
        /// Find the element at specific coords and returns it
        /// </summary>
        /// <param name="x">x wc</param>
        /// <param name="y">y wc</param>
        /// <param name="tempUnderPoint">returns the temperature of element</param>
        /// <returns>Element or null</returns>
        public PlotElementBase FindElement(double x, double y, ref double tempUnderPoint)
        {
            // Coordinates are narrowed to float for each element's Intersection test. The first
            // element that reports a hit is returned. tempUnderPoint is written only on a hit and
            // stays unchanged when null is returned.
            float px = (float)x;
            float py = (float)y;
            float temp = 0;

            foreach (PlotElementBase ele in eleList)
                if (ele.Intersection(px, py, out temp))
                {
                    tempUnderPoint = temp;
                    return ele;
                }
            return null;
        }

        /// <summary>
        /// Method for searching overlapping existing textboxes in a textboxlist
        /// </summary>
        /// <param name="box">given plottextbox</param>
        /// <returns>PlotTextBox, if overlapping was found</returns>
        public PlotTextBox FindOverlappedTextBox(PlotTextBox box)
        {
            // Returns the first overlapping box in list order, or null if none overlaps.
            foreach (PlotTextBox plotTextBox in IsoTextBoxList)
            {
                if (PlotTextBox.Overlapping(plotTextBox, box))
                    return plotTextBox;
            }
            return null;
        }

        #region Calc functions

        /// <summary>
        /// Returns true if a node already in the list lies within 1e-5 of search on both axes.
        /// Otherwise it appends search itself and returns false, so the list keeps one node per
        /// position.
        /// </summary>
        bool FindNode(HeatNode search, List<HeatNode> nodes)
        {
            foreach (HeatNode n in nodes)
                if (!(search.coords[0] < n.coords[0] - 1e-5f))
                    if (!(search.coords[0] > n.coords[0] + 1e-5f))
                        if (!(search.coords[1] < n.coords[1] - 1e-5f))
                            if (!(search.coords[1] > n.coords[1] + 1e-5f))
                                return true;
            nodes.Add(search);
            return false;
        }

        /// <summary>
        /// Returns the node in the list that lies within 1e-5 of search on both axes. If there is
        /// none, it appends a new copy of search's coordinates and temperature, with an empty
        /// segment list in tag, and sets added to true.
        /// </summary>
        HeatNode GetNode(HeatNode search, List<HeatNode> nodes, out bool added)
        {
            added = false;
            foreach (HeatNode n in nodes)
                if (!(search.coords[0] < n.coords[0] - 1e-5f))
                    if (!(search.coords[0] > n.coords[0] + 1e-5f))
                        if (!(search.coords[1] < n.coords[1] - 1e-5f))
                            if (!(search.coords[1] > n.coords[1] + 1e-5f))
                                return n;
            added = true;
            HeatNode newNode = new HeatNode(search.coords[0], search.coords[1], search.temperature);
            newNode.tag = new List<_QIELEM>();
            nodes.Add(newNode);
            return newNode;
        }

        /// <summary>
        /// Traces the isotherm at temp. Each element's cut segment is linked to shared end nodes,
        /// the connected segments are chained into polylines, and each polyline is split wherever
        /// it turns sharply. Returns an empty list if no element is cut, and null on any exception.
        /// </summary>
        PlotList<PlotIsoThermPoly> CalcIsoTherm(float temp)
        {
            try
            {
                PlotList<PlotIsoThermPoly> result = new PlotList<PlotIsoThermPoly>();
                List<HeatNode> nodeSet = new List<HeatNode>();
                HashSet<_QIELEM> elemSet = new HashSet<_QIELEM>();

                // Reused buffers: CutInTempHight writes each element's two cut points into them,
                // and GetNode copies those values into nodeSet, so the next element may overwrite
                // the buffers.
                HeatNode n1fault = new HeatNode();
                HeatNode n2fault = new HeatNode();
                foreach (PlotElementBase elem in eleList)
                    if (elem.CutInTempHight(temp, ref n1fault, ref n2fault))
                    {
                        bool a1, a2;
                        // Cut points from neighbouring elements that fall on the same position map
                        // to one shared node, which is what links their segments together.
                        HeatNode n1 = GetNode(n1fault, nodeSet, out a1);
                        HeatNode n2 = GetNode(n2fault, nodeSet, out a2);

                        // A segment whose two ends resolve to the same node has no length and is
                        // dropped.
                        if (n1.Equals(n2))
                            continue;
                        // Each segment is registered in the tag lists of both of its end nodes;
                        // importLinear follows these lists to find the next segment.
                        _QIELEM elemSetElem = new _QIELEM(n1, n2);
                        ((List<_QIELEM>)n1.tag).Add(elemSetElem);
                        ((List<_QIELEM>)n2.tag).Add(elemSetElem);
                        elemSet.Add(elemSetElem);
                    }

                if (elemSet.Count < 1)
                    return result;

                // Each pass takes one remaining segment and walks outward from both of its ends,
                // so one pass yields one connected chain. The start segment is always recorded in
                // elements, so the set shrinks with every pass.
                while (elemSet.Count > 0)
                {
                    _QIELEM firstElem;
                    List<_QIELEM> elements = new List<_QIELEM>();
                    List<HeatNode> nodes1 = new List<HeatNode>();
                    List<HeatNode> nodes2 = new List<HeatNode>();
                    // This loop only fetches one arbitrary element of the set.
                    foreach (_QIELEM value in elemSet) //only the first time
                    {
                        firstElem = value;
                        importLinear(elemSet.Count, elements, nodes1, firstElem, firstElem.n1);
                        importLinear(elemSet.Count, elements, nodes2, firstElem, firstElem.n2);
                        break;
                    }

                    // Segments visited by both walks are removed, so later passes start from
                    // chains not yet traced.
                    foreach (_QIELEM el in elements)
                        elemSet.Remove(el);

                    PlotIsoThermPoly polyOne = new PlotIsoThermPoly();
                    HeatNode lastCoord = null;
                    // nodes1 runs from n1 away from the start segment, so it is added in reverse;
                    // its first entry equals lastCoord and is skipped by the 1e-5 check. nodes2
                    // then continues from n2, giving one polyline through the start segment.
                    // Consecutive points within 1e-5 on both axes are dropped.
                    if (nodes1.Count > 0)
                    {
                        lastCoord = nodes1[nodes1.Count - 1];
                        polyOne.nodes.Add(lastCoord);
                    }
                    for (int i = nodes1.Count - 1; i >= 0; i--)
                    {
                        HeatNode current = nodes1[i];
                        if (Math.Abs(current.X - lastCoord.X) <= 1e-5f)
                            if (Math.Abs(current.Y - lastCoord.Y) <= 1e-5f)
                                continue;
                        polyOne.nodes.Add(current);
                        lastCoord = current;
                    }
                    // Fallback start point when nodes1 is empty.
                    if (lastCoord == null)
                    {
                        polyOne.nodes.Add(nodes2[0]);
                        lastCoord = nodes2[0];
                    }
                    foreach (HeatNode no in nodes2)
                    {
                        if (Math.Abs(no.X - lastCoord.X) > 1e-5f || Math.Abs(no.Y - lastCoord.Y) > 1e-5f)
                        {
                            polyOne.nodes.Add(no);
                            lastCoord = no;
                        }
                    }
                    result.Add(polyOne);
                }

                // Merge linear segments
                PlotList<PlotIsoThermPoly> resultAlt = new PlotList<PlotIsoThermPoly>();
                // Second stage: each polyline with at least two nodes is split wherever its
                // direction turns sharply.
                foreach (PlotIsoThermPoly poly in result)
                {
                    if (poly.nodes.Count < 2)
                        continue;
                    PlotIsoThermPoly ptp_coll = new PlotIsoThermPoly();
                    ptp_coll.nodes.Add(poly.nodes[0]);
                    ptp_coll.nodes.Add(poly.nodes[1]);
                    int cntNodes = poly.nodes.Count;
                    for (int i = 2; i < cntNodes; i++)
                    {
                        HeatNode n0 = poly.nodes[i - 2];
                        HeatNode n1 = poly.nodes[i - 1];
                        HeatNode n2 = poly.nodes[i];
                        // Calc 2D-(Angle-Insides) of Polygon of n0 and n1
                        HeatNode vn10 = HeatNode.Subtract2D(n1, n0);
                        HeatNode vn21 = HeatNode.Subtract2D(n2, n1);
                        float vn10Len = vn10.Normalize2DLen();
                        float vn21Len = vn21.Normalize2DLen();
                        // If either edge is 1e-5 long or shorter, it has no direction; the step is
                        // skipped and n2 is not added to the current piece.
                        if (vn10Len <= 1e-5f || vn21Len <= 1e-5f)
                            continue;
                        // The dot product of the two normalized edges is the cosine of the turn at
                        // n1. Below 0.7, a turn of more than about 45.6 degrees, the piece is
                        // closed and a new one starts at n1. Example: edges along (1,0) and then
                        // (0,1) give 0 and are split; (1,0) and then (0.8,0.6) give 0.8 and stay
                        // joined.
                        float dotP = HeatNode.Dot2D(vn10, vn21);
                        if (dotP < 0.7)
                        {
                            // End current poly, start new poly
                            resultAlt.Add(ptp_coll);
                            ptp_coll = new PlotIsoThermPoly();
                            ptp_coll.nodes.Add(n1);
                        }
                        ptp_coll.nodes.Add(n2);
                    }
                    resultAlt.Add(ptp_coll);
                }
                return resultAlt;
            }
            catch
            {
                // Any exception yields null; CalcIsoThermes skips null results.
                return null;
            }
        }

        /// <summary>
        /// Walks from node intitial along connected segments, starting with segment start, and
        /// fills nods with the points and dest with the segments visited. Each step consumes the
        /// link back to the previous segment in the current node's tag list. The walk stops at an
        /// open end, on returning to its first node, or once dest holds more than count entries.
        /// </summary>
        static void importLinear(int count, List<_QIELEM> dest, List<HeatNode> nods, _QIELEM start, HeatNode intitial)
        {
            HeatNode next = null;
            HeatNode firstnext = intitial;
            _QIELEM before = null;
            nods.Clear();
            do
            {
                // The first two points are taken as they are; from the third point on, the last
                // point is kept only if the path bends there.
                int iter_count = nods.Count;
                if (iter_count < 2)
                {
                    // import the 1st 2 points in correct order
                    nods.Add(intitial);
                }
                else
                {
                    // Does the previous point lie in the line defined by the last point and the new point?
                    HeatNode lastpoint1 = HeatNode.Subtract(nods[iter_count - 1], nods[iter_count - 2]);
                    HeatNode lastpoint2 = HeatNode.Subtract(intitial, nods[iter_count - 1]);
                    lastpoint1.Normalize2D();
                    lastpoint2.Normalize2D();
                    // Example: after points (0,0) and (1,0), the new point (2,0) gives directions
                    // (1,0) and (1,0) with cross product 0, so the point (1,0) is overwritten with
                    // (2,0) rather than a third point being added.
                    if (Math.Abs(HeatNode.CrossPro2D(lastpoint1, lastpoint2)) > 1e-5)
                    {
                        nods.Add(intitial);
                    }
                    else // Drop last point, if it lies in the line defined by previous point and new point
                    {
                        nods[iter_count - 1].CopyCoord(intitial);
                    }
                }
                // Records the segment that led to the current point; dest may hold the same
                // segment from both walks.
                dest.Add(start);
                // Arriving back at the walk's first node means the chain is a closed loop, so the
                // walk stops after adding that node again.
                if (next == firstnext)
                    break;
                // The next segment is any other one in the current node's tag list, and its far
                // end becomes the next point. Removing start from this list keeps later walks from
                // taking that segment back.
                List<_QIELEM> neighbors = (List<_QIELEM>)intitial.tag;
                before = null;
                next = null;
                foreach (_QIELEM newElem in neighbors)
                    if (!newElem.Equals(start))
                    {
                        before = newElem;
                        break;
                    }
                if (before != null)
                    if (intitial.Equals(before.n1))
                        next = before.n2;
                    else if (intitial.Equals(before.n2))
                        next = before.n1;
                neighbors.Remove(start);
                start = before;
                intitial = next;
                // There is no further segment, so the open end of the chain has been reached.
                if (next == null) // also for avoiding nullPointerExc!
                    break;
            }
            while (dest.Count <= count);
        }

        /// <summary>
        /// Same as the two-argument overload, without fixed temperatures.
        /// </summary>
        public bool CalcIsoThermes(float temperaturStep)
        {
            return this.CalcIsoThermes(temperaturStep, null);
        }

        /// <summary>
        /// Method for calculating isothermes
        /// </summary>
        /// <param name="temperaturStep">Step between the temperatures</param>
        public bool CalcIsoThermes(float temperaturStep, float[] fixTemperatures)  // Returns false on failure
        {
            try
            {
                // All three isotherm lists are cleared first, so every early return leaves them
                // empty.
                IsoThermList.Clear();
                isoLetteringList.Clear();
                isoThermListFix.Clear();
                // A step below 0.0499 produces no isotherms but still counts as success.
                if (temperaturStep < 0.0499f)
                    return true;
                int minTemp = 0;
                // Integer truncation rounds toward zero, so a positive minT needs +1 to reach the
                // first multiple above it. Examples with step 5: minT 12.3 gives 2+1=3, so the
                // first level is 15; minT -7 gives (int)-1.4 = -1, so the first level is -5. A
                // positive minT of exactly 10 also gives 15.
                if (minT < -0)
                    minTemp = (int)(minT / temperaturStep);
                else
                    minTemp = (int)(minT / temperaturStep) + 1;
                float actual = minTemp * temperaturStep;
                // If no level lies below maxT, the call succeeds with empty lists.
                if (actual > maxT - 1e-4f)
                    return true;
                // A maximum above 1e10 is reported as failure.
                if (maxT > 1e10)
                {
                    return false;
                }

                List<float> temps = new List<float>();
                // Tolerance of 1% of the step. It is used both to drop repeated levels and to
                // match levels against fixed temperatures.
                float temperaturStep_thrs = temperaturStep * 0.01f;
                while (actual < maxT - 0.001f)
                {
                    // Repeated levels are filtered out only when fixed temperatures are given.
                    if (fixTemperatures != null && fixTemperatures.Length != 0)
                    {
                        bool temperatureFound = false;
                        foreach (float t in temps)
                        {
                            if (Math.Abs(t - actual) < temperaturStep_thrs)
                            {
                                temperatureFound = true;
                                break;
                            }
                        }
                        if (!temperatureFound) // Only add this value, if it does not already exist
                            temps.Add(actual);
                    }
                    else
                        temps.Add(actual);
                    // Advances by at least 0.1, so a step between 0.0499 and 0.1 still moves in
                    // increments of 0.1. Example: minT 12.3, maxT 30 and step 5 give the levels
                    // 15, 20 and 25.
                    actual += Math.Max(temperaturStep, 0.1f);
                }
                foreach (float value in temps)
                {
                    // A regular level within the tolerance of any fixed temperature is skipped,
                    // because the fixed list traces that level instead.
                    bool intersectionWithFixPossible = false;
                    if (fixTemperatures != null && fixTemperatures.Length != 0)
                    {
                        for (int j = 0; j < fixTemperatures.Length; j++)
                        {
                            if (Math.Abs(value - fixTemperatures[j]) < temperaturStep_thrs)
                                intersectionWithFixPossible = true;
                        }
                    }
                    if (!intersectionWithFixPossible)
                    { // No fix temperature = no intersections
                        PlotList<PlotIsoThermPoly> calcIsoThemList = this.CalcIsoTherm(value);
                        if (calcIsoThemList != null)
                            IsoThermList.AddRange(calcIsoThemList);
                    }
                }
                // Every fixed temperature is traced into isoThermListFix, with no check against
                // minT or maxT; a null result from CalcIsoTherm is skipped.
                if (fixTemperatures != null && fixTemperatures.Length != 0)
                {
                    foreach (float value in fixTemperatures)
                    {
                        PlotList<PlotIsoThermPoly> calcIsoThemListFix = this.CalcIsoTherm(value);
                        if (calcIsoThemListFix != null)
                            isoThermListFix.AddRange(calcIsoThemListFix);
                    }
                }
                return true;
            }
            catch
            {
                // Exceptions are reported as false; the lists may then be partly filled.
                return false;
            }
        }
        #endregion

        /// <summary>
        /// Assigns the given list as eleListBC, replacing the previous one, after unlocking it;
        /// each of its elements gets this object as its parent.
        /// </summary>
        public void AddRangeBC(PlotList<PlotElementBase> eleList)
        {
            eleList.Unlock();
            this.eleListBC = eleList;
            // assign parent to all elements
            foreach (PlotElementBase ele in this.eleListBC)
                ele.parent = this;
        }

        /// <summary>
        /// Translate all nodes of element list
        /// </summary>
        /// <param name="tx"></param>
        /// <param name="ty"></param>
        /// <param name="fCos"></param>
        /// <param name="fSin"></param>
        public void Translate2D(float tx, float ty, float fCos, float fSin)
        {
            // A transform that is the identity within 1e-5 (no shift, fCos 1, fSin 0) returns at
            // once.
            if (Math.Abs(tx) < 1e-5f && Math.Abs(ty) < 1e-5f && Math.Abs(fCos - 1) < 1e-5f && Math.Abs(fSin) < 1e-5f)
                return;
            // Nodes of both element lists are collected once per position through FindNode, so a
            // position reached through several elements is moved only once.
            List<HeatNode> translated = new List<HeatNode>();

            foreach (PlotElementBase ele in eleList)
                foreach (HeatNode node in ele.nodes)
                    if (node != null)
                        FindNode(node, translated);

            foreach (PlotElementBase ele in eleListBC)
                foreach (HeatNode node in ele.nodes)
                    if (node != null)
                        FindNode(node, translated);

            // Each collected node applies the shift and the cos/sin values through its own
            // Translate2D.
            foreach (HeatNode node in translated)
                node.Translate2D(tx, ty, fCos, fSin);
        }
    }
}
