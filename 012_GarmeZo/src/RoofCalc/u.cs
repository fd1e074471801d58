/*
 * Geometry and memory helpers for the roof calculation, working on raw pointers to segments,
 * points, polygons, areas, sections and roofs. Segment routines read or rewrite the two endpoints
 * GP1 and GP2 in place: an overlap test, a parallel offset, signed point distance, direction
 * angle, endpoint swap, and rotation plus translation. Container accessors turn the begin and end
 * pointers of a vector into an element count by dividing by a fixed element size, and indexed
 * access is bounds-checked, giving null outside the range. Blocks created by vminit form a chain
 * that vmfree walks, freeing each payload by its kind code. Section builders allocate and
 * construct a section, copy the caller's data into it and pass it to the roof.
 */
using System;

internal unsafe partial class Module1
{
    /// <summary>
    /// Two-stage test on segments a and S. First, each endpoint of S is checked against a by diq,
    /// and each endpoint of a against S; if any absolute diq value exceeds dTol, the result is
    /// false at once. Then dio is called for every endpoint against the other segment, and the
    /// first call that returns true makes the result true. All four diq checks must pass before any
    /// dio call is made.
    /// </summary>
    internal static unsafe bool bac(RoofCalc.CMStrecke* a, RoofCalc.CMStrecke* S, double dTol)
    {
        if (Math.Abs(diq(((*a).GP1.x), ((*a).GP1.y), ((*a).GP2.x), ((*a).GP2.y), ((*S).GP1.x), ((*S).GP1.y))) > dTol) 
            return false;
        if (Math.Abs(diq(((*a).GP1.x), ((*a).GP1.y), ((*a).GP2.x), ((*a).GP2.y), ((*S).GP2.x), ((*S).GP2.y))) > dTol)
            return false;
        if (Math.Abs(diq(((*S).GP1.x), ((*S).GP1.y), ((*S).GP2.x), ((*S).GP2.y), ((*a).GP1.x), ((*a).GP1.y))) > dTol)
            return false;
        if (Math.Abs(diq(((*S).GP1.x), ((*S).GP1.y), ((*S).GP2.x), ((*S).GP2.y), ((*a).GP2.x), ((*a).GP2.y))) > dTol)
            return false;

        if (dio((*S).GP1.x, (*S).GP1.y, (*a).GP1.x, (*a).GP1.y, (*a).GP2.x, (*a).GP2.y, dTol)) 
            return true;
        if (dio((*S).GP2.x, (*S).GP2.y, (*a).GP1.x, (*a).GP1.y, (*a).GP2.x, (*a).GP2.y, dTol)) 
            return true;
        if (dio((*a).GP1.x, (*a).GP1.y, (*S).GP1.x, (*S).GP1.y, (*S).GP2.x, (*S).GP2.y, dTol)) 
            return true;
        if (dio((*a).GP2.x, (*a).GP2.y, (*S).GP1.x, (*S).GP1.y, (*S).GP2.x, (*S).GP2.y, dTol)) 
            return true;
        return false;
    }

    /// <summary>
    /// Same test as the overload above, with the tolerance fixed at 0.001.
    /// </summary>
    internal static unsafe bool bac(RoofCalc.CMStrecke* a, RoofCalc.CMStrecke* S)
    {
        const double dToleranz = 0.001;
        if (Math.Abs(diq((a->GP1.x), (a->GP1.y), (a->GP2.x), (a->GP2.y), (S->GP1.x), (S->GP1.y))) > dToleranz) return false;
        if (Math.Abs(diq((a->GP1.x), (a->GP1.y), (a->GP2.x), (a->GP2.y), (S->GP2.x), (S->GP2.y))) > dToleranz) return false;
        if (Math.Abs(diq((S->GP1.x), (S->GP1.y), (S->GP2.x), (S->GP2.y), (a->GP1.x), (a->GP1.y))) > dToleranz) return false;
        if (Math.Abs(diq((S->GP1.x), (S->GP1.y), (S->GP2.x), (S->GP2.y), (a->GP2.x), (a->GP2.y))) > dToleranz) return false;

        if (dio((S->GP1.x),(S->GP1.y),(a->GP1.x),(a->GP1.y),(a->GP2.x),(a->GP2.y),  dToleranz) == true) return true;
        if (dio((S->GP2.x),(S->GP2.y),(a->GP1.x),(a->GP1.y),(a->GP2.x),(a->GP2.y),dToleranz) == true) return true;
        if (dio((a->GP1.x),(a->GP1.y),(S->GP1.x),(S->GP1.y),(S->GP2.x),(S->GP2.y), dToleranz) == true) return true;
        if (dio((a->GP2.x),(a->GP2.y),(S->GP1.x),(S->GP1.y),(S->GP2.x),(S->GP2.y),dToleranz) == true) return true;
        return false;
    }

