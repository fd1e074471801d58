/*
 * Geometry helpers for a roof calculation, operating on structures through raw pointers at fixed
 * byte offsets. CXY and CXYZ points keep x at offset 8, y at 16 and z at 24. A CLineXY holds its
 * start at offsets 8/16 and its end at 32/40. A CEdgesXY holds a double threshold at offset 0, a
 * range of 24-byte points between the pointers at offsets 8 and 12, and a range of 16-byte edges
 * between the pointers at 20 and 24. The methods are independent of one another apart from thin
 * forwarders, so each offset must match the layout the callers allocate.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Security;

internal partial class Module1
{
    /// <summary>
    /// Tabulates a parametric curve whose x and y each use one fifth-degree polynomial per interval
    /// of the node array t. It writes sample points from tanf to tend with step delt into
    /// xtab/ytab. *lentab ends as the index of the last point written, or -1 if none was written.
    /// Every loop stops once *lentab reaches anzahl before incrementing, so indices 0 through
    /// anzahl can be filled and the tables need anzahl+1 slots. Returns 0 on success.
    /// </summary>
    internal static unsafe int pmtab(int n, double tanf, double tend, double delt, int anzahl, double* t, double* ax, double* bx, double* cx, double* dx, double* ex, double* fx, double* ay, double* by, double* cy, double* dy, double* ey, double* fy, double* xtab, double* ytab, int* lentab)
    {
        // Error codes: 1 for a reversed range, 2 for a step that is zero or negative and would
        // never advance the loops. In both cases nothing is written, not even *lentab.
        if (tanf > tend)
        {
            return 1;
        }
        if (delt <= 0.0)
        {
            return 2;
        }
        // startInterval and endInterval are the interval indices that Module1.intervall returns
        // for the two range ends. Their coefficients are also used to extrapolate samples lying
        // outside t[0]..t[n].
        int startInterval = Module1.intervall(n, tanf, t);
        int endInterval = Module1.intervall(n, tend, t);
        int firstInterval = startInterval;
        int lastInterval = endInterval;
        // When tanf precedes the first node, firstInterval is one below startInterval. The first
        // loop then runs only up to t[startInterval], and the middle loop begins with
        // startInterval itself.
        if (tanf < t[0])
        {
            firstInterval = startInterval - 1;
        }
        // The matching extension at the far end: the middle loop then also covers endInterval, and
        // the closing loop starts at t[endInterval+1].
        if (tend > t[n])
        {
            lastInterval = endInterval + 1;
        }
        *lentab = -1;
        // Each loop uses a strict "par < end" test, so a node is left out of the loop that ends
        // there and is produced by the next one. Sampling restarts at every node. With delt 0.4 on
        // [0,1],[1,2], the samples are 0, 0.4, 0.8, then 1.0, 1.4, 1.8, not a continuous 0.4 grid.
        if (firstInterval < lastInterval)
        {
            double intervalEnd = t[firstInterval + 1];
            for (double par = tanf; par < intervalEnd && *lentab < anzahl; par += delt)
            {
                *lentab += 1;
                double p = par - t[startInterval];
                // Horner form of ax + bx*p + cx*p^2 + dx*p^3 + ex*p^4 + fx*p^5, with p measured
                // from the interval's start node. For p = 0.5 the terms are ax, 0.5*bx, 0.25*cx,
                // 0.125*dx and so on.
                xtab[*lentab] = ((((p * fx[startInterval] + ex[startInterval]) * p + dx[startInterval]) * p + cx[startInterval]) * p + bx[startInterval]) * p + ax[startInterval];
                ytab[*lentab] = ((((p * fy[startInterval] + ey[startInterval]) * p + dy[startInterval]) * p + cy[startInterval]) * p + by[startInterval]) * p + ay[startInterval];
            }
            // Whole intervals strictly between the first and last ones, each sampled from its own
            // start node with that interval's coefficients.
            for (int interval = firstInterval + 1; interval < lastInterval; interval++)
            {
                double intervalStart = t[interval];
                intervalEnd = t[interval + 1];
                for (double par = intervalStart; par < intervalEnd && *lentab < anzahl; par += delt)
                {
                    *lentab += 1;
                    double p = par - intervalStart;
                    xtab[*lentab] = ((((p * fx[interval] + ex[interval]) * p + dx[interval]) * p + cx[interval]) * p + bx[interval]) * p + ax[interval];
                    ytab[*lentab] = ((((p * fy[interval] + ey[interval]) * p + dy[interval]) * p + cy[interval]) * p + by[interval]) * p + ay[interval];
                }
            }
            double start = t[lastInterval];
            // At t[n] the stored values ax[n], ay[n] are emitted directly instead of being
            // evaluated. The following loop then starts one step later so this point is not
            // written twice.
            if (lastInterval == n && *lentab < anzahl)
            {
                *lentab += 1;
                xtab[*lentab] = ax[n];
                ytab[*lentab] = ay[n];
                start += delt;
            }
            // Remaining samples up to, but excluding, tend use endInterval's coefficients, with p
            // taken from t[endInterval].
            for (double par = start; par < tend && *lentab < anzahl; par += delt)
            {
                *lentab += 1;
                double p = par - t[endInterval];
                xtab[*lentab] = ((((p * fx[endInterval] + ex[endInterval]) * p + dx[endInterval]) * p + cx[endInterval]) * p + bx[endInterval]) * p + ax[endInterval];
                ytab[*lentab] = ((((p * fy[endInterval] + ey[endInterval]) * p + dy[endInterval]) * p + cy[endInterval]) * p + by[endInterval]) * p + ay[endInterval];
            }
        }
        else
        {
            // Both range ends fall into one interval, so a single loop with startInterval's
            // coefficients covers tanf up to, but excluding, tend.
            for (double par = tanf; par < tend && *lentab < anzahl; par += delt)
            {
                *lentab += 1;
                double p = par - t[startInterval];
                xtab[*lentab] = ((((p * fx[startInterval] + ex[startInterval]) * p + dx[startInterval]) * p + cx[startInterval]) * p + bx[startInterval]) * p + ax[startInterval];
                ytab[*lentab] = ((((p * fy[startInterval] + ey[startInterval]) * p + dy[startInterval]) * p + cy[startInterval]) * p + by[startInterval]) * p + ay[startInterval];
            }
        }
        // The half-step bound lets this loop run just once, at par = tend. The endpoint is
        // therefore always appended while capacity remains, even though the earlier loops all
        // excluded it.
        double stop = delt * 0.5 + tend;
        for (double par = tend; par < stop && *lentab < anzahl; par += delt)
        {
            *lentab += 1;
            double p = par - t[endInterval];
            xtab[*lentab] = ((((p * fx[endInterval] + ex[endInterval]) * p + dx[endInterval]) * p + cx[endInterval]) * p + bx[endInterval]) * p + ax[endInterval];
            ytab[*lentab] = ((((p * fy[endInterval] + ey[endInterval]) * p + dy[endInterval]) * p + cy[endInterval]) * p + by[endInterval]) * p + ay[endInterval];
        }
        return 0;
    }

    internal static unsafe void dut(std.gl* list, RoofCalc.RoofMath.CXYZ* _Val)
    {
        // Passes the list and point straight on to dgo.
        Module1.dgo(list, _Val);
    }

    internal static unsafe void dgo(std.gl* list, RoofCalc.RoofMath.CXYZ* point)
    {
        // Reads the two pointers stored at byte offsets 4 and 8 of the list. When they differ, the
        // point goes to dgp. When they are equal, dgq is called and is also handed the offset-4
        // pointer.
        RoofCalc.RoofMath.CXYZ* last = *(RoofCalc.RoofMath.CXYZ**)((long)list + 4L);
        if (last != *(RoofCalc.RoofMath.CXYZ**)((long)list + 8L))
        {
            Module1.dgp(list, point);
        }
        else
        {
            Module1.dgq(list, last, point);
        }
    }

    /// <summary>
    /// Walks the tree in left, node, right order, storing each node's double (offset 0) into sbt at
    /// *entries and advancing the count. The left child is at offset 8 and the right child at 12.
    /// sbt needs one slot per node. Starting with *entries at 0 leaves *entries equal to the node
    /// count.
    /// </summary>
    internal static unsafe void dgw(int* entries, double* sbt, RoofCalc.RoofMath.tSBT* sbtree)
    {
        RoofCalc.RoofMath.tSBT* left = *(RoofCalc.RoofMath.tSBT**)((long)sbtree + 8L);
        if (left != null)
        {
            Module1.dgw(entries, sbt, left);
        }
        sbt[*entries] = *(double*)sbtree;
        *entries += 1;
        RoofCalc.RoofMath.tSBT* right = *(RoofCalc.RoofMath.tSBT**)((long)sbtree + 12L);
        if (right != null)
        {
            Module1.dgw(entries, sbt, right);
        }
    }

    internal static unsafe void dgx(RoofCalc.RoofMath.tSBT** sbtree)
    {
        // Frees the tree in post-order: each child subtree is released through the address of its
        // pointer field before the node itself, so no node is freed while its children are still
        // reachable only through it. The caller's pointer is set to null afterwards. A null root
        // does nothing.
        RoofCalc.RoofMath.tSBT* node = *sbtree;
        if (node != null)
        {
            Module1.dgx((RoofCalc.RoofMath.tSBT**)((long)node + 8L));
            Module1.dgx((RoofCalc.RoofMath.tSBT**)((long)(*sbtree) + 12L));
            node = *sbtree;
            if (node != null)
            {
                Module1.free(node);
                *sbtree = null;
            }
        }
    }

    internal static unsafe int dhk(RoofCalc.RoofMath.tPoly* tn)
    {
        int count = 0;
        if (tn != null)
        {
            do
            {
                // Counts the nodes of the list linked through the pointer at offset 16 whose int
                // at offset 0 is greater than 2. A null list gives 0.
                if (*(int*)tn > 2)
                {
                    count++;
                }
                tn = *(RoofCalc.RoofMath.tPoly**)((long)tn + 16L);
            }
            while (tn != null);
        }
        return count;
    }

    internal static unsafe void spo_read_polygon(_iobuf* fp, int read_hole_flags, RoofCalc.RoofMath.spo_polygon* p)
    {
    }

    internal static unsafe void spo_write_polygon(_iobuf* fp, int write_hole_flags, RoofCalc.RoofMath.spo_polygon* p)
    {
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool dht(RoofCalc.RoofMath.spo_polygon* p)
    {
        // Returns false for null. Otherwise spo_free_polygon runs on p first, and only then are
        // the three ints at offsets 0, 4 and 8 set to zero.
        bool result;
        if (p == null)
        {
            result = false;
        }
        else
        {
            Module1.spo_free_polygon(p);
            *(int*)((long)p + 8L) = 0;
            *(int*)p = 0;
            *(int*)((long)p + 4L) = 0;
            result = true;
        }
        return result;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool dhv(RoofCalc.RoofMath.spo_polygon* p)
    {
        // Same zeroing of the ints at offsets 0, 4 and 8 as dht, but without calling
        // spo_free_polygon, so nothing p refers to is released here.
        bool result;
        if (p == null)
        {
            result = false;
        }
        else
        {
            *(int*)((long)p + 8L) = 0;
            *(int*)p = 0;
            *(int*)((long)p + 4L) = 0;
            result = true;
        }
        return result;
    }

    /// <summary>
    /// Sets the three 32-bit fields to zero and returns the same pointer, so it can initialise
    /// memory and be used in an expression.
    /// </summary>
    internal static unsafe RoofCalc.RoofMath.CXYArray* dhx(RoofCalc.RoofMath.CXYArray* array)
    {
        *(int*)array = 0;
        *(int*)((long)array + 4L) = 0;
        *(int*)((long)array + 8L) = 0;
        return array;
    }

    internal static unsafe void dhy(RoofCalc.RoofMath.CXYArray* array)
    {
        // Hands the array to aii, viewed as a std.ba.
        Module1.aii((std.ba*)array);
    }

    internal static unsafe RoofCalc.RoofMath.CEdge* dhz(RoofCalc.RoofMath.CEdge* edge)
    {
        *(int*)edge = -1;
        *(int*)((long)edge + 4L) = -1;
        *(int*)((long)edge + 8L) = -1;
        *(int*)((long)edge + 12L) = -1;
        return edge;
    }

    internal static unsafe int dic(RoofCalc.RoofMath.CEdgesXY* edges)
    {
        // Edge count: the byte distance between the end pointer (offset 24) and the begin pointer
        // (offset 20), divided by 16 through the shift. A distance of 64 bytes gives 4 edges.
        return (*(int*)((long)edges + 24L) - *(int*)((long)edges + 20L)) >> 4;
    }

    internal static unsafe RoofCalc.RoofMath.CXYVector* dih(RoofCalc.RoofMath.CXYVector* target, RoofCalc.RoofMath.CXYVector* source)
    {
        // Hands both vectors to dkr as std.ba and returns target so calls can be chained.
        Module1.dkr((std.ba*)target, (std.ba*)source);
        return target;
    }

    internal static unsafe RoofCalc.RoofMath.CXYArray* dii()
    {
        // Allocates 12 bytes and zeroes its three fields. If the allocation gives null, null is
        // returned without initialisation. The finally block deletes the block only when the try
        // body was left by an exception before constructed was set.
        RoofCalc.RoofMath.CXYArray* array = (RoofCalc.RoofMath.CXYArray*)Module1.@new(12u);
        bool constructed = false;
        try
        {
            if (array != null)
            {
                *(int*)array = 0;
                *(int*)((long)array + 4L) = 0;
                *(int*)((long)array + 8L) = 0;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                Module1.delete((void*)array, 12u);
            }
        }
        return array;
    }

    internal static unsafe void* dil(RoofCalc.RoofMath.CXYArray* array, uint flags)
    {
        // Calls aii on the array. When bit 0 of flags is set, it then deletes the 12-byte block.
        // The returned pointer is the same address in both cases, so after a delete it must not be
        // used.
        Module1.aii((std.ba*)array);
        if ((flags & 1u) != 0u)
        {
            Module1.delete((void*)array, 12u);
        }
        return (void*)array;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool dip(double x1, double y1, double x2, double y2, double x3, double y3, double x4, double y4, double* xs, double* ys, double dTol)
    {
        // Intersects the infinite lines through (x1,y1)-(x2,y2) and (x3,y3)-(x4,y4) in slope form.
        // The point is not checked against the segment ends, so it may lie outside either segment.
        double deltaX1 = x2 - x1;
        double deltaX2 = x4 - x3;
        double deltaY2 = y4 - y3;
        double slope1;
        double slope2;
        if (Math.Abs(deltaX1) > dTol)
        {
            slope1 = (y2 - y1) / deltaX1;
        }
        else
        {
            // A near-vertical line gets the sentinel slope 1e10, and its deltaX is forced to 0 so
            // the branch selection below recognises it as vertical.
            slope1 = 10000000000.0;
            deltaX1 = 0.0;
        }
        if (Math.Abs(deltaX2) > dTol)
        {
            slope2 = deltaY2 / deltaX2;
        }
        else
        {
            slope2 = 10000000000.0;
            deltaX2 = 0.0;
        }
        // Returns false when both lines are near horizontal or the slopes differ by less than
        // dTol. That covers parallel lines, and also two vertical lines, since 1e10 - 1e10 is 0.
        if (Math.Abs(slope1) < dTol && Math.Abs(slope2) < dTol)
        {
            return false;
        }
        double slopeDiff = slope2 - slope1;
        if (Math.Abs(slopeDiff) < dTol)
        {
            return false;
        }
        // If one line is vertical, xs is that line's x, and ys comes from the other line's
        // equation evaluated at that x.
        if (Math.Abs(deltaX1) < dTol)
        {
            *xs = x1;
            *ys = y3 - slope2 * x3 + slope2 * x1;
        }
        else if (Math.Abs(deltaX2) < dTol)
        {
            *xs = x3;
            *ys = y1 - slope1 * x1 + slope1 * x3;
        }
        else
        {
            // General case: with y = slope*x + offset for both lines, x = (offset1 - offset2) /
            // (slope2 - slope1). For (0,0)-(2,2) and (0,2)-(2,0): slopes 1 and -1, offsets 0 and
            // 2, so x = (0-2)/(-2) = 1 and y = 1.
            double offset1 = y1 - slope1 * x1;
            double crossX = (offset1 - (y3 - slope2 * x3)) / slopeDiff;
            *xs = crossX;
            *ys = crossX * slope1 + offset1;
        }
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool dip(RoofCalc.RoofMath.CXY* P1, RoofCalc.RoofMath.CXY* P2, RoofCalc.RoofMath.CXY* P3, RoofCalc.RoofMath.CXY* P4, RoofCalc.RoofMath.CXY* S, double dTol)
    {
        // Same intersection as the double overload, reading x at offset 8 and y at offset 16 of
        // each point and writing the result into S at the same offsets.
        double startX1 = *(double*)((long)P1 + 8L);
        double deltaX1 = *(double*)((long)P2 + 8L) - startX1;
        double startX2 = *(double*)((long)P3 + 8L);
        double deltaX2 = *(double*)((long)P4 + 8L) - startX2;
        double startY2 = *(double*)((long)P3 + 16L);
        double deltaY2 = *(double*)((long)P4 + 16L) - startY2;
        double slope1;
        double slope2;
        if (Math.Abs(deltaX1) > dTol)
        {
            slope1 = (*(double*)((long)P2 + 16L) - *(double*)((long)P1 + 16L)) / deltaX1;
        }
        else
        {
            slope1 = 10000000000.0;
            deltaX1 = 0.0;
        }
        if (Math.Abs(deltaX2) > dTol)
        {
            slope2 = deltaY2 / deltaX2;
        }
        else
        {
            slope2 = 10000000000.0;
            deltaX2 = 0.0;
        }
        if (Math.Abs(slope1) < dTol && Math.Abs(slope2) < dTol)
        {
            return false;
        }
        double slopeDiff = slope2 - slope1;
        if (Math.Abs(slopeDiff) < dTol)
        {
            return false;
        }
        if (Math.Abs(deltaX1) < dTol)
        {
            *(double*)((long)S + 8L) = startX1;
            *(double*)((long)S + 16L) = *(double*)((long)P3 + 16L) - slope2 * *(double*)((long)P3 + 8L) + *(double*)((long)P1 + 8L) * slope2;
        }
        else if (Math.Abs(deltaX2) < dTol)
        {
            *(double*)((long)S + 8L) = startX2;
            *(double*)((long)S + 16L) = *(double*)((long)P1 + 16L) - *(double*)((long)P1 + 8L) * slope1 + slope1 * *(double*)((long)P3 + 8L);
        }
        else
        {
            double offset1 = *(double*)((long)P1 + 16L) - startX1 * slope1;
            double crossX = (offset1 - (startY2 - startX2 * slope2)) / slopeDiff;
            *(double*)((long)S + 8L) = crossX;
            *(double*)((long)S + 16L) = crossX * slope1 + offset1;
        }
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool dip(RoofCalc.RoofMath.CXYZ* P1, RoofCalc.RoofMath.CXYZ* P2, RoofCalc.RoofMath.CXYZ* P3, RoofCalc.RoofMath.CXYZ* P4, RoofCalc.RoofMath.CXYZ* S, double dTol)
    {
        // The CXYZ version uses only x and y, so the lines are intersected in plan view. The z
        // field of S (offset 24) is not written.
        double startX1 = *(double*)((long)P1 + 8L);
        double deltaX1 = *(double*)((long)P2 + 8L) - startX1;
        double startX2 = *(double*)((long)P3 + 8L);
        double deltaX2 = *(double*)((long)P4 + 8L) - startX2;
        double startY2 = *(double*)((long)P3 + 16L);
        double deltaY2 = *(double*)((long)P4 + 16L) - startY2;
        double slope1;
        double slope2;
        if (Math.Abs(deltaX1) > dTol)
        {
            slope1 = (*(double*)((long)P2 + 16L) - *(double*)((long)P1 + 16L)) / deltaX1;
        }
        else
        {
            slope1 = 10000000000.0;
            deltaX1 = 0.0;
        }
        if (Math.Abs(deltaX2) > dTol)
        {
            slope2 = deltaY2 / deltaX2;
        }
        else
        {
            slope2 = 10000000000.0;
            deltaX2 = 0.0;
        }
        if (Math.Abs(slope1) < dTol && Math.Abs(slope2) < dTol)
        {
            return false;
        }
        double slopeDiff = slope2 - slope1;
        if (Math.Abs(slopeDiff) < dTol)
        {
            return false;
        }
        if (Math.Abs(deltaX1) < dTol)
        {
            *(double*)((long)S + 8L) = startX1;
            *(double*)((long)S + 16L) = *(double*)((long)P3 + 16L) - slope2 * *(double*)((long)P3 + 8L) + *(double*)((long)P1 + 8L) * slope2;
        }
        else if (Math.Abs(deltaX2) < dTol)
        {
            *(double*)((long)S + 8L) = startX2;
            *(double*)((long)S + 16L) = *(double*)((long)P1 + 16L) - *(double*)((long)P1 + 8L) * slope1 + slope1 * *(double*)((long)P3 + 8L);
        }
        else
        {
            double offset1 = *(double*)((long)P1 + 16L) - startX1 * slope1;
            double crossX = (offset1 - (startY2 - startX2 * slope2)) / slopeDiff;
            *(double*)((long)S + 8L) = crossX;
            *(double*)((long)S + 16L) = crossX * slope1 + offset1;
        }
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool dis(double x1, double y1, double x2, double y2, double abstand, double tol, double* x3, double* y3, double* x4, double* y4)
    {
        // Shifts the segment sideways by abstand along the normal (deltaY, -deltaX)/length, which
        // lies to the right of the direction P1 to P2 when y points up. (0,0)-(4,0) with abstand 2
        // gives (0,-2)-(4,-2). A negative abstand shifts to the left.
        double deltaX = x2 - x1;
        double deltaY = y2 - y1;
        double length = Math.Sqrt(deltaY * deltaY + deltaX * deltaX);
        // A segment shorter than tol has no usable direction: false is returned and the outputs
        // are not written.
        if (length < tol)
        {
            return false;
        }
        double shiftX = deltaY / length * abstand;
        double shiftY = -(deltaX / length * abstand);
        *x3 = shiftX + x1;
        *y3 = shiftY + y1;
        *x4 = shiftX + x2;
        *y4 = shiftY + y2;
        return true;
    }

    internal static unsafe double dit(RoofCalc.RoofMath.CXYZ* N)
    {
        double y = *(double*)((long)N + 16L);
        double x = *(double*)((long)N + 8L);
        double z = *(double*)((long)N + 24L);
        // Euclidean length of the vector from its x, y and z fields.
        return Math.Sqrt(x * x + y * y + z * z);
    }

    internal static unsafe double djc(RoofCalc.RoofMath.CXYZ* N1, RoofCalc.RoofMath.CXYZ* N2)
    {
        // Dot product of the two vectors over x, y and z.
        return *(double*)((long)N1 + 16L) * *(double*)((long)N2 + 16L) + *(double*)((long)N1 + 8L) * *(double*)((long)N2 + 8L) + *(double*)((long)N1 + 24L) * *(double*)((long)N2 + 24L);
    }

    /// <summary>
    /// Angle in radians between the two vectors, in the range 0 to pi, computed with acos of the
    /// normalised dot product.
    /// </summary>
    internal static unsafe double dje(RoofCalc.RoofMath.CXYZ* N1, RoofCalc.RoofMath.CXYZ* N2)
    {
        double y1 = *(double*)((long)N1 + 16L);
        double x1 = *(double*)((long)N1 + 8L);
        double z1 = *(double*)((long)N1 + 24L);
        double y2 = *(double*)((long)N2 + 16L);
        double x2 = *(double*)((long)N2 + 8L);
        double z2 = *(double*)((long)N2 + 24L);
        double lengthProduct = Math.Sqrt(x1 * x1 + y1 * y1 + z1 * z1) * Math.Sqrt(x2 * x2 + y2 * y2 + z2 * z2);
        // If either vector is practically zero, 500.0 is returned. This lies outside 0..pi, so
        // callers can tell it apart from a real angle.
        if (lengthProduct < 1E-06)
        {
            return 500.0;
        }
        double cosAngle = (x2 * x1 + y2 * y1 + z2 * z1) / lengthProduct;
        // Rounding can push the quotient slightly past plus or minus 1, where Math.Acos would give
        // NaN. The clamp keeps parallel and antiparallel vectors at 0 and pi.
        if (cosAngle < -1.0)
        {
            cosAngle = -1.0;
        }
        else if (cosAngle > 1.0)
        {
            cosAngle = 1.0;
        }
        return Math.Acos(cosAngle);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool djf(RoofCalc.RoofMath.CXYZ* P, RoofCalc.RoofMath.CXYZ* V, double dTol)
    {
        // Compares per axis, so the tolerance forms a box rather than a sphere. Differences of 0.5
        // on every axis match with dTol 0.6, although the true distance is about 0.87.
        if (Math.Abs(*(double*)((long)P + 8L) - *(double*)((long)V + 8L)) > dTol)
        {
            return false;
        }
        if (Math.Abs(*(double*)((long)P + 16L) - *(double*)((long)V + 16L)) > dTol)
        {
            return false;
        }
        if (Math.Abs(*(double*)((long)P + 24L) - *(double*)((long)V + 24L)) > dTol)
        {
            return false;
        }
        return true;
    }

    /// <summary>
    /// Angle in radians between the vector and the positive z axis, based on atan2(horizontal
    /// length, |z|). (1,0,1) gives pi/4.
    /// </summary>
    internal static unsafe double djj(RoofCalc.RoofMath.CXYZ* N)
    {
        double y = *(double*)((long)N + 16L);
        double x = *(double*)((long)N + 8L);
        double horizontal = Math.Sqrt(x * x + y * y);
        // A vertical vector gives 0 when it points up, and 500.0 when z is below 1e-8, a case that
        // includes a downward or zero vector.
        if (horizontal < 1E-08)
        {
            if (*(double*)((long)N + 24L) < 1E-08)
            {
                return 500.0;
            }
            return 0.0;
        }
        double z = *(double*)((long)N + 24L);
        // When z is below 1e-8, pi/2 is added to the angle taken against |z|. (1,0,-1) gives pi/4
        // + pi/2 = 3*pi/4.
        if (z < 1E-08)
        {
            return Math.Atan2(horizontal, Math.Abs(z)) + 1.5707963267948966;
        }
        return Math.Atan2(horizontal, Math.Abs(z));
    }

    /// <summary>
    /// Angle in radians between the vector and the horizontal plane, in the range 0 to pi/2, from
    /// atan2(|z|, horizontal length). (1,0,1) gives pi/4, and (sqrt(3),0,1) gives pi/6.
    /// </summary>
    internal static unsafe double djk(RoofCalc.RoofMath.CXYZ* N)
    {
        double y = *(double*)((long)N + 16L);
        double x = *(double*)((long)N + 8L);
        double horizontal = Math.Sqrt(x * x + y * y);
        // A vertical vector gives pi/2, unless z is below 1e-8, in which case the sentinel 500.0
        // is returned.
        if (horizontal < 1E-08)
        {
            if (*(double*)((long)N + 24L) < 1E-08)
            {
                return 500.0;
            }
            return 1.5707963267948966;
        }
        return Math.Atan2(Math.Abs(*(double*)((long)N + 24L)), horizontal);
    }

    internal static unsafe void djl(RoofCalc.RoofMath.CXYZ* N, sbyte* Text)
    {
    }

    /// <summary>
    /// Signed perpendicular distance of (xp,yp) from the infinite line through L's start and end
    /// points. It is the 2D cross product divided by the line length, positive when the point lies
    /// left of start-to-end with y up. For line (0,0)-(1,0), point (0,1) gives +1.
    /// </summary>
    internal static unsafe double djn(RoofCalc.RoofMath.CLineXY* L, double xp, double yp)
    {
        double startX = *(double*)((long)L + 8L);
        double deltaX = *(double*)((long)L + 32L) - startX;
        double startY = *(double*)((long)L + 16L);
        double deltaY = *(double*)((long)L + 40L) - startY;
        double relX = xp - startX;
        double relY = yp - startY;
        // A line with both deltas under 1e-6 has no direction, so the plain unsigned distance to
        // the start point is returned instead.
        if (Math.Abs(deltaX) < 1E-06 && Math.Abs(deltaY) < 1E-06)
        {
            return Math.Sqrt(relY * relY + relX * relX);
        }
        return (relY * deltaX - relX * deltaY) / Math.Sqrt(deltaY * deltaY + deltaX * deltaX);
    }

    internal static unsafe double djn(RoofCalc.RoofMath.CLineXY* L, RoofCalc.RoofMath.CXY* P)
    {
        // Forwards P's x (offset 8) and y (offset 16) to the coordinate overload.
        return Module1.djn(L, *(double*)((long)P + 8L), *(double*)((long)P + 16L));
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool djo(RoofCalc.RoofMath.CLineXY* L, double dDis)
    {
        double endX = *(double*)((long)L + 32L);
        double startX = *(double*)((long)L + 8L);
        double deltaX = endX - startX;
        double endY = *(double*)((long)L + 40L);
        double startY = *(double*)((long)L + 16L);
        double deltaY = endY - startY;
        double length = Math.Sqrt(deltaY * deltaY + deltaX * deltaX);
        if (length < 1E-06)
        {
            return false;
        }
        double shiftX = deltaY / length * dDis;
        double shiftY = -(deltaX / length * dDis);
        *(double*)((long)L + 8L) = startX + shiftX;
        *(double*)((long)L + 16L) = startY + shiftY;
        *(double*)((long)L + 32L) = endX + shiftX;
        *(double*)((long)L + 40L) = endY + shiftY;
        return true;
    }

    internal static unsafe RoofCalc.RoofMath.CEdgesXY* djp()
    {
        // Allocates 32 bytes and returns whatever dju returns for them. A null allocation yields
        // null. The finally block deletes the block only when dju exits by exception.
        RoofCalc.RoofMath.CEdgesXY* edges = (RoofCalc.RoofMath.CEdgesXY*)Module1.@new(32u);
        RoofCalc.RoofMath.CEdgesXY* result = null;
        bool constructed = false;
        try
        {
            if (edges != null)
            {
                result = Module1.dju(edges);
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                Module1.delete((void*)edges, 32u);
            }
        }
        return result;
    }

    /// <summary>
    /// Returns the edge at index item, or null when item is negative. The upper test uses &lt;
    /// count, so item == count also returns null.
    /// </summary>
    internal static unsafe RoofCalc.RoofMath.CEdge* djw(RoofCalc.RoofMath.CEdgesXY* edges, int item)
    {
        if (item >= 0)
        {
            int count = (*(int*)((long)edges + 24L) - *(int*)((long)edges + 20L)) >> 4;
            if (item < count)
            {
                // Edges are 16 bytes each, so the edge at item starts item*16 bytes past the begin
                // pointer at offset 20.
                return (RoofCalc.RoofMath.CEdge*)(*(byte**)((long)edges + 20L) + item * 16);
            }
        }
        return null;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool djy(RoofCalc.RoofMath.CEdgesXY* edges, int lKonInd, int* plCntInds, int* pKantenInds)
    {
        // Only the upper bound of lKonInd is checked here. Every edge index i is then tried with
        // djx in ascending order, and the first success returns true. An empty edge list, or no
        // success at all, gives false. The two output pointers are handed on to djx unchanged.
        int count = (*(int*)((long)edges + 24L) - *(int*)((long)edges + 20L)) >> 4;
        if (lKonInd < count)
        {
            for (int i = 0; i < count; i++)
            {
                if (Module1.djx(edges, i, lKonInd, plCntInds, pKantenInds))
                {
                    return true;
                }
            }
        }
        return false;
    }

    internal static unsafe int djz(RoofCalc.RoofMath.CEdgesXY* edges, RoofCalc.RoofMath.CXY* P)
    {
        int index = 0;
        // Points are stored as 24-byte CXY entries between the pointers at offsets 8 and 12, and
        // the loop returns the first index whose vi(P, point) value is below the threshold double
        // at offset 0.
        int count = (*(int*)((long)edges + 12L) - *(int*)((long)edges + 8L)) / 24;
        for (; index < count; index++)
        {
            RoofCalc.RoofMath.CXY* point = (RoofCalc.RoofMath.CXY*)(*(byte**)((long)edges + 8L) + index * 24);
            if (Module1.vi(P, point) < *(double*)edges)
            {
                return index;
            }
        }
        // When no stored point passes the test, P is handed to aoc with the point range. The
        // return value is the point count from before that call.
        Module1.aoc((std.ba*)((long)edges + 8L), P);
        return index;
    }

    internal static unsafe void dkb(RoofCalc.RoofMath.CXY* P, RoofCalc.RoofMath.CXY* P1, RoofCalc.RoofMath.CXY* P2, double tol, RoofCalc.RoofMath.CXY* Lot, double* abst, bool* isOn)
    {
        *isOn = false;
        // Projects P onto the line through P1 and P2 with parameter factor = ((P-P1)·d)/|d|^2,
        // where d = P2-P1. P1(0,0), P2(4,0), P(1,3) give factor 0.25, foot (1,0) and isOn true.
        double startX = *(double*)((long)P1 + 8L);
        double deltaX = *(double*)((long)P2 + 8L) - startX;
        double startY = *(double*)((long)P1 + 16L);
        double deltaY = *(double*)((long)P2 + 16L) - startY;
        double lengthSquared = deltaY * deltaY + deltaX * deltaX;
        // tol is compared against the squared length here. Shorter segments skip the projection:
        // Lot becomes P1, isOn stays false, and abst is computed from P1.
        if (lengthSquared > tol)
        {
            double factor = ((*(double*)((long)P + 16L) - startY) * deltaY + (*(double*)((long)P + 8L) - startX) * deltaX) / lengthSquared;
            // isOn marks a foot inside the segment widened by tol on both ends, measured in the
            // parameter, where 0 is P1 and 1 is P2.
            if (factor > -tol && factor < tol + 1.0)
            {
                *isOn = true;
            }
            *(double*)((long)Lot + 8L) = factor * deltaX + *(double*)((long)P1 + 8L);
            *(double*)((long)Lot + 16L) = factor * deltaY + *(double*)((long)P1 + 16L);
            *abst = Module1.vi(Lot, P);
            return;
        }
        *(double*)((long)Lot + 8L) = startX;
        *(double*)((long)Lot + 16L) = *(double*)((long)P1 + 16L);
        *abst = Module1.vi(Lot, P);
    }

    /// <summary>
    /// Pointer-only variant of the projection above. schnitt is set to 1 instead of a bool, and
    /// abst is the Euclidean distance from P to the foot.
    /// </summary>
    internal static unsafe void dkb(double* xp, double* yp, double* x1, double* y1, double* x2, double* y2, double* genau, double* xlot, double* ylot, double* abst, int* schnitt)
    {
        *schnitt = 0;
        *abst = 0.0;
        double startX = *x1;
        double deltaX = *x2 - startX;
        double startY = *y1;
        double deltaY = *y2 - startY;
        double lengthSquared = deltaY * deltaY + deltaX * deltaX;
        // When the squared length does not exceed genau, the foot is set to (x1,y1), while schnitt
        // and abst keep the 0 values set at entry.
        if (lengthSquared > *genau)
        {
            double factor = ((*xp - startX) * deltaX + (*yp - startY) * deltaY) / lengthSquared;
            *xlot = deltaX * factor + startX;
            *ylot = deltaY * factor + *y1;
            double tolerance = *genau;
            if (factor > -tolerance && factor < tolerance + 1.0)
            {
                *schnitt = 1;
            }
            deltaX = *xlot - *xp;
            deltaY = *ylot - *yp;
            *abst = Math.Sqrt(deltaY * deltaY + deltaX * deltaX);
            return;
        }
        *xlot = startX;
        *ylot = *y1;
    }

    /// <summary>
    /// Returns the parameter t of the foot of P on the line P0 + t*Dir, so the foot equals P0 +
    /// t*Dir. P0 (0,0), Dir (2,0), P (3,5) give 6/4 = 1.5. A Dir whose squared length is at most
    /// 1e-6 gives 0.
    /// </summary>
    internal static unsafe double dkc(RoofCalc.RoofMath.CXY* P, RoofCalc.RoofMath.CXY* P0, RoofCalc.RoofMath.CXY* Dir)
    {
        double dirY = *(double*)((long)Dir + 16L);
        double dirX = *(double*)((long)Dir + 8L);
        double lengthSquared = dirX * dirX + dirY * dirY;
        double result;
        if (lengthSquared > 1E-06)
        {
            result = ((*(double*)((long)P + 8L) - *(double*)((long)P0 + 8L)) * dirX + (*(double*)((long)P + 16L) - *(double*)((long)P0 + 16L)) * dirY) / lengthSquared;
        }
        else
        {
            result = 0.0;
        }
        return result;
    }
}
