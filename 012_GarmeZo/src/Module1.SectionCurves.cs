/*
 * Works on the raw memory of roof section curves, on vectors of 152-byte plane-formula elements
 * and 32-byte point elements, and on cubic spline fitting. Small helpers step, count and copy
 * elements by byte offsets. ddw and deh read one entry from a curve's stored lists, and dee
 * empties those lists. dga fits a cubic spline to strictly increasing abscissas under one of five
 * end conditions, keeping its workspace in static fields. dgb builds a parametric x/y spline from
 * two dga calls that share that workspace, and dgc tabulates one segment's polynomials into output
 * arrays.
 */
using System;
using System.Runtime.InteropServices;
using RoofCalc;
using RoofMath = RoofCalc.RoofMath;
using std;

internal partial class Module1
{
	/// <summary>
	/// Moves the address held in the iterator's first int forward by _Off elements of 32 bytes; for
	/// example, _Off = 3 adds 96.
	/// </summary>
	internal static unsafe std.jd* ddd(std.jd* iterator, int _Off)
	{
		*(int*)iterator += _Off * 32;
		return iterator;
	}

	internal static unsafe std.jd* dde(std.jd* iterator)
	{
		*(int*)iterator += 32;
		return iterator;
	}

	/// <summary>
	/// Stores _Parg's address as the iterator's position.
	/// </summary>
	internal static unsafe std.jd* ddf(std.jd* iterator, RoofMath.CXYZ* _Parg, std._Container_base0* _Pvector)
	{
		*(int*)iterator = (int)_Parg;
		return iterator;
	}

	internal static unsafe void ddg(std.jd* iterator, int _Off)
	{
	}

	internal static unsafe std.gr* ddh(std.gr* _Val)
	{
		return _Val;
	}

	/// <summary>
	/// Copies the leading matrix part with ayn, then the five doubles at offsets 112 to 144, which
	/// together fill the 152-byte element.
	/// </summary>
	internal static unsafe CRoofPlaneFormula* ddj(CRoofPlaneFormula* formula, CRoofPlaneFormula* F)
	{
		ayn((RoofMath.CMatrix43*)formula, (RoofMath.CMatrix43*)F);
		*(double*)((byte*)formula + 112) = *(double*)((byte*)F + 112);
		*(double*)((byte*)formula + 120) = *(double*)((byte*)F + 120);
		*(double*)((byte*)formula + 128) = *(double*)((byte*)F + 128);
		*(double*)((byte*)formula + 136) = *(double*)((byte*)F + 136);
		*(double*)((byte*)formula + 144) = *(double*)((byte*)F + 144);
		return formula;
	}

	internal static unsafe RoofMath.CXYZVector* ddm(RoofMath.CXYZVector* vector, RoofMath.CXYZVector* source)
	{
		// Copies the source vector's contents through deo, which does nothing when both pointers
		// are equal.
		deo((gl*)vector, (gl*)source);
		return vector;
	}

	/// <summary>
	/// Copies rung lRung into M and returns true only when 0 &lt;= lRung &lt; count. The count is
	/// the byte distance between the begin and end words of the vector at offset 516, divided by
	/// the 152-byte element size.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool ddw(CRoofSectionCurve* curve, int lRung, RoofMath.CMatrix43* M)
	{
		if (lRung >= 0)
		{
			iu* rungs = (iu*)((byte*)curve + 516);
			if (lRung < (*(int*)((byte*)rungs + 4) - *(int*)rungs) / 152)
			{
				ayn(M, (RoofMath.CMatrix43*)(lRung * 152 + *(int*)rungs));
				return true;
			}
		}
		return false;
	}

	/// <summary>
	/// Empties both lists of the curve. It hands the rung range to daj and then sets end equal to
	/// begin, so the count computed in ddw becomes zero.
	/// </summary>
	internal static unsafe void dee(CRoofSectionCurve* curve)
	{
		den((gl*)((byte*)curve + 504));
		iu* rungs = (iu*)((byte*)curve + 516);
		daj(*(int*)rungs, *(int*)((byte*)rungs + 4), (iw*)rungs);
		*(int*)((byte*)rungs + 4) = *(int*)rungs;
	}

