/*
 * Low-level helpers for the roof calculator's native arrays, all working on a 32-bit layout
 * through raw address arithmetic. The vectors here are three int words at offsets 0, 4 and 8: the
 * first element, one past the last constructed element, and one past the allocated end. Element
 * sizes are fixed by the arithmetic: 40 bytes for CEavesPoint, 32 for CXYZ, 20 for
 * CRoofConnectionPairs, 8 for CPolyConnectionLine, 152 for CRoofPlaneFormula and 4 for pointers.
 * Construction guards share the three-word shape (start, current end, allocator): they begin with
 * start equal to current end and grow one constructed element at a time. A guard is then either
 * destroyed over its built range or released by copying the end over the start. Geometry routines
 * for arc and bat sections sit alongside: arc parameters from stored widths and height, chord
 * offsets, an offset along a sloped angle, and cloning of sections into fresh memory.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

internal partial class Module1
{
	/// <summary>
	/// Counts CEavesPoint elements between two iterators by reading the address each holds and
	/// dividing the byte distance by the 40-byte stride; e.g. addresses 1000 and 1120 give 3.
	/// </summary>
	internal static unsafe int cvs(RoofCalc.CEavesPoint** _First, RoofCalc.CEavesPoint** _Last, std.random_access_iterator_tag __unnamed002)
	{
		return (*(int*)_Last - *(int*)_First) / 40;
	}

	internal static unsafe RoofCalc.CEavesPoint* cvt(RoofCalc.CEavesPoint* _Src, int __unnamed001)
	{
		return _Src;
	}

	/// <summary>
	/// Writes a raw pointer back into the iterator word, so the iterator then points exactly where
	/// _UIt does.
	/// </summary>
	internal static unsafe void cvw(RoofCalc.CEavesPoint** _It, RoofCalc.CEavesPoint* _UIt)
	{
		*(int*)_It = (int)_UIt;
	}

	internal static unsafe RoofCalc.RoofMath.CPolygon** cvx(RoofCalc.RoofMath.CPolygon** _Ptr)
	{
		return _Ptr;
	}

	/// <summary>
	/// Pointer count: byte distance shifted right by 2, as each CPolygon pointer takes 4 bytes
	/// here; 16 bytes apart means 4 pointers.
	/// </summary>
	internal static unsafe int cvy(RoofCalc.RoofMath.CPolygon*** _First, RoofCalc.RoofMath.CPolygon*** _Last, std.random_access_iterator_tag __unnamed002)
	{
		return (*(int*)_Last - *(int*)_First) >> 2;
	}

	internal static unsafe RoofCalc.RoofMath.CPolygon** cvz(RoofCalc.RoofMath.CPolygon** _Src, int __unnamed001)
	{
		return _Src;
	}

	internal static unsafe std._Really_trivial_ptr_iterator_tag* cwa(std._Really_trivial_ptr_iterator_tag* tag, RoofCalc.RoofMath.CPolygon*** first, RoofCalc.RoofMath.CPolygon*** last)
	{
		return tag;
	}

	/// <summary>
	/// Copies the pointer range with memmove, so source and destination may overlap; returns the
	/// address just past the last written slot, e.g. three pointers (12 bytes) copied to D return D
	/// + 12.
	/// </summary>
	internal static unsafe RoofCalc.RoofMath.CPolygon** cwb(RoofCalc.RoofMath.CPolygon** _First, RoofCalc.RoofMath.CPolygon** _Last, RoofCalc.RoofMath.CPolygon** _Dest, std.ig* __unnamed003, std._Really_trivial_ptr_iterator_tag __unnamed004, std.cl __unnamed005)
	{
		uint byteCount = (uint)((int)_Last - (int)_First);
		Module1.memmove(_Dest, _First, byteCount);
		return (RoofCalc.RoofMath.CPolygon**)((int)byteCount + (int)_Dest);
	}

	internal static unsafe void cwc(RoofCalc.RoofMath.CPolygon*** _It, RoofCalc.RoofMath.CPolygon** _UIt)
	{
		*(int*)_It = (int)_UIt;
	}

	internal static unsafe RoofCalc.RoofMath.CXYZ* cwd(RoofCalc.RoofMath.CXYZ* _Ptr)
	{
		return _Ptr;
	}

	/// <summary>
	/// CXYZ count: byte distance shifted right by 5, matching the 32-byte stride that dda and dct
	/// also use.
	/// </summary>
	internal static unsafe int cwe(RoofCalc.RoofMath.CXYZ** _First, RoofCalc.RoofMath.CXYZ** _Last, std.random_access_iterator_tag __unnamed002)
	{
		return (*(int*)_Last - *(int*)_First) >> 5;
	}

	internal static unsafe RoofCalc.RoofMath.CXYZ* cwf(RoofCalc.RoofMath.CXYZ* _Src, int __unnamed001)
	{
		return _Src;
	}

	internal static unsafe void cwi(RoofCalc.RoofMath.CXYZ** _It, RoofCalc.RoofMath.CXYZ* _UIt)
	{
		*(int*)_It = (int)_UIt;
	}

	/// <summary>
	/// Release of a CXYZ construction guard: copying the current end (offset 4) over the start word
	/// empties the range the guard would destroy, so elements built so far are kept; the returned
	/// pointer is where the next element would go.
	/// </summary>
	internal static unsafe RoofCalc.RoofMath.CXYZ* cwn(std.ip* guard)
	{
		RoofCalc.RoofMath.CXYZ* last = (RoofCalc.RoofMath.CXYZ*)(*(int*)unchecked((ulong)guard + (ulong)4));
		*(int*)guard = (int)last;
		return last;
	}

	/// <summary>
	/// Starts a guard with start and current end both at _Dest, meaning nothing is built yet, and
	/// keeps the allocator in the third word for a later destroy call.
	/// </summary>
	internal static unsafe std.ip* cwp(std.ip* guard, RoofCalc.RoofMath.CXYZ* _Dest, std.ih* _Al_)
	{
		*(int*)guard = (int)_Dest;
		*(int*)unchecked((ulong)guard + (ulong)4) = (int)_Dest;
		*(int*)unchecked((ulong)guard + (ulong)8) = (int)_Al_;
		return guard;
	}

	/// <summary>
	/// Same release step as cwn, for CEavesPoint guards.
	/// </summary>
	internal static unsafe RoofCalc.CEavesPoint* cwq(std.iq* guard)
	{
		RoofCalc.CEavesPoint* last = (RoofCalc.CEavesPoint*)(*(int*)unchecked((ulong)guard + (ulong)4));
		*(int*)guard = (int)last;
		return last;
	}

	internal static unsafe std.iq* cws(std.iq* guard, RoofCalc.CEavesPoint* _Dest, std.ee* _Al_)
	{
		*(int*)guard = (int)_Dest;
		*(int*)unchecked((ulong)guard + (ulong)4) = (int)_Dest;
		*(int*)unchecked((ulong)guard + (ulong)8) = (int)_Al_;
		return guard;
	}

	/// <summary>
	/// Same release step for CRoofConnectionPairs guards: start takes the current end, which is
	/// returned.
	/// </summary>
	internal static unsafe RoofCalc.CRoofConnectionPairs* cwt(std.ir* guard)
	{
		RoofCalc.CRoofConnectionPairs* last = (RoofCalc.CRoofConnectionPairs*)(*(int*)unchecked((ulong)guard + (ulong)4));
		*(int*)guard = (int)last;
		return last;
	}

	/// <summary>
	/// Destroy step: hands the built range [start, current end) and the stored allocator to csj;
	/// after a release through cwt, first and last are equal.
	/// </summary>
	internal static unsafe void cwu(std.ir* guard)
	{
		Module1.csj((RoofCalc.CRoofConnectionPairs*)(*(int*)guard), (RoofCalc.CRoofConnectionPairs*)(*(int*)unchecked((ulong)guard + (ulong)4)), (std.id*)(*(int*)unchecked((ulong)guard + (ulong)8)));
	}

	/// <summary>
	/// Initialisation counterpart for cxg, cxl and cwu; it must run first, since they read and
	/// advance the word at offset 4.
	/// </summary>
	internal static unsafe std.ir* cwv(std.ir* guard, RoofCalc.CRoofConnectionPairs* _Dest, std.id* _Al_)
	{
		*(int*)guard = (int)_Dest;
		*(int*)unchecked((ulong)guard + (ulong)4) = (int)_Dest;
		*(int*)unchecked((ulong)guard + (ulong)8) = (int)_Al_;
		return guard;
	}

	internal static unsafe RoofCalc.CRoofConnectionPairs* cww(RoofCalc.CRoofConnectionPairs* _Arg)
	{
		return _Arg;
	}

	internal static unsafe RoofCalc.CPolyConnectionLine* cwx(RoofCalc.CPolyConnectionLine* _Arg)
	{
		return _Arg;
	}

	internal static unsafe RoofCalc.CEavesPoint* cwy(RoofCalc.CEavesPoint* _Arg)
	{
		return _Arg;
	}

	internal static unsafe RoofCalc.RoofMath.CXYZ* cwz(RoofCalc.RoofMath.CXYZ* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// Same 40-byte count as cvs, taken on raw pointers instead of iterator cells.
	/// </summary>
	internal static unsafe int cxa(RoofCalc.CEavesPoint* _First, RoofCalc.CEavesPoint* _Last, std.random_access_iterator_tag __unnamed002)
	{
		return (int)(((int)_Last - (int)_First) / 40);
	}

	/// <summary>
	/// Moves an eaves iterator by _Off whole elements; a negative offset moves back, e.g. -2
	/// subtracts 80 bytes.
	/// </summary>
	internal static unsafe void cxc(RoofCalc.CEavesPoint** _Where, int _Off)
	{
		*(int*)_Where = *(int*)_Where + _Off * 40;
	}

	/// <summary>
	/// Copies CEavesPoint elements at a 40-byte stride, field by field: the int at offset 0 and the
	/// doubles at offsets 8, 24 and 32; other bytes of each destination slot are not written.
	/// Returns the slot after the last copy, or _Dest unchanged for an empty range.
	/// </summary>
	internal static unsafe RoofCalc.CEavesPoint* cxe(RoofCalc.CEavesPoint* _First, RoofCalc.CEavesPoint* _Last, RoofCalc.CEavesPoint* _Dest, std._General_ptr_iterator_tag __unnamed003)
	{
		if (_First != _Last)
		{
			// Both tail pointers run 32 bytes ahead of their element starts, so the negative
			// offsets below reach the earlier fields.
			byte* destTail = (byte*)_Dest + 32;
			byte* sourceTail = (byte*)_First + 32;
			do
			{
				*(int*)_Dest = *(int*)(sourceTail - 32);
				*(double*)(destTail - 24) = *(double*)(sourceTail - 24);
				*(double*)(destTail - 8) = *(double*)(sourceTail - 8);
				*(double*)destTail = *(double*)sourceTail;
				_Dest = (RoofCalc.CEavesPoint*)((byte*)_Dest + 40);
				destTail += 40;
				// The loop test subtracts 32 again to recover the source element start, so it
				// stops exactly at _Last; the range length must be a multiple of 40 bytes for the
				// test to match.
				sourceTail += 40;
			}
			while (sourceTail - 32 != (byte*)_Last);
		}
		return _Dest;
	}

	internal static unsafe void cxf(std.da* __unnamed000, RoofCalc.RoofMath.CPolygon* _Ptr)
	{
		wb(_Ptr);
	}

	/// <summary>
	/// Construct step of a CRoofConnectionPairs guard: ze builds a copy of value at the current end
	/// before the end advances by 20 bytes, so if ze throws the failed slot stays outside the
	/// destroy range.
	/// </summary>
	internal static unsafe void cxg(std.ir* guard, RoofCalc.CRoofConnectionPairs* value)
	{
		ze(*(RoofCalc.CRoofConnectionPairs**)unchecked((ulong)guard + (ulong)4), value);
		*(int*)unchecked((ulong)guard + (ulong)4) = *(int*)unchecked((ulong)guard + (ulong)4) + 20;
	}

	/// <summary>
	/// Appends one CPolyConnectionLine at the vector's last pointer by copying its two 4-byte words
	/// and advancing last by 8; nothing tests capacity, so the caller must know the end word lies
	/// beyond last.
	/// </summary>
	internal static unsafe void cxh(std.ff* vector, RoofCalc.CPolyConnectionLine* value)
	{
		RoofCalc.CPolyConnectionLine* last = *(RoofCalc.CPolyConnectionLine**)unchecked((ulong)vector + (ulong)4);
		*(int*)last = *(int*)value;
		*(int*)unchecked((ulong)last + (ulong)4) = *(int*)unchecked((ulong)value + (ulong)4);
		*(int*)unchecked((ulong)vector + (ulong)4) = *(int*)unchecked((ulong)vector + (ulong)4) + 8;
	}

	internal static unsafe RoofCalc.RoofMath.CPolygon** cxj(RoofCalc.RoofMath.CPolygon** _First, RoofCalc.RoofMath.CPolygon** _Last, RoofCalc.RoofMath.CPolygon** _Dest)
	{
		uint byteCount = (uint)((int)_Last - (int)_First);
		Module1.memmove(_Dest, _First, byteCount);
		return (RoofCalc.RoofMath.CPolygon**)((int)byteCount + (int)_Dest);
	}

	/// <summary>
	/// Same construct-then-advance step as cxg.
	/// </summary>
	internal static unsafe void cxl(std.ir* guard, RoofCalc.CRoofConnectionPairs* value)
	{
		ze(*(RoofCalc.CRoofConnectionPairs**)unchecked((ulong)guard + (ulong)4), value);
		*(int*)unchecked((ulong)guard + (ulong)4) = *(int*)unchecked((ulong)guard + (ulong)4) + 20;
	}

	/// <summary>
	/// Same arithmetic as cxc, with an iterator-category tag.
	/// </summary>
	internal static unsafe void cxo(RoofCalc.CEavesPoint** _Where, int _Off, std.random_access_iterator_tag __unnamed002)
	{
		*(int*)_Where = *(int*)_Where + _Off * 40;
	}

	internal static unsafe RoofCalc.CRoofConnectionPairs* cxp(RoofCalc.CRoofConnectionPairs* _Arg)
	{
		return _Arg;
	}

	internal static unsafe void cxq(std.id* __unnamed000, RoofCalc.CRoofConnectionPairs* _Ptr, RoofCalc.CRoofConnectionPairs* value)
	{
		ze(_Ptr, value);
	}

	internal static unsafe RoofCalc.CPolyConnectionLine* cxr(RoofCalc.CPolyConnectionLine* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// In-place copy of an 8-byte connection line as two int words.
	/// </summary>
	internal static unsafe void cxs(std.du* __unnamed000, RoofCalc.CPolyConnectionLine* _Ptr, RoofCalc.CPolyConnectionLine* value)
	{
		*(int*)_Ptr = *(int*)value;
		*(int*)unchecked((ulong)_Ptr + (ulong)4) = *(int*)unchecked((ulong)value + (ulong)4);
	}

	internal static unsafe RoofCalc.CEavesPoint* cxt(RoofCalc.CEavesPoint* _Arg)
	{
		return _Arg;
	}

	internal static unsafe RoofCalc.RoofMath.CXYZ* cxv(RoofCalc.RoofMath.CXYZ* _Arg)
	{
		return _Arg;
	}

	internal static unsafe RoofCalc.CRoofConnectionPairs* cxx(RoofCalc.CRoofConnectionPairs* _Arg)
	{
		return _Arg;
	}

	internal static unsafe void cxy(std.id* __unnamed000, RoofCalc.CRoofConnectionPairs* _Ptr, RoofCalc.CRoofConnectionPairs* value)
	{
		ze(_Ptr, value);
	}

	internal static unsafe RoofCalc.RoofMath.CXYZ* cxz(RoofCalc.RoofMath.CXYZ* _Arg)
	{
		return _Arg;
	}

	internal static unsafe RoofCalc.CEavesPoint* cyc(RoofCalc.CEavesPoint* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// Number of 32-byte points in the vector held at offset 504 of the section, minus one; e.g. 5
	/// points give 4 and an empty vector gives -1.
	/// </summary>
	internal static unsafe int cyg(RoofCalc.CRoofSectionCurve* section)
	{
		return (*(int*)unchecked((ulong)section + (ulong)504 + (ulong)4) - *(int*)unchecked((ulong)section + (ulong)504) >> 5) - 1;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool cyh(RoofCalc.CRoofSectionArc* section, RoofCalc.RoofMath.CXYZ* N, double* d)
	{
		return false;
	}

	/// <summary>
	/// Copies source into target through the std.gl vector assignment in con and returns target so
	/// assignments can chain.
	/// </summary>
	[SpecialName]
	internal static unsafe RoofCalc.RoofMath.CXYZVector* cik(RoofCalc.RoofMath.CXYZVector* target, RoofCalc.RoofMath.CXYZVector* source)
	{
		con((std.gl*)target, (std.gl*)source);
		return target;
	}

	/// <summary>
	/// Clones an arc section: reserves 616 bytes and runs the cyi constructor inside try, so the
	/// memory is freed with delete and the exception rethrown if construction fails; cyl then
	/// copies source's state in. The clone is returned as the base CRoofSection pointer.
	/// </summary>
	internal static unsafe RoofCalc.CRoofSection* cyo(RoofCalc.CRoofSectionArc* source)
	{
		RoofCalc.CRoofSectionArc* memory = (RoofCalc.CRoofSectionArc*)Module1.@new(616U);
		RoofCalc.CRoofSectionArc* copy;
		try
		{
			if (memory != null)
			{
				copy = cyi(memory);
			}
			else
			{
				copy = null;
			}
		}
		catch
		{
			Module1.delete((void*)memory, 616U);
			throw;
		}
		cyl(copy, source);
		return (RoofCalc.CRoofSection*)copy;
	}

	/// <summary>
	/// Half-chord of a circle of radius r at distance x from the centre, sqrt(r*r - x*x); a
	/// radicand below 1E-06, including a negative one when x exceeds r, yields 0 instead of NaN.
	/// Example: r = 5, x = 3 gives 4.
	/// </summary>
	internal static double cyp(double r, double x)
	{
		double radicand = r * r - x * x;
		if (radicand < 1E-06)
		{
			return 0.0;
		}
		return System.Math.Sqrt(radicand);
	}

	internal static double cyq(double r, double y)
	{
		double radicand = r * r - y * y;
		if (radicand < 1E-06)
		{
			return 0.0;
		}
		return System.Math.Sqrt(radicand);
	}

	/// <summary>
	/// Derives a circular arc from the section's height (offset 560) and the two widths at 552 and
	/// 544. Returns false without writing any output when the height is under 1E-06 or the value at
	/// 552 exceeds the one at 544.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool cyt(RoofCalc.CRoofSectionArc* section, double* dRadius, double* dAlpha, double* dBeta, RoofCalc.RoofMath.CXY* MP)
	{
		double height = *(double*)unchecked((ulong)section + (ulong)560);
		if (height < 1E-06)
		{
			return false;
		}
		double left = *(double*)unchecked((ulong)section + (ulong)552);
		double right = *(double*)unchecked((ulong)section + (ulong)544);
		double effectiveHeight = height;
		if (left > right)
		{
			return false;
		}
		// span is twice the sum of both widths, so halfSpan equals right + left.
		double span = (right + left) * 2.0;
		double halfSpan = span * 0.5;
		// A height above the half span is clamped to halfSpan - 0.0001, keeping the arc no taller
		// than a semicircle.
		if (height > halfSpan + 1E-06)
		{
			effectiveHeight = halfSpan - 0.0001;
		}
		// alpha is the central angle: for chord 2*halfSpan and rise h, tan(alpha/4) = h/halfSpan.
		// Example: left 1, right 3, height 2 give span 8, halfSpan 4 and alpha = 4*atan(0.5),
		// about 1.8546.
		double alpha = System.Math.Atan(effectiveHeight * 2.0 / span) * 4.0;
		*dAlpha = alpha;
		// In the example beta is pi/2 - 0.9273, about 0.6435.
		double beta = 1.5707963267948966 - alpha * 0.5;
		*dBeta = beta;
		// Radius is halfSpan / cos(beta): 4 / 0.8 = 5 in the example.
		double radius = halfSpan / System.Math.Cos(beta);
		*dRadius = radius;
		// The centre's second coordinate is the double at offset 24 minus cyp(radius, right), i.e.
		// minus 4 in the example; its first coordinate is right itself.
		double offset = Module1.cyp(radius, right);
		double centerY = *(double*)unchecked((ulong)section + (ulong)24) - offset;
		*(double*)unchecked((ulong)MP + (ulong)8) = right;
		*(double*)unchecked((ulong)MP + (ulong)16) = centerY;
		return true;
	}

	/// <summary>
	/// Writes the fixed direction (1, 0, 0) into vec's three doubles and reports true whatever the
	/// section holds.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool cyu(RoofCalc.CRoofSectionArc* section, RoofCalc.RoofMath.CXYZ* vec)
	{
		*(double*)unchecked((ulong)vec + (ulong)8) = 1.0;
		*(double*)unchecked((ulong)vec + (ulong)16) = 0.0;
		*(double*)unchecked((ulong)vec + (ulong)24) = 0.0;
		return true;
	}

	/// <summary>
	/// Stores dVal in the section's double at offset 64.
	/// </summary>
	internal static unsafe void cyy(RoofCalc.CRoofSectionArc* section, double dVal)
	{
		*(double*)unchecked((ulong)section + (ulong)64) = dVal;
	}

	internal static unsafe void cyz(std.iu* vector, RoofCalc.CRoofPlaneFormula* _Val)
	{
		Module1.cza(vector, _Val);
	}

	/// <summary>
	/// Appends to the 152-byte CRoofPlaneFormula vector: when last differs from end there is room,
	/// so cye copy-constructs value in place and last advances one element; otherwise dae receives
	/// last and value.
	/// </summary>
	internal static unsafe void cza(std.iu* vector, RoofCalc.CRoofPlaneFormula* value)
	{
		RoofCalc.CRoofPlaneFormula* last = (RoofCalc.CRoofPlaneFormula*)(*(int*)unchecked((ulong)vector + (ulong)4));
		int hasCapacity;
		if (*(int*)unchecked((ulong)vector + (ulong)8) == (int)last)
		{
			hasCapacity = 0;
		}
		else
		{
			hasCapacity = 1;
		}
		if (hasCapacity != 0)
		{
			Module1.cye(last, value);
			*(int*)unchecked((ulong)vector + (ulong)4) = *(int*)unchecked((ulong)vector + (ulong)4) + 152;
		}
		else
		{
			Module1.dae(vector, last, value);
		}
	}

	/// <summary>
	/// Same append without the room test; valid only when czl reports spare capacity.
	/// </summary>
	internal static unsafe void czb(std.iu* vector, RoofCalc.CRoofPlaneFormula* value)
	{
		RoofCalc.CRoofPlaneFormula* last = (RoofCalc.CRoofPlaneFormula*)(*(int*)unchecked((ulong)vector + (ulong)4));
		Module1.cye(last, value);
		*(int*)unchecked((ulong)vector + (ulong)4) = *(int*)unchecked((ulong)vector + (ulong)4) + 152;
	}

	internal static unsafe void czc(std.iu* vector)
	{
		Module1.czj(vector);
	}

	internal static unsafe std.iw* cze(std.iw* allocator, std.iw* _Al)
	{
		return allocator;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula** czf(std.ix* data)
	{
		return (RoofCalc.CRoofPlaneFormula**)unchecked((ulong)data + (ulong)4);
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula** dvp(std.ix* data)
	{
		return (RoofCalc.CRoofPlaneFormula**)unchecked((ulong)data + (ulong)4);
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula** czg(std.ix* data)
	{
		return (RoofCalc.CRoofPlaneFormula**)data;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula** dvq(std.ix* data)
	{
		return (RoofCalc.CRoofPlaneFormula**)data;
	}

	internal static unsafe std.iw* czh(std.ix* data)
	{
		return (std.iw*)data;
	}

	internal static unsafe std.iw* dvr(std.ix* data)
	{
		return (std.iw*)data;
	}

	internal static unsafe void czi(std.iu* vector, RoofCalc.CRoofPlaneFormula* first, RoofCalc.CRoofPlaneFormula* last)
	{
	}

	/// <summary>
	/// Sets up an empty vector with room for _Newcapacity elements; the three words are zeroed
	/// first, so a zero request returns false with a valid empty vector. Counts above 28256363, the
	/// largest whose 152-byte size fits in 32 bits (28256363 * 152 = 4294967176), go to czt before
	/// allocation.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool czk(std.iu* vector, uint _Newcapacity)
	{
		*(int*)vector = 0;
		*(int*)unchecked((ulong)vector + (ulong)4) = 0;
		*(int*)unchecked((ulong)vector + (ulong)8) = 0;
		if (_Newcapacity == 0U)
		{
			return false;
		}
		if (28256363U < _Newcapacity)
		{
			Module1.czt();
		}
		// On success first and last both point at the new buffer (size 0) and end lies
		// _Newcapacity * 152 bytes later.
		RoofCalc.CRoofPlaneFormula* buffer = Module1.czx((std.iw*)vector, _Newcapacity);
		*(int*)vector = (int)buffer;
		*(int*)unchecked((ulong)vector + (ulong)4) = (int)buffer;
		*(int*)unchecked((ulong)vector + (ulong)8) = (int)(_Newcapacity * 152U) + (int)buffer;
		return true;
	}

	/// <summary>
	/// True while the end word differs from last, i.e. at least one unconstructed slot remains.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool czl(std.iu* vector)
	{
		int hasCapacity;
		if (*(int*)unchecked((ulong)vector + (ulong)8) == *(int*)unchecked((ulong)vector + (ulong)4))
		{
			hasCapacity = 0;
		}
		else
		{
			hasCapacity = 1;
		}
		return hasCapacity != 0;
	}

	internal static unsafe uint czm(std.iu* vector)
	{
		return (uint)((*(int*)unchecked((ulong)vector + (ulong)4) - *(int*)vector) / 152);
	}

	internal static unsafe std.ih* czn(std.ih* allocator, std.ih* _Al)
	{
		return allocator;
	}

	/// <summary>
	/// CXYZ form of czk: 134217727 is the largest count whose 32-byte size fits in 32 bits, larger
	/// requests go to ctr, and end is set 32 bytes per element past the buffer.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool czo(std.gl* vector, uint _Newcapacity)
	{
		*(int*)vector = 0;
		*(int*)unchecked((ulong)vector + (ulong)4) = 0;
		*(int*)unchecked((ulong)vector + (ulong)8) = 0;
		if (_Newcapacity == 0U)
		{
			return false;
		}
		if (134217727U < _Newcapacity)
		{
			Module1.ctr();
		}
		RoofCalc.RoofMath.CXYZ* buffer = Module1.ctx((std.ih*)vector, _Newcapacity);
		*(int*)vector = (int)buffer;
		*(int*)unchecked((ulong)vector + (ulong)4) = (int)buffer;
		*(int*)unchecked((ulong)vector + (ulong)8) = (int)(_Newcapacity * 32U) + (int)buffer;
		return true;
	}

	internal static unsafe std.iw* czp(std.iy* data)
	{
		return (std.iw*)data;
	}

	internal static unsafe std.iw* dvs(std.iy* data)
	{
		return (std.iw*)data;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula** czq(std.ix* data)
	{
		return (RoofCalc.CRoofPlaneFormula**)unchecked((ulong)data + (ulong)8);
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula** dvt(std.ix* data)
	{
		return (RoofCalc.CRoofPlaneFormula**)unchecked((ulong)data + (ulong)8);
	}

	internal static unsafe std.iz* czr(std.ix* data)
	{
		return (std.iz*)data;
	}

	internal static unsafe std.iz* dvu(std.ix* data)
	{
		return (std.iz*)data;
	}

	internal static unsafe void czs(std.ix* data)
	{
	}

	/// <summary>
	/// Destroys [_First, _Last) through daj, passing the vector itself as its allocator.
	/// </summary>
	internal static unsafe void czu(std.iu* vector, RoofCalc.CRoofPlaneFormula* _First, RoofCalc.CRoofPlaneFormula* _Last)
	{
		Module1.daj(_First, _Last, (std.iw*)vector);
	}

	/// <summary>
	/// Capacity in elements, (end - first) / 152; czm uses last instead of end to give the size.
	/// </summary>
	internal static unsafe uint czv(std.iu* vector)
	{
		return (uint)((*(int*)unchecked((ulong)vector + (ulong)8) - *(int*)vector) / 152);
	}

	internal static unsafe uint czw(std.iu* vector)
	{
		return 28256363U;
	}

	/// <summary>
	/// Allocates raw storage for _Count elements without constructing them. A count over the limit
	/// makes byteCount uint.MaxValue instead of letting count * 152 wrap to a small value; 4096
	/// bytes or more go through aez, smaller non-zero sizes through new, and zero yields null.
	/// Example: 30 elements are 4560 bytes (aez), 10 are 1520 (new).
	/// </summary>
	internal static unsafe RoofCalc.CRoofPlaneFormula* czx(std.iw* allocator, uint _Count)
	{
		uint byteCount = _Count * 152U;
		if (28256363U < _Count)
		{
			byteCount = uint.MaxValue;
		}
		void* result;
		if (byteCount >= 4096U)
		{
			result = Module1.aez(byteCount);
		}
		else if (byteCount != 0U)
		{
			result = Module1.@new(byteCount);
		}
		else
		{
			result = null;
		}
		return (RoofCalc.CRoofPlaneFormula*)result;
	}

	internal static unsafe std.iz* czz(std.iy* data)
	{
		return (std.iz*)data;
	}

	internal static unsafe std.iz* dvv(std.iy* data)
	{
		return (std.iz*)data;
	}

	internal static unsafe uint daa(std.iw* allocator)
	{
		return 28256363U;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula* dab(RoofCalc.CRoofPlaneFormula* _Arg)
	{
		return _Arg;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula* dac(RoofCalc.CRoofPlaneFormula* _Ptr)
	{
		return _Ptr;
	}

	internal static unsafe void dad(std.iw* __unnamed000, RoofCalc.CRoofPlaneFormula* _Ptr, RoofCalc.CRoofPlaneFormula* value)
	{
		Module1.cye(_Ptr, value);
	}

	/// <summary>
	/// Zeroes the three pointer words, giving an empty vector with no buffer; the allocator
	/// argument is not stored.
	/// </summary>
	internal static unsafe std.ix* daf(std.ix* data, std.iw* _Al)
	{
		*(int*)data = 0;
		*(int*)unchecked((ulong)data + (ulong)4) = 0;
		*(int*)unchecked((ulong)data + (ulong)8) = 0;
		return data;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula* dag(std.iu* vector, RoofCalc.CRoofPlaneFormula* _First, RoofCalc.CRoofPlaneFormula* _Last, RoofCalc.CRoofPlaneFormula* _Dest)
	{
		return Module1.das(_First, _Last, _Dest, (std.iw*)vector);
	}

	internal static unsafe std.go* dah(std.go* data, std.ih* _Al)
	{
		*(int*)data = 0;
		*(int*)unchecked((ulong)data + (ulong)4) = 0;
		*(int*)unchecked((ulong)data + (ulong)8) = 0;
		return data;
	}

	internal static unsafe RoofCalc.RoofMath.CXYZ* dai(std.gl* vector, RoofCalc.RoofMath.CXYZ* _First, RoofCalc.RoofMath.CXYZ* _Last, RoofCalc.RoofMath.CXYZ* _Dest)
	{
		return Module1.cva(_First, _Last, _Dest, (std.ih*)vector);
	}

	/// <summary>
	/// Byte size of _Count elements with the same saturation as czx: 10 gives 1520, any count over
	/// 28256363 gives uint.MaxValue.
	/// </summary>
	internal static uint dak(uint _Count)
	{
		uint byteCount = _Count * 152U;
		uint result;
		if (28256363U >= _Count)
		{
			result = byteCount;
		}
		else
		{
			result = uint.MaxValue;
		}
		byteCount = result;
		return byteCount;
	}

	/// <summary>
	/// Growth rule: current capacity plus half of it, but at least _Newsize; when adding half would
	/// pass the 28256363 limit, _Newsize is returned as given. Example: capacity 10 gives 15 for a
	/// request of 11 and 20 for a request of 20; capacity 0 yields _Newsize.
	/// </summary>
	internal static unsafe uint dam(std.iu* vector, uint _Newsize)
	{
		uint capacity = (uint)((*(int*)unchecked((ulong)vector + (ulong)8) - *(int*)vector) / 152);
		uint result;
		uint half = capacity >> 1;
		if (capacity > 28256363U - half)
		{
			return _Newsize;
		}
		uint grown = half + capacity;
		if (grown < _Newsize)
		{
			result = _Newsize;
		}
		else
		{
			result = grown;
		}
		return result;
	}

	internal static unsafe void dan(std.iu* vector, RoofCalc.CRoofPlaneFormula* _First, RoofCalc.CRoofPlaneFormula* _Last, RoofCalc.CRoofPlaneFormula* _Dest)
	{
		Module1.das(_First, _Last, _Dest, (std.iw*)vector);
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula* dao(std.iu* vector, RoofCalc.CRoofPlaneFormula* _First, RoofCalc.CRoofPlaneFormula* _Last, RoofCalc.CRoofPlaneFormula* _Dest)
	{
		return Module1.dax(_First, _Last, _Dest, (std.iw*)vector);
	}

	internal static unsafe void dap(std.iu* vector, RoofCalc.CRoofPlaneFormula* _First, RoofCalc.CRoofPlaneFormula* _Last, RoofCalc.CRoofPlaneFormula* _Dest, std.ac __unnamed003)
	{
		Module1.das(_First, _Last, _Dest, (std.iw*)vector);
	}

	internal static unsafe std.iw* daq(std.iw* _Arg)
	{
		return _Arg;
	}

	internal static unsafe std.iy* dar(std.iy* data, std._One_then_variadic_args_t __unnamed000, std.iw* _Val1)
	{
		*(int*)data = 0;
		*(int*)unchecked((ulong)data + (ulong)4) = 0;
		*(int*)unchecked((ulong)data + (ulong)8) = 0;
		return data;
	}

	/// <summary>
	/// Element distance between two iterator cells at the 152-byte stride.
	/// </summary>
	internal static unsafe int dat(RoofCalc.CRoofPlaneFormula** _First, RoofCalc.CRoofPlaneFormula** _Last)
	{
		return (*(int*)_Last - *(int*)_First) / 152;
	}

	internal static unsafe std.ih* dau(std.ih* _Arg)
	{
		return _Arg;
	}

	internal static unsafe std.gs* dav(std.gs* data, std._One_then_variadic_args_t __unnamed000, std.ih* _Val1)
	{
		*(int*)data = 0;
		*(int*)unchecked((ulong)data + (ulong)4) = 0;
		*(int*)unchecked((ulong)data + (ulong)8) = 0;
		return data;
	}

	internal static unsafe std.iz* day(std.iz* data)
	{
		*(int*)data = 0;
		*(int*)unchecked((ulong)data + (ulong)4) = 0;
		*(int*)unchecked((ulong)data + (ulong)8) = 0;
		return data;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula* daz(RoofCalc.CRoofPlaneFormula* _Ptr)
	{
		return _Ptr;
	}

	internal static unsafe int dba(RoofCalc.CRoofPlaneFormula** _First, RoofCalc.CRoofPlaneFormula** _Last, std.random_access_iterator_tag __unnamed002)
	{
		return (*(int*)_Last - *(int*)_First) / 152;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula* dbb(RoofCalc.CRoofPlaneFormula* _Src, int __unnamed001)
	{
		return _Src;
	}

	internal static unsafe void dbe(RoofCalc.CRoofPlaneFormula** _It, RoofCalc.CRoofPlaneFormula* _UIt)
	{
		*(int*)_It = (int)_UIt;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula* dbj(std.ja* guard)
	{
		RoofCalc.CRoofPlaneFormula* last = (RoofCalc.CRoofPlaneFormula*)(*(int*)unchecked((ulong)guard + (ulong)4));
		*(int*)guard = (int)last;
		return last;
	}

	/// <summary>
	/// Destroys the guard's built range [start, current end) through daj with the stored allocator.
	/// </summary>
	internal static unsafe void dbk(std.ja* guard)
	{
		Module1.daj((RoofCalc.CRoofPlaneFormula*)(*(int*)guard), (RoofCalc.CRoofPlaneFormula*)(*(int*)unchecked((ulong)guard + (ulong)4)), (std.iw*)(*(int*)unchecked((ulong)guard + (ulong)8)));
	}

	/// <summary>
	/// Guard layout expected by dbn, dbo, dbj and dbk: start and current end at _Dest, allocator in
	/// the third word.
	/// </summary>
	internal static unsafe std.ja* dbl(std.ja* guard, RoofCalc.CRoofPlaneFormula* _Dest, std.iw* _Al_)
	{
		*(int*)guard = (int)_Dest;
		*(int*)unchecked((ulong)guard + (ulong)4) = (int)_Dest;
		*(int*)unchecked((ulong)guard + (ulong)8) = (int)_Al_;
		return guard;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula* dbm(RoofCalc.CRoofPlaneFormula* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// Builds the copy with cye before advancing 152 bytes, so a throwing copy leaves the slot out
	/// of the range dbk destroys.
	/// </summary>
	internal static unsafe void dbn(std.ja* guard, RoofCalc.CRoofPlaneFormula* value)
	{
		Module1.cye(*(RoofCalc.CRoofPlaneFormula**)unchecked((ulong)guard + (ulong)4), value);
		*(int*)unchecked((ulong)guard + (ulong)4) = *(int*)unchecked((ulong)guard + (ulong)4) + 152;
	}

	internal static unsafe void dbo(std.ja* guard, RoofCalc.CRoofPlaneFormula* value)
	{
		Module1.cye(*(RoofCalc.CRoofPlaneFormula**)unchecked((ulong)guard + (ulong)4), value);
		*(int*)unchecked((ulong)guard + (ulong)4) = *(int*)unchecked((ulong)guard + (ulong)4) + 152;
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula* dbp(RoofCalc.CRoofPlaneFormula* _Arg)
	{
		return _Arg;
	}

	internal static unsafe void dbq(std.iw* __unnamed000, RoofCalc.CRoofPlaneFormula* _Ptr, RoofCalc.CRoofPlaneFormula* value)
	{
		Module1.cye(_Ptr, value);
	}

	internal static unsafe RoofCalc.CRoofPlaneFormula* dbr(RoofCalc.CRoofPlaneFormula* _Arg)
	{
		return _Arg;
	}

	internal static unsafe void dbs(std.iw* __unnamed000, RoofCalc.CRoofPlaneFormula* _Ptr, RoofCalc.CRoofPlaneFormula* value)
	{
		Module1.cye(_Ptr, value);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool dbt(RoofCalc.CRoofSectionBat* section, RoofCalc.RoofMath.CXYZ* N, double* d)
	{
		return false;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool dbu(RoofCalc.CRoofSectionBat* section)
	{
		return true;
	}

	internal static unsafe RoofCalc.CRoofSection* dbz(RoofCalc.CRoofSectionBat* source)
	{
		RoofCalc.CRoofSectionBat* memory = (RoofCalc.CRoofSectionBat*)Module1.@new(656U);
		RoofCalc.CRoofSectionBat* copy;
		try
		{
			if (memory != null)
			{
				copy = dbv(memory);
			}
			else
			{
				copy = null;
			}
		}
		catch
		{
			Module1.delete((void*)memory, 656U);
			throw;
		}
		dby(copy, source);
		return (RoofCalc.CRoofSection*)copy;
	}

	/// <summary>
	/// When dcb accepts the section, copies the doubles at offsets 624, 632 and 640 into vec's
	/// offsets 8, 16 and 24; otherwise vec is untouched and false is returned.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool dca(RoofCalc.CRoofSectionBat* section, RoofCalc.RoofMath.CXYZ* vec)
	{
		if (dcb(section))
		{
			*(double*)unchecked((ulong)vec + (ulong)8) = *(double*)unchecked((ulong)section + (ulong)616 + (ulong)8);
			*(double*)unchecked((ulong)vec + (ulong)16) = *(double*)unchecked((ulong)section + (ulong)616 + (ulong)16);
			*(double*)unchecked((ulong)vec + (ulong)24) = *(double*)unchecked((ulong)section + (ulong)616 + (ulong)24);
			return true;
		}
		return false;
	}

	/// <summary>
	/// Offsets the section by a distance taken along its angle: the degrees at offset 568 become
	/// radians, and a cosine under 1E-06 in size (near 90 degrees) returns false with nothing
	/// changed. Otherwise dDistance / cos is subtracted from the value at 552 and stored at 584;
	/// e.g. 60 degrees and distance 2 give 4.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool dcc(RoofCalc.CRoofSectionBat* section, double dDistance)
	{
		double cosine = System.Math.Cos(*(double*)unchecked((ulong)section + (ulong)568) * 3.141592653589793 / 180.0);
		if (System.Math.Abs(cosine) < 1E-06)
		{
			return false;
		}
		double offset = dDistance / cosine;
		*(double*)unchecked((ulong)section + (ulong)552) = *(double*)unchecked((ulong)section + (ulong)552) - offset;
		*(double*)unchecked((ulong)section + (ulong)584) = offset;
		int count = *(int*)unchecked((ulong)section + (ulong)536);
		// A count above 1 at offset 536 puts its negation in the double at 528, e.g. 3 gives -3.0;
		// a count of 0 or 1 leaves that field as it was.
		if (count > 1)
		{
			*(double*)unchecked((ulong)section + (ulong)528) = (double)count * -1.0;
		}
		return true;
	}

	/// <summary>
	/// Address of element _Pos, first + _Pos * 152; _Pos is not compared with the size, so callers
	/// must keep it below czm.
	/// </summary>
	internal static unsafe RoofCalc.CRoofPlaneFormula* dcq(std.iu* vector, uint _Pos)
	{
		return (RoofCalc.CRoofPlaneFormula*)((int)(_Pos * 152U) + *(int*)vector);
	}

	/// <summary>
	/// Iterators compare by the address they hold; dcy gives the opposite answer.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool dcr(std.jd* iterator, std.jd* _Right)
	{
		return *(int*)iterator != *(int*)_Right;
	}

	internal static unsafe RoofCalc.RoofMath.CXYZ* dcu(std.je* iterator)
	{
		return (RoofCalc.RoofMath.CXYZ*)(*(int*)iterator);
	}

	internal static unsafe RoofCalc.RoofMath.CXYZ* dcv(RoofCalc.RoofMath.CXYZ* _Ptr)
	{
		return _Ptr;
	}

	/// <summary>
	/// End iterator from the last word (offset 4); dcx takes the first word (offset 0).
	/// </summary>
	internal static unsafe std.je* dcw(std.gl* vector, std.je* result)
	{
		*(int*)result = *(int*)unchecked((ulong)vector + (ulong)4);
		return result;
	}

	internal static unsafe std.je* dcx(std.gl* vector, std.je* result)
	{
		*(int*)result = *(int*)vector;
		return result;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool dcy(std.jd* iterator, std.jd* _Right)
	{
		return *(int*)iterator == *(int*)_Right;
	}

	internal static unsafe RoofCalc.RoofMath.CXYZ* dcz(std.jd* iterator)
	{
		return (RoofCalc.RoofMath.CXYZ*)(*(int*)iterator);
	}

	/// <summary>
	/// Advances a CXYZ iterator by _Off 32-byte elements; dct is the single-step form.
	/// </summary>
	internal static unsafe std.je* dda(std.je* iterator, int _Off)
	{
		*(int*)iterator = *(int*)iterator + _Off * 32;
		return iterator;
	}

	internal static unsafe std.je* dct(std.je* iterator)
	{
		*(int*)iterator = *(int*)iterator + 32;
		return iterator;
	}

	internal static unsafe std.je* ddb(std.je* iterator, RoofCalc.RoofMath.CXYZ* _Parg, std._Container_base0* _Pvector)
	{
		*(int*)iterator = (int)_Parg;
		return iterator;
	}

	internal static unsafe void ddc(std.jd* iterator, std.jd* _Right)
	{
	}
}
