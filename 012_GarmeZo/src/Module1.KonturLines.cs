/*
 * Reads and writes contour, line-storage, matrix and segment data through raw pointers at fixed
 * byte offsets, not through fields. Contour lines are 104-byte records held in a growable block of
 * three 32-bit addresses: the first record, one past the last record, and the end of capacity. The
 * Kontur helpers find that block at offset 4 of a contour, and the Vector, Iterator, Values,
 * Backout and allocation helpers count, walk, append to and size it. Addresses are stored and
 * compared as 32-bit ints, so every layout here assumes 4-byte pointers. The Matrix32, Matrix43
 * and Strecke helpers fill, copy and apply 2D and 3D transforms, and they measure, stretch and
 * intersect line segments; their doubles start at offset 8 of each block.
 */
using System;

internal partial class Module1 {
    /// <summary>
    /// Counts the lines as the byte distance between the words at offsets 8 and 4 of the contour,
    /// divided by the 104-byte record size. It then passes each index in order to atx with dCatch
    /// and item. It returns true at the first index atx accepts, so later lines are not visited. A
    /// contour with no lines returns false.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool KonturCatch(RoofCalc.CKontur* kontur, double dCatch, int item) {
        int count = (*(int*)((nint) kontur + 4 + 4) - *(int*)((nint) kontur + 4)) / 104;
        for (int index = 0; index < count; index = index + 1) {
            if (atx(kontur, index, dCatch, item)) {
                return true;
            }
        }
        return false;
    }
    
    /// <summary>
    /// Runs the same scan as KonturCatch, but asks aty about each index and passes lStartEndFlag
    /// through. It stops at the first hit and returns false for an empty contour.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool KonturCatchEnd(RoofCalc.CKontur* kontur, double dCatch, int item, int lStartEndFlag) {
        int count = (*(int*)((nint) kontur + 4 + 4) - *(int*)((nint) kontur + 4)) / 104;
        for (int index = 0; index < count; index = index + 1) {
            if (aty(kontur, index, dCatch, item, lStartEndFlag)) {
                return true;
            }
        }
        return false;
    }
    
    /// <summary>
    /// Returns the address of the line record at position item, or a null pointer when item is
    /// negative or not less than the line count. Example: with three lines, item 2 gives the record
    /// 208 bytes past the first one, and item 3 gives null.
    /// </summary>
    internal static unsafe RoofCalc.CKonturLine* KonturGetLine(RoofCalc.CKontur* kontur, int item) {
        if (item < 0) {
            return (RoofCalc.CKonturLine*) 0;
        }
        std.fr* lineVector;
        // The contour's line storage starts at offset 4. Its first word is the address of the
        // first record, and the next word is the address one past the last.
        RoofCalc.CKontur* lines = (RoofCalc.CKontur*) ((nint) kontur + 4);
        lineVector = (std.fr*) lines;
        if (item >= (*(int*)((nint) lineVector + 4) - *(int*)lineVector) / 104) {
            return (RoofCalc.CKonturLine*) 0;
        }
        return (RoofCalc.CKonturLine*) (item * 104 + *(int*) lines);
    }
    
    /// <summary>
    /// Passes the line storage at offset 4 of the contour to aul.
    /// </summary>
    internal static unsafe void KonturReset(RoofCalc.CKontur* kontur) {
        aul((std.fr*) ((nint) kontur + 4));
    }
    
    /// <summary>
    /// Divides the byte span between the last and first record addresses by 104. An empty or zeroed
    /// contour gives 0.
    /// </summary>
    internal static unsafe int KonturLineCount(RoofCalc.CKontur* kontur) {
        return (*(int*)((nint) kontur + 4 + 4) - *(int*)((nint) kontur + 4)) / 104;
    }
    
    /// <summary>
    /// True when the two iterators hold different addresses. Only the stored address word is
    /// compared.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool ConstIteratorNotEqual(std.fo* iterator, std.fo* _Right) {
        return (*(int*) iterator == *(int*) _Right ? 1 : 0) == 0;
    }
    
    /// <summary>
    /// An iterator is a single word holding the address of the current record, so dereferencing
    /// just returns that word.
    /// </summary>
    internal static unsafe RoofCalc.CKonturLine* IteratorDeref(std.fq* iterator) {
        return (RoofCalc.CKonturLine*) (*(int*) iterator);
    }
    
    internal static unsafe RoofCalc.CKonturLine* UncheckedLine(RoofCalc.CKonturLine* _Ptr) {
        return _Ptr;
    }
    
    /// <summary>
    /// Has no range check: _Pos is scaled by 104 and added to the first-record address. Callers
    /// must keep _Pos below VectorSize.
    /// </summary>
    internal static unsafe RoofCalc.CKonturLine* VectorAt(std.fr* vector, uint _Pos) {
        return (RoofCalc.CKonturLine*) ((int) (_Pos * 104) + *(int*) vector);
    }
    
    /// <summary>
    /// Takes the element count from the first two words as (last - first) / 104.
    /// </summary>
    internal static unsafe uint VectorSize(std.fr* vector) {
        return (uint) ((*(int*)((nint) vector + 4) - *(int*) vector) / 104);
    }
    
    /// <summary>
    /// Writes the one-past-last address into result and returns result, so the call can be used
    /// inline.
    /// </summary>
    internal static unsafe std.fq* VectorEnd(std.fr* vector, std.fq* result) {
        *(int*) result = *(int*)((nint) vector + 4);
        return result;
    }
    
    /// <summary>
    /// Copies the first-record address into result.
    /// </summary>
    internal static unsafe std.fq* VectorBegin(std.fr* vector, std.fq* result) {
        *(int*) result = *(int*) vector;
        return result;
    }
    
    /// <summary>
    /// Goes straight to VectorEmplaceBack, so both append paths behave identically.
    /// </summary>
    internal static unsafe void VectorPushBack(std.fr* vector, RoofCalc.CKonturLine* _Val) {
        VectorEmplaceBack(vector, _Val);
    }
    
    /// <summary>
    /// Appends one record. When the last and capacity-end words differ, there is room: atm builds
    /// the new record in place at the old last address, and last moves forward 104 bytes. When the
    /// two words are equal, the storage is full, and the vector, the append position and the value
    /// are handed to avv instead.
    /// </summary>
    internal static unsafe void VectorEmplaceBack(std.fr* vector, RoofCalc.CKonturLine* value) {
        uint last = (uint) (*(int*)((nint) vector + 4));
        int hasCapacity;
        if (*(int*)((nint) vector + 8) == (int) last) {
            hasCapacity = 0;
        } else {
            hasCapacity = 1;
        }
        if (hasCapacity != 0) {
            atm((RoofCalc.CKonturLine*) last, value);
            *(int*)((nint) vector + 4) = *(int*)((nint) vector + 4) + 104;
        } else {
            avv(vector, (RoofCalc.CKonturLine*) last, value);
        }
    }
    
    /// <summary>
    /// Does what the spare-room branch of VectorEmplaceBack does, but without the check, so it
    /// always writes at the last address. Callers must first see HasUnusedCapacity return true.
    /// </summary>
    internal static unsafe void VectorConstructLast(std.fr* vector, RoofCalc.CKonturLine* value) {
        atm((RoofCalc.CKonturLine*) (*(int*)((nint) vector + 4)), value);
        *(int*)((nint) vector + 4) = *(int*)((nint) vector + 4) + 104;
    }
    
    /// <summary>
    /// Passes the whole vector to avf.
    /// </summary>
    internal static unsafe void VectorDestroy(std.fr* vector) {
        avf(vector);
    }
    
    /// <summary>
    /// Zeroes first, last and capacity-end, so size and capacity both read 0 and no storage is
    /// attached.
    /// </summary>
    internal static unsafe std.fr* VectorInit(std.fr* vector) {
        *(int*) vector = 0;
        *(int*)((nint) vector + 4) = 0;
        *(int*)((nint) vector + 8) = 0;
        return vector;
    }
    
    /// <summary>
    /// Empties the int storage by moving the last word back to the first. Capacity is kept, so
    /// later appends reuse the same memory.
    /// </summary>
    internal static unsafe void IntVectorClear(std.dp* vector) {
        *(int*)((nint) vector + 4) = *(int*) vector;
    }
    
    /// <summary>
    /// Passes the int storage and the value pointer to aut.
    /// </summary>
    internal static unsafe void IntVectorPushBack(std.dp* vector, int* _Val) {
        aut(vector, _Val);
    }
    
    /// <summary>
    /// Equal when both iterators hold the same record address.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool ConstIteratorEqual(std.fo* iterator, std.fo* _Right) {
        return *(int*) iterator == *(int*) _Right;
    }
    
    internal static unsafe RoofCalc.CKonturLine* ConstIteratorDeref(std.fo* iterator) {
        return (RoofCalc.CKonturLine*) (*(int*) iterator);
    }
    
    /// <summary>
    /// Steps to the next record by adding the 104-byte record size to the stored address.
    /// </summary>
    internal static unsafe std.fq* IteratorIncrement(std.fq* iterator) {
        *(int*) iterator = *(int*) iterator + 104;
        return iterator;
    }
    
    /// <summary>
    /// Stores only the record address; _Pvector is accepted but not kept.
    /// </summary>
    internal static unsafe std.fq* IteratorInit(std.fq* iterator, RoofCalc.CKonturLine* _Parg, std._Container_base0* _Pvector) {
        *(int*) iterator = (int) _Parg;
        return iterator;
    }
    
    /// <summary>
    /// Returns the address of the one-past-last word at offset 4, so callers can read or overwrite
    /// that word directly.
    /// </summary>
    internal static unsafe RoofCalc.CKonturLine** LastPtr(std.fs* values) {
        return (RoofCalc.CKonturLine**) ((nint) values + 4);
    }
    
    internal static unsafe RoofCalc.CKonturLine** LastPtrConst(std.fs* values) {
        return (RoofCalc.CKonturLine**) ((nint) values + 4);
    }
    
    /// <summary>
    /// The first-record word sits at offset 0, so the block's own address serves as that slot.
    /// </summary>
    internal static unsafe RoofCalc.CKonturLine** FirstPtr(std.fs* values) {
        return (RoofCalc.CKonturLine**) values;
    }
    
    internal static unsafe RoofCalc.CKonturLine** FirstPtrConst(std.fs* values) {
        return (RoofCalc.CKonturLine**) values;
    }
    
    /// <summary>
    /// The values view and the allocator view start at the same address; only the pointer type
    /// changes.
    /// </summary>
    internal static unsafe std.ft* GetValues(std.fs* values) {
        return (std.ft*) values;
    }
    
    internal static unsafe std.fu* GetAllocator(std.fs* values) {
        return (std.fu*) values;
    }
    
    internal static unsafe void ValuesDestroy(std.fs* values) {
    }
    
    internal static unsafe std.fs* ValuesInit(std.fs* values) {
        *(int*) values = 0;
        *(int*)((nint) values + 4) = 0;
        *(int*)((nint) values + 8) = 0;
        return values;
    }
    
    internal static unsafe void OrphanRange(std.fr* vector, RoofCalc.CKonturLine* first, RoofCalc.CKonturLine* last) {
    }
    
    /// <summary>
    /// True when the capacity-end word differs from the last word, meaning at least one more record
    /// fits in the current allocation. A zeroed block has both words at 0 and reports false.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool HasUnusedCapacity(std.fr* vector) {
        int result;
        if (*(int*)((nint) vector + 8) == *(int*)((nint) vector + 4)) {
            result = 0;
        } else {
            result = 1;
        }
        return result != 0;
    }
    
    /// <summary>
    /// Applies the same test as HasUnusedCapacity to the int storage.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool IntHasUnusedCapacity(std.dp* vector) {
        int result;
        if (*(int*)((nint) vector + 8) == *(int*)((nint) vector + 4)) {
            result = 0;
        } else {
            result = 1;
        }
        return result != 0;
    }
    
    internal static unsafe std.ft* PairGetValues(std.fv* pair) {
        return (std.ft*) pair;
    }
    
    internal static unsafe std.fu* PairGetAllocator(std.fv* pair) {
        return (std.fu*) pair;
    }
    
    internal static unsafe void CompatCheck(std.fo* iterator, std.fo* _Right) {
    }
    
    /// <summary>
    /// Advances the stored address by one 104-byte record.
    /// </summary>
    internal static unsafe std.fo* ConstIteratorIncrement(std.fo* iterator) {
        *(int*) iterator = *(int*) iterator + 104;
        return iterator;
    }
    
    internal static unsafe std.fo* ConstIteratorInit(std.fo* iterator, RoofCalc.CKonturLine* _Parg, std._Container_base0* _Pvector) {
        *(int*) iterator = (int) _Parg;
        return iterator;
    }
    
    /// <summary>
    /// The capacity-end word is the third word, at offset 8.
    /// </summary>
    internal static unsafe RoofCalc.CKonturLine** EndPtr(std.fs* values) {
        return (RoofCalc.CKonturLine**) ((nint) values + 8);
    }
    
    internal static unsafe RoofCalc.CKonturLine** EndPtrConst(std.fs* values) {
        return (RoofCalc.CKonturLine**) ((nint) values + 8);
    }
    
    internal static unsafe std.ft* GetValuesConst(std.fs* values) {
        return (std.ft*) values;
    }
    
    /// <summary>
    /// Counts the records that fit in the current allocation as (end - first) / 104.
    /// </summary>
    internal static unsafe uint VectorCapacity(std.fr* vector) {
        return (uint) ((*(int*)((nint) vector + 8) - *(int*) vector) / 104);
    }
    
    internal static unsafe std.ft* PairGetValuesConst(std.fv* pair) {
        return (std.ft*) pair;
    }
    
    internal static unsafe std.ft* ForwardValues(std.ft* _Val) {
        return _Val;
    }
    
    internal static unsafe RoofCalc.CKonturLine* ForwardLine(RoofCalc.CKonturLine* _Arg) {
        return _Arg;
    }
    
    internal static unsafe RoofCalc.CKonturLine* UnfancyLine(RoofCalc.CKonturLine* _Ptr) {
        return _Ptr;
    }
    
    internal static unsafe void AllocatorConstruct(std.fu* allocator, RoofCalc.CKonturLine* _Ptr, RoofCalc.CKonturLine* value) {
        atm(_Ptr, value);
    }
    
    internal static unsafe int* ForwardInt(int* _Arg) {
        return _Arg;
    }
    
    internal static unsafe int* UnfancyInt(int* _Ptr) {
        return _Ptr;
    }
    
    /// <summary>
    /// Copies one int from value into the slot.
    /// </summary>
    internal static unsafe void IntAllocatorConstruct(std.ec* allocator, int* _Ptr, int* value) {
        *_Ptr = *value;
    }
    
    /// <summary>
    /// Zeroes the three words, giving empty storage just as VectorInit does. The tag only selects
    /// this overload.
    /// </summary>
    internal static unsafe std.fv* PairInit(std.fv* pair, std._Zero_then_variadic_args_t tag) {
        *(int*) pair = 0;
        *(int*)((nint) pair + 4) = 0;
        *(int*)((nint) pair + 8) = 0;
        return pair;
    }
    
    internal static unsafe std.ft* VectorValuesInit(std.ft* values) {
        *(int*) values = 0;
        *(int*)((nint) values + 4) = 0;
        *(int*)((nint) values + 8) = 0;
        return values;
    }
    
    /// <summary>
    /// Picks the new capacity for an append that needs _Newsize records. It grows the current
    /// capacity by half and takes the larger of that and _Newsize. Example: capacity 10 gives 10 +
    /// 5 = 15, so a request for 11 gets 15 and a request for 20 gets 20. Capacity 0 gives 0, so a
    /// request for 1 gets 1. When adding the half would pass the 41297762 cap, _Newsize is returned
    /// unchanged.
    /// </summary>
    internal static unsafe uint CalculateGrowth(std.fr* vector, uint _Newsize) {
        uint oldCapacity = (uint) ((*(int*)((nint) vector + 8) - *(int*) vector) / 104);
        uint geometric;
        uint half = oldCapacity >> 1;
        // Written as old > cap - half so that the comparison itself cannot overflow a uint.
        if ((uint) oldCapacity > 41297762 - half) {
            return (uint) _Newsize;
        }
        geometric = half + (uint) oldCapacity;
        uint result;
        if ((uint) geometric >= (uint) _Newsize) {
            result = geometric;
        } else {
            result = (uint) _Newsize;
        }
        return (uint) result;
    }
    
    /// <summary>
    /// Hands the range and the vector, viewed as its allocator, to aws. No end position is
    /// returned.
    /// </summary>
    internal static unsafe void MoveRange(std.fr* vector, RoofCalc.CKonturLine* _First, RoofCalc.CKonturLine* _Last, RoofCalc.CKonturLine* _Dest) {
        aws(_First, _Last, _Dest, (std.fu*) vector);
    }
    
    /// <summary>
    /// Same hand-off as MoveRange, but to awp, whose result is passed back.
    /// </summary>
    internal static unsafe RoofCalc.CKonturLine* MoveRangeReturnEnd(std.fr* vector, RoofCalc.CKonturLine* _First, RoofCalc.CKonturLine* _Last, RoofCalc.CKonturLine* _Dest) {
        return awp(_First, _Last, _Dest, (std.fu*) vector);
    }
    
    /// <summary>
    /// 41297762 is the largest record count whose byte size, count * 104 = 4294967248, still fits
    /// in a uint. One more record would need 4294967352 bytes.
    /// </summary>
    internal static unsafe uint VectorMaxSize(std.fr* vector) {
        return 41297762;
    }
    
    internal static unsafe RoofCalc.CKonturLine* AllocateLines(std.fu* allocator, uint _Count) {
        uint size = _Count * 104;
        void* memory;
        if (41297762 < _Count) {
            memory = aez(uint.MaxValue);
        } else if (size >= 4096) {
            memory = aez(size);
        } else if (size != 0) {
            memory = @new(size);
        } else {
            memory = null;
        }
        return (RoofCalc.CKonturLine*) memory;
    }
    
    internal static unsafe std.fu* AllocatorSelf(std.fu* allocator) {
        return allocator;
    }
    
    /// <summary>
    /// Forwards to ars with the int storage viewed as its allocator.
    /// </summary>
    internal static unsafe int* IntMoveRange(std.dp* vector, int* _First, int* _Last, int* _Dest) {
        return ars(_First, _Last, _Dest, (std.ec*) vector);
    }
    
    /// <summary>
    /// Returns the same record cap as VectorMaxSize.
    /// </summary>
    internal static unsafe uint AllocatorMaxSize(std.fu* allocator) {
        return 41297762;
    }
    
    internal static unsafe std.fu* GetAllocatorConst(std.fs* values) {
        return (std.fu*) values;
    }
    
    internal static unsafe void MoveRangeTagged(std.fr* vector, RoofCalc.CKonturLine* _First, RoofCalc.CKonturLine* _Last, RoofCalc.CKonturLine* _Dest, std.ac tag) {
        aws(_First, _Last, _Dest, (std.fu*) vector);
    }
    
    internal static unsafe std.fu* PairGetAllocatorConst(std.fv* pair) {
        return (std.fu*) pair;
    }
    
    /// <summary>
    /// Reads the addresses held in the two slots and returns how many 104-byte records lie between
    /// them.
    /// </summary>
    internal static unsafe int LineDistance(RoofCalc.CKonturLine** _First, RoofCalc.CKonturLine** _Last) {
        return (*(int*) _Last - *(int*) _First) / 104;
    }
    
    /// <summary>
    /// Returns the byte size of _Count records, clamped to uint.MaxValue above the cap. Example: 10
    /// gives 1040, and 41297763 gives uint.MaxValue. Without the clamp, that product would wrap to
    /// 56 and look like a tiny request.
    /// </summary>
    internal static uint GetSizeOfLines(uint _Count) {
        uint size = (uint) _Count * 104;
        uint result;
        if ((uint) 41297762 >= (uint) _Count) {
            result = (uint) size;
        } else {
            result = uint.MaxValue;
        }
        size = result;
        return (uint) size;
    }
    
    internal static unsafe RoofCalc.CKonturLine* GetUnwrapped(RoofCalc.CKonturLine* _Ptr) {
        return _Ptr;
    }
    
    internal static unsafe int LineDistanceTagged(RoofCalc.CKonturLine** _First, RoofCalc.CKonturLine** _Last, std.random_access_iterator_tag tag) {
        return (*(int*) _Last - *(int*) _First) / 104;
    }
    
    /// <summary>
    /// Returns _Src unchanged; count is not used.
    /// </summary>
    internal static unsafe RoofCalc.CKonturLine* GetUnwrappedN(RoofCalc.CKonturLine* _Src, int count) {
        return _Src;
    }
    
    /// <summary>
    /// Stores the plain address into the word that the wrapped pointer occupies.
    /// </summary>
    internal static unsafe void SeekWrapped(RoofCalc.CKonturLine** _It, RoofCalc.CKonturLine* _UIt) {
        *(int*) _It = (int) _UIt;
    }
    
    /// <summary>
    /// Copies the next-position word at offset 4 over the start word at offset 0 and returns it.
    /// Afterwards the backout spans no records, so the records built so far stay in place. The
    /// returned address is where the next record would go.
    /// </summary>
    internal static unsafe RoofCalc.CKonturLine* BackoutRelease(std.fz* backout) {
        int last = *(int*)((nint) backout + 4);
        *(int*) backout = last;
        return (RoofCalc.CKonturLine*) last;
    }
    
    /// <summary>
    /// A backout is three words: the start of the records built so far, the position for the next
    /// one, and the allocator. Both positions begin at _Dest, so the built range starts empty.
    /// </summary>
    internal static unsafe std.fz* BackoutInit(std.fz* backout, RoofCalc.CKonturLine* _Dest, std.fu* _Al_) {
        *(int*) backout = (int) _Dest;
        *(int*)((nint) backout + 4) = (int) _Dest;
        *(int*)((nint) backout + 8) = (int) _Al_;
        return backout;
    }
    
    internal static unsafe RoofCalc.CKonturLine* ForwardLineMove(RoofCalc.CKonturLine* _Arg) {
        return _Arg;
    }
    
    /// <summary>
    /// Builds a record at the backout's next position with atm, then advances that position by one
    /// record. Each call therefore grows the built range by 104 bytes.
    /// </summary>
    internal static unsafe void BackoutEmplaceBackMove(std.fz* backout, RoofCalc.CKonturLine* value) {
        atm((RoofCalc.CKonturLine*) (*(int*)((nint) backout + 4)), value);
        *(int*)((nint) backout + 4) = *(int*)((nint) backout + 4) + 104;
    }
    
    /// <summary>
    /// Performs the same steps as BackoutEmplaceBackMove.
    /// </summary>
    internal static unsafe void BackoutEmplaceBackCopy(std.fz* backout, RoofCalc.CKonturLine* value) {
        atm((RoofCalc.CKonturLine*) (*(int*)((nint) backout + 4)), value);
        *(int*)((nint) backout + 4) = *(int*)((nint) backout + 4) + 104;
    }
    
    internal static unsafe RoofCalc.CKonturLine* ForwardLineCopy(RoofCalc.CKonturLine* _Arg) {
        return _Arg;
    }
    
    /// <summary>
    /// Both the move and copy forms construct through atm with the same arguments.
    /// </summary>
    internal static unsafe void AllocatorConstructMove(std.fu* allocator, RoofCalc.CKonturLine* _Ptr, RoofCalc.CKonturLine* value) {
        atm(_Ptr, value);
    }
    
    internal static unsafe RoofCalc.CKonturLine* ForwardLineConst(RoofCalc.CKonturLine* _Arg) {
        return _Arg;
    }
    
    internal static unsafe void AllocatorConstructCopy(std.fu* allocator, RoofCalc.CKonturLine* _Ptr, RoofCalc.CKonturLine* value) {
        atm(_Ptr, value);
    }
    
    /// <summary>
    /// The 2D matrix keeps six doubles from offset 8: a 2x2 part at 8, 16, 24 and 32, and a
    /// translation pair at 40 and 48. Identity puts 1 at 8 and 32 and zeroes the other four.
    /// </summary>
    internal static unsafe void Matrix32SetIdentity(RoofCalc.RoofMath.CMatrix32* matrix) {
        *(double*)((nint) matrix + 8) = 1;
        *(double*)((nint) matrix + 16) = 0;
        *(double*)((nint) matrix + 24) = 0;
        *(double*)((nint) matrix + 32) = 1;
        *(double*)((nint) matrix + 40) = 0;
        *(double*)((nint) matrix + 48) = 0;
    }
    
    /// <summary>
    /// Copies all six doubles and returns the destination so calls can be chained. Offset 0 is not
    /// touched.
    /// </summary>
    internal static unsafe RoofCalc.RoofMath.CMatrix32* Matrix32Copy(RoofCalc.RoofMath.CMatrix32* matrix, RoofCalc.RoofMath.CMatrix32* M) {
        *(double*)((nint) matrix + 8) = *(double*)((nint) M + 8);
        *(double*)((nint) matrix + 16) = *(double*)((nint) M + 16);
        *(double*)((nint) matrix + 24) = *(double*)((nint) M + 24);
        *(double*)((nint) matrix + 32) = *(double*)((nint) M + 32);
        *(double*)((nint) matrix + 40) = *(double*)((nint) M + 40);
        *(double*)((nint) matrix + 48) = *(double*)((nint) M + 48);
        return matrix;
    }
    
    /// <summary>
    /// Fills the 2x2 part from the given cosine and sine and clears the translation. No check is
    /// made that the two values form a unit pair, so other inputs also scale.
    /// </summary>
    internal static unsafe void Matrix32SetRotation(RoofCalc.RoofMath.CMatrix32* matrix, double dCos, double dSin) {
        *(double*)((nint) matrix + 8) = dCos;
        *(double*)((nint) matrix + 16) = -dSin;
        *(double*)((nint) matrix + 24) = dSin;
        *(double*)((nint) matrix + 32) = dCos;
        *(double*)((nint) matrix + 40) = 0;
        *(double*)((nint) matrix + 48) = 0;
    }
    
    /// <summary>
    /// Sets an identity 2x2 part, with x and y in the translation slots.
    /// </summary>
    internal static unsafe void Matrix32SetTranslation(RoofCalc.RoofMath.CMatrix32* matrix, double x, double y) {
        *(double*)((nint) matrix + 8) = 1;
        *(double*)((nint) matrix + 16) = 0;
        *(double*)((nint) matrix + 24) = 0;
        *(double*)((nint) matrix + 32) = 1;
        *(double*)((nint) matrix + 40) = x;
        *(double*)((nint) matrix + 48) = y;
    }
    
    /// <summary>
    /// Sums the products of the x (8), y (16) and z (24) coordinates; changing the term order only
    /// affects rounding.
    /// </summary>
    internal static unsafe double DotProduct(RoofCalc.RoofMath.CXYZ* v1, RoofCalc.RoofMath.CXYZ* v2) {
        return *(double*)((nint) v1 + 16) * *(double*)((nint) v2 + 16) + *(double*)((nint) v1 + 8) * *(double*)((nint) v2 + 8) + *(double*)((nint) v1 + 24) * *(double*)((nint) v2 + 24);
    }
    
    /// <summary>
    /// The 3D matrix keeps twelve doubles from offset 8 as four rows of three. The rows at 8, 32
    /// and 56 form the linear part, and the row at 80 holds the translation. Identity sets 8, 40
    /// and 72 to 1.
    /// </summary>
    internal static unsafe void Matrix43SetIdentity(RoofCalc.RoofMath.CMatrix43* matrix) {
        *(double*)((nint) matrix + 8) = 1;
        *(double*)((nint) matrix + 16) = 0;
        *(double*)((nint) matrix + 24) = 0;
        *(double*)((nint) matrix + 32) = 0;
        *(double*)((nint) matrix + 40) = 1;
        *(double*)((nint) matrix + 48) = 0;
        *(double*)((nint) matrix + 56) = 0;
        *(double*)((nint) matrix + 64) = 0;
        *(double*)((nint) matrix + 72) = 1;
        *(double*)((nint) matrix + 80) = 0;
        *(double*)((nint) matrix + 88) = 0;
        *(double*)((nint) matrix + 96) = 0;
    }
    
    /// <summary>
    /// Sets identity linear rows, with x, y and z in the translation row at 80, 88 and 96.
    /// </summary>
    internal static unsafe void Matrix43SetTranslation(RoofCalc.RoofMath.CMatrix43* matrix, double x, double y, double z) {
        *(double*)((nint) matrix + 8) = 1;
        *(double*)((nint) matrix + 16) = 0;
        *(double*)((nint) matrix + 24) = 0;
        *(double*)((nint) matrix + 32) = 0;
        *(double*)((nint) matrix + 40) = 1;
        *(double*)((nint) matrix + 48) = 0;
        *(double*)((nint) matrix + 56) = 0;
        *(double*)((nint) matrix + 64) = 0;
        *(double*)((nint) matrix + 72) = 1;
        *(double*)((nint) matrix + 80) = x;
        *(double*)((nint) matrix + 88) = y;
        *(double*)((nint) matrix + 96) = z;
    }
    
    /// <summary>
    /// Puts the scale factors on the diagonal at 8, 40 and 72 and clears the translation row. A
    /// zero factor flattens that axis.
    /// </summary>
    internal static unsafe void Matrix43SetScale(RoofCalc.RoofMath.CMatrix43* matrix, double x, double y, double z) {
        *(double*)((nint) matrix + 8) = x;
        *(double*)((nint) matrix + 16) = 0;
        *(double*)((nint) matrix + 24) = 0;
        *(double*)((nint) matrix + 32) = 0;
        *(double*)((nint) matrix + 40) = y;
        *(double*)((nint) matrix + 48) = 0;
        *(double*)((nint) matrix + 56) = 0;
        *(double*)((nint) matrix + 64) = 0;
        *(double*)((nint) matrix + 72) = z;
        *(double*)((nint) matrix + 80) = 0;
        *(double*)((nint) matrix + 88) = 0;
        *(double*)((nint) matrix + 96) = 0;
    }
    
    /// <summary>
    /// Leaves the first row as 1, 0, 0, puts the cosine and sine in the y-z block at 40, 48, 64 and
    /// 72, and clears the translation.
    /// </summary>
    internal static unsafe void Matrix43SetRotationX(RoofCalc.RoofMath.CMatrix43* matrix, double cosinus, double sinus) {
        *(double*)((nint) matrix + 8) = 1;
        *(double*)((nint) matrix + 16) = 0;
        *(double*)((nint) matrix + 24) = 0;
        *(double*)((nint) matrix + 32) = 0;
        *(double*)((nint) matrix + 40) = cosinus;
        *(double*)((nint) matrix + 48) = -sinus;
        *(double*)((nint) matrix + 56) = 0;
        *(double*)((nint) matrix + 64) = sinus;
        *(double*)((nint) matrix + 72) = cosinus;
        *(double*)((nint) matrix + 80) = 0;
        *(double*)((nint) matrix + 88) = 0;
        *(double*)((nint) matrix + 96) = 0;
    }
    
    /// <summary>
    /// Puts the cosine and sine in the x-z corners at 8, 24, 56 and 72, keeps 1 at 40, and clears
    /// the translation.
    /// </summary>
    internal static unsafe void Matrix43SetRotationY(RoofCalc.RoofMath.CMatrix43* matrix, double cosinus, double sinus) {
        *(double*)((nint) matrix + 8) = cosinus;
        *(double*)((nint) matrix + 16) = 0;
        *(double*)((nint) matrix + 24) = sinus;
        *(double*)((nint) matrix + 32) = 0;
        *(double*)((nint) matrix + 40) = 1;
        *(double*)((nint) matrix + 48) = 0;
        *(double*)((nint) matrix + 56) = -sinus;
        *(double*)((nint) matrix + 64) = 0;
        *(double*)((nint) matrix + 72) = cosinus;
        *(double*)((nint) matrix + 80) = 0;
        *(double*)((nint) matrix + 88) = 0;
        *(double*)((nint) matrix + 96) = 0;
    }
    
    /// <summary>
    /// Puts the cosine and sine in the x-y block at 8, 16, 32 and 40, keeps 1 at 72, and clears the
    /// translation.
    /// </summary>
    internal static unsafe void Matrix43SetRotationZ(RoofCalc.RoofMath.CMatrix43* matrix, double cosinus, double sinus) {
        *(double*)((nint) matrix + 8) = cosinus;
        *(double*)((nint) matrix + 16) = -sinus;
        *(double*)((nint) matrix + 24) = 0;
        *(double*)((nint) matrix + 32) = sinus;
        *(double*)((nint) matrix + 40) = cosinus;
        *(double*)((nint) matrix + 48) = 0;
        *(double*)((nint) matrix + 56) = 0;
        *(double*)((nint) matrix + 64) = 0;
        *(double*)((nint) matrix + 72) = 1;
        *(double*)((nint) matrix + 80) = 0;
        *(double*)((nint) matrix + 88) = 0;
        *(double*)((nint) matrix + 96) = 0;
    }
    
    /// <summary>
    /// Copies all twelve doubles and returns the destination for chaining.
    /// </summary>
    internal static unsafe RoofCalc.RoofMath.CMatrix43* Matrix43Copy(RoofCalc.RoofMath.CMatrix43* matrix, RoofCalc.RoofMath.CMatrix43* M) {
        *(double*)((nint) matrix + 8) = *(double*)((nint) M + 8);
        *(double*)((nint) matrix + 16) = *(double*)((nint) M + 16);
        *(double*)((nint) matrix + 24) = *(double*)((nint) M + 24);
        *(double*)((nint) matrix + 32) = *(double*)((nint) M + 32);
        *(double*)((nint) matrix + 40) = *(double*)((nint) M + 40);
        *(double*)((nint) matrix + 48) = *(double*)((nint) M + 48);
        *(double*)((nint) matrix + 56) = *(double*)((nint) M + 56);
        *(double*)((nint) matrix + 64) = *(double*)((nint) M + 64);
        *(double*)((nint) matrix + 72) = *(double*)((nint) M + 72);
        *(double*)((nint) matrix + 80) = *(double*)((nint) M + 80);
        *(double*)((nint) matrix + 88) = *(double*)((nint) M + 88);
        *(double*)((nint) matrix + 96) = *(double*)((nint) M + 96);
        return matrix;
    }
    
    /// <summary>
    /// Treats Point as the row vector (x, y, z, 1) multiplied by the matrix. Each output coordinate
    /// takes one column of the three linear rows plus the matching translation entry. Example:
    /// identity with translation (2, 3, 4) maps (1, 1, 1) to (3, 4, 5). pResDouble3 must have room
    /// for three doubles.
    /// </summary>
    internal static unsafe void Matrix43Transform(RoofCalc.RoofMath.CMatrix43* matrix, RoofCalc.RoofMath.CXYZ* Point, double* pResDouble3) {
        *pResDouble3 = *(double*)((nint) matrix + 8) * *(double*)((nint) Point + 8) + *(double*)((nint) matrix + 32) * *(double*)((nint) Point + 16) + *(double*)((nint) matrix + 56) * *(double*)((nint) Point + 24) + *(double*)((nint) matrix + 80);
        *(double*)((nint) pResDouble3 + 8) = *(double*)((nint) matrix + 16) * *(double*)((nint) Point + 8) + *(double*)((nint) matrix + 40) * *(double*)((nint) Point + 16) + *(double*)((nint) matrix + 64) * *(double*)((nint) Point + 24) + *(double*)((nint) matrix + 88);
        *(double*)((nint) pResDouble3 + 16) = *(double*)((nint) matrix + 24) * *(double*)((nint) Point + 8) + *(double*)((nint) matrix + 48) * *(double*)((nint) Point + 16) + *(double*)((nint) matrix + 72) * *(double*)((nint) Point + 24) + *(double*)((nint) matrix + 96);
    }
    
    internal static unsafe void Matrix43Trace(RoofCalc.RoofMath.CMatrix43* matrix, sbyte* Text) {
    }
    
    /// <summary>
    /// Walks the twelve doubles from offset 8 of both matrices in step, reaching the first matrix
    /// through the fixed byte distance between the two blocks. It returns false at the first pair
    /// whose absolute difference exceeds dTol, and true if all twelve are within it. A difference
    /// exactly equal to dTol counts as equal.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool Matrix43Equals(RoofCalc.RoofMath.CMatrix43* matrix, RoofCalc.RoofMath.CMatrix43* M, double dTol) {
        RoofCalc.RoofMath.CMatrix43* element;
        int index = 0;
        element = (RoofCalc.RoofMath.CMatrix43*) ((nint) M + 8);
        int offset = (int) ((nint) matrix - (nint) M);
        do {
            if (Math.Abs(*(double*)(offset + (nint) element) - *(double*) element) > dTol) {
                return false;
            }
            index = index + 1;
            element = (RoofCalc.RoofMath.CMatrix43*) ((nint) element + 8);
        } while (index < 12);
        return true;
    }
    
    /// <summary>
    /// Passes the line's two points and the two coordinate triples stored in the plane at offsets 8
    /// and 40 to diy. diy writes InterPoint, and its result is returned.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool PlaneIntersectLine(RoofCalc.RoofMath.CEqPlane* plane, RoofCalc.RoofMath.CXYZ* LineP1, RoofCalc.RoofMath.CXYZ* LineP2, double dTol, RoofCalc.RoofMath.CXYZ* InterPoint) {
        return diy(LineP1, LineP2, (RoofCalc.RoofMath.CXYZ*) ((nint) plane + 8), (RoofCalc.RoofMath.CXYZ*) ((nint) plane + 40), InterPoint);
    }
    
    /// <summary>
    /// Writes the twelve doubles to f12 in storage order, three per row, with the translation row
    /// last. f12 must hold twelve doubles.
    /// </summary>
    internal static unsafe void Matrix43ToArray(RoofCalc.RoofMath.CMatrix43* matrix, double* f12) {
        *f12 = *(double*)((nint) matrix + 8);
        *(double*)((nint) f12 + 8) = *(double*)((nint) matrix + 16);
        *(double*)((nint) f12 + 16) = *(double*)((nint) matrix + 24);
        *(double*)((nint) f12 + 24) = *(double*)((nint) matrix + 32);
        *(double*)((nint) f12 + 32) = *(double*)((nint) matrix + 40);
        *(double*)((nint) f12 + 40) = *(double*)((nint) matrix + 48);
        *(double*)((nint) f12 + 48) = *(double*)((nint) matrix + 56);
        *(double*)((nint) f12 + 56) = *(double*)((nint) matrix + 64);
        *(double*)((nint) f12 + 64) = *(double*)((nint) matrix + 72);
        *(double*)((nint) f12 + 72) = *(double*)((nint) matrix + 80);
        *(double*)((nint) f12 + 80) = *(double*)((nint) matrix + 88);
        *(double*)((nint) f12 + 88) = *(double*)((nint) matrix + 96);
    }
    
    /// <summary>
    /// Copies the start point (8, 16), the end point (24, 32), the doubles at 40 and 48, the byte
    /// at 56 and the ints at 60 and 64. Offset 0 and bytes 57 to 59 are not copied. Returns the
    /// destination.
    /// </summary>
    internal static unsafe RoofCalc.CMStrecke* StreckeCopy(RoofCalc.CMStrecke* strecke, RoofCalc.CMStrecke* source) {
        *(double*)((nint) strecke + 8) = *(double*)((nint) source + 8);
        *(double*)((nint) strecke + 16) = *(double*)((nint) source + 16);
        *(double*)((nint) strecke + 24) = *(double*)((nint) source + 24);
        *(double*)((nint) strecke + 32) = *(double*)((nint) source + 32);
        *(double*)((nint) strecke + 40) = *(double*)((nint) source + 40);
        *(double*)((nint) strecke + 48) = *(double*)((nint) source + 48);
        *(byte*)((nint) strecke + 56) = *(byte*)((nint) source + 56);
        *(int*)((nint) strecke + 60) = *(int*)((nint) source + 60);
        *(int*)((nint) strecke + 64) = *(int*)((nint) source + 64);
        return strecke;
    }
    
    /// <summary>
    /// Keeps the start point and moves the end along the current direction so the segment measures
    /// dL. Example: (0,0) to (3,4) has length 5, and dL = 10 moves the end to (6,8). A negative dL
    /// puts the end on the other side of the start.
    /// </summary>
    internal static unsafe void StreckeSetLength(RoofCalc.CMStrecke* strecke, double dL) {
        double length;
        double dy;
        double y1;
        double dx;
        double x1 = *(double*)((nint) strecke + 8);
        dx = *(double*)((nint) strecke + 24) - x1;
        y1 = *(double*)((nint) strecke + 16);
        dy = *(double*)((nint) strecke + 32) - y1;
        length = Math.Sqrt(dy * dy + dx * dx);
        // A segment shorter than 1e-6 has no usable direction, so it is left unchanged rather than
        // divided by a near-zero length.
        if (!(length < 1E-06)) {
            *(double*)((nint) strecke + 24) = dx * dL / length + x1;
            *(double*)((nint) strecke + 32) = dy * dL / length + y1;
        }
    }
    
    /// <summary>
    /// Moves the start backward by dAnfang and the end forward by dEnde along the segment's
    /// direction; negative values shorten it. Example: (0,0) to (3,4) with dAnfang 5 and dEnde 5
    /// becomes (-3,-4) to (6,8). The new end uses the saved x2, y2 and length, so writing the start
    /// first does not change it.
    /// </summary>
    internal static unsafe void StreckeExtend(RoofCalc.CMStrecke* strecke, double dAnfang, double dEnde) {
        double length;
        double dy;
        double dx;
        double y1;
        double y2;
        double x1;
        double x2 = *(double*)((nint) strecke + 24);
        x1 = *(double*)((nint) strecke + 8);
        dx = x2 - x1;
        y2 = *(double*)((nint) strecke + 32);
        y1 = *(double*)((nint) strecke + 16);
        dy = y2 - y1;
        length = Math.Sqrt(dy * dy + dx * dx);
        // Uses the same 1e-6 guard as StreckeSetLength: a near-zero segment is left as it is.
        if (!(length < 1E-06)) {
            *(double*)((nint) strecke + 8) = x1 - dx * dAnfang / length;
            *(double*)((nint) strecke + 16) = y1 - dy * dAnfang / length;
            *(double*)((nint) strecke + 24) = dx * dEnde / length + x2;
            *(double*)((nint) strecke + 32) = dy * dEnde / length + y2;
        }
    }
    
    /// <summary>
    /// Computes the Euclidean length from start to end; a segment from (0,0) to (3,4) gives 5.
    /// </summary>
    internal static unsafe double StreckeLength(RoofCalc.CMStrecke* strecke) {
        double dy;
        double dx = *(double*)((nint) strecke + 24) - *(double*)((nint) strecke + 8);
        dy = *(double*)((nint) strecke + 32) - *(double*)((nint) strecke + 16);
        return Math.Sqrt(dy * dy + dx * dx);
    }
    
    /// <summary>
    /// Writes end minus start into dX and dY.
    /// </summary>
    internal static unsafe void StreckeDelta(RoofCalc.CMStrecke* strecke, double* dX, double* dY) {
        *dX = *(double*)((nint) strecke + 24) - *(double*)((nint) strecke + 8);
        *dY = *(double*)((nint) strecke + 32) - *(double*)((nint) strecke + 16);
    }
    
    /// <summary>
    /// Hands both segments' start and end coordinates to dip with a fixed tolerance of 1e-06. It
    /// also passes the addresses of Punkt's x (8) and y (16) to receive the result.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool StreckeIntersect(RoofCalc.CMStrecke* strecke, RoofCalc.CMStrecke* S2, RoofCalc.RoofMath.CXY* Punkt) {
        return dip(*(double*)((nint) strecke + 8), *(double*)((nint) strecke + 16), *(double*)((nint) strecke + 24), *(double*)((nint) strecke + 32), *(double*)((nint) S2 + 8), *(double*)((nint) S2 + 16), *(double*)((nint) S2 + 24), *(double*)((nint) S2 + 32), (double*)((nint) Punkt + 8), (double*)((nint) Punkt + 16), 1E-06);
    }
    
    /// <summary>
    /// Makes the same call as the overload above, with the caller's dTol.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool StreckeIntersect(RoofCalc.CMStrecke* strecke, RoofCalc.CMStrecke* S2, RoofCalc.RoofMath.CXY* Punkt, double dTol) {
        return dip(*(double*)((nint) strecke + 8), *(double*)((nint) strecke + 16), *(double*)((nint) strecke + 24), *(double*)((nint) strecke + 32), *(double*)((nint) S2 + 8), *(double*)((nint) S2 + 16), *(double*)((nint) S2 + 24), *(double*)((nint) S2 + 32), (double*)((nint) Punkt + 8), (double*)((nint) Punkt + 16), dTol);
    }
    
    /// <summary>
    /// Returns the Euclidean distance; (0,0) to (3,4) gives 5.
    /// </summary>
    internal static double Distance2D(double x1, double y1, double x2, double y2) {
        double dy;
        double dx = x2 - x1;
        dy = y2 - y1;
        return Math.Sqrt(dy * dy + dx * dx);
    }
    
    /// <summary>
    /// Passes the point, then the segment's start and end, to dio with a fixed tolerance of 1e-06
    /// and returns its answer.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool StreckeContainsPoint(RoofCalc.CMStrecke* strecke, RoofCalc.RoofMath.CXY* P) {
        return dio(*(double*)((nint) P + 8), *(double*)((nint) P + 16), *(double*)((nint) strecke + 8), *(double*)((nint) strecke + 16), *(double*)((nint) strecke + 24), *(double*)((nint) strecke + 32), 1E-06);
    }
    
    /// <summary>
    /// Makes the same call as the overload above, with the caller's dTol.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool StreckeContainsPoint(RoofCalc.CMStrecke* strecke, RoofCalc.RoofMath.CXY* P, double dTol) {
        return dio(*(double*)((nint) P + 8), *(double*)((nint) P + 16), *(double*)((nint) strecke + 8), *(double*)((nint) strecke + 16), *(double*)((nint) strecke + 24), *(double*)((nint) strecke + 32), dTol);
    }
}