	/// <summary>
	/// Picks rung item lRungItem, or the index bum derives from the curve's area at offset 256 when
	/// lRungItem is negative. It returns false when that index is negative or not below the count
	/// of 20-byte entries in the list at offset 448.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool deh(CRoofSectionCurve* curve, [MarshalAs(UnmanagedType.U1)] bool bUntilEaves, [MarshalAs(UnmanagedType.U1)] bool bWithEavesPoints, CRoofArea* Area, int lRungItem)
	{
		int rungItem;
		if (lRungItem >= 0)
		{
			rungItem = lRungItem;
		}
		else
		{
			rungItem = bum((CRoofArea*)((byte*)curve + 256));
		}
		if (rungItem < 0)
		{
			return false;
		}
		cn* rungList = (cn*)((byte*)curve + 440 + 8);
		if (rungItem >= (*(int*)((byte*)rungList + 4) - *(int*)rungList) / 20)
		{
			return false;
		}
		RoofMath.CPolygon* polygon = (RoofMath.CPolygon*)(rungItem * 20 + *(int*)rungList);
		if (polygon == null)
		{
			return false;
		}
		// Only once the entry has been found is Area prepared by buf and filled from the polygon
		// by bty; every failure path leaves Area unchanged.
		buf(Area, true);
		bty(Area, polygon);
		return true;
	}

	/// <summary>
	/// Passes the current range to daj and then collapses end onto begin, which leaves a zero
	/// element count.
	/// </summary>
	internal static unsafe void del(iu* vector)
	{
		daj(*(int*)vector, *(int*)((byte*)vector + 4), (iw*)vector);
		*(int*)((byte*)vector + 4) = *(int*)vector;
	}

	/// <summary>
	/// Assignment from _Right's begin/end range. It is skipped for self-assignment so the vector is
	/// not rebuilt from its own storage.
	/// </summary>
	internal static unsafe iu* dem(iu* vector, iu* _Right)
	{
		if (vector != _Right)
		{
			forward_iterator_tag tag = default(forward_iterator_tag);
			dfb(vector, (CRoofPlaneFormula*)((int*)_Right)[0], (CRoofPlaneFormula*)((int*)_Right)[1], tag);
		}
		return vector;
	}

	/// <summary>
	/// Puts the three words of the vector into the empty state where begin, end and the third word
	/// are all zero.
	/// </summary>
	internal static unsafe iu* czd(iu* vector)
	{
		((int*)vector)[0] = 0;
		((int*)vector)[1] = 0;
		((int*)vector)[2] = 0;
		return vector;
	}

	internal static unsafe gl* deo(gl* vector, gl* _Right)
	{
		if (vector != _Right)
		{
			forward_iterator_tag tag = default(forward_iterator_tag);
			dfd(vector, (RoofMath.CXYZ*)((int*)_Right)[0], (RoofMath.CXYZ*)((int*)_Right)[1], tag);
		}
		return vector;
	}

	internal static unsafe void dep(ix* vector, iw* _Al)
	{
	}

	internal static unsafe ix* deq(ix* vector)
	{
		((int*)vector)[0] = 0;
		((int*)vector)[1] = 0;
		((int*)vector)[2] = 0;
		return vector;
	}

	internal static unsafe void der(go* vector, ih* _Al)
	{
	}

	internal static unsafe iu* des(iu* _Val)
	{
		return _Val;
	}

	internal static unsafe void det(iu* vector, CRoofPlaneFormula* _First, CRoofPlaneFormula* _Last)
	{
		forward_iterator_tag tag = default(forward_iterator_tag);
		dfb(vector, _First, _Last, tag);
	}

	internal static unsafe gl* deu(gl* _Val)
	{
		return _Val;
	}

	internal static unsafe void dev(gl* vector, RoofMath.CXYZ* _First, RoofMath.CXYZ* _Last)
	{
		forward_iterator_tag tag = default(forward_iterator_tag);
		dfd(vector, _First, _Last, tag);
	}

	internal static unsafe void dew(iw* _Left, iw* _Right)
	{
	}

