/*
 * Provides raw-memory helpers for three growable arrays: one of CRoofArea pointers, one of
 * CRoofEdge pointers and one of doubles. It also has field accessors and small operations on roof,
 * section, eaves-point, clipping and coordinate records. Each array header is three 32-bit words:
 * begin at offset 0, end of used elements at 4 and end of capacity at 8. Sizes are therefore byte
 * differences between these words, shifted by the element size. Capacity choice, allocation and
 * relocation are separate steps: a CalculateGrowth method picks a count, an Allocate method turns
 * a count into a block, and the memmove helpers copy a range into a destination and return its new
 * end. Pointers are read and stored as 32-bit words throughout, so every layout here assumes
 * 4-byte pointers.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;


using System.Drawing;
using System.Windows;
using System.Windows.Forms;



#pragma warning disable

internal partial class Module1
{
    /// <summary>
    /// The value sits at the start of the pair, so its address is the pair's own address with no
    /// offset added.
    /// </summary>
    internal static unsafe std.hj* EdgePairGetValue(std.hi* self)
    {
        return (std.hj*)self;
    }

    /// <summary>
    /// Same zero-offset rule as EdgePairGetValue: the value and the pair share one address.
    /// </summary>
    internal static unsafe std.hn* DoublePairGetValue(std.hp* self)
    {
        return (std.hn*)self;
    }

    /// <summary>
    /// The allocator and the first member share self's address, which is why this method and
    /// DoublePairGetFirst return the same pointer under different types.
    /// </summary>
    internal static unsafe std.ho* DoublePairGetAllocator(std.hp* self)
    {
        return (std.ho*)self;
    }

    /// <summary>
    /// The capacity end is the third header word, at offset 8. DoubleVectorLast reads the second
    /// word at 4, and DoubleVectorFirst reads the first word at 0.
    /// </summary>
    internal static unsafe double** DoubleVectorEndOfStorage(std.hl* self)
    {
        return (double**)((nint)self + 8);
    }

    internal static unsafe double** DoubleVectorFirst(std.hl* self)
    {
        return (double**)self;
    }

    internal static unsafe std.hj* EdgeValuePairGetValue(std.hm* self)
    {
        return (std.hj*)self;
    }

    internal static unsafe std.hn* DoubleVectorAsValue(std.hl* self)
    {
        return (std.hn*)self;
    }

    internal static unsafe std.hn* DoublePairGetFirst(std.hp* self)
    {
        return (std.hn*)self;
    }

    internal static unsafe RoofCalc.CRoofArea** AddressOfArea(RoofCalc.CRoofArea** _Arg)
    {
        return _Arg;
    }

    internal static unsafe RoofCalc.CRoofArea** ForwardArea(RoofCalc.CRoofArea** _Arg)
    {
        return _Arg;
    }

    internal static unsafe RoofCalc.CRoofArea** UnfancyArea(RoofCalc.CRoofArea** _Ptr)
    {
        return _Ptr;
    }

    /// <summary>
    /// Copies the stored pointer as one 32-bit word, which matches the 4-byte element size used by
    /// every area size and distance calculation here. The allocator argument is not read.
    /// </summary>
    internal static unsafe void ConstructArea(std.gq* allocator, RoofCalc.CRoofArea** _Ptr, RoofCalc.CRoofArea** value)
    {
        *(int*)_Ptr = *(int*)value;
    }

    internal static unsafe RoofCalc.CRoofArea** MoveArea(RoofCalc.CRoofArea** _Arg)
    {
        return _Arg;
    }

    internal static unsafe void ConstructAreaCopy(std.gq* allocator, RoofCalc.CRoofArea** _Ptr, RoofCalc.CRoofArea** value)
    {
        *(int*)_Ptr = *(int*)value;
    }

    internal static unsafe std.hj* PassEdgeValue(std.hj* _Val)
    {
        return _Val;
    }

    internal static unsafe RoofCalc.CRoofEdge** AddressOfEdge(RoofCalc.CRoofEdge** _Arg)
    {
        return _Arg;
    }

    internal static unsafe RoofCalc.CRoofEdge** UnfancyEdge(RoofCalc.CRoofEdge** _Ptr)
    {
        return _Ptr;
    }

    /// <summary>
    /// Same 32-bit pointer copy as ConstructArea, applied to edge slots. The allocator argument is
    /// not read.
    /// </summary>
    internal static unsafe void ConstructEdge(std.hk* allocator, RoofCalc.CRoofEdge** _Ptr, RoofCalc.CRoofEdge** value)
    {
        *(int*)_Ptr = *(int*)value;
    }

    /// <summary>
    /// Zeroing the three header words sets begin, used end and capacity end to null. This gives an
    /// empty array whose size and capacity both compute as zero.
    /// </summary>
    internal static unsafe std.hm* InitEdgePair(std.hm* self, std._Zero_then_variadic_args_t tag)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        *(int*)((nint)self + 8) = 0;
        return self;
    }

    /// <summary>
    /// Same three-word zeroing as InitEdgePair, leaving an empty double array.
    /// </summary>
    internal static unsafe std.hp* InitDoublePair(std.hp* self, std._Zero_then_variadic_args_t tag)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        *(int*)((nint)self + 8) = 0;
        return self;
    }

    /// <summary>
    /// The elements are raw pointers with no destructor, so ending their lifetime needs no work and
    /// the range is left untouched. The same holds for DestroyDoubleRange and both tagged variants.
    /// </summary>
    internal static unsafe void DestroyEdgeRange(RoofCalc.CRoofEdge** _First, RoofCalc.CRoofEdge** _Last, std.hk* _Al)
    {
    }

    internal static unsafe void DestroyDoubleRange(double* _First, double* _Last, std.ho* _Al)
    {
    }

    internal static unsafe std.hj* InitEdgeValue(std.hj* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        *(int*)((nint)self + 8) = 0;
        return self;
    }

    /// <summary>
    /// Grows by half the current capacity, read from the capacity word at offset 8 rather than from
    /// the used end. Example: capacity 10 with a request of 11 gives 10+5=15, which is returned.
    /// Capacity 0 with a request of 1 gives 0, so the request of 1 wins. When adding half would
    /// pass the 1073741823 ceiling, the guard fails and the plain request is returned.
    /// </summary>
    internal static unsafe uint AreaCalculateGrowth(std.gk* self, uint _Newsize)
    {
        // Shifting the byte span right by 2 turns it into a count of 4-byte pointers.
        uint _Count = (uint)(*(int*)((nint)self + 8) - *(int*)self >> 2);
        if (_Count <= 1073741823u - (_Count >> 1))
        {
            uint _Grow = _Count + (_Count >> 1);
            return (_Grow >= _Newsize) ? _Grow : _Newsize;
        }
        else
        {
            return _Newsize;
        }
    }

    /// <summary>
    /// Pointers relocate by a plain byte copy, so this path reduces to UninitializedMoveAreas. The
    /// returned end pointer is dropped here.
    /// </summary>
    internal static unsafe void AreaUmoveIfNoexcept(std.gk* self, RoofCalc.CRoofArea** _First, RoofCalc.CRoofArea** _Last, RoofCalc.CRoofArea** _Dest)
    {
        UninitializedMoveAreas(_First, _Last, _Dest, (std.gq*)self);
    }

    /// <summary>
    /// Unlike AreaUmoveIfNoexcept, this keeps the end pointer returned by UninitializedMoveAreas:
    /// the address just past the last moved slot.
    /// </summary>
    internal static unsafe RoofCalc.CRoofArea** AreaUmove(std.gk* self, RoofCalc.CRoofArea** _First, RoofCalc.CRoofArea** _Last, RoofCalc.CRoofArea** _Dest)
    {
        return UninitializedMoveAreas(_First, _Last, _Dest, (std.gq*)self);
    }

    /// <summary>
    /// 1073741823 is the largest count whose byte size, count times 4, still fits in a 32-bit
    /// unsigned value.
    /// </summary>
    internal static unsafe uint AreaMaxSize(std.gk* self)
    {
        return 1073741823u;
    }
    internal static unsafe RoofCalc.CRoofArea** AllocateAreas(std.gq* self, uint _Count)
    {
        uint val;
        if (_Count > 1073741823u)
        {
            // Passing uint.MaxValue on, instead of a wrapped product, keeps an oversized count
            // from turning into a small byte size.
            val = uint.MaxValue;
        }
        else
        {
            // _Count is at most 1073741823 here, so the shift yields at most 4294967292 and cannot
            // wrap.
            val = _Count << 2;
            if (val < 4096u)
            {
                if (val != 0)
                {
                    return (RoofCalc.CRoofArea**)@new(val);
                }
                // A zero-byte request gets no block, so an empty array can keep a null begin.
                return null;
            }
        }
        void* result = aez(val);
        return (RoofCalc.CRoofArea**)result;
    }

    /// <summary>
    /// Same growth rule and ceiling as AreaCalculateGrowth, applied to the edge array's capacity
    /// word.
    /// </summary>
    internal static unsafe uint EdgeCalculateGrowth(std.he* self, uint _Newsize)
    {
        uint _Count = (uint)(*(int*)((nint)self + 8) - *(int*)self >> 2);
        if (_Count <= 1073741823u - (_Count >> 1))
        {
            uint _Grow = _Count + (_Count >> 1);
            return (_Grow >= _Newsize) ? _Grow : _Newsize;
        }
        else
        {
            return _Newsize;
        }
    }

    internal static unsafe void EdgeUmoveIfNoexcept(std.he* self, RoofCalc.CRoofEdge** _First, RoofCalc.CRoofEdge** _Last, RoofCalc.CRoofEdge** _Dest)
    {
        UninitializedMoveEdges(_First, _Last, _Dest, (std.hk*)self);
    }

    /// <summary>
    /// Returns the end of the moved range, so a caller can continue filling the new block from
    /// there.
    /// </summary>
    internal static unsafe RoofCalc.CRoofEdge** EdgeUmove(std.he* self, RoofCalc.CRoofEdge** _First, RoofCalc.CRoofEdge** _Last, RoofCalc.CRoofEdge** _Dest)
    {
        return UninitializedMoveEdges(_First, _Last, _Dest, (std.hk*)self);
    }

    internal static unsafe uint EdgeMaxSize(std.he* self)
    {
        return 1073741823u;
    }

    /// <summary>
    /// Counts from begin to the used-end word at offset 4, unlike the growth method, which reads
    /// capacity at offset 8. Example: begin 0x1000 and end 0x1010 give 16 bytes, which is 4 edges.
    /// </summary>
    internal static unsafe uint EdgeSize(std.he* self)
    {
        return (uint)(*(int*)((nint)self + 4) - *(int*)self >> 2);
    }
    /// <summary>
    /// Same size split as AllocateAreas, for 4-byte edge slots.
    /// </summary>
    internal static unsafe RoofCalc.CRoofEdge** AllocateEdges(std.hk* self, uint _Count)
    {
        uint val;
        if (_Count > 1073741823u)
        {
            val = uint.MaxValue;
        }
        else
        {
            val = _Count << 2;
            if (val < 4096u)
            {
                if (val != 0)
                {
                    return (RoofCalc.CRoofEdge**)@new(val);
                }
                return null;
            }
        }
        void* result = aez(val);
        return (RoofCalc.CRoofEdge**)result;
    }

    internal static unsafe std.hk* GetEdgeAllocator(std.hk* self)
    {
        return self;
    }

    /// <summary>
    /// Zeroes the three words at self, giving null begin, end and capacity.
    /// </summary>
    internal static unsafe std.hn* InitDoubleValue(std.hn* self)
    {
        *(int*)self = 0;
        *(int*)((nint)self + 4) = 0;
        *(int*)((nint)self + 8) = 0;
        return self;
    }

    internal static unsafe void OrphanDoubleRange(std.hh* self, double* first, double* last)
    {
    }

    /// <summary>
    /// Doubles are 8 bytes, so the byte span is shifted by 3 and the ceiling is 536870911. Example:
    /// capacity 4 with a request of 5 grows to 4+2=6. With capacity 400000000 the guard fails,
    /// because 400000000 exceeds 536870911−200000000, so the request itself is returned.
    /// </summary>
    internal static unsafe uint DoubleCalculateGrowth(std.hh* self, uint _Newsize)
    {
        uint _Count = (uint)(*(int*)((nint)self + 8) - *(int*)self >> 3);
        if (_Count <= 536870911u - (_Count >> 1))
        {
            uint _Grow = _Count + (_Count >> 1);
            return (_Grow >= _Newsize) ? _Grow : _Newsize;
        }
        else
        {
            return _Newsize;
        }
    }

    internal static unsafe void DoubleUmoveIfNoexcept(std.hh* self, double* _First, double* _Last, double* _Dest)
    {
        UninitializedMoveDoubles(_First, _Last, _Dest, (std.ho*)self);
    }

    /// <summary>
    /// 536870911 is the largest count whose size times 8 fits in 32 bits.
    /// </summary>
    internal static unsafe uint DoubleMaxSize(std.hh* self)
    {
        return 536870911u;
    }

    /// <summary>
    /// Used size in doubles: the end-of-used word at offset 4 minus begin, shifted by 3.
    /// </summary>
    internal static unsafe uint DoubleSize(std.hh* self)
    {
        return (uint)(*(int*)((nint)self + 4) - *(int*)self >> 3);
    }

    internal static unsafe double* AllocateDoubles(std.ho* self, uint _Count)
    {
        uint val;
        if (_Count > 536870911u)
        {
            val = uint.MaxValue;
        }
        else
        {
            val = _Count << 3;
            if (val < 4096u)
            {
                if (val != 0)
                {
                    return (double*)@new(val);
                }
                return null;
            }
        }
        void* result = aez(val);
        return (double*)result;
    }

    internal static unsafe std.ho* GetDoubleAllocator(std.ho* self)
    {
        return self;
    }

    /// <summary>
    /// Returns the same ceiling as AreaMaxSize and EdgeMaxSize, so the allocator and the array
    /// agree on the largest count.
    /// </summary>
    internal static unsafe uint EdgeAllocatorMaxSize(std.hk* allocator)
    {
        return 1073741823u;
    }

    internal static unsafe std.hk* EdgePairGetAllocator(std.hi* self)
    {
        return (std.hk*)self;
    }

    internal static unsafe uint AreaAllocatorMaxSize(std.gq* allocator)
    {
        return 1073741823u;
    }

    internal static unsafe std.gq* AreaPairGetAllocator(std.gm* self)
    {
        return (std.gq*)self;
    }

    /// <summary>
    /// The tag argument only selects this overload; the move itself is the same byte copy.
    /// </summary>
    internal static unsafe void AreaUmoveIfNoexceptTagged(std.gk* self, RoofCalc.CRoofArea** _First, RoofCalc.CRoofArea** _Last, RoofCalc.CRoofArea** _Dest, std.cl tag)
    {
        UninitializedMoveAreas(_First, _Last, _Dest, (std.gq*)self);
    }

    internal static unsafe void EdgeUmoveIfNoexceptTagged(std.he* self, RoofCalc.CRoofEdge** _First, RoofCalc.CRoofEdge** _Last, RoofCalc.CRoofEdge** _Dest, std.cl tag)
    {
        UninitializedMoveEdges(_First, _Last, _Dest, (std.hk*)self);
    }

    internal static unsafe uint DoubleAllocatorMaxSize(std.ho* allocator)
    {
        return 536870911u;
    }

    /// <summary>
    /// The used end is the second header word, at offset 4.
    /// </summary>
    internal static unsafe double** DoubleVectorLast(std.hl* self)
    {
        return (double**)((nint)self + 4);
    }

    internal static unsafe std.ho* DoubleVectorAllocator(std.hl* self)
    {
        return (std.ho*)self;
    }

    internal static unsafe void DoubleUmoveIfNoexceptTagged(std.hh* self, double* _First, double* _Last, double* _Dest, std.cl tag)
    {
        UninitializedMoveDoubles(_First, _Last, _Dest, (std.ho*)self);
    }

    internal static unsafe std.hk* EdgeValuePairGetAllocator(std.hm* self)
    {
        return (std.hk*)self;
    }

    internal static unsafe std.gq* AreaValuePairGetAllocator(std.gp* self)
    {
        return (std.gq*)self;
    }

    internal static unsafe std.ho* DoublePairAllocator(std.hp* self)
    {
        return (std.ho*)self;
    }

    internal static unsafe void DestroyEdgeRangeTagged(RoofCalc.CRoofEdge** first, RoofCalc.CRoofEdge** last, std.hk* allocator, std.cl tag)
    {
    }

    internal static unsafe void DestroyDoubleRangeTagged(double* first, double* last, std.ho* allocator, std.cl tag)
    {
    }
    /// <summary>
    /// Relocates a contiguous pointer range by copying its bytes, and memmove keeps overlapping
    /// source and destination correct. Returns the address just past the last copied element. An
    /// empty range, where first equals last, copies nothing and returns _Dest unchanged. The
    /// allocator argument is not read.
    /// </summary>
    internal static unsafe RoofCalc.CRoofArea** UninitializedMoveAreas(RoofCalc.CRoofArea** _First, RoofCalc.CRoofArea** _Last, RoofCalc.CRoofArea** _Dest, std.gq* _Al)
    {
        uint byteCount = (uint)((nint)_Last - (nint)_First);
        memmove(_Dest, _First, byteCount);
        return (RoofCalc.CRoofArea**)((nint)_Dest + byteCount);
    }

    /// <summary>
    /// Both arguments are addresses of iterators. Each is read as a 32-bit pointer value, the
    /// difference is in bytes, and the shift by 2 gives an element count. Example: 0x2000 and
    /// 0x2018 give 24 bytes, so 6 areas. A last before first yields a negative count.
    /// </summary>
    internal static unsafe int AreaIteratorDistance(RoofCalc.CRoofArea*** _First, RoofCalc.CRoofArea*** _Last)
    {
        return *(int*)_Last - *(int*)_First >> 2;
    }
    internal static unsafe RoofCalc.CRoofEdge** UninitializedMoveEdges(RoofCalc.CRoofEdge** _First, RoofCalc.CRoofEdge** _Last, RoofCalc.CRoofEdge** _Dest, std.hk* _Al)
    {
        uint byteCount = (uint)((nint)_Last - (nint)_First);
        memmove(_Dest, _First, byteCount);
        return (RoofCalc.CRoofEdge**)((nint)_Dest + byteCount);
    }

    internal static unsafe int EdgeIteratorDistance(RoofCalc.CRoofEdge*** _First, RoofCalc.CRoofEdge*** _Last)
    {
        return *(int*)_Last - *(int*)_First >> 2;
    }
    /// <summary>
    /// Same byte-copy relocation as UninitializedMoveAreas. The byte span is already a multiple of
    /// 8, so no element count is needed.
    /// </summary>
    internal static unsafe double* UninitializedMoveDoubles(double* _First, double* _Last, double* _Dest, std.ho* _Al)
    {
        uint byteCount = (uint)((nint)_Last - (nint)_First);
        memmove(_Dest, _First, byteCount);
        return (double*)((nint)_Dest + byteCount);
    }

    /// <summary>
    /// Same as the pointer distance, but shifted by 3 for 8-byte doubles: 0x2000 to 0x2018 is 3
    /// doubles.
    /// </summary>
    internal static unsafe int DoubleIteratorDistance(double** _First, double** _Last)
    {
        return *(int*)_Last - *(int*)_First >> 3;
    }

    /// <summary>
    /// Iterators over these arrays are plain pointers, so unwrapping returns the input unchanged.
    /// The WithOffset variants do not read offset.
    /// </summary>
    internal static unsafe RoofCalc.CRoofArea** UnwrapArea(RoofCalc.CRoofArea** _Ptr)
    {
        return _Ptr;
    }
    internal static unsafe int AreaIteratorDistanceTagged(RoofCalc.CRoofArea*** _First, RoofCalc.CRoofArea*** _Last, std.random_access_iterator_tag category)
    {
        return *(int*)_Last - *(int*)_First >> 2;
    }

    internal static unsafe RoofCalc.CRoofArea** UnwrapAreaWithOffset(RoofCalc.CRoofArea** _Src, int offset)
    {
        return _Src;
    }

    internal static unsafe std._Really_trivial_ptr_iterator_tag* AreaPtrCategory(std._Really_trivial_ptr_iterator_tag* self, RoofCalc.CRoofArea*** first, RoofCalc.CRoofArea*** last)
    {
        return self;
    }
    /// <summary>
    /// The category and tag arguments only pick this overload. The body is the same memmove as
    /// UninitializedMoveAreas and returns the destination end.
    /// </summary>
    internal static unsafe RoofCalc.CRoofArea** CopyMemmoveAreas(RoofCalc.CRoofArea** _First, RoofCalc.CRoofArea** _Last, RoofCalc.CRoofArea** _Dest, std.gq* allocator, std._Really_trivial_ptr_iterator_tag category, std.cl tag)
    {
        uint byteCount = (uint)((nint)_Last - (nint)_First);
        memmove(_Dest, _First, byteCount);
        return (RoofCalc.CRoofArea**)((nint)_Dest + byteCount);
    }

    /// <summary>
    /// Writes the unwrapped pointer back into the iterator as a 32-bit word, so the iterator ends
    /// up at _UIt.
    /// </summary>
    internal static unsafe void SeekAreaIterator(RoofCalc.CRoofArea*** _It, RoofCalc.CRoofArea** _UIt)
    {
        *(int*)_It = (int)_UIt;
    }

    internal static unsafe RoofCalc.CRoofEdge** UnwrapEdge(RoofCalc.CRoofEdge** _Ptr)
    {
        return _Ptr;
    }
    internal static unsafe int EdgeIteratorDistanceTagged(RoofCalc.CRoofEdge*** _First, RoofCalc.CRoofEdge*** _Last, std.random_access_iterator_tag category)
    {
        return *(int*)_Last - *(int*)_First >> 2;
    }

    internal static unsafe RoofCalc.CRoofEdge** UnwrapEdgeWithOffset(RoofCalc.CRoofEdge** _Src, int offset)
    {
        return _Src;
    }

    internal static unsafe std._Really_trivial_ptr_iterator_tag* EdgePtrCategory(std._Really_trivial_ptr_iterator_tag* self, RoofCalc.CRoofEdge*** first, RoofCalc.CRoofEdge*** last)
    {
        return self;
    }
    internal static unsafe RoofCalc.CRoofEdge** CopyMemmoveEdges(RoofCalc.CRoofEdge** _First, RoofCalc.CRoofEdge** _Last, RoofCalc.CRoofEdge** _Dest, std.hk* allocator, std._Really_trivial_ptr_iterator_tag category, std.cl tag)
    {
        uint byteCount = (uint)((nint)_Last - (nint)_First);
        memmove(_Dest, _First, byteCount);
        return (RoofCalc.CRoofEdge**)((nint)_Dest + byteCount);
    }

    /// <summary>
    /// Same 32-bit write-back as SeekAreaIterator, for edge iterators.
    /// </summary>
    internal static unsafe void SeekEdgeIterator(RoofCalc.CRoofEdge*** _It, RoofCalc.CRoofEdge** _UIt)
    {
        *(int*)_It = (int)_UIt;
    }

    internal static unsafe double* UnwrapDouble(double* _Ptr)
    {
        return _Ptr;
    }

    internal static unsafe int DoubleIteratorDistanceTagged(double** _First, double** _Last, std.random_access_iterator_tag category)
    {
        return *(int*)_Last - *(int*)_First >> 3;
    }

    internal static unsafe double* UnwrapDoubleWithOffset(double* _Src, int offset)
    {
        return _Src;
    }

    internal static unsafe std._Really_trivial_ptr_iterator_tag* DoublePtrCategory(std._Really_trivial_ptr_iterator_tag* self, double** first, double** last)
    {
        return self;
    }
    internal static unsafe double* CopyMemmoveDoubles(double* _First, double* _Last, double* _Dest, std.ho* allocator, std._Really_trivial_ptr_iterator_tag category, std.cl tag)
    {
        uint byteCount = (uint)((nint)_Last - (nint)_First);
        memmove(_Dest, _First, byteCount);
        return (double*)((nint)_Dest + byteCount);
    }

    /// <summary>
    /// Same 32-bit write-back, for double iterators.
    /// </summary>
    internal static unsafe void SeekDoubleIterator(double** _It, double* _UIt)
    {
        *(int*)_It = (int)_UIt;
    }
    /// <summary>
    /// Plain pointer-range copy with no allocator. The result matches the uninitialized-move and
    /// memmove-copy helpers above.
    /// </summary>
    internal static unsafe RoofCalc.CRoofArea** MemmoveAreas(RoofCalc.CRoofArea** _First, RoofCalc.CRoofArea** _Last, RoofCalc.CRoofArea** _Dest)
    {
        uint byteCount = (uint)((nint)_Last - (nint)_First);
        memmove(_Dest, _First, byteCount);
        return (RoofCalc.CRoofArea**)((nint)_Dest + byteCount);
    }

    internal static unsafe RoofCalc.CRoofEdge** MemmoveEdges(RoofCalc.CRoofEdge** _First, RoofCalc.CRoofEdge** _Last, RoofCalc.CRoofEdge** _Dest)
    {
        uint byteCount = (uint)((nint)_Last - (nint)_First);
        memmove(_Dest, _First, byteCount);
        return (RoofCalc.CRoofEdge**)((nint)_Dest + byteCount);
    }

    internal static unsafe double* MemmoveDoubles(double* _First, double* _Last, double* _Dest)
    {
        uint byteCount = (uint)((nint)_Last - (nint)_First);
        memmove(_Dest, _First, byteCount);
        return (double*)((nint)_Dest + byteCount);
    }

    /// <summary>
    /// Sets the record's starting state. The int at 0 becomes 1, and both index fields at 4 and 8
    /// become -1, which the predicates below treat as unset. The byte at 40 becomes 1, the byte at
    /// 41 becomes 0, and the doubles at 24 and 32 are zeroed.
    /// </summary>
    internal static unsafe void InitClippDes(RoofCalc.CRoofClippDes* self)
    {
        *(int*)self = 1;
        *(int*)((nint)self + 4) = -1;
        *(int*)((nint)self + 8) = -1;
        *(sbyte*)((nint)self + 40) = 1;
        *(sbyte*)((nint)self + 41) = 0;
        *(double*)((nint)self + 16 + 8) = 0.0;
        *(double*)((nint)self + 16 + 16) = 0.0;
    }

    /// <summary>
    /// An index field counts as set when it is non-negative. This returns true only when the first
    /// index at 4 is set and the second at 8 is not. With first -1 and second 2, this method,
    /// ClippDesHasBoth and ClippDesHasNone all return false.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool ClippDesHasFirstOnly(RoofCalc.CRoofClippDes* self)
    {
        return *(int*)((nint)self + 4) >= 0 && *(int*)((nint)self + 8) < 0;
    }
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool ClippDesHasBoth(RoofCalc.CRoofClippDes* self)
    {
        return *(int*)((nint)self + 4) >= 0 && *(int*)((nint)self + 8) >= 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool ClippDesHasNone(RoofCalc.CRoofClippDes* self)
    {
        return *(int*)((nint)self + 4) < 0 && *(int*)((nint)self + 8) < 0;
    }

    /// <summary>
    /// Returns both indices to -1 so ClippDesHasNone becomes true. The int at 0, the flag bytes and
    /// the doubles keep their current values.
    /// </summary>
    internal static unsafe void ResetClippDes(RoofCalc.CRoofClippDes* self)
    {
        *(int*)((nint)self + 4) = -1;
        *(int*)((nint)self + 8) = -1;
    }

    /// <summary>
    /// Passes the polygon embedded at offset 24 of the area, the item index and the ray straight to
    /// akm, and returns its answer.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool AreaCheckRay(RoofCalc.CRoofArea* self, int item, RoofCalc.RoofMath.CEqRay* ray)
    {
        return akm((RoofCalc.RoofMath.CPolygon*)((nint)self + 24), item, ray);
    }
    /// <summary>
    /// The edge holds an int at offset 16 that is passed to bcf along with Parent and true, and an
    /// item index at offset 20. If bcf yields no area, the result is false and akm is never called.
    /// Otherwise the found area's polygon at offset 24 and the item index go to akm, as in
    /// AreaCheckRay.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool EdgeCheckRay(RoofCalc.CRoofEdge* self, RoofCalc.CRoof* Parent, RoofCalc.RoofMath.CEqRay* Ray)
    {
        RoofCalc.CRoofArea* pP1 = bcf(Parent, true, *(int*)((nint)self + 16));
        if (pP1 != null)
        {
            int item = *(int*)((nint)self + 20);
            return akm((RoofCalc.RoofMath.CPolygon*)((nint)pP1 + 24), item, Ray);
        }
        return false;
    }

    /// <summary>
    /// The roof is embedded in the layer at offset 8, the same address GetLayerRoof returns. bbr
    /// therefore runs in place, and no memory is released here.
    /// </summary>
    internal static unsafe void DestroyLayer(RoofCalc.CRoofLayer* self)
    {
        bbr((RoofCalc.CRoof*)((nint)self + 8));
    }

    internal static unsafe RoofCalc.CRoof* GetLayerRoof(RoofCalc.CRoofLayer* self)
    {
        return (RoofCalc.CRoof*)((nint)self + 8);
    }

    /// <summary>
    /// The area holds a pointer array whose begin is at offset 76 and whose used end is at 80. The
    /// byte span shifted by 2 is the number of 4-byte entries.
    /// </summary>
    internal static unsafe int AreaEdgeCount(RoofCalc.CRoofArea* self)
    {
        return *(int*)((nint)self + 76 + 4) - *(int*)((nint)self + 76) >> 2;
    }
    internal static unsafe RoofCalc.CRoofNet* ConstructRoofNet(RoofCalc.CRoofNet* self)
    {
        RoofCalc.CRoof* memory = (RoofCalc.CRoof*)@new(184u);
        RoofCalc.CRoof* roof = null;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                roof = bbp(memory);
                constructed = true;
            }
            else
            {
                roof = null;
                constructed = true;
            }
        }
        finally
        {
            if (!constructed)
            {
                delete(memory, 184u);
            }
        }
        *(int*)self = (int)roof;
        return self;
    }

    /// <summary>
    /// Reverses ConstructRoofNet: a null stored pointer is skipped, otherwise bbr runs on the roof
    /// and the same 184-byte size goes to delete. The stored word is left as is, so this must run
    /// at most once per construction.
    /// </summary>
    internal static unsafe void DestroyRoofNet(RoofCalc.CRoofNet* self)
    {
        uint roof = *(uint*)self;
        if (roof != 0)
        {
            bbr((RoofCalc.CRoof*)roof);
            delete((RoofCalc.CRoof*)roof, 184u);
        }
    }

    internal static unsafe void DestroyProfile(WAPI_PROFILE* pProfile)
    {
        bbv(pProfile);
    }
    /// <summary>
    /// Coordinates live at offsets 8 (x) and 16 (y), and the word at 0 is left alone. Adds P in
    /// place and returns self for chaining. Example: (1,2) plus (3,-1) leaves self at (4,1).
    /// </summary>
    internal static unsafe RoofCalc.RoofMath.CXY* AddXY(RoofCalc.RoofMath.CXY* self, RoofCalc.RoofMath.CXY* P)
    {
        *(double*)((nint)self + 8) = *(double*)((nint)P + 8) + *(double*)((nint)self + 8);
        *(double*)((nint)self + 16) = *(double*)((nint)P + 16) + *(double*)((nint)self + 16);
        return self;
    }

    /// <summary>
    /// Subtracts P from self in place; (4,1) minus (3,-1) leaves (1,2).
    /// </summary>
    internal static unsafe RoofCalc.RoofMath.CXY* SubtractXY(RoofCalc.RoofMath.CXY* self, RoofCalc.RoofMath.CXY* P)
    {
        *(double*)((nint)self + 8) = *(double*)((nint)self + 8) - *(double*)((nint)P + 8);
        *(double*)((nint)self + 16) = *(double*)((nint)self + 16) - *(double*)((nint)P + 16);
        return self;
    }

    /// <summary>
    /// Measures only the horizontal distance; the z values at offset 24 are not read. Example:
    /// (0,0,5) and (3,4,-2) give 5.
    /// </summary>
    internal static unsafe double PlanarDistance(RoofCalc.RoofMath.CXYZ* self, RoofCalc.RoofMath.CXYZ* P2)
    {
        double dx = *(double*)((nint)self + 8) - *(double*)((nint)P2 + 8);
        double dy = *(double*)((nint)self + 16) - *(double*)((nint)P2 + 16);
        return Math.Sqrt(dy * dy + dx * dx);
    }

    /// <summary>
    /// In-place componentwise sum over x, y and z at offsets 8, 16 and 24. SubtractXYZ does the
    /// same as self minus P.
    /// </summary>
    internal static unsafe RoofCalc.RoofMath.CXYZ* AddXYZ(RoofCalc.RoofMath.CXYZ* self, RoofCalc.RoofMath.CXYZ* P)
    {
        *(double*)((nint)self + 8) = *(double*)((nint)P + 8) + *(double*)((nint)self + 8);
        *(double*)((nint)self + 16) = *(double*)((nint)P + 16) + *(double*)((nint)self + 16);
        *(double*)((nint)self + 24) = *(double*)((nint)P + 24) + *(double*)((nint)self + 24);
        return self;
    }

    internal static unsafe RoofCalc.RoofMath.CXYZ* SubtractXYZ(RoofCalc.RoofMath.CXYZ* self, RoofCalc.RoofMath.CXYZ* P)
    {
        *(double*)((nint)self + 8) = *(double*)((nint)self + 8) - *(double*)((nint)P + 8);
        *(double*)((nint)self + 16) = *(double*)((nint)self + 16) - *(double*)((nint)P + 16);
        *(double*)((nint)self + 24) = *(double*)((nint)self + 24) - *(double*)((nint)P + 24);
        return self;
    }

    /// <summary>
    /// Unpacks the point's x, y and z from offsets 8, 16 and 24, and hands them to bty for this
    /// area.
    /// </summary>
    internal static unsafe void AreaSetPoint(RoofCalc.CRoofArea* self, RoofCalc.RoofMath.CXYZ* Point)
    {
        bty(self, *(double*)((nint)Point + 8), *(double*)((nint)Point + 16), *(double*)((nint)Point + 24));
    }

    /// <summary>
    /// Copies the type word at 0 and the doubles at 8, 24 and 32 from E; all other bytes of self
    /// keep their values. Returns self for chaining.
    /// </summary>
    internal static unsafe RoofCalc.CEavesPoint* CopyEavesPoint(RoofCalc.CEavesPoint* self, RoofCalc.CEavesPoint* E)
    {
        *(int*)self = *(int*)E;
        *(double*)((nint)self + 8) = *(double*)((nint)E + 8);
        *(double*)((nint)self + 16 + 8) = *(double*)((nint)E + 16 + 8);
        *(double*)((nint)self + 16 + 16) = *(double*)((nint)E + 16 + 16);
        return self;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsEavesType1(RoofCalc.CEavesPoint* self)
    {
        return *(int*)self == 1;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsEavesType2(RoofCalc.CEavesPoint* self)
    {
        return *(int*)self == 2;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsEavesType3(RoofCalc.CEavesPoint* self)
    {
        return *(int*)self == 3;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsEavesType4(RoofCalc.CEavesPoint* self)
    {
        return *(int*)self == 4;
    }

    /// <summary>
    /// True for every type outside 1 to 4, including 0 and negative values. Exactly one of the five
    /// IsEavesType predicates therefore holds for any stored type.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsEavesTypeOther(RoofCalc.CEavesPoint* self)
    {
        int type = *(int*)self;
        return ((type != 1 && type != 2 && type != 3 && type != 4) ? 1 : 0) != 0;
    }
    /// <summary>
    /// Stores the two point addresses as 32-bit words at offsets 0 and 4. The points themselves are
    /// not copied, so they must outlive the line.
    /// </summary>
    internal static unsafe RoofCalc.CPolyConnectionLine* InitPolyConnectionLine(RoofCalc.CPolyConnectionLine* self, RoofCalc.RoofMath.CPolygonPoint* pP1, RoofCalc.RoofMath.CPolygonPoint* pP2)
    {
        *(int*)self = (int)pP1;
        *(int*)((nint)self + 4) = (int)pP2;
        return self;
    }
    /// <summary>
    /// The eaves points form an array of 40-byte records whose header sits at offset 472, with
    /// begin in its first word and used end in its second. Negative or too-large indices return
    /// null. Example: begin B and end B+200 hold 5 points, so item 5 returns null and item 2
    /// returns B+80.
    /// </summary>
    internal static unsafe RoofCalc.CEavesPoint* GetEavesPoint(RoofCalc.CRoofSection* self, int item)
    {
        if (item < 0)
        {
            return null;
        }
        std.dk* points = (std.dk*)((nint)self + 472);
        // Dividing the byte span by 40 gives the point count; integer division drops any partial
        // record.
        if (item >= (*(int*)((nint)points + 4) - *(int*)points) / 40)
        {
            return null;
        }
        return (RoofCalc.CEavesPoint*)(item * 40 + *(int*)points);
    }

    /// <summary>
    /// The collection is embedded at offset 124 of the roof, and its address is returned without a
    /// copy.
    /// </summary>
    internal static unsafe std.dm* GetRoofCollection(RoofCalc.CRoof* self)
    {
        return (std.dm*)((nint)self + 124);
    }
    /// <summary>
    /// Copies the section's scalar fields one by one from P. It then passes the eaves-point arrays
    /// at 472 to cnq, the members at 184 to azr and the areas at 256 to btx, and copies the int at
    /// 500 last. The word at offset 0 is not copied. Returns self.
    /// </summary>
    internal static unsafe RoofCalc.CRoofSection* CopyRoofSection(RoofCalc.CRoofSection* self, RoofCalc.CRoofSection* P)
    {
        *(int*)((nint)self + 4) = *(int*)((nint)P + 4);
        *(double*)((nint)self + 8) = *(double*)((nint)P + 8);
        *(double*)((nint)self + 16) = *(double*)((nint)P + 16);
        *(double*)((nint)self + 24) = *(double*)((nint)P + 24);
        *(double*)((nint)self + 32) = *(double*)((nint)P + 32);
        *(double*)((nint)self + 56) = *(double*)((nint)P + 56);
        *(double*)((nint)self + 64) = *(double*)((nint)P + 64);
        *(double*)((nint)self + 72) = *(double*)((nint)P + 72);
        *(double*)((nint)self + 80) = *(double*)((nint)P + 80);
        *(double*)((nint)self + 88) = *(double*)((nint)P + 88);
        *(double*)((nint)self + 96) = *(double*)((nint)P + 96);
        *(int*)((nint)self + 104) = *(int*)((nint)P + 104);
        *(int*)((nint)self + 108) = *(int*)((nint)P + 108);
        *(int*)((nint)self + 112) = *(int*)((nint)P + 112);
        *(int*)((nint)self + 116) = *(int*)((nint)P + 116);
        *(int*)((nint)self + 156) = *(int*)((nint)P + 156);
        *(int*)((nint)self + 160) = *(int*)((nint)P + 160);
        *(int*)((nint)self + 164) = *(int*)((nint)P + 164);
        *(int*)((nint)self + 496) = *(int*)((nint)P + 496);
        *(int*)((nint)self + 120) = *(int*)((nint)P + 120);
        *(int*)((nint)self + 124) = *(int*)((nint)P + 124);
        *(int*)((nint)self + 128) = *(int*)((nint)P + 128);
        *(int*)((nint)self + 132) = *(int*)((nint)P + 132);
        *(int*)((nint)self + 136) = *(int*)((nint)P + 136);
        *(int*)((nint)self + 140) = *(int*)((nint)P + 140);
        *(int*)((nint)self + 144) = *(int*)((nint)P + 144);
        *(int*)((nint)self + 148) = *(int*)((nint)P + 148);
        *(int*)((nint)self + 152) = *(int*)((nint)P + 152);
        *(byte*)((nint)self + 168) = *(byte*)((nint)P + 168);
        *(byte*)((nint)self + 169) = *(byte*)((nint)P + 169);
        *(byte*)((nint)self + 170) = *(byte*)((nint)P + 170);
        *(byte*)((nint)self + 171) = *(byte*)((nint)P + 171);
        *(byte*)((nint)self + 172) = *(byte*)((nint)P + 172);
        *(byte*)((nint)self + 173) = *(byte*)((nint)P + 173);
        *(byte*)((nint)self + 174) = *(byte*)((nint)P + 174);
        *(byte*)((nint)self + 175) = *(byte*)((nint)P + 175);
        *(byte*)((nint)self + 176) = *(byte*)((nint)P + 176);
        cnq((std.dk*)((nint)self + 472), (std.dk*)((nint)P + 472));
        azr((RoofCalc.CMStrecke*)((nint)self + 184), (RoofCalc.CMStrecke*)((nint)P + 184));
        btx((RoofCalc.CRoofArea*)((nint)self + 256), (RoofCalc.CRoofArea*)((nint)P + 256));
        *(int*)((nint)self + 500) = *(int*)((nint)P + 500);
        return self;
    }

    /// <summary>
    /// Does nothing; members embedded in the section are not released here.
    /// </summary>
    internal static unsafe void DestroyRoofSection(RoofCalc.CRoofSection* self)
    {
    }

}