    /// <summary>
    /// Copies a's endpoints out into P1 and P2 without changing a.
    /// </summary>
    internal static unsafe void bad(RoofCalc.CMStrecke* a, RoofCalc.RoofMath.CXY* P1, RoofCalc.RoofMath.CXY* P2)
    {
        (*P1).x = (*a).GP1.x;
        (*P1).y = (*a).GP1.y;
        (*P2).x = (*a).GP2.x;
        (*P2).y = (*a).GP2.y;
    }

    /// <summary>
    /// Writes P1 and P2 into a's endpoints. Unlike the coordinate overload further down, it leaves
    /// BGueltig untouched.
    /// </summary>
    internal static unsafe void bae(RoofCalc.CMStrecke* a, RoofCalc.RoofMath.CXY* P1, RoofCalc.RoofMath.CXY* P2)
    {
        (*a).GP1.x = (*P1).x;
        (*a).GP1.y = (*P1).y;
        (*a).GP2.x = (*P2).x;
        (*a).GP2.y = (*P2).y;
    }

    /// <summary>
    /// Moves the segment sideways by abst, keeping its direction and length. The shift is the unit
    /// direction turned a quarter clockwise, times abst. Example: (0,0)-&gt;(10,0) with abst 2
    /// gives dqx 10, dqy 0 and length 10, so dy is 0 and dx is -2, and the segment becomes
    /// (0,-2)-&gt;(10,-2). A negative abst shifts to the other side.
    /// </summary>
    internal static unsafe bool bah(RoofCalc.CMStrecke* a, double abst)
    {
        double dLaenge, dqx, dx, dy, dqy, dx1, dy1, dx3, dy3;
        dx1 = (a->GP1.x);
        dx3 = (a->GP2.x);
        dqx = dx3 - dx1;
        dy3 = (a->GP2.y);
        dy1 = (a->GP1.y);
        dqy = dy3 - dy1;
        dLaenge = Math.Sqrt(dqy * dqy + dqx * dqx);
        // For a segment of near-zero length there is no direction, so the segment is left
        // unchanged and false is returned.
        if (dLaenge < 0.000001)
        {
            return false;
        }
        // dy holds the x shift and dx the y shift, which is why dy is added to the x coordinates
        // below.
        dy = (dqy / dLaenge) * abst;
        dx = -((dqx / dLaenge) * abst);

        (a->GP1.x) = dx1 + dy;
        (a->GP1.y) = dy1 + dx;

        (a->GP2.x) = dx3 + dy;
        (a->GP2.y) = dy3 + dx;
        return true;
    }
    /// <summary>
    /// Signed distance from point (xp,yp) to the infinite line through a. It is the cross product
    /// of the direction with the offset from GP1, divided by the length. Example: a =
    /// (0,0)-&gt;(10,0) and the point (3,2) give (2*10 - 3*0)/10 = 2. Points to the left of the
    /// direction are positive, matching the negative side that bah shifts toward for a positive
    /// abst.
    /// </summary>
    internal static unsafe double bai(RoofCalc.CMStrecke* a, double xp, double yp)
    {
        double xd, yd, x , y, Entf;
        x = (a->GP1.x);
        xd = (a->GP2.x) - x;
        y = (a->GP1.y);
        yd = (a->GP2.y) - y;
        x = xp - x;
        y = yp - y;
        // A degenerate segment has no line, so the unsigned distance to GP1 is returned instead.
        if ((Math.Abs(xd) < 0.000001) && (Math.Abs(yd) < 0.000001))   //fall 1
            return (Math.Sqrt(y * y + x * x));
        //fall2       
        Entf = (y * xd - x * yd) / Math.Sqrt(yd * yd + xd * xd);
        return (Entf);
    }

    /// <summary>
    /// Point overload that forwards the point's coordinates.
    /// </summary>
    internal static unsafe double bai(RoofCalc.CMStrecke* a, RoofCalc.RoofMath.CXY* Punkt)
    {
        return bai(a, (Punkt->x), (Punkt->y));
    }