	internal static unsafe iy* dex(iy* pair, _Zero_then_variadic_args_t tag)
	{
		((int*)pair)[0] = 0;
		((int*)pair)[1] = 0;
		((int*)pair)[2] = 0;
		return pair;
	}

	internal static unsafe void dey(ih* _Left, ih* _Right)
	{
	}

	internal static unsafe iw* dez(iw* allocator)
	{
		return allocator;
	}

	internal static unsafe void dfa(CRoofPlaneFormula** _First, CRoofPlaneFormula** _Last)
	{
	}

	internal static unsafe void dfc(RoofMath.CXYZ** _First, RoofMath.CXYZ** _Last)
	{
	}

	internal static unsafe void dew(iw* _First, iw* _Last, ac tag)
	{
	}

	internal static unsafe void dey(ih* _First, ih* _Last, ac tag)
	{
	}

	internal static unsafe void dfe(CRoofPlaneFormula** _First, CRoofPlaneFormula** _Last, ac tag)
	{
	}

	/// <summary>
	/// Element count between two plane-formula pointers; a 304-byte span gives 2.
	/// </summary>
	internal static unsafe int dff(CRoofPlaneFormula* _First, CRoofPlaneFormula* _Last)
	{
		return (int)(((byte*)_Last - (byte*)_First) / 152);
	}

	internal static unsafe CRoofPlaneFormula* dfg(CRoofPlaneFormula* _First, int _Off)
	{
		return (CRoofPlaneFormula*)(_Off * 152 + (nint)_First);
	}

	/// <summary>
	/// Copies [_First, _Last) element by element with ddj and returns the address just past the
	/// last written element. An empty range returns _Dest unchanged.
	/// </summary>
	internal static unsafe CRoofPlaneFormula* dfh(CRoofPlaneFormula* _First, CRoofPlaneFormula* _Last, CRoofPlaneFormula* _Dest)
	{
		CRoofPlaneFormula* destination = _Dest;
		CRoofPlaneFormula* source = _First;
		if (_First != _Last)
		{
			do
			{
				ddj(destination, source);
				destination = (CRoofPlaneFormula*)((byte*)destination + 152);
				source = (CRoofPlaneFormula*)((byte*)source + 152);
			}
			while (source != _Last);
		}
		return destination;
	}

	internal static unsafe void dfi(RoofMath.CXYZ** _First, RoofMath.CXYZ** _Last, ac tag)
	{
	}

	/// <summary>
	/// Element count for 32-byte points: shifting right by 5 divides by 32, so 96 bytes give 3.
	/// </summary>
	internal static unsafe int dfj(RoofMath.CXYZ* _First, RoofMath.CXYZ* _Last)
	{
		return (int)(((byte*)_Last - (byte*)_First) >> 5);
	}

	internal static unsafe RoofMath.CXYZ* dfk(RoofMath.CXYZ* _First, int _Off)
	{
		return (RoofMath.CXYZ*)(_Off * 32 + (nint)_First);
	}

	/// <summary>
	/// Copies the doubles at offsets 8, 16 and 24 of each 32-byte point. The first is read through
	/// the fixed distance between the source and destination arrays, the other two through a source
	/// cursor that starts 24 bytes in. The loop ends when that cursor, minus 24, reaches _Last.
	/// </summary>
	internal static unsafe RoofMath.CXYZ* dfl(RoofMath.CXYZ* _First, RoofMath.CXYZ* _Last, RoofMath.CXYZ* _Dest)
	{
		RoofMath.CXYZ* destination = _Dest;
		if (_First != _Last)
		{
			byte* source = (byte*)_First + 24;
			int offset = (int)((byte*)_First - (byte*)_Dest);
			do
			{
				*(double*)((byte*)destination + 8) = *(double*)((byte*)destination + offset + 8);
				*(double*)((byte*)destination + 16) = *(double*)(source - 8);
				*(double*)((byte*)destination + 24) = *(double*)source;
				destination = (RoofMath.CXYZ*)((byte*)destination + 32);
				source += 32;
			}
			while (source - 24 != (byte*)_Last);
		}
		return destination;
	}

	internal static unsafe int dfm(CRoofPlaneFormula* _First, CRoofPlaneFormula* _Last, random_access_iterator_tag tag)
	{
		return (int)(((byte*)_Last - (byte*)_First) / 152);
	}

