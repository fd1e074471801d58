internal partial class Module1
{
	internal unsafe static RoofCalc.RoofMath.CPolygon* amv(std.cp* _This)
	{
		return *(RoofCalc.RoofMath.CPolygon**)_This;
	}

	internal unsafe static std.cp* xa(std.cp* de)
	{
		*(int*)de = 0;
		return de;
	}

	/// <summary>
	/// Bounds-checked element access on a vector of 20-byte polygons: the size is (second word −
	/// first word) / 20. For example, first = 1000 and second = 1060 give 3 elements, so _Pos 3
	/// calls aok.
	/// </summary>
	internal unsafe static RoofCalc.RoofMath.CPolygon* amw(std.cn* _This, uint _Pos)
	{
		int num = *(int*)_This;
		if ((long)(uint)((*(int*)((nint)(void*)_This + 4) - num) / 20) <= (long)_Pos)
		{
			aok();
		}
		// The address is still computed and returned after aok, so a caller cannot rely on this
		// line being skipped for a bad index.
		return (RoofCalc.RoofMath.CPolygon*)((int)(_Pos * 20) + num);
	}

	/// <summary>
	/// Same address arithmetic as amw but with no range check. _Pos must already be known to be
	/// below the element count.
	/// </summary>
	internal unsafe static RoofCalc.RoofMath.CPolygon* amx(std.cn* _This, uint _Pos)
	{
		return (RoofCalc.RoofMath.CPolygon*)((int)(_Pos * 20) + *(int*)_This);
	}

	/// <summary>
	/// Clears the polygon vector by handing the used range [first, last) to adn, with the vector
	/// itself as the allocator argument. It then sets last = first, so the size drops to zero while
	/// the capacity word at +8 is kept.
	/// </summary>
	internal unsafe static void amy(std.cn* _This)
	{
		adn(*(RoofCalc.RoofMath.CPolygon**)_This, *(RoofCalc.RoofMath.CPolygon**)((nint)(void*)_This + 4), (std.da*)_This);
		*(int*)((nint)(void*)_This + 4) = *(int*)_This;
	}

	internal unsafe static void amz(std.cn* _This, RoofCalc.RoofMath.CPolygon* _Val)
	{
		ana(_This, _Val);
	}

	internal unsafe static RoofCalc.CEavesPoint* agh(RoofCalc.CEavesPoint* _Ptr)
	{
		return _Ptr;
	}

	internal unsafe static RoofCalc.CRoofEdge* agj(RoofCalc.CRoofEdge* _Ptr)
	{
		return _Ptr;
	}

	/// <summary>
	/// The allocator argument is ignored. The only step is xn on the point list that sits 8 bytes
	/// into the polygon, the same release agr performs before any free.
	/// </summary>
	internal unsafe static void agl(std.da* _Al, RoofCalc.RoofMath.CPolygon* _Ptr)
	{
		xn((std.cr*)((nint)(void*)_Ptr + 8));
	}

	/// <summary>
	/// Element count for int iterators: the byte distance shifted right by 2, so 12 bytes give 3
	/// elements.
	/// </summary>
	internal unsafe static int agm(int** _First, int** _Last, std.random_access_iterator_tag _Tag)
	{
		return (int)((nint)(void*)*_Last - (nint)(void*)*_First) >> 2;
	}

	internal unsafe static int* agn(int* _Src, int _Unused)
	{
		return _Src;
	}

	internal unsafe static void ago(int** _It, int* _UIt)
	{
		*_It = _UIt;
	}

	/// <summary>
	/// Byte size for _Count 8-byte elements. 536870911 is the largest count whose size (4294967288)
	/// still fits in a uint, so larger counts saturate to uint.MaxValue instead of wrapping.
	/// </summary>
	internal static uint agp(uint _Count)
	{
		return _Count <= 536870911u ? _Count << 3 : uint.MaxValue;
	}

	/// <summary>
	/// Releases the polygon's point list. The memory itself is freed only when bit 0 of flags is set.
	/// </summary>
	internal unsafe static void* agr(RoofCalc.RoofMath.CPolygon* P, uint flags)
	{
		xn((std.cr*)((nint)(void*)P + 8));
		if ((flags & 1) != 0)
		{
			// 20 is the byte size of one polygon, matching the stride used by the polygon vectors
			// in this class.
			delete(P, 20);
		}
		// P is returned even after it was freed, so callers that pass bit 0 must not dereference
		// the result.
		return P;
	}

	/// <summary>
	/// Sets the guard's start word to its current word and returns that address. After this, agt
	/// sees an empty range and destroys nothing, which is how a fully built range is kept.
	/// </summary>
	internal unsafe static RoofCalc.RoofMath.CPolygon* ags(std.fe* _This)
	{
		return (RoofCalc.RoofMath.CPolygon*)(*(int*)_This = *(int*)((nint)(void*)_This + 4));
	}

	/// <summary>
	/// Destroys the elements built so far, the range [start, current), using the allocator pointer
	/// stored at +8.
	/// </summary>
	internal unsafe static void agt(std.fe* _This)
	{
		adn(*(RoofCalc.RoofMath.CPolygon**)_This, *(RoofCalc.RoofMath.CPolygon**)((nint)(void*)_This + 4), *(std.da**)((nint)(void*)_This + 8));
	}

	/// <summary>
	/// Starts a construction guard with start and current both at _Dest, so the range is empty
	/// until elements are appended.
	/// </summary>
	internal unsafe static std.fe* agu(std.fe* de, RoofCalc.RoofMath.CPolygon* _Dest, std.da* _Al_)
	{
		*(RoofCalc.RoofMath.CPolygon**)de = _Dest;
		*(RoofCalc.RoofMath.CPolygon**)((nint)(void*)de + 4) = _Dest;
		*(std.da**)((nint)(void*)de + 8) = _Al_;
		return de;
	}

	/// <summary>
	/// Count of 8-byte connection lines between two pointers (byte distance &gt;&gt; 3).
	/// </summary>
	internal unsafe static int agv(RoofCalc.CPolyConnectionLine* _First, RoofCalc.CPolyConnectionLine* _Last, std.random_access_iterator_tag _Tag)
	{
		return (int)((long)_Last - (long)_First) >> 3;
	}

	internal unsafe static int agx(RoofCalc.CPolyConnectionLine** _First, RoofCalc.CPolyConnectionLine** _Last)
	{
		return (int)((nint)(void*)*_Last - (nint)(void*)*_First) >> 3;
	}

	/// <summary>
	/// Moves the iterator by _Off elements; the shift by 3 multiplies by the 8-byte element size.
	/// </summary>
	internal unsafe static void agy(RoofCalc.CPolyConnectionLine** _Where, int _Off)
	{
		*_Where = (RoofCalc.CPolyConnectionLine*)((nint)(void*)*_Where + (_Off << 3));
	}

	/// <summary>
	/// Forward element-by-element copy of 8-byte connection lines, done as two int moves each. It
	/// returns the position just past the last written element. An empty range returns _Dest
	/// unchanged.
	/// </summary>
	internal unsafe static RoofCalc.CPolyConnectionLine* aha(RoofCalc.CPolyConnectionLine* _First, RoofCalc.CPolyConnectionLine* _Last, RoofCalc.CPolyConnectionLine* _Dest, std._General_ptr_iterator_tag _Tag)
	{
		if (_First != _Last)
		{
			do
			{
				*(int*)_Dest = *(int*)_First;
				*(int*)((nint)(void*)_Dest + 4) = *(int*)((nint)(void*)_First + 4);
				_Dest = (RoofCalc.CPolyConnectionLine*)((nint)(void*)_Dest + 8);
				_First = (RoofCalc.CPolyConnectionLine*)((nint)(void*)_First + 8);
			}
			while (_First != _Last);
		}
		return _Dest;
	}

	/// <summary>
	/// Count of polygons in a range, using the 20-byte stride; this needs a division because 20 is
	/// not a power of two.
	/// </summary>
	internal unsafe static int ahb(RoofCalc.RoofMath.CPolygon* _First, RoofCalc.RoofMath.CPolygon* _Last, std.random_access_iterator_tag _Tag)
	{
		return (int)((long)_Last - (long)_First) / 20;
	}

	internal unsafe static void ahc(RoofCalc.RoofMath.CPolygon** _Where, int _Off)
	{
		*_Where = (RoofCalc.RoofMath.CPolygon*)((nint)(void*)*_Where + _Off * 20);
	}

	/// <summary>
	/// Copies polygons one by one through ajt, so each destination gets ajt's handling of its point
	/// list rather than a raw byte copy. The return value is one past the last destination.
	/// </summary>
	internal unsafe static RoofCalc.RoofMath.CPolygon* ahd(RoofCalc.RoofMath.CPolygon* _First, RoofCalc.RoofMath.CPolygon* _Last, RoofCalc.RoofMath.CPolygon* _Dest, std._General_ptr_iterator_tag _Tag)
	{
		if (_First != _Last)
		{
			do
			{
				ajt(_Dest, _First);
				_Dest = (RoofCalc.RoofMath.CPolygon*)((nint)(void*)_Dest + 20);
				_First = (RoofCalc.RoofMath.CPolygon*)((nint)(void*)_First + 20);
			}
			while (_First != _Last);
		}
		return _Dest;
	}

	internal unsafe static int ahf(int* _First, int* _Last, std.random_access_iterator_tag _Tag)
	{
		return (int)((long)_Last - (long)_First) >> 2;
	}

	/// <summary>
	/// Relocates ints with one memmove of the whole byte span, so overlapping source and
	/// destination ranges are handled. The allocator is unused. For 3 ints, 12 bytes move and _Dest
	/// + 12 is returned.
	/// </summary>
	internal unsafe static int* ahg(int* _First, int* _Last, int* _Dest, std.ec* _Al)
	{
		uint num = (uint)(int)((long)_Last - (long)_First);
		memmove(_Dest, _First, num);
		return (int*)((int)num + (nint)_Dest);
	}

	internal unsafe static void ahh(int** _Where, int _Off)
	{
		*_Where = (int*)((nint)(void*)*_Where + (_Off << 2));
	}

	/// <summary>
	/// Only returns the tag slot r; the iterators are not read.
	/// </summary>
	internal unsafe static std._Really_trivial_ptr_iterator_tag* ahi(std._Really_trivial_ptr_iterator_tag* r, int** _First, int** _Last)
	{
		return r;
	}

	/// <summary>
	/// Same memmove relocation as ahg, chosen here by the trivially copyable tag.
	/// </summary>
	internal unsafe static int* ahj(int* _First, int* _Last, int* _Dest, std._Trivially_copyable_ptr_iterator_tag _Tag)
	{
		uint num = (uint)(int)((long)_Last - (long)_First);
		memmove(_Dest, _First, num);
		return (int*)((int)num + (nint)_Dest);
	}

	internal unsafe static int* ahk(int* _First, int* _Last, int* _Dest)
	{
		uint num = (uint)(int)((long)_Last - (long)_First);
		memmove(_Dest, _First, num);
		return (int*)((int)num + (nint)_Dest);
	}

	internal unsafe static int ahl(RoofCalc.CPolyConnectionLine** _First, RoofCalc.CPolyConnectionLine** _Last, std.random_access_iterator_tag _Tag)
	{
		return (int)((nint)(void*)*_Last - (nint)(void*)*_First) >> 3;
	}

	internal unsafe static RoofCalc.CPolyConnectionLine* ahm(RoofCalc.CPolyConnectionLine* _Src, int _Unused)
	{
		return _Src;
	}

	internal unsafe static void aho(RoofCalc.CPolyConnectionLine** _It, RoofCalc.CPolyConnectionLine* _UIt)
	{
		*_It = _UIt;
	}

	internal unsafe static void ahp(RoofCalc.CPolyConnectionLine** _Where, int _Off, std.random_access_iterator_tag _Tag)
	{
		*_Where = (RoofCalc.CPolyConnectionLine*)((nint)(void*)*_Where + (_Off << 3));
	}

	internal unsafe static void ahq(RoofCalc.RoofMath.CPolygon** _Where, int _Off, std.random_access_iterator_tag _Tag)
	{
		*_Where = (RoofCalc.RoofMath.CPolygon*)((nint)(void*)*_Where + _Off * 20);
	}

	internal unsafe static RoofCalc.RoofMath.CPolygon* ahr(RoofCalc.RoofMath.CPolygon* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// Same byte-wise memmove relocation; the allocator, tag and kind arguments do not affect the
	/// result.
	/// </summary>
	internal unsafe static int* aht(int* _First, int* _Last, int* _Dest, std.ec* _Al, std._Really_trivial_ptr_iterator_tag _Tag, std.cl _Kind)
	{
		uint num = (uint)(int)((long)_Last - (long)_First);
		memmove(_Dest, _First, num);
		return (int*)((int)num + (nint)_Dest);
	}

	internal unsafe static void ahu(int** _Where, int _Off, std.random_access_iterator_tag _Tag)
	{
		*_Where = (int*)((nint)(void*)*_Where + (_Off << 2));
	}

	/// <summary>
	/// Commits the connection-line guard the same way ags does for polygons: start becomes current.
	/// </summary>
	internal unsafe static RoofCalc.CPolyConnectionLine* ahv(std.ff* _This)
	{
		return (RoofCalc.CPolyConnectionLine*)(*(int*)_This = *(int*)((nint)(void*)_This + 4));
	}

	/// <summary>
	/// Intentionally empty: 8-byte connection lines need no per-element teardown, so a pending
	/// range is simply abandoned.
	/// </summary>
	internal unsafe static void ahw(std.ff* _This)
	{
	}

	internal unsafe static std.ff* ahx(std.ff* de, RoofCalc.CPolyConnectionLine* _Dest, std.du* _Al_)
	{
		*(RoofCalc.CPolyConnectionLine**)de = _Dest;
		*(RoofCalc.CPolyConnectionLine**)((nint)(void*)de + 4) = _Dest;
		*(std.du**)((nint)(void*)de + 8) = _Al_;
		return de;
	}

	/// <summary>
	/// Appends _Val at the guard's current position and advances current by 8 bytes. The caller
	/// must have reserved space, because no capacity is checked here.
	/// </summary>
	internal unsafe static void ahy(std.ff* _This, RoofCalc.CPolyConnectionLine* _Val)
	{
		RoofCalc.CPolyConnectionLine* ptr = *(RoofCalc.CPolyConnectionLine**)((nint)(void*)_This + 4);
		*(int*)ptr = *(int*)_Val;
		*(int*)((nint)(void*)ptr + 4) = *(int*)((nint)(void*)_Val + 4);
		*(int*)((nint)(void*)_This + 4) += 8;
	}

	internal unsafe static RoofCalc.CPolyConnectionLine* ahz(RoofCalc.CPolyConnectionLine* _Ptr)
	{
		return _Ptr;
	}

	internal unsafe static RoofCalc.CPolyConnectionLine* aia(RoofCalc.CPolyConnectionLine* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// Copy-constructs one connection line at _Ptr from _Val; the allocator is not used.
	/// </summary>
	internal unsafe static void aib(std.du* _Al, RoofCalc.CPolyConnectionLine* _Ptr, RoofCalc.CPolyConnectionLine* _Val)
	{
		*(int*)_Ptr = *(int*)_Val;
		*(int*)((nint)(void*)_Ptr + 4) = *(int*)((nint)(void*)_Val + 4);
	}

	/// <summary>
	/// Zeroes the three pointer words (12 bytes) of an empty vector.
	/// </summary>
	internal unsafe static RoofCalc.RoofMath.CXYVector* aic(RoofCalc.RoofMath.CXYVector* de)
	{
		*(long*)de = 0L;
		*(int*)((nint)(void*)de + 8) = 0;
		return de;
	}

	internal unsafe static void aid(RoofCalc.RoofMath.CXYVector* _This)
	{
		aii((std.ba*)_This);
	}

	/// <summary>
	/// Address of the CXY at _Pos, using a 24-byte stride with no bounds check.
	/// </summary>
	internal unsafe static RoofCalc.RoofMath.CXY* aie(std.ba* _This, uint _Pos)
	{
		return (RoofCalc.RoofMath.CXY*)((int)(_Pos * 24) + *(int*)_This);
	}

	internal unsafe static void aif(std.ba* _This)
	{
		aii(_This);
	}

	internal unsafe static std.ba* aig(std.ba* de)
	{
		*(long*)de = 0L;
		*(int*)((nint)(void*)de + 8) = 0;
		return de;
	}

	/// <summary>
	/// Returns the address of the first pointer word. dqy gives the word at +4 and aij/dsl the word
	/// at +8.
	/// </summary>
	internal unsafe static RoofCalc.RoofMath.CXY** dqz(std.bd* _This)
	{
		return (RoofCalc.RoofMath.CXY**)_This;
	}

	internal unsafe static std.bd* aih(std.bd* de)
	{
		*(long*)de = 0L;
		*(int*)((nint)(void*)de + 8) = 0;
		return de;
	}

	internal unsafe static RoofCalc.RoofMath.CXY** aij(std.bd* _This)
	{
		return (RoofCalc.RoofMath.CXY**)((nint)(void*)_This + 8);
	}

	internal unsafe static RoofCalc.RoofMath.CXY** dqy(std.bd* _This)
	{
		return (RoofCalc.RoofMath.CXY**)((nint)(void*)_This + 4);
	}

	internal unsafe static std.bh* dre(std.bd* _This)
	{
		return (std.bh*)_This;
	}

	internal unsafe static std.bi* aik(std.bd* _This)
	{
		return (std.bi*)_This;
	}

	internal unsafe static void ail(std.bd* _This)
	{
	}

	/// <summary>
	/// Counts 24-byte elements from the first word to the word at +8. Elsewhere that third word
	/// marks the end of storage rather than the last used element.
	/// </summary>
	internal unsafe static uint ain(std.ba* _This)
	{
		return (uint)((*(int*)((nint)(void*)_This + 8) - *(int*)_This) / 24);
	}

	internal unsafe static std.bh* drf(std.bl* _This)
	{
		return (std.bh*)_This;
	}

	internal unsafe static std.bi* aip(std.bl* _This)
	{
		return (std.bi*)_This;
	}

	internal unsafe static RoofCalc.RoofMath.CXY** dsl(std.bd* _This)
	{
		return (RoofCalc.RoofMath.CXY**)((nint)(void*)_This + 8);
	}

	internal unsafe static std.bl* aiq(std.bl* de, std._Zero_then_variadic_args_t _Tag)
	{
		*(long*)de = 0L;
		*(int*)((nint)(void*)de + 8) = 0;
		return de;
	}

	internal unsafe static std.bh* ais(std.bh* de)
	{
		*(long*)de = 0L;
		*(int*)((nint)(void*)de + 8) = 0;
		return de;
	}

	internal unsafe static std.bi* ait(std.bi* r)
	{
		return r;
	}

	internal unsafe static RoofCalc.RoofMath.CXY* aiv(RoofCalc.RoofMath.CXY* _Ptr)
	{
		return _Ptr;
	}

	/// <summary>
	/// Copies only the x and y doubles at offsets 8 and 16; bytes 0–7 of _This are left as they
	/// were.
	/// </summary>
	internal unsafe static RoofCalc.RoofMath.CXY* aja(RoofCalc.RoofMath.CXY* _This, RoofCalc.RoofMath.CXY* P)
	{
		*(double*)((nint)(void*)_This + 8) = *(double*)((nint)(void*)P + 8);
		*(double*)((nint)(void*)_This + 16) = *(double*)((nint)(void*)P + 16);
		return _This;
	}

	internal unsafe static void ajb(RoofCalc.RoofMath.CXY* _This, double dx, double dy)
	{
		*(double*)((nint)(void*)_This + 8) = dx;
		*(double*)((nint)(void*)_This + 16) = dy;
	}

	internal unsafe static void ajd(RoofCalc.RoofMath.CXYZ* _This, double dx, double dy, double dz)
	{
		*(double*)((nint)(void*)_This + 8) = dx;
		*(double*)((nint)(void*)_This + 16) = dy;
		*(double*)((nint)(void*)_This + 24) = dz;
	}

	internal unsafe static RoofCalc.RoofMath.CPolygonArray* aje(RoofCalc.RoofMath.CPolygonArray* de)
	{
		*(long*)de = 0L;
		*(int*)((nint)(void*)de + 8) = 0;
		return de;
	}

	/// <summary>
	/// Valid index test: 0 &lt;= i &lt; the number of 40-byte points in the list at +8. For
	/// example, a 120-byte span holds 3 points, so i = 3 is rejected.
	/// </summary>
	internal unsafe static bool ajf(RoofCalc.RoofMath.CPolygon* _This, int i)
	{
		return i >= 0 && i < (*(int*)((nint)(void*)_This + 8 + 4) - *(int*)((nint)(void*)_This + 8)) / 40;
	}

	/// <summary>
	/// Appends P to the point list through anq, then refreshes the cached point count at +4 from
	/// the list's new size. The two therefore stay in step only when points are added through this
	/// method.
	/// </summary>
	internal unsafe static void ajn(RoofCalc.RoofMath.CPolygon* _This, RoofCalc.RoofMath.CPolygonPoint* P)
	{
		int num = (int)((long)_This + 8);
		anq((std.cr*)num, P);
		std.cr* ptr = (std.cr*)num;
		*(int*)((nint)(void*)_This + 4) = (int)(*(int*)((nint)(void*)ptr + 4) - *(int*)ptr) / 40;
	}

	/// <summary>
	/// Empties the polygon by setting the list's end equal to its begin and zeroing the cached
	/// count. The point storage is kept for reuse.
	/// </summary>
	internal unsafe static void ajo(RoofCalc.RoofMath.CPolygon* _This)
	{
		*(int*)((nint)(void*)_This + 8 + 4) = *(int*)((nint)(void*)_This + 8);
		*(int*)((nint)(void*)_This + 4) = 0;
	}

	/// <summary>
	/// Zeroes the four doubles and the int at offset 32. Of the 40-byte stride, bytes 36–39 are not
	/// written.
	/// </summary>
	internal unsafe static RoofCalc.RoofMath.CPolygonPoint* vy(RoofCalc.RoofMath.CPolygonPoint* _This)
	{
		*(double*)_This = 0.0;
		*(double*)((nint)(void*)_This + 8) = 0.0;
		*(double*)((nint)(void*)_This + 16) = 0.0;
		*(double*)((nint)(void*)_This + 24) = 0.0;
		*(int*)((nint)(void*)_This + 32) = 0;
		return _This;
	}

	/// <summary>
	/// 3-D distance over the doubles at 0, 8 and 16, for example from (0,0,0) to (3,4,12) gives 13.
	/// </summary>
	internal unsafe static double ajp(RoofCalc.RoofMath.CPolygonPoint* _This, RoofCalc.RoofMath.CPolygonPoint* P)
	{
		double num = *(double*)P - *(double*)_This;
		double num2 = *(double*)((nint)(void*)P + 8) - *(double*)((nint)(void*)_This + 8);
		double num3 = *(double*)((nint)(void*)P + 16) - *(double*)((nint)(void*)_This + 16);
		return System.Math.Sqrt((num2 * num2 + num * num) + num3 * num3);
	}

	/// <summary>
	/// Planar distance using only x and y, so (0,0,7) to (3,4,0) gives 5.
	/// </summary>
	internal unsafe static double ajq(RoofCalc.RoofMath.CPolygonPoint* _This, RoofCalc.RoofMath.CPolygonPoint* P)
	{
		double num = *(double*)P - *(double*)_This;
		double num2 = *(double*)((nint)(void*)P + 8) - *(double*)((nint)(void*)_This + 8);
		return System.Math.Sqrt(num2 * num2 + num * num);
	}

	internal unsafe static RoofCalc.RoofMath.CPolygonPoint* ajs(RoofCalc.RoofMath.CPolygonPoint* _This, RoofCalc.RoofMath.CPolygonPoint* A)
	{
		*(double*)_This = *(double*)A;
		*(double*)((nint)(void*)_This + 8) = *(double*)((nint)(void*)A + 8);
		*(double*)((nint)(void*)_This + 16) = *(double*)((nint)(void*)A + 16);
		*(double*)((nint)(void*)_This + 24) = *(double*)((nint)(void*)A + 24);
		*(int*)((nint)(void*)_This + 32) = *(int*)((nint)(void*)A + 32);
		return _This;
	}

	/// <summary>
	/// Number of 40-byte points in the list at +8, the same quantity ajn caches at +4.
	/// </summary>
	internal unsafe static int aju(RoofCalc.RoofMath.CPolygon* _This)
	{
		return (int)(*(int*)((nint)(void*)_This + 8 + 4) - *(int*)((nint)(void*)_This + 8)) / 40;
	}

	internal unsafe static RoofCalc.RoofMath.CPolygonArray* aka()
	{
		// Allocates an empty 12-byte polygon array; a null allocation yields null. If anything
		// throws, the block is deleted and the exception is rethrown.
		RoofCalc.RoofMath.CPolygonArray* de = (RoofCalc.RoofMath.CPolygonArray*)@new(0xCu);
		try
		{
			if (de != null)
			{
				*(long*)de = 0L;
				*(int*)((nint)(void*)de + 8) = 0;
				return de;
			}
			return default(RoofCalc.RoofMath.CPolygonArray*);
		}
		catch
		{
			delete(de, 12);
			throw;
		}
	}

	/// <summary>
	/// Clears the array, and deletes it only when bit 0 of flags is set.
	/// </summary>
	internal unsafe static void* akc(RoofCalc.RoofMath.CPolygonArray* _This, uint flags)
	{
		// The contents are cleared through ajz before any delete, so a caller that passes flags
		// without bit 0 keeps a valid empty array.
		ajz(_This);
		if ((flags & 1) != 0)
		{
			delete(_This, 12);
		}
		return _This;
	}

	/// <summary>
	/// Polygons with fewer than 3 points are left untouched. Otherwise the one-argument akf is
	/// applied only when akg's result differs from lNegativ.
	/// </summary>
	internal unsafe static void akf(RoofCalc.RoofMath.CPolygon* _This, bool lNegativ)
	{
		if ((*(int*)((nint)(void*)_This + 8 + 4) - *(int*)((nint)(void*)_This + 8)) / 40 >= 3)
		{
			bool num = akg(_This);
			if (num != lNegativ)
			{
				akf(_This);
			}
		}
	}

	/// <summary>
	/// Always returns 0.0; the polygon is not read.
	/// </summary>
	internal unsafe static double aki(RoofCalc.RoofMath.CPolygon* _This)
	{
		return 0.0;
	}

	internal unsafe static bool akm(RoofCalc.RoofMath.CPolygon* _This, int i, RoofCalc.RoofMath.CXY* P1, RoofCalc.RoofMath.CXY* P2, double dKuerzer)
	{
		// The coordinate overload fills P1/P2 for edge i first; only on success is the segment
		// shortened at both ends by dKuerzer.
		bool num5 = akm(_This, i, (double*)((nint)(void*)P1 + 8), (double*)((nint)(void*)P1 + 16), (double*)((nint)(void*)P2 + 8), (double*)((nint)(void*)P2 + 16));
		if (num5)
		{
			double num = *(double*)((nint)(void*)P1 + 8);
			double num2 = *(double*)((nint)(void*)P2 + 8) - num;
			double num3 = *(double*)((nint)(void*)P1 + 16);
			double num4 = *(double*)((nint)(void*)P2 + 16) - num3;
			double num6 = System.Math.Sqrt((num4 * num4 + num2 * num2));
			// Segments no longer than 2·dKuerzer (plus 1e-6) would vanish or reverse, so false is
			// returned. P1/P2 still hold the unshortened coordinates.
			if (num6 < dKuerzer * 2.0 + 1E-06)
			{
				return false;
			}
			// Unit direction times dKuerzer. For P1 (0,0), P2 (10,0) and dKuerzer 1, the offset is
			// (1,0), giving P1 (1,0) and P2 (9,0).
			double num7 = num2 * dKuerzer / num6;
			double num8 = num4 * dKuerzer / num6;
			*(double*)((nint)(void*)P1 + 8) = num + num7;
			*(double*)((nint)(void*)P1 + 16) = num3 + num8;
			*(double*)((nint)(void*)P2 + 8) -= num7;
			*(double*)((nint)(void*)P2 + 16) -= num8;
		}
		return num5;
	}

	/// <summary>
	/// 3-D form of the shortening above; z at offset 24 is moved along the same unit direction.
	/// </summary>
	internal unsafe static bool akm(RoofCalc.RoofMath.CPolygon* _This, int i, RoofCalc.RoofMath.CXYZ* P1, RoofCalc.RoofMath.CXYZ* P2, double dKuerzer)
	{
		bool num7 = akm(_This, i, P1, P2);
		if (num7)
		{
			double num = *(double*)((nint)(void*)P1 + 8);
			double num2 = *(double*)((nint)(void*)P2 + 8) - num;
			double num3 = *(double*)((nint)(void*)P1 + 16);
			double num4 = *(double*)((nint)(void*)P2 + 16) - num3;
			double num5 = *(double*)((nint)(void*)P1 + 24);
			double num6 = *(double*)((nint)(void*)P2 + 24) - num5;
			double num8 = System.Math.Sqrt((num4 * num4 + num2 * num2 + num6 * num6));
			if (num8 < dKuerzer * 2.0 + 1E-06)
			{
				return false;
			}
			double num9 = num2 * dKuerzer / num8;
			double num10 = num4 * dKuerzer / num8;
			double num11 = num6 * dKuerzer / num8;
			*(double*)((nint)(void*)P1 + 8) = num + num9;
			*(double*)((nint)(void*)P1 + 16) = num3 + num10;
			*(double*)((nint)(void*)P1 + 24) = num5 + num11;
			*(double*)((nint)(void*)P2 + 8) -= num9;
			*(double*)((nint)(void*)P2 + 16) -= num10;
			*(double*)((nint)(void*)P2 + 24) -= num11;
		}
		return num7;
	}

	internal unsafe static bool akm(RoofCalc.RoofMath.CPolygon* _This, int i, RoofCalc.RoofMath.CXY* P1, RoofCalc.RoofMath.CXY* P2)
	{
		return akm(_This, i, (double*)((nint)(void*)P1 + 8), (double*)((nint)(void*)P1 + 16), (double*)((nint)(void*)P2 + 8), (double*)((nint)(void*)P2 + 16));
	}

	/// <summary>
	/// Returns true when akq accepts the point; otherwise it falls back to aku's result.
	/// </summary>
	internal unsafe static bool akv(RoofCalc.RoofMath.CPolygon* _This, RoofCalc.RoofMath.CXY* Point, double dTol)
	{
		if (!akq(_This, Point, dTol))
		{
			return aku(_This, Point, dTol);
		}
		return true;
	}

	/// <summary>
	/// Differs from akv only when akq accepts the point: here that case returns false instead of
	/// true.
	/// </summary>
	internal unsafe static bool akw(RoofCalc.RoofMath.CPolygon* _This, RoofCalc.RoofMath.CXY* Point, double dTol)
	{
		if (!akq(_This, Point, dTol))
		{
			return aku(_This, Point, dTol);
		}
		return false;
	}

	/// <summary>
	/// Intersects the line through i1–i2 with the line through i3–i4 using slope form. A
	/// near-vertical line (|dx| &lt;= 1e-6) gets slope 1e10 and dx forced to 0. The result is 0
	/// when both slopes are near zero, -1 when the slopes match within 1e-6, and 1 when S receives
	/// the intersection.
	/// </summary>
	internal unsafe static int aky(RoofCalc.RoofMath.CPolygonPoint* i1, RoofCalc.RoofMath.CPolygonPoint* i2, RoofCalc.RoofMath.CPolygonPoint* i3, RoofCalc.RoofMath.CPolygonPoint* i4, RoofCalc.RoofMath.CXY* S)
	{
		double num = *(double*)i1;
		double num2 = *(double*)i2 - num;
		double num3 = *(double*)i3;
		double num4 = *(double*)i4 - num3;
		double num5 = *(double*)((nint)(void*)i3 + 8);
		double num6 = *(double*)((nint)(void*)i4 + 8) - num5;
		double num7;
		if (System.Math.Abs(num2) <= 1E-06)
		{
			num7 = 1E+10;
			num2 = 0.0;
		}
		else
		{
			num7 = (*(double*)((nint)(void*)i2 + 8) - *(double*)((nint)(void*)i1 + 8)) / num2;
		}
		double num8;
		if (System.Math.Abs(num4) <= 1E-06)
		{
			num8 = 1E+10;
			num4 = 0.0;
		}
		else
		{
			num8 = num6 / num4;
		}
		// This test comes before the parallel check, so two near-horizontal lines return 0, not
		// -1. Two vertical lines both get slope 1e10 and so return -1 below.
		if (System.Math.Abs(num7) < 1E-06 && System.Math.Abs(num8) < 1E-06)
		{
			return 0;
		}
		double num9 = num8 - num7;
		if (System.Math.Abs(num9) < 1E-06)
		{
			return -1;
		}
		// First line vertical: x is fixed at i1.x and y is taken from the second line's equation.
		if (System.Math.Abs(num2) < 1E-06)
		{
			*(double*)((nint)(void*)S + 8) = num;
			*(double*)((nint)(void*)S + 16) = *(double*)((nint)(void*)i3 + 8) - *(double*)i3 * num8 + *(double*)i1 * num8;
		}
		else if (System.Math.Abs(num4) < 1E-06)
		{
			*(double*)((nint)(void*)S + 8) = num3;
			*(double*)((nint)(void*)S + 16) = *(double*)((nint)(void*)i1 + 8) - *(double*)i1 * num7 + *(double*)i3 * num7;
		}
		else
		{
			// Intercepts b1 = y1 − x1·m1 and b2 = y3 − x3·m2, then x = (b1 − b2)/(m2 − m1). For
			// example, (0,0)-(2,2) with (0,2)-(2,0) gives b1 = 0, b2 = 2 and x = (0 − 2)/(−2) = 1,
			// so S = (1,1).
			double num10 = *(double*)((nint)(void*)i1 + 8) - num * num7;
			double num11 = (num10 - (num5 - num3 * num8)) / num9;
			*(double*)((nint)(void*)S + 8) = num11;
			*(double*)((nint)(void*)S + 16) = num11 * num7 + num10;
		}
		return 1;
	}

	/// <summary>
	/// Walks every polygon at a 20-byte stride. With bNegativ it calls akf on those for which akg
	/// is true, and otherwise on those for which akg is false. An empty vector returns at once.
	/// </summary>
	internal unsafe static void alc(std.cn* Polys, bool bNegativ)
	{
		int num = (int)(*(int*)((nint)(void*)Polys + 4) - *(int*)Polys) / 20;
		if (bNegativ)
		{
			if (0 >= num)
			{
				return;
			}
			int num2 = 0;
			int num3 = num;
			do
			{
				RoofCalc.RoofMath.CPolygon* poly = (RoofCalc.RoofMath.CPolygon*)(num2 + *(int*)Polys);
				if (akg(poly))
				{
					akf(poly);
				}
				num2 += 20;
				num3--;
			}
			while (num3 != 0);
		}
		else
		{
			if (0 >= num)
			{
				return;
			}
			int num4 = 0;
			int num5 = num;
			do
			{
				RoofCalc.RoofMath.CPolygon* poly = (RoofCalc.RoofMath.CPolygon*)(num4 + *(int*)Polys);
				if (!akg(poly))
				{
					akf(poly);
				}
				num4 += 20;
				num5--;
			}
			while (num5 != 0);
		}
	}

	/// <summary>
	/// Planar distance across two layouts: the polygon point keeps x,y at 0 and 8, while CXY keeps
	/// them at 8 and 16.
	/// </summary>
	internal unsafe static double alm(RoofCalc.RoofMath.CPolygonPoint* P1, RoofCalc.RoofMath.CXY* P2)
	{
		double num = *(double*)((nint)(void*)P2 + 8) - *(double*)P1;
		double num2 = *(double*)((nint)(void*)P2 + 16) - *(double*)((nint)(void*)P1 + 8);
		return System.Math.Sqrt(num2 * num2 + num * num);
	}

	/// <summary>
	/// Passes the x,y of the four points and the addresses of S's x and y to dip together with
	/// dTol. _This is not read.
	/// </summary>
	internal unsafe static bool alu(RoofCalc.RoofMath.CPolygon* _This, RoofCalc.RoofMath.CPolygonPoint* P1, RoofCalc.RoofMath.CPolygonPoint* P2, RoofCalc.RoofMath.CPolygonPoint* P3, RoofCalc.RoofMath.CPolygonPoint* P4, double dTol, RoofCalc.RoofMath.CXY* S)
	{
		double num = *(double*)P1;
		return dip(num, *(double*)((nint)(void*)P1 + 8), *(double*)P2, *(double*)((nint)(void*)P2 + 8), *(double*)P3, *(double*)((nint)(void*)P3 + 8), *(double*)P4, *(double*)((nint)(void*)P4 + 8), (double*)((nint)(void*)S + 8), (double*)((nint)(void*)S + 16), dTol);
	}

	internal unsafe static double alv(RoofCalc.RoofMath.CPolygon* _This, RoofCalc.RoofMath.CPolygonPoint* LP1, RoofCalc.RoofMath.CPolygonPoint* LP2, RoofCalc.RoofMath.CPolygonPoint* P)
	{
		return diq(*(double*)LP1, *(double*)((nint)(void*)LP1 + 8), *(double*)LP2, *(double*)((nint)(void*)LP2 + 8), *(double*)P, *(double*)((nint)(void*)P + 8));
	}

	/// <summary>
	/// Delegates to alw with the fixed arguments 1 and 0.0.
	/// </summary>
	internal unsafe static bool alx(RoofCalc.RoofMath.CPolygon* _This, double dTol)
	{
		return alw(_This, 1, dTol, 0.0);
	}

	internal unsafe static bool ama(RoofCalc.RoofMath.CPolygon* _This, RoofCalc.RoofMath.CPolygon* PolyRed, bool bMitSanierung)
	{
		int num = (int)(*(int*)((nint)(void*)_This + 8 + 4) - *(int*)((nint)(void*)_This + 8)) / 40;
		int num3;
		unchecked
		{
			int num2 = num + 1;
			// Byte size for num+1 doubles, saturating to -1 (all bits set) when the count would
			// overflow, the same rule as agp. For 4 points this is 5 doubles, 40 bytes.
			num3 = ((uint)num2 <= 536870911u) ? (num2 << 3) : (-1);
		}
		double* num4 = (double*)dpv((uint)num3);
		int num5 = 0;
		if (0 < num)
		{
			while (true)
			{
				// Only the first num slots are filled from ajm; the extra slot is left for the
				// overload to use or ignore.
				num4[num5] = ajm(_This, num5);
				num5++;
				if (num5 >= num)
				{
					break;
				}
			}
		}
		bool result = ama(_This, num4, PolyRed, bMitSanierung);
		// The scratch buffer is freed after the overload returns, so the overload must not keep
		// the pointer.
		delete(num4, 8);
		return result;
	}

	/// <summary>
	/// Scans the polygons in P2 in order. *PolyItem ends as the index of the first one for which
	/// ami returns true, or -1 (with false returned) when none does, including when P2 is empty.
	/// </summary>
	internal unsafe static bool amj(RoofCalc.RoofMath.CPolygon* _This, std.cn* P2, int* PolyItem, double dTol)
	{
		int num = *(int*)P2;
		*PolyItem = 0;
		std.cn* ptr = (std.cn*)((nint)(void*)P2 + 4);
		while (num != *(int*)ptr)
		{
			if (ami(_This, (RoofCalc.RoofMath.CPolygon*)num, dTol))
			{
				return true;
			}
			num += 20;
			*PolyItem = *PolyItem + 1;
		}
		*PolyItem = -1;
		return false;
	}

	/// <summary>
	/// Empty body; calling it has no effect.
	/// </summary>
	internal unsafe static void amq(RoofCalc.RoofMath.CPolygon* _This, sbyte* Caption)
	{
	}

	/// <summary>
	/// Empty body; the file name and flag are ignored.
	/// </summary>
	internal unsafe static void amr(RoofCalc.RoofMath.CPolygon* _This, sbyte* FileName, int Flag)
	{
	}

	/// <summary>
	/// Empty body; the file name, flag and vector are ignored.
	/// </summary>
	internal unsafe static void ams(sbyte* FName, int Flag, std.cn* PV)
	{
	}

	/// <summary>
	/// Push-back: when the end-of-storage word differs from last there is room and anb appends.
	/// Otherwise aph is called with the insertion position.
	/// </summary>
	internal unsafe static void ana(std.cn* _This, RoofCalc.RoofMath.CPolygon* _Val)
	{
		RoofCalc.RoofMath.CPolygon* last = *(RoofCalc.RoofMath.CPolygon**)((nint)(void*)_This + 4);
		if (*(RoofCalc.RoofMath.CPolygon**)((nint)(void*)_This + 8) != last)
		{
			anb(_This, _Val);
		}
		else
		{
			aph(_This, last, _Val);
		}
	}

	internal unsafe static RoofCalc.RoofMath.CPolygonPoint* anf(std.ck* _This)
	{
		return *(RoofCalc.RoofMath.CPolygonPoint**)_This;
	}

	internal unsafe static std.ck* xg(std.ck* de)
	{
		*(int*)de = 0;
		return de;
	}

	/// <summary>
	/// Point address at a 40-byte stride, unchecked; dsp below computes the same address.
	/// </summary>
	internal unsafe static RoofCalc.RoofMath.CPolygonPoint* ang(std.cr* _This, uint _Pos)
	{
		return (RoofCalc.RoofMath.CPolygonPoint*)((int)(_Pos * 40) + *(int*)_This);
	}

	internal unsafe static RoofCalc.RoofMath.CPolygonPoint* dsp(std.cr* _This, uint _Pos)
	{
		return (RoofCalc.RoofMath.CPolygonPoint*)((int)(_Pos * 40) + *(int*)_This);
	}

	/// <summary>
	/// Number of points between first and last, as opposed to the cached count kept in the polygon.
	/// </summary>
	internal unsafe static uint anh(std.cr* _This)
	{
		return (uint)((*(int*)((nint)(void*)_This + 4) - *(int*)_This) / 40);
	}

	/// <summary>
	/// Clears the point list by setting last = first; capacity is kept.
	/// </summary>
	internal unsafe static void ani(std.cr* _This)
	{
		*(int*)((nint)(void*)_This + 4) = *(int*)_This;
	}

	internal unsafe static std.o.__l2.fi* anl(std.o.__l2.fi* de, std.cr* _This)
	{
		*(std.cr**)de = _This;
		return de;
	}

	/// <summary>
	/// Self-assignment is skipped. Otherwise the right list's [first, last) range is assigned
	/// through arh with the forward-iterator tag.
	/// </summary>
	internal unsafe static std.cr* anm(std.cr* _This, std.cr* _Right)
	{
		if (_This != _Right)
		{
			arh(_This, *(RoofCalc.RoofMath.CPolygonPoint**)_Right, *(RoofCalc.RoofMath.CPolygonPoint**)((nint)(void*)_Right + 4), default(std.forward_iterator_tag));
		}
		return _This;
	}

	internal unsafe static void ann(std.cr* _This, RoofCalc.RoofMath.CPolygonPoint* _Val)
	{
		ano(_This, _Val);
	}
}