    /// <summary>
    /// Direction angle of a from GP1 to GP2 in radians, normalised into [0, 2π). Example:
    /// (0,0)-&gt;(0,-1) gives Atan2 = -π/2, which becomes 3π/2. A zero-length segment returns 500,
    /// which lies outside that range and marks "no direction".
    /// </summary>
    internal static unsafe double baj(RoofCalc.CMStrecke* a)
    {
        double dx1, dy1, dAlpha, dLaenge;
        dx1 = (a->GP2.x) - (a->GP1.x);
        dy1 = (a->GP2.y) - (a->GP1.y);
        dLaenge = Math.Sqrt((dy1 * dy1) + (dx1 * dx1));
        if (dLaenge < 0.000001)
        {
            return 500;
        }

        dAlpha = Math.Atan2(dy1, dx1);
        // Angles just below zero, but no lower than -1e-6, are left unchanged rather than wrapped,
        // so a result may be slightly negative.
        if (dAlpha < (-0.000001))
            dAlpha = dAlpha + 2 * Math.PI;

        // A value that wrapped to almost 2π is snapped to 0, so the same direction always reports
        // as 0.
        if (Math.Abs(dAlpha - 2 * Math.PI) < 1e-6) 
            dAlpha = 0;


        return dAlpha;
    }
    /// <summary>
    /// Same as the overload above, but dTol replaces the fixed 1e-6 in the wrap and snap tests. The
    /// zero-length cutoff stays at 1e-6.
    /// </summary>
    internal static unsafe double baj(RoofCalc.CMStrecke* a, double dTol)
    {
        double dx1, dy1, dAlpha, dLaenge;
        dx1 = (a->GP2.x) - (a->GP1.x);
        dy1 = (a->GP2.y) - (a->GP1.y);
        dLaenge = Math.Sqrt((dy1 * dy1) + (dx1 * dx1));
        if (dLaenge < 0.000001)
        {
            return 500;
        }

        dAlpha = Math.Atan2(dy1, dx1);
        if (dAlpha < -dTol)
            dAlpha = dAlpha + 2 * Math.PI;

        if (Math.Abs(dAlpha - 2 * Math.PI) < dTol)
            dAlpha = 0;


        return dAlpha;
    }
    /// <summary>
    /// Reverses the segment's direction by exchanging GP1 and GP2. A temporary copy of GP1 is
    /// needed because GP1 is overwritten first.
    /// </summary>
    internal static unsafe void bal(RoofCalc.CMStrecke* a)
    {
        double x;
        double y;

        x = (*a).GP1.x;
        y = (*a).GP1.y;
        (*a).GP1.x = (*a).GP2.x;
        (*a).GP1.y = (*a).GP2.y;
        (*a).GP2.x = x;
        (*a).GP2.y = y;
    }
    /// <summary>
    /// Rotates both endpoints about the origin by dWinkelRAD, then translates them by (dU,dV).
    /// Example: endpoint (1,0) with angle π/2 and dU 5, dV 0 becomes (5,1).
    /// </summary>
    internal static unsafe void bam(RoofCalc.CMStrecke* a, double dWinkelRAD, double dU, double dV)
    {
        double SinDWH;
        double CosDWH;
        double x;
        double y;

        CosDWH = Math.Cos(dWinkelRAD);
        SinDWH = Math.Sin(dWinkelRAD);
        // Each endpoint's old x and y are cached first, because the new y still needs the old x.
        x = (*a).GP1.x;
        y = (*a).GP1.y;
        (*a).GP1.x = x * CosDWH - y * SinDWH + dU;
        (*a).GP1.y = x * SinDWH + y * CosDWH + dV;
        x = (*a).GP2.x;
        y = (*a).GP2.y;
        (*a).GP2.x = x * CosDWH - y * SinDWH + dU;
        (*a).GP2.y = x * SinDWH + y * CosDWH + dV;
    }

    /// <summary>
    /// Returns diq for a's endpoints and point P, without taking its absolute value.
    /// </summary>
    internal static unsafe double ban(RoofCalc.CMStrecke* a, RoofCalc.RoofMath.CXY* P)
    {
        return diq((a->GP1.x),(a->GP1.y),(a->GP2.x),(a->GP2.y),(P->x),(P->y));
    }

    /// <summary>
    /// Step function: 1 only for x strictly above 1; 1 itself gives 0.
    /// </summary>
    internal static int bap(double x)
    {
        if (x > 1)
            return 1;
        else
            return 0;
    }

    /// <summary>
    /// Machine epsilon, found by halving until adding it to 1.0 no longer changes 1.0 and then
    /// doubling once. For IEEE double this is 2^-52. The result is computed on the first call and
    /// cached in the static fields after that.
    /// </summary>
    internal static double mach_eps()
    {
        if (!mach_epsInitialized)
        {
            mach_epsValue = 1;
            while (mach_epsValue + 1.0 > 1.0)
                mach_epsValue = mach_epsValue / 2.0;
            mach_epsValue = mach_epsValue * 2.0;
            mach_epsInitialized = true;
        }
        return mach_epsValue;
    }

    internal static double sqr(double x)
    {
        return x * x;
    }

    /// <summary>
    /// Computes 2 to the power 511 by square-and-multiply and caches it. r0 is 511, which is nine
    /// one-bits. The loop multiplies in 2^1, 2^2, ... 2^128 while squaring p up to 2^256, which
    /// gives 2^255. The final multiplication by p gives 2^511.
    /// </summary>
    internal static double maxroot()
    {
        if (!maxrootInitialized)
        {
            maxrootValue = 1.0;
            uint r0 = 9u * 57 - 2;
            double p  = 2.0;
            while (r0 > 1u)
            {
                if ((r0 & 1) != 0)
                    maxrootValue = maxrootValue * p;
                r0 = r0 >> 1;
                p = p * p;
            }
            maxrootValue = maxrootValue * p;
            maxrootInitialized = true;
        }
        return maxrootValue;
    }