	internal static unsafe void dfn(CRoofPlaneFormula** _Where, int _Off)
	{
		*(int*)_Where += _Off * 152;
	}

	internal static unsafe CRoofPlaneFormula* dfo(CRoofPlaneFormula* _First, CRoofPlaneFormula* _Last, CRoofPlaneFormula* _Dest, _General_ptr_iterator_tag tag)
	{
		if (_First != _Last)
		{
			do
			{
				ddj(_Dest, _First);
				_Dest = (CRoofPlaneFormula*)((byte*)_Dest + 152);
				_First = (CRoofPlaneFormula*)((byte*)_First + 152);
			}
			while (_First != _Last);
		}
		return _Dest;
	}

	internal static unsafe int dfp(RoofMath.CXYZ* _First, RoofMath.CXYZ* _Last, random_access_iterator_tag tag)
	{
		return (int)(((byte*)_Last - (byte*)_First) >> 5);
	}

	internal static unsafe void dfq(RoofMath.CXYZ** _Where, int _Off)
	{
		*(int*)_Where += _Off * 32;
	}

	/// <summary>
	/// Same three-double copy per 32-byte point as dfl, with the cursor starting 16 bytes into the
	/// source element.
	/// </summary>
	internal static unsafe RoofMath.CXYZ* dfr(RoofMath.CXYZ* _First, RoofMath.CXYZ* _Last, RoofMath.CXYZ* _Dest, _General_ptr_iterator_tag tag)
	{
		if (_First != _Last)
		{
			byte* source = (byte*)_First + 16;
			do
			{
				*(double*)((byte*)_Dest + 8) = *(double*)(source - 8);
				*(double*)((byte*)_Dest + 16) = *(double*)source;
				*(double*)((byte*)_Dest + 24) = *(double*)(source + 8);
				_Dest = (RoofMath.CXYZ*)((byte*)_Dest + 32);
				source += 32;
			}
			while (source - 16 != (byte*)_Last);
		}
		return _Dest;
	}

	internal static unsafe void dfs(CRoofPlaneFormula** _Where, int _Off, random_access_iterator_tag tag)
	{
		*(int*)_Where += _Off * 152;
	}

	internal static unsafe void dft(RoofMath.CXYZ** _Where, int _Off, random_access_iterator_tag tag)
	{
		*(int*)_Where += _Off * 32;
	}

	internal static unsafe void dfz(RoofMath.CSplineInterPara3* spline, RoofMath.CXY* Point)
	{
		aoc((ba*)((byte*)spline + 4), Point);
	}