    /// <summary>
    /// Binary search in an ascending array x of length n. It returns i with x[i] &lt;= xwert &lt;
    /// x[i+1], clamped to [0, n-1]. Example: x = {0,1,2,3} and xwert 1.5: j=2 makes n=2, then j=1
    /// makes i=1, then j=1 equals i, so 1 is returned. Values below x[0] give 0, values at or above
    /// x[n-1] give n-1, and n of 0 or 1 gives 0.
    /// </summary>
    internal static unsafe int intervall(int n, double xwert, double* x)
    {
        int i;
        int j;
        i = 0;
        j = n >> 1;
        if (j != 0)
            do
            {
                if (xwert < x[j])
                    n = j;
                else i = j;
                j = (i + n) >> 1;
            } while (j != i);
        return i;
    }

    /// <summary>
    /// Allocates the 20-byte head of a block chain. VMID 410 is the value vmfree requires before it
    /// frees anything. Size, address and next link start at zero. Returns null if malloc fails.
    /// </summary>
    internal static unsafe void* vminit()
    {
        RoofCalc.RoofMath.VML* cz;
        cz = (RoofCalc.RoofMath.VML*)malloc(20);
        if (cz == null) 
            return null;
        (*cz).VMID = 410;
        (*cz).VMSize = 0;
        (*cz).VMAddr = 0;
        (*cz).VMNextPtr = 0;
        return (void*)cz;
    }

    /// <summary>
    /// Frees the m rows of a two-level pointer array from last to first, then the row table itself.
    /// A null table is ignored.
    /// </summary>
    internal static unsafe void baq(void* *matrix, uint m)
    {
        if (matrix == null) 
            return;
        while (m != 0)
        {
            m = m - 1;
            free(matrix[m]);
        }
        free(matrix);
    }

    /// <summary>
    /// Three-level version: for each of the m rows that is not null, frees its n entries and then
    /// the row, and finally frees the top table.
    /// </summary>
    internal static unsafe void bar(void** *matrix, uint m, uint n)
    {
        void* *lm;
        uint k;
        if (matrix == null) 
            return;
        while (m != 0)
        {
            m = m - 1;
            lm = matrix[m];
            if (lm != null)
            {
                k = n;
                while (k != 0)
                {
                    k = k - 1;
                    free(lm[k]);
                }
                free(lm);
            }
        }
        free(matrix);
    }

    /// <summary>
    /// True when the block's VMSize is still 0. The pointer is dereferenced without a null check.
    /// </summary>
    internal static unsafe bool vmcomplete(void* vmblock)
    {
        bool l = false;
        if (((RoofCalc.RoofMath.VML*)vmblock)->VMSize == 0)
        {
            l = true;
        }

        return l;
    }

    /// <summary>
    /// Releases a whole chain, but only when the head carries the 410 marker from vminit; otherwise
    /// nothing is freed. Each node's payload is freed by its VMID: 0 and 1 hold a single buffer, 2
    /// to 5 a VMSize-row table, and 6 a three-level table whose inner count is VMType2. Other IDs,
    /// including the head's 410, free only the node itself. The next link is read before the node
    /// is freed.
    /// </summary>
    internal static unsafe void vmfree(void* vmblock)
    {
        RoofCalc.RoofMath.VML* cz;
        void*	NextPtr;
        if (vmblock != null)
            if (((RoofCalc.RoofMath.VML*)vmblock)->VMID == (410))
                while (vmblock != null)
                    {
                        switch (((RoofCalc.RoofMath.VML*)vmblock)->VMID)
                        {
                            case 0:
                            case 1:
                                void* p = (void*)(((RoofCalc.RoofMath.VML*)vmblock)->VMAddr);
                                if (p != null)
                                {
                                    free(p);
                                }
                                break;
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                                uint m = (uint)(((RoofCalc.RoofMath.VML*)vmblock)->VMSize);
                                void* *matrix;
                                matrix = (void* *)((RoofCalc.RoofMath.VML*)vmblock)->VMAddr;
                                if (matrix != null)
                                {
                                    while (m != 0)
                                    {
                                        m = m - 1;
                                        free(matrix[m]);
                                    }
                                    free(matrix);
                                }
                                break;
                            case 6:
                                bar((void** *)((RoofCalc.RoofMath.VML*)vmblock)->VMAddr, (uint)((RoofCalc.RoofMath.VML*)vmblock)->VMSize, (uint)((RoofCalc.RoofMath.VML*)vmblock)->VMType2);
                                break;
                        }
                        NextPtr = (void*)(((RoofCalc.RoofMath.VML*)vmblock)->VMNextPtr);
                        cz = (RoofCalc.RoofMath.VML*)vmblock;
                        free(cz);
                        vmblock = NextPtr;
                    }
    }

    /// <summary>
    /// Tests whether P lies on the segment P1-P2 within dTol. P must fall inside the segment's
    /// bounding box widened by dTol on every side, and the absolute diq value must not exceed the
    /// absolute value of dTol. Any failed check returns false without running the later checks.
    /// </summary>
    internal static unsafe bool static_TestPunktAufStrecke(RoofCalc.RoofMath.CXY *P, RoofCalc.RoofMath.CXY *P1, RoofCalc.RoofMath.CXY *P2, double dTol)
    {
        bool function_return;
        double dMax;
        double dMin;
        double dXMin;
        double dYMin;

        if (P1->x < P2->x)
            dXMin = P1->x;
        else
            dXMin = P2->x;

        if (P->x < dXMin - dTol)
            function_return = false;
        else
        {
            // Despite its name, dMin holds the larger x of the two endpoints here.
            if (P1->x > P2->x)
                dMin = P1->x;
            else
                dMin = P2->x;

            if (P->x > dMin + dTol)
                function_return = false;
            else
            {
                if (P1->y < P2->y)
                    dYMin = P1->y;
                else
                    dYMin = P2->y;

                if (P->y < dYMin - dTol)
                    function_return = false;
                else
                {
                    if (P1->y > P2->y)
                        dMax = P1->y;
                    else
                        dMax = P2->y;

                    if (P->y > dMax + dTol)
                        function_return = false;
                    else
                        if (Math.Abs(diq(P1, P2, P)) > Math.Abs(dTol))
                        function_return = false;
                    else
                        function_return = true;
                }
            }
        }
        return function_return;
    }

    /// <summary>
    /// Returns whatever alg gives for the input and output polygon lists.
    /// </summary>
    internal static unsafe bool bPolygoneAddierenAllg(std.cn* PolyListe, std.cn* PolyListeOut, double dTolTest, double dTolPointsTogether)
    {
        bool returnVal = alg(PolyListe, PolyListeOut);
        return returnVal;
    }


    /// <summary>
    /// Dot product of two 2D vectors.
    /// </summary>
    internal static unsafe double bat(RoofCalc.RoofMath.CXY *v1, RoofCalc.RoofMath.CXY *v2)
    {
        return (v1->y) * (v2->y) + (v1->x) * (v2->x);
    }

    /// <summary>
    /// Point equality in 3D with a fixed 1e-6 tolerance on each axis separately, so this is a box
    /// test, not a distance test.
    /// </summary>
    internal static unsafe bool bau(RoofCalc.RoofMath.CXYZ *a, RoofCalc.RoofMath.CXYZ *P)
    {
        if (Math.Abs((a->x) - (P->x)) > 0.000001)
            return false;

        if (Math.Abs((a->y) - (P->y)) > 0.000001)
            return false;

        if (Math.Abs((a->z) - (P->z)) > 0.000001)
            return false;
        return true;
    }

    /// <summary>
    /// Calls the three-argument alq with the fixed tolerances 0.0011 and 0.0001.
    /// </summary>
    internal static unsafe bool alq(RoofCalc.RoofMath.CPolygon* a)
    {
        return alq(a,0.0011,0.0001);
    }
    /// <summary>
    /// Sets both endpoints from plain coordinates and also marks the segment valid through
    /// BGueltig.
    /// </summary>
    internal static unsafe void bae(RoofCalc.CMStrecke* a, double X1, double Y1, double X2, double Y2)
    {
        a->GP1.x = X1;
        a->GP1.y = Y1;
        a->GP2.x = X2;
        a->GP2.y = Y2;
        a->BGueltig = true;
    }

    /// <summary>
    /// Resets a roof edge through raw byte offsets: the int at 4 becomes 0, the ints at 8, 12, 16,
    /// 20 and 28 become -1, and the byte at 24 becomes 0. The offsets must match the struct layout.
    /// </summary>
    internal static unsafe void bav(RoofCalc.CRoofEdge* a)
    {
        *(int*)((sbyte*)a + 4) = 0;
        *(int*)((sbyte*)a + 8) = -1;
        *(int*)((sbyte*)a + 12) = -1;
        *(int*)((sbyte*)a + 16) = -1;
        *(int*)((sbyte*)a + 20) = -1;
        *(int*)((sbyte*)a + 28) = -1;
        *(sbyte*)((sbyte*)a + 24) = 0;
    }

    /// <summary>
    /// Number of polygons in mN, taking each element as 20 bytes.
    /// </summary>
    internal static unsafe int bax(RoofCalc.CRoofAreaRungList *a)
    {
        return (a->mN.last - a->mN.first) / 20;
    }

    /// <summary>
    /// Returns a pointer to element item of mN, or null when item is negative or not below the
    /// count. Example: item 2 points 40 bytes past first.
    /// </summary>
    internal static unsafe RoofCalc.RoofMath.CPolygon* bay(RoofCalc.CRoofAreaRungList *a, int item)
    {
        if (item >= 0)
        {
            if (item < (a->mN.last - a->mN.first) / 20)
                return (RoofCalc.RoofMath.CPolygon*)((sbyte*)a->mN.first + item * 20);
        }
        return null;
    }


    // CAreaData
    internal static unsafe RoofCalc.RoofMath.CPolygon* bba(RoofCalc.CRoofArea *a)
    {
        return &(a->mCore);
    }