	/// <summary>
	/// Fits a cubic spline through m points, so segment i is y[i] + b[i]·h + c[i]·h² + d[i]·h³.
	/// Here 2·c[i] is the second derivative at x[i] and c has m entries. Return values: 0 for
	/// success, 1 for marg_cond outside 0..4, 2 for fewer than three points, 3 for an incomplete
	/// workspace, 4 for periodic data whose ends differ, -1-i for x[i+1] &lt;= x[i], and the solver
	/// code plus 4 otherwise. Each failure frees the workspace.
	/// </summary>
	internal static unsafe int dga(int m, double* x, double* y, int marg_cond, double marg_0, double marg_n, int save, double* b, double* c, double* d)
	{
		int n = m - 1;
		if (n < 2)
		{
			vmfree(sh);
			sh = (void*)new IntPtr(0);
			return 2;
		}
		// The unsigned cast rejects negative codes and codes above 4 with a single test.
		if ((uint)marg_cond <= 4u)
		{
			if (marg_cond == 4 && y[n] != *y)
			{
				vmfree(sh);
				sh = (void*)new IntPtr(0);
				return 4;
			}
			int rebuild;
			// The step widths and matrix bands are built only when no workspace survives from a
			// call made with save != 0. A reused workspace assumes the same x and m as that call.
			if (sh == null)
			{
				rebuild = 1;
				sh = vminit();
				sa = (double*)vmalloc(sh, 0, (uint)n, 0u);
				rw = (double*)vmalloc(sh, 0, (uint)n, 0u);
				rv = (double*)vmalloc(sh, 0, (uint)n, 0u);
				sf = (double*)vmalloc(sh, 0, (uint)n, 0u);
				if (marg_cond == 4 && n > 2)
				{
					sc = (double*)vmalloc(sh, 0, (uint)(n - 2), 0u);
					sd = (double*)vmalloc(sh, 0, (uint)(n - 2), 0u);
				}
			}
			else
			{
				rebuild = 0;
			}
			if (!vmcomplete(sh))
			{
				vmfree(sh);
				sh = (void*)new IntPtr(0);
				return 3;
			}
			if (rebuild != 0)
			{
				for (int i = 0; i < n; i++)
				{
					// Widths must be strictly positive: x = {0, 1, 1} gives h = 0 at i = 1 and
					// returns -2.
					double h = x[i + 1] - x[i];
					sa[i] = h;
					if (h <= 0.0)
					{
						vmfree(sh);
						sh = (void*)new IntPtr(0);
						return -1 - i;
					}
				}
			}
			// Right-hand sides for the interior nodes: three times the difference of neighbouring
			// secant slopes. They sit at c[0..n-2] until the shift after the solve.
			for (int i = 0; i < n - 1; i++)
			{
				c[i] = ((y[i + 2] - y[i + 1]) / sa[i + 1] - (y[i + 1] - y[i]) / sa[i]) * 3.0;
				if (rebuild != 0)
				{
					rv[i] = (sa[i] + sa[i + 1]) * 2.0;
					sf[i] = sa[i + 1];
					rw[i + 1] = sa[i + 1];
				}
			}
			// Adjusts the first and last equations for the end condition. Going by the closing
			// formulas, 0 extrapolates the end curvatures from their neighbours, 1 prescribes
			// first derivatives, 2 prescribes second derivatives, 3 prescribes third derivatives,
			// and 4 is periodic.
			switch (marg_cond)
			{
			case 0:
				if (n == 2)
				{
					*c /= 3.0;
					if (rebuild != 0)
					{
						*rv *= 0.5;
					}
				}
				else
				{
					*c = sa[1] / (sa[1] + *sa) * *c;
					c[n - 2] = sa[n - 2] / (sa[n - 2] + sa[n - 1]) * c[n - 2];
					if (rebuild != 0)
					{
						*rv -= *sa;
						rv[n - 2] -= sa[n - 1];
						*sf -= *sa;
						rw[n - 2] -= sa[n - 1];
					}
				}
				break;
			case 1:
				*c -= ((y[1] - *y) / *sa - marg_0) * 1.5;
				c[n - 2] -= (marg_n - (y[n] - y[n - 1]) / sa[n - 1]) * 1.5;
				if (rebuild != 0)
				{
					*rv -= *sa * 0.5;
					rv[n - 2] -= sa[n - 1] * 0.5;
				}
				break;
			case 2:
				*c -= *sa * 0.5 * marg_0;
				c[n - 2] -= sa[n - 1] * 0.5 * marg_n;
				break;
			case 3:
				*c = marg_0 * 0.5 * *sa * *sa + *c;
				c[n - 2] -= marg_n * 0.5 * sa[n - 1] * sa[n - 1];
				if (rebuild != 0)
				{
					*rv += *sa;
					rv[n - 2] += sa[n - 1];
				}
				break;
			// Periodic data adds an equation for the node that closes the curve; sc and sd carry
			// the corner entries of the cyclic system.
			case 4:
				c[n - 1] = ((y[1] - *y) / *sa - (y[n] - y[n - 1]) / sa[n - 1]) * 3.0;
				if (rebuild != 0 && n > 2)
				{
					rv[n - 1] = (sa[n - 1] + *sa) * 2.0;
					*sc = *sa;
					*sd = *sa;
				}
				break;
			}
			// With n == 2 only one interior unknown exists, so it is found by a single division
			// instead of a solver. The flag tells the solver that the matrix was already prepared
			// on an earlier call.
			if (n != 2)
			{
				int flag = ((rebuild == 0) ? 1 : 0);
				int error;
				if (marg_cond == 4)
				{
					error = tzdiag(n, rw, rv, sf, sc, sd, c, flag);
				}
				else
				{
					error = trdiag(n - 1, rw, rv, sf, c, flag);
				}
				if (error != 0)
				{
					vmfree(sh);
					sh = (void*)new IntPtr(0);
					return error + 4;
				}
				// Shifts the solved interior values up one slot so that c[j] belongs to node j,
				// which frees c[0] for the end condition.
				for (int j = n; j != 0; j--)
				{
					c[j] = c[j - 1];
				}
			}
			else if (marg_cond == 4)
			{
				// Periodic case with three points: the closed curve makes the two curvature values
				// equal and opposite.
				double x1 = x[1];
				double value = (*y - y[1]) * 3.0 / (x[2] - x1) / (x1 - *x);
				c[1] = value;
				c[2] = -value;
			}
			else
			{
				c[1] = *c / *rv;
			}
			switch (marg_cond)
			{
			case 0:
				if (n == 2)
				{
					double value = c[1];
					c[2] = value;
					*c = value;
				}
				else
				{
					*c = (c[1] - c[2]) * *sa / sa[1] + c[1];
					c[n] = (c[n - 1] - c[n - 2]) * sa[n - 1] / sa[n - 2] + c[n - 1];
				}
				break;
			case 1:
				*c = ((y[1] - *y) / *sa - marg_0) * 1.5;
				*c = (*c - c[1] * *sa * 0.5) / *sa;
				c[n] = ((y[n] - y[n - 1]) / sa[n - 1] - marg_n) * -1.5;
				c[n] = (c[n] - c[n - 1] * sa[n - 1] * 0.5) / sa[n - 1];
				break;
			case 2:
				*c = marg_0 * 0.5;
				c[n] = marg_n * 0.5;
				break;
			case 3:
				*c = c[1] - marg_0 * 0.5 * *sa;
				c[n] = sa[n - 1] * (marg_n * 0.5) + c[n - 1];
				break;
			case 4:
				*c = c[n];
				break;
			}
			// Derives each segment's linear and cubic coefficients from the curvature values at
			// both ends and the width h.
			for (int i = 0; i < n; i++)
			{
				double h = sa[i];
				b[i] = (y[i + 1] - y[i]) / h - (c[i] * 2.0 + c[i + 1]) * h / 3.0;
				d[i] = (c[i + 1] - c[i]) / (sa[i] * 3.0);
			}
			// With save == 0 the workspace is freed, so the next call rebuilds it; dgb relies on
			// save == 1 for the x pass only.
			if (save == 0)
			{
				vmfree(sh);
				sh = (void*)new IntPtr(0);
			}
			return 0;
		}
		vmfree(sh);
		sh = (void*)new IntPtr(0);
		return 1;
	}