    /// <summary>
    /// Setting true gives Typ 1. Setting false clears Typ to 0 even if it held 2 from bbc.
    /// </summary>
    internal static unsafe void bbb(RoofCalc.CRoofArea *a, bool Yes)
    {
        if (Yes)
            a->Typ = 1;
        else
            a->Typ = 0;
    }
    /// <summary>
    /// Setting true gives Typ 2. Setting false clears Typ to 0, including a 1 set by bbb.
    /// </summary>
    internal static unsafe void bbc(RoofCalc.CRoofArea *a, bool Yes)
    {
        if (Yes)
            a->Typ = 2;
        else
            a->Typ = 0;
    }

    /// <summary>
    /// True for Typ 1 or 2, so it covers both flags that bbb and bbc set.
    /// </summary>
    internal static unsafe bool bbd(RoofCalc.CRoofArea *a)
    {
        switch (a->Typ)
        {
            case 1:
            case 2:
                return true;
            default:
                return false;
        }
    }

    /// <summary>
    /// True only for Typ 2.
    /// </summary>
    internal static unsafe bool bbe(RoofCalc.CRoofArea *a)
    {
        return (a->Typ == 2) ? true : false;
    }

    internal static unsafe void bbf(RoofCalc.CRoofArea *a, bool @is)
    {
        a->MovedToLast = @is;
    }

    /// <summary>
    /// Number of polygons in mHeaps, taking each element as 20 bytes.
    /// </summary>
    internal static unsafe int bbg(RoofCalc.CRoofArea *a)
    {
        return (a->mHeaps.last - a->mHeaps.first) / 20;
    }

    /// <summary>
    /// Bounds-checked element access into mHeaps, returning null outside [0, count).
    /// </summary>
    internal static unsafe RoofCalc.RoofMath.CPolygon* bbh(RoofCalc.CRoofArea *a, int item)
    {
        if (item >= 0)
        {
            if (item < (a->mHeaps.last - a->mHeaps.first) / 20)
                return (RoofCalc.RoofMath.CPolygon*)((sbyte*)a->mHeaps.first + item * 20);
        }
        return null;
    }

    /// <summary>
    /// When mHeaps has entries, indexes into them. When it is empty, item 0 returns the polygon
    /// stored 24 bytes into the area itself, so every area yields at least one polygon; any other
    /// item returns null.
    /// </summary>
    internal static unsafe RoofCalc.RoofMath.CPolygon* bbi(RoofCalc.CRoofArea *a, int item)
    {
        if ((a->mHeaps.last - a->mHeaps.first) / 20 > 0)
        {
            return bbh(a, item);
        }
        else
        {
            if (item == 0)
                return (RoofCalc.RoofMath.CPolygon*)((sbyte*)a + 24);
            else
                return null;
        }
    }
    // Header Section.h

    internal static unsafe RoofCalc.CRoofClippDes* bbj(RoofCalc.CRoofClippDes *a, RoofCalc.CRoofClippDes *C)
    {
        *(byte*)((sbyte*)a + 41) = *(byte*)((sbyte*)C + 41);
        *(int*)a = *(int*)C;
        *(int*)((sbyte*)a + 4) = *(int*)((sbyte*)C + 4);
        *(int*)((sbyte*)a + 8) = *(int*)((sbyte*)C + 8);
        *(double*)((sbyte*)a + 24) = *(double*)((sbyte*)C + 24);
        *(double*)((sbyte*)a + 32) = *(double*)((sbyte*)C + 32);
        *(byte*)((sbyte*)a + 40) = *(byte*)((sbyte*)C + 40);

        return a;
    }

    /// <summary>
    /// True when the section type stored as an int at offset 4 is ST_HIP.
    /// </summary>
    internal static unsafe bool bbk(RoofCalc.CRoofSection *a)
    {
        return (((RoofCalc.CRoofSectionType)(*(int*)((sbyte*)a + 4))) == RoofCalc.CRoofSectionType.ST_HIP) ? true : false;
    }

    /// <summary>
    /// True when the section type at offset 4 is ST_RIDGE or ST_VALLEY.
    /// </summary>
    internal static unsafe bool bbl(RoofCalc.CRoofSection *a)
    {
        switch ((*(int*)((sbyte*)a + 4)))
        {
            case (int)RoofCalc.CRoofSectionType.ST_RIDGE:
            case (int)RoofCalc.CRoofSectionType.ST_VALLEY:
                return (true);

            default: return (false);
        }
    }

    // Header Roof.h

    internal static unsafe int bbm(RoofCalc.CRoof *a)
    {
        return (((*(int*)((sbyte*)a + 136 + 4)) - (*(int*)((sbyte*)a + 136))) / (54 * 4));
    }

    internal static unsafe int bbn(RoofCalc.CRoof *a)
    {
        return (((*(int*)((sbyte*)a + 148 + 4)) - (*(int*)((sbyte*)a + 148))) / (54 * 4));
    }

    internal static unsafe void bbs(RoofCalc.CRoof *a)
    {
        bht((std.dm*)((sbyte*)a + 124));
        bht((std.dm*)((sbyte*)a + 136));
        bht((std.dm*)((sbyte*)a + 148));
    }

    /// <summary>
    /// Builds a section from a profile, using BezugsTyp as the kind passed to cia. Kind 1 is
    /// treated as an arc section and its Rechte values are filled from the profile. Kinds 2 and 3
    /// are treated as the Bat layout and receive angle, heights, offset, width and flag. Any other
    /// kind gets only what cia itself sets.
    /// </summary>
    internal static unsafe RoofCalc.CRoofSection* bbx(WAPI_PROFILE* pProfile)
    {
        RoofCalc.CRoofSectionArc* pArc;
        RoofCalc.CRoofSectionBat* pBat;
        RoofCalc.CRoofSection* pRes;
        int iArt = (int)pProfile->BezugsTyp;
        switch (iArt)
        {
            case 1:
                pArc = (RoofCalc.CRoofSectionArc*)cia(iArt);
                pArc->Rechte.Swa = (pProfile->StartWinkelLibre);
                pArc->Rechte.Ewa = (pProfile->EndWinkelLibre);
                pArc->Rechte.Hoehe = (pProfile->DachhoeheLibre);
                pArc->Rechte.Breite = (pProfile->PlattenbreiteLibre);
                pRes = (RoofCalc.CRoofSection*)pArc;
                break;
            case 2:
            case 3:
                pBat = (RoofCalc.CRoofSectionBat*)cia(iArt);
                pBat->Swa = (pProfile->StartWinkelLibre);
                pBat->Ht = (pProfile->DachhoeheTraufseite);
                pBat->InnenOffsetSH = (pProfile->PlattenbreiteLibre);
                pBat->Hoehe = (pProfile->DachhoeheLibre);
                pBat->Breite = (pProfile->OverhangLibre);
                pBat->HtBetragFlag = (pProfile->Parameter);
                pRes = (RoofCalc.CRoofSection*)pBat;
                break;

            default:
                pRes = cia(iArt);
                break;
        }

        return pRes;
    }

    internal static unsafe void bcb(RoofCalc.CRoof *a)
    {
        int item;
        RoofCalc.CRoofSection* Section;
        for (item = 0; item < ((*(int*)((sbyte*)a + 100 + 4)) - (*(int*)((sbyte*)a + 100))) >> 2; item++)
        {
            Section = bcj(a, item);
            Section->IsMarked = false;
            if (Section->ANoSlope == true)
                *(double*)((sbyte*)Section + 88) = 0;

            if (Section->BNoSlope == true)
                *(double*)((sbyte*)Section + 96) = 0;
        }
    }

    internal static unsafe bool bcd(RoofCalc.CRoof *a, RoofCalc.CRoofArea *A)
    {

        // The area's index is taken as the area count before it is appended, so it
        // matches its position once added.
        bud(A, a);
        int item = bce(a, false);
        bvn(A, item);
        bhw((std.dm*)((sbyte*)a + 112), A);
        return true;
    }

    /// <summary>
    /// Number of areas in the vector at offset 112, with 216-byte elements.
    /// </summary>
    internal static unsafe int bce(RoofCalc.CRoof *a)
    {
        return (((*(int*)((sbyte*)a + 112 + 4)) - (*(int*)((sbyte*)a + 112))) / (54 * 4));
    }

    /// <summary>
    /// Area count, plus the count of the vector at offset 136 when WithHoles is true.
    /// </summary>
    internal static unsafe int bce(RoofCalc.CRoof *a, bool WithHoles)
    {
        return (((*(int*)((sbyte*)a + 112 + 4)) - (*(int*)((sbyte*)a + 112))) / (54 * 4) + ((WithHoles == true) ? (((*(int *)((sbyte *)a + 136 + 4)) - (*(int *)((sbyte *)a + 136))) / (54 * 4)) : 0));
    }

    /// <summary>
    /// Bounds-checked access to area item in the vector at offset 112. The stored begin pointer is
    /// read as a 32-bit int, so this layout assumes 4-byte pointers.
    /// </summary>
    internal static unsafe RoofCalc.CRoofArea* bcf(RoofCalc.CRoof *a, int item)
    {
        if (item < 0)
            return null;
        else
            if (item >= (((*(int*)((sbyte*)a + 112 + 4)) - (*(int*)((sbyte*)a + 112))) / ((54) * 4)))
            return null;
        else
            return (RoofCalc.CRoofArea*)((sbyte *)(*(int *)((sbyte *)a + 112)) + (item) * 54 * 4);
    }
    /// <summary>
    /// Indexes across two vectors as if joined: indices below the area count address the vector at
    /// 112, and the rest address the vector at 136. Example: with 3 areas and 2 more entries, item
    /// 4 maps to index 1 of the second vector. Without holes, the second vector is out of range.
    /// </summary>
    internal static unsafe RoofCalc.CRoofArea* bcf(RoofCalc.CRoof *a, bool WithHoles, int item)
    {
        if (item < 0)
            return null;
        else
            if (item >= bce(a, WithHoles))
            return null;
        else if (item < ((*(int*)((sbyte*)a + 112 + 4)) - (*(int*)((sbyte*)a + 112))) / (54 * 4))
            return (RoofCalc.CRoofArea*)((sbyte*)((*(int*)((sbyte*)a + 112))) + (item) * 54 * 4);
        else
            return (RoofCalc.CRoofArea*)((sbyte *)(*(int *)((sbyte *)a + 136)) + (item - (((*(int *)((sbyte *)a + 112 + 4)) - (*(int *)((sbyte *)a + 112))) / (54 * 4))) * 54 * 4);
    }