	/// <summary>
	/// Builds a parametric spline x(t), y(t). When cond_t == 0, t is the cumulative chord length,
	/// so points (0,0), (3,4), (3,5) give t = 0, 5, 6. When cond_t != 0, the caller supplies t.
	/// </summary>
	internal static unsafe int dgb(int m, double* x, double* y, int marg_cond, double* marg_0, double* marg_n, int cond_t, double* t, double* bx, double* cx, double* dx, double* by, double* cy, double* dy)
	{
		int mode = 0;
		double slopeY0 = 0.0;
		double slopeX0 = 0.0;
		double slopeYn = 0.0;
		double slopeXn = 0.0;
		int n = m - 1;
		if (n < 2)
		{
			return 1;
		}
		if ((uint)marg_cond <= 4u)
		{
			if (cond_t == 0)
			{
				*t = 0.0;
				for (int i = 1; i <= n; i++)
				{
					double deltaX = x[i] - x[i - 1];
					double deltaY = y[i] - y[i - 1];
					double squared = deltaY * deltaY + deltaX * deltaX;
					// Two coincident consecutive points would give a zero parameter step, so this
					// returns -i.
					if (squared <= 0.0)
					{
						return -i;
					}
					t[i] = Math.Sqrt(squared) + t[i - 1];
				}
			}
			switch (marg_cond)
			{
			case 0:
				mode = 0;
				break;
			case 1:
			case 2:
				mode = marg_cond;
				slopeX0 = *marg_0;
				slopeY0 = marg_0[1];
				slopeXn = *marg_n;
				slopeYn = marg_n[1];
				break;
			// Condition 3 requests a closed curve, so it maps to dga's periodic mode 4 and
			// requires the first and last points to match; a mismatch returns 3 for x and 4 for y.
			case 3:
				mode = 4;
				if (x[n] != *x)
				{
					return 3;
				}
				if (y[n] != *y)
				{
					return 4;
				}
				slopeXn = (slopeYn = (slopeY0 = (slopeX0 = 0.0)));
				break;
			// Turns the end slopes dy/dx into unit tangents, using mode 1. A slope of 1 with x
			// increasing gives cosine 1/√2 ≈ 0.7071 for both components. A magnitude at or above
			// maxroot() is treated as vertical, with (0, ±1) signed by the y direction.
			case 4:
			{
				mode = 1;
				double magnitude = Math.Abs(*marg_0);
				double component;
				if (magnitude >= maxroot())
				{
					slopeX0 = 0.0;
					component = ((!(y[1] - *y < 0.0)) ? Math.Abs(1.0) : (0.0 - Math.Abs(1.0)));
				}
				else
				{
					double cosine = ((!(x[1] - *x < 0.0)) ? Math.Abs(Math.Sqrt(1.0 / (sqr(*marg_0) + 1.0))) : (0.0 - Math.Abs(Math.Sqrt(1.0 / (sqr(*marg_0) + 1.0)))));
					slopeX0 = cosine;
					component = *marg_0 * cosine;
				}
				slopeY0 = component;
				magnitude = Math.Abs(*marg_n);
				if (magnitude >= maxroot())
				{
					slopeXn = 0.0;
					component = ((!(y[n] - y[n - 1] < 0.0)) ? Math.Abs(1.0) : (0.0 - Math.Abs(1.0)));
				}
				else
				{
					double cosine = ((!(x[n] - x[n - 1] < 0.0)) ? Math.Abs(Math.Sqrt(1.0 / (sqr(*marg_n) + 1.0))) : (0.0 - Math.Abs(Math.Sqrt(1.0 / (sqr(*marg_n) + 1.0)))));
					slopeXn = cosine;
					component = *marg_n * cosine;
				}
				slopeYn = component;
				break;
			}
			}
			// Fits x first with save = 1, so the y fit over the same t reuses the step widths and
			// prepared matrix and then frees them. Errors from the x fit map to 5 when negative
			// and to code + 5 otherwise, while errors from the y fit become code + 20.
			int errorX = dga(n + 1, t, x, mode, slopeX0, slopeXn, 1, bx, cx, dx);
			if (errorX < 0)
			{
				return 5;
			}
			if (errorX > 0)
			{
				return errorX + 5;
			}
			int errorY = dga(n + 1, t, y, mode, slopeY0, slopeYn, 0, by, cy, dy);
			if (errorY != 0)
			{
				return errorY + 20;
			}
			return 0;
		}
		return 2;
	}

	/// <summary>
	/// Tabulates one segment from ta up to but excluding te in steps of dt, evaluating the cubics
	/// at parameter - ti by Horner's rule. Writes start one slot past index *lt and stop once *lt
	/// reaches anzahl. With *lt = 0, ta = 0, te = 1 and dt = 0.5, indices 1 and 2 receive
	/// parameters 0 and 0.5, and *lt ends at 2.
	/// </summary>
	internal static unsafe void dgc(double ta, double te, double dt, double ti, double ax, double bx, double cx, double dx, double ay, double by, double cy, double dy, double* xt, double* yt, int anzahl, int* lt)
	{
		int offset = *lt * 8;
		xt = (double*)(offset + (nint)xt);
		yt = (double*)(offset + (nint)yt);
		double parameter = ta;
		if (ta < te)
		{
			do
			{
				int count = *lt;
				if (count >= anzahl)
				{
					break;
				}
				*lt = count + 1;
				double local = parameter - ti;
				xt++;
				*xt = ((local * dx + cx) * local + bx) * local + ax;
				yt++;
				*yt = ((local * dy + cy) * local + by) * local + ay;
				parameter += dt;
			}
			while (parameter < te);
		}
	}
}