    /// <summary>
    /// Allocates 504 bytes and constructs a section there with zg. The finally block frees the raw
    /// memory only when construction did not complete, for example when zg throws. chy then fills
    /// the new section from Section, and the result of bcg for the roof is returned.
    /// </summary>
    internal static unsafe int dta(RoofCalc.CRoof *a, RoofCalc.CRoofSection *Section)
    {
        RoofCalc.CRoofSection* SectionX;
        RoofCalc.CRoofSection* p = (RoofCalc.CRoofSection*) @new(504);
        bool bConstructed = false;
        try
        {
            SectionX = p != null ? zg(p) : null;
            bConstructed = true;
        }
        finally
        {
            if (!bConstructed)
            {
                delete(p, 504);
            }
        }
        chy(SectionX, Section);

        return (bcg(a, SectionX));
    }

    /// <summary>
    /// Adds pCreaseSection under a parent section and returns bcg's result, or -1 on any refusal.
    /// The parent is resolved in two steps: look up lParentSectionItem, replace a clone by the
    /// section cjn gives, then look up that section's cjf item again. Either lookup returning null,
    /// or a negative cjf value, gives -1.
    /// </summary>
    internal static unsafe int bch(RoofCalc.CRoof *a, int lParentSectionItem, RoofCalc.CRoofSection *pCreaseSection)
    {
        RoofCalc.CRoofSection *     Haupt;
        int iRC;
        double dA;
        int ParentItem;
        Haupt = bcj(a, lParentSectionItem);
        if (Haupt == null)  //Parentsection nicht mehr da				
            return -1;

        if (cji(Haupt))
            Haupt = cjn(Haupt);       //es ist ein sog. clone

        ParentItem = cjf((RoofCalc.CRoofSection*)Haupt);
        if (ParentItem < 0)
            return -1;				 //keine ParentSection vorhanden. file defekt.

        Haupt = bcj(a, ParentItem);
        if (Haupt == null)   //Parentsection nicht mehr da              
            return -1;
        
        // The absolute double at offset 8 of the resolved parent is compared with 90 and 270 at a
        // 1e-6 tolerance; a match is rejected.
        dA = Math.Abs(*(double*)((sbyte*)Haupt + 8));
        if (Math.Abs(dA - 90) < 1E-06) 
            return -1;		//Section used in mains - unallowed connection   ;

        if (Math.Abs(dA - 270) < 1E-06) 
            return -1;		//Section used in mains - unallowed connection

        // Types other than ridge or valley are overwritten with ST_RIDGE, so the added section is
        // always one of those two.
        switch (*(int*)((sbyte*)pCreaseSection + 4))
        {
            case (int)RoofCalc.CRoofSectionType.ST_RIDGE:
            case (int)RoofCalc.CRoofSectionType.ST_VALLEY:
                break;

            default:
                *(int*)((sbyte*)pCreaseSection + 4) = (int)RoofCalc.CRoofSectionType.ST_RIDGE;
                break;
        }

        *(int*)((sbyte*)pCreaseSection + 112) = (int)lParentSectionItem;
        iRC = bcg(a, pCreaseSection);
        if (iRC >= 0)
            return iRC;
        else
            return -1;
    }

    /// <summary>
    /// Same allocate-construct-copy steps as dta, but the copy is passed to bci together with
    /// lParentSectionItem.
    /// </summary>
    internal static unsafe int dtb(RoofCalc.CRoof *a, int lParentSectionItem, RoofCalc.CRoofSection *CreaseSection)
    {
        RoofCalc.CRoofSection* CreaseSectionX;
        RoofCalc.CRoofSection* p = (RoofCalc.CRoofSection*) @new(504);
        bool bConstructed = false;
        try
        {
            CreaseSectionX = p != null ? zg(p) : null;
            bConstructed = true;
        }
        finally
        {
            if (!bConstructed)
            {
                delete(p, 504);
            }
        }

        
        chy(CreaseSectionX, CreaseSection);
        return (bci(a, lParentSectionItem, CreaseSectionX));
    }

}



namespace RoofCalc
{
    /// <summary>
    /// Section types stored as an int at offset 4 of a section. bbk, bbl and bch compare against
    /// these values.
    /// </summary>
    enum CRoofSectionType
    {
        ST_UNINIT = 0,
        ST_HIP = 1,
        ST_RIDGE = 2,
        ST_VALLEY = 3,
        ST_FIX = 4
    }
}
