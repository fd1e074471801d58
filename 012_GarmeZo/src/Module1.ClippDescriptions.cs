/*
 * Low-level helpers for flat arrays of roof records addressed as raw 32-bit memory, plus field
 * accessors for a roof area record. One group handles containers laid out as three 4-byte words
 * (start, current end, capacity end); another handles ranges of 48-byte CRoofClippDes, 216-byte
 * CRoofArea, 32-byte CRoofEdge and 4-byte CRoofSection pointers. For those ranges the helpers size
 * storage, count elements by byte distance, step iterators and copy ranges, and they append at the
 * current end. The CRoofArea helpers read and write fixed offsets: a polygon at 24, an owning roof
 * at 44, a section number at 48, bounding values from 136 to 168 and a rung list at 184. Section
 * state is shared through the roof: several accessors look up the area's section with bcj and use
 * that section's word at offset 152.
 */
using System;
using System.Runtime.InteropServices;

internal partial class Module1
{
    /// <summary>
    /// Clears the container's three words, then sizes it for _Newcapacity 48-byte elements. A zero
    /// capacity returns false and leaves start, end and capacity end all null. Capacities above
    /// 89478485 go to bnv before storage is requested from bob.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool bqf(std.dl* vec, uint _Newcapacity)
    {
        // The container's word at offset 0 holds the start pointer, offset 4 the end of the used
        // elements and offset 8 the end of capacity; these addresses are computed from vec as
        // 32-bit integers.
        RoofCalc.CRoofClippDes** first = (RoofCalc.CRoofClippDes**)(void*)vec;
        int last = (int)vec + 4;
        int end = (int)vec + 8;
        *first = null;
        *(int*)last = 0;
        *(int*)end = 0;
        // The words are zeroed before this test, so the container is empty even when the call
        // returns false.
        if (_Newcapacity == 0)
        {
            return false;
        }
        if (_Newcapacity > 89478485)
        {
            bnv();
        }
        // Start and end both take the returned pointer because nothing is constructed yet. The
        // capacity end is 48 bytes per element further on, so capacity 3 at address 1000 gives
        // 1144.
        RoofCalc.CRoofClippDes* ptr = bob((std.ei*)(void*)vec, _Newcapacity);
        *(int*)first = (int)ptr;
        *(int*)last = (int)ptr;
        *(int*)end = (int)(_Newcapacity * 48 + (uint)ptr);
        return true;
    }

    /// <summary>
    /// Works like bqf for 216-byte CRoofArea elements, with 19884107 as the bound that routes to
    /// bog and bom supplying the storage. Capacity 2 at address 1000 puts the capacity end at 1432.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool bqg(std.dm* vec, uint _Newcapacity)
    {
        RoofCalc.CRoofArea** first = (RoofCalc.CRoofArea**)(void*)vec;
        int last = (int)vec + 4;
        int end = (int)vec + 8;
        *first = null;
        *(int*)last = 0;
        *(int*)end = 0;
        if (_Newcapacity == 0)
        {
            return false;
        }
        if (_Newcapacity > 19884107)
        {
            bog();
        }
        RoofCalc.CRoofArea* ptr = bom((std.ek*)(void*)vec, _Newcapacity);
        *(int*)first = (int)ptr;
        *(int*)last = (int)ptr;
        *(int*)end = (int)(_Newcapacity * 216 + (uint)ptr);
        return true;
    }

    internal unsafe static void bqh(RoofCalc.CRoofSection*** _First, RoofCalc.CRoofSection*** _Last, std.ac tag)
    {
    }

    /// <summary>
    /// Counts the section pointers between two addresses as the byte distance divided by 4, so 12
    /// bytes apart gives 3.
    /// </summary>
    internal unsafe static int bqi(RoofCalc.CRoofSection** _First, RoofCalc.CRoofSection** _Last)
    {
        return (int)((byte*)_Last - (byte*)_First >> 2);
    }

    /// <summary>
    /// vec is only reinterpreted as the allocator argument for bsi; the copy itself is the bytewise
    /// move done in bsi.
    /// </summary>
    internal unsafe static RoofCalc.CRoofSection** bqj(std.di* vec, RoofCalc.CRoofSection** _First, RoofCalc.CRoofSection** _Last, RoofCalc.CRoofSection** _Dest)
    {
        return bsi(_First, _Last, _Dest, (std.ef*)(void*)vec);
    }

    /// <summary>
    /// Returns the address _Off pointers past _First, four bytes per step.
    /// </summary>
    internal unsafe static RoofCalc.CRoofSection** bqk(RoofCalc.CRoofSection** _First, int _Off)
    {
        return (RoofCalc.CRoofSection**)((void*)(_Off * 4 + (uint)_First));
    }

    /// <summary>
    /// Copies the pointer range as raw bytes with memmove, so overlapping source and destination
    /// are allowed. The result is the destination end: 3 pointers move 12 bytes and return _Dest
    /// plus 12 bytes.
    /// </summary>
    internal unsafe static RoofCalc.CRoofSection** bql(RoofCalc.CRoofSection** _First, RoofCalc.CRoofSection** _Last, RoofCalc.CRoofSection** _Dest)
    {
        uint count = (uint)((byte*)_Last - (byte*)_First);
        memmove(_Dest, _First, count);
        return (RoofCalc.CRoofSection**)((byte*)_Dest + count);
    }

    internal unsafe static RoofCalc.CRoofClippDes* bqm(RoofCalc.CRoofClippDes* _Arg)
    {
        return _Arg;
    }

    internal unsafe static void bqn(RoofCalc.CRoofClippDes** _First, RoofCalc.CRoofClippDes** _Last, std.ac tag)
    {
    }

    /// <summary>
    /// Element count between two 48-byte records: 144 bytes apart gives 3.
    /// </summary>
    internal unsafe static int bqo(RoofCalc.CRoofClippDes* _First, RoofCalc.CRoofClippDes* _Last)
    {
        return (int)(((byte*)_Last - (byte*)_First) / 48);
    }

    /// <summary>
    /// Forwards to bsn with vec reinterpreted as the allocator argument.
    /// </summary>
    internal unsafe static RoofCalc.CRoofClippDes* bqp(std.dl* vec, RoofCalc.CRoofClippDes* _First, RoofCalc.CRoofClippDes* _Last, RoofCalc.CRoofClippDes* _Dest)
    {
        return bsn(_First, _Last, _Dest, (std.ei*)(void*)vec);
    }

    internal unsafe static RoofCalc.CRoofClippDes* bqq(RoofCalc.CRoofClippDes* _First, int _Off)
    {
        return (RoofCalc.CRoofClippDes*)((void*)(_Off * 48 + (uint)_First));
    }

    /// <summary>
    /// Unlike the pointer copies, this copies one 48-byte record at a time through bbj. It returns
    /// the address just past the last written target, or _Dest itself when the range is empty.
    /// </summary>
    internal unsafe static RoofCalc.CRoofClippDes* bqr(RoofCalc.CRoofClippDes* _First, RoofCalc.CRoofClippDes* _Last, RoofCalc.CRoofClippDes* _Dest)
    {
        RoofCalc.CRoofClippDes* target = _Dest;
        RoofCalc.CRoofClippDes* source = _First;
        // The do-while runs only for a non-empty range, so equal bounds never call bbj.
        if (_First != _Last)
        {
            do
            {
                bbj(target, source);
                target = (RoofCalc.CRoofClippDes*)((byte*)target + 48);
                source = (RoofCalc.CRoofClippDes*)((byte*)source + 48);
            }
            while (source != _Last);
        }
        return target;
    }

    internal unsafe static void bqs(RoofCalc.CRoofArea** _First, RoofCalc.CRoofArea** _Last, std.ac tag)
    {
    }

    /// <summary>
    /// Element count between two 216-byte area records: 432 bytes apart gives 2.
    /// </summary>
    internal unsafe static int bqt(RoofCalc.CRoofArea* _First, RoofCalc.CRoofArea* _Last)
    {
        return (int)(((byte*)_Last - (byte*)_First) / 216);
    }

    internal unsafe static RoofCalc.CRoofArea* bqu(std.dm* vec, RoofCalc.CRoofArea* _First, RoofCalc.CRoofArea* _Last, RoofCalc.CRoofArea* _Dest)
    {
        return bqd(_First, _Last, _Dest, (std.ek*)(void*)vec);
    }

    internal unsafe static RoofCalc.CRoofArea* bqv(RoofCalc.CRoofArea* _First, int _Off)
    {
        return (RoofCalc.CRoofArea*)((void*)(_Off * 216 + (uint)_First));
    }

    /// <summary>
    /// Copies area records one at a time through btx, which also repairs the rung list's
    /// back-pointer in each target; a raw byte copy would skip that. Returns the end of the written
    /// range.
    /// </summary>
    internal unsafe static RoofCalc.CRoofArea* bqw(RoofCalc.CRoofArea* _First, RoofCalc.CRoofArea* _Last, RoofCalc.CRoofArea* _Dest)
    {
        RoofCalc.CRoofArea* target = _Dest;
        RoofCalc.CRoofArea* source = _First;
        if (_First != _Last)
        {
            do
            {
                btx(target, source);
                target = (RoofCalc.CRoofArea*)((byte*)target + 216);
                source = (RoofCalc.CRoofArea*)((byte*)source + 216);
            }
            while (source != _Last);
        }
        return target;
    }

    /// <summary>
    /// Calls cfq on the single record; the allocator argument is not used.
    /// </summary>
    internal unsafe static void bqx(std.ei* __unnamed000, RoofCalc.CRoofClippDes* _Ptr)
    {
        cfq(_Ptr);
    }

    /// <summary>
    /// Takes the two iterators by address and subtracts the pointers they hold, four bytes per
    /// section pointer.
    /// </summary>
    internal unsafe static int bqz(RoofCalc.CRoofSection*** _First, RoofCalc.CRoofSection*** _Last, std.random_access_iterator_tag __unnamed002)
    {
        return *(int*)_Last - *(int*)_First >> 2;
    }

    internal unsafe static RoofCalc.CRoofSection** bra(RoofCalc.CRoofSection** _Src, int __unnamed001)
    {
        return _Src;
    }

    internal unsafe static std._Really_trivial_ptr_iterator_tag* brb(std._Really_trivial_ptr_iterator_tag* result, RoofCalc.CRoofSection*** _First, RoofCalc.CRoofSection*** _Last)
    {
        return result;
    }

    /// <summary>
    /// Same bytewise memmove as bql; the trailing tag and allocator arguments are not read.
    /// </summary>
    internal unsafe static RoofCalc.CRoofSection** brc(RoofCalc.CRoofSection** _First, RoofCalc.CRoofSection** _Last, RoofCalc.CRoofSection** _Dest, std.ef* __unnamed003, std._Really_trivial_ptr_iterator_tag __unnamed004, std.cl __unnamed005)
    {
        uint count = (uint)((byte*)_Last - (byte*)_First);
        memmove(_Dest, _First, count);
        return (RoofCalc.CRoofSection**)((byte*)_Dest + count);
    }

    internal unsafe static void brd(RoofCalc.CRoofSection*** _It, RoofCalc.CRoofSection** _UIt)
    {
        *(int*)_It = (int)_UIt;
    }

    /// <summary>
    /// Reads both iterators through their addresses and divides the byte gap by 48.
    /// </summary>
    internal unsafe static int bre(RoofCalc.CRoofClippDes** _First, RoofCalc.CRoofClippDes** _Last, std.random_access_iterator_tag __unnamed002)
    {
        return (*(int*)_Last - *(int*)_First) / 48;
    }

    internal unsafe static RoofCalc.CRoofClippDes* brf(RoofCalc.CRoofClippDes* _Src, int __unnamed001)
    {
        return _Src;
    }

    internal unsafe static void brh(RoofCalc.CRoofClippDes** _It, RoofCalc.CRoofClippDes* _UIt)
    {
        *(int*)_It = (int)_UIt;
    }

    /// <summary>
    /// Reads both iterators through their addresses and divides the byte gap by 216.
    /// </summary>
    internal unsafe static int bri(RoofCalc.CRoofArea** _First, RoofCalc.CRoofArea** _Last, std.random_access_iterator_tag __unnamed002)
    {
        return (*(int*)_Last - *(int*)_First) / 216;
    }

    internal unsafe static RoofCalc.CRoofArea* brj(RoofCalc.CRoofArea* _Src, int __unnamed001)
    {
        return _Src;
    }

    internal unsafe static void brm(RoofCalc.CRoofArea** _It, RoofCalc.CRoofArea* _UIt)
    {
        *(int*)_It = (int)_UIt;
    }

    internal unsafe static RoofCalc.CRoofEdge* brn(RoofCalc.CRoofEdge* _Ptr)
    {
        return _Ptr;
    }

    /// <summary>
    /// Shifting the byte gap right by 5 divides it by the 32-byte CRoofEdge size: 96 bytes gives 3.
    /// </summary>
    internal unsafe static int bro(RoofCalc.CRoofEdge** _First, RoofCalc.CRoofEdge** _Last, std.random_access_iterator_tag __unnamed002)
    {
        return *(int*)_Last - *(int*)_First >> 5;
    }

    internal unsafe static RoofCalc.CRoofEdge* brp(RoofCalc.CRoofEdge* _Src, int __unnamed001)
    {
        return _Src;
    }

    internal unsafe static void brs(RoofCalc.CRoofEdge** _It, RoofCalc.CRoofEdge* _UIt)
    {
        *(int*)_It = (int)_UIt;
    }

    /// <summary>
    /// Runs cfq on the record, then frees its 48 bytes only when bit 0 of flags is set. The same
    /// address is returned whichever path is taken.
    /// </summary>
    internal unsafe static void* brv(RoofCalc.CRoofClippDes* des, uint flags)
    {
        cfq(des);
        if ((flags & 1) != 0)
        {
            delete(des, 48u);
        }
        return des;
    }

    /// <summary>
    /// Operates on a three-word block holding a start pointer, a current end and an allocator. It
    /// moves the current end into the start word and returns that address, so afterwards the block
    /// covers no elements.
    /// </summary>
    internal unsafe static RoofCalc.CRoofEdge* brw(std.gu* vec)
    {
        int lastField = (int)vec + 4;
        int last = *(int*)lastField;
        *(int*)vec = last;
        return (RoofCalc.CRoofEdge*)last;
    }

    /// <summary>
    /// Starts an empty block at _Dest: the start and current end both point there and the allocator
    /// is kept at offset 8. Appends such as bsx then advance the end word.
    /// </summary>
    internal unsafe static std.gu* bry(std.gu* vec, RoofCalc.CRoofEdge* _Dest, std.el* _Al_)
    {
        *(int*)vec = (int)_Dest;
        int lastField = (int)vec + 4;
        int allocField = (int)vec + 8;
        *(int*)lastField = (int)_Dest;
        *(int*)allocField = (int)_Al_;
        return vec;
    }

    /// <summary>
    /// Same as brw for blocks of CRoofArea records.
    /// </summary>
    internal unsafe static RoofCalc.CRoofArea* brz(std.gv* vec)
    {
        int lastField = (int)vec + 4;
        int last = *(int*)lastField;
        *(int*)vec = last;
        return (RoofCalc.CRoofArea*)last;
    }

    /// <summary>
    /// Same as bry for CRoofArea records.
    /// </summary>
    internal unsafe static std.gv* bsb(std.gv* vec, RoofCalc.CRoofArea* _Dest, std.ek* _Al_)
    {
        *(int*)vec = (int)_Dest;
        int lastField = (int)vec + 4;
        int allocField = (int)vec + 8;
        *(int*)lastField = (int)_Dest;
        *(int*)allocField = (int)_Al_;
        return vec;
    }

    /// <summary>
    /// Same as brw for CRoofClippDes records.
    /// </summary>
    internal unsafe static RoofCalc.CRoofClippDes* bsc(std.gw* vec)
    {
        int lastField = (int)vec + 4;
        int last = *(int*)lastField;
        *(int*)vec = last;
        return (RoofCalc.CRoofClippDes*)last;
    }

    /// <summary>
    /// Calls cfq on every 48-byte record from the start word to the current end word. It neither
    /// frees the storage nor changes either word.
    /// </summary>
    internal unsafe static void bsd(std.gw* vec)
    {
        int lastField = (int)vec + 4;
        int first = *(int*)vec;
        int last = *(int*)lastField;
        // An empty block, with start equal to end, skips the loop so cfq is never reached.
        if (first != last)
        {
            RoofCalc.CRoofClippDes* ptr = (RoofCalc.CRoofClippDes*)first;
            do
            {
                cfq(ptr);
                ptr = (RoofCalc.CRoofClippDes*)((byte*)ptr + 48);
            }
            while ((int)ptr != last);
        }
    }

    /// <summary>
    /// Same as bry for CRoofClippDes records.
    /// </summary>
    internal unsafe static std.gw* bse(std.gw* vec, RoofCalc.CRoofClippDes* _Dest, std.ei* _Al_)
    {
        *(int*)vec = (int)_Dest;
        int lastField = (int)vec + 4;
        int allocField = (int)vec + 8;
        *(int*)lastField = (int)_Dest;
        *(int*)allocField = (int)_Al_;
        return vec;
    }

    internal unsafe static RoofCalc.CRoofArea* bsf(RoofCalc.CRoofArea* _Arg)
    {
        return _Arg;
    }

    internal unsafe static RoofCalc.CRoofEdge* bsg(RoofCalc.CRoofEdge* _Arg)
    {
        return _Arg;
    }

    internal unsafe static int bsh(RoofCalc.CRoofSection** _First, RoofCalc.CRoofSection** _Last, std.random_access_iterator_tag __unnamed002)
    {
        return (int)((byte*)_Last - (byte*)_First >> 2);
    }

    /// <summary>
    /// Moves the section pointers bytewise; the allocator argument is not read.
    /// </summary>
    internal unsafe static RoofCalc.CRoofSection** bsi(RoofCalc.CRoofSection** _First, RoofCalc.CRoofSection** _Last, RoofCalc.CRoofSection** _Dest, std.ef* _Al)
    {
        uint count = (uint)((byte*)_Last - (byte*)_First);
        memmove(_Dest, _First, count);
        return (RoofCalc.CRoofSection**)((byte*)_Dest + count);
    }

    /// <summary>
    /// Advances an iterator held by address by _Off section pointers, four bytes each; a negative
    /// _Off moves it back.
    /// </summary>
    internal unsafe static void bsj(RoofCalc.CRoofSection*** _Where, int _Off)
    {
        *(int*)_Where = *(int*)_Where + (_Off << 2);
    }

    internal unsafe static std._Really_trivial_ptr_iterator_tag* bsk(std._Really_trivial_ptr_iterator_tag* result, RoofCalc.CRoofSection*** _First, RoofCalc.CRoofSection*** _Last)
    {
        return result;
    }

    internal unsafe static RoofCalc.CRoofSection** bsl(RoofCalc.CRoofSection** _First, RoofCalc.CRoofSection** _Last, RoofCalc.CRoofSection** _Dest, std._Trivially_copyable_ptr_iterator_tag __unnamed003)
    {
        uint count = (uint)((byte*)_Last - (byte*)_First);
        memmove(_Dest, _First, count);
        return (RoofCalc.CRoofSection**)((byte*)_Dest + count);
    }

    internal unsafe static int bsm(RoofCalc.CRoofClippDes* _First, RoofCalc.CRoofClippDes* _Last, std.random_access_iterator_tag __unnamed002)
    {
        return (int)(((byte*)_Last - (byte*)_First) / 48);
    }

    /// <summary>
    /// Advances an iterator held by address by _Off records of 48 bytes.
    /// </summary>
    internal unsafe static void bso(RoofCalc.CRoofClippDes** _Where, int _Off)
    {
        *(int*)_Where = *(int*)_Where + _Off * 48;
    }

    /// <summary>
    /// Same record-by-record copy as bqr, but it steps the parameters themselves and returns the
    /// advanced _Dest.
    /// </summary>
    internal unsafe static RoofCalc.CRoofClippDes* bsq(RoofCalc.CRoofClippDes* _First, RoofCalc.CRoofClippDes* _Last, RoofCalc.CRoofClippDes* _Dest, std._General_ptr_iterator_tag __unnamed003)
    {
        if (_First != _Last)
        {
            do
            {
                bbj(_Dest, _First);
                _Dest = (RoofCalc.CRoofClippDes*)((byte*)_Dest + 48);
                _First = (RoofCalc.CRoofClippDes*)((byte*)_First + 48);
            }
            while (_First != _Last);
        }
        return _Dest;
    }

    internal unsafe static int bsr(RoofCalc.CRoofArea* _First, RoofCalc.CRoofArea* _Last, std.random_access_iterator_tag __unnamed002)
    {
        return (int)(((byte*)_Last - (byte*)_First) / 216);
    }

    /// <summary>
    /// Advances an iterator held by address by _Off records of 216 bytes.
    /// </summary>
    internal unsafe static void bss(RoofCalc.CRoofArea** _Where, int _Off)
    {
        *(int*)_Where = *(int*)_Where + _Off * 216;
    }

    /// <summary>
    /// Copies area records through btx as bqw does and returns the destination end.
    /// </summary>
    internal unsafe static RoofCalc.CRoofArea* bst(RoofCalc.CRoofArea* _First, RoofCalc.CRoofArea* _Last, RoofCalc.CRoofArea* _Dest, std._General_ptr_iterator_tag __unnamed003)
    {
        if (_First != _Last)
        {
            do
            {
                btx(_Dest, _First);
                _Dest = (RoofCalc.CRoofArea*)((byte*)_Dest + 216);
                _First = (RoofCalc.CRoofArea*)((byte*)_First + 216);
            }
            while (_First != _Last);
        }
        return _Dest;
    }

    internal unsafe static RoofCalc.CRoofSection** bsu(RoofCalc.CRoofSection** _First, RoofCalc.CRoofSection** _Last, RoofCalc.CRoofSection** _Dest)
    {
        uint count = (uint)((byte*)_Last - (byte*)_First);
        memmove(_Dest, _First, count);
        return (RoofCalc.CRoofSection**)((byte*)_Dest + count);
    }

    /// <summary>
    /// Builds a copy of value at the current end word through bdy, then moves the end on by 48
    /// bytes. Because the end moves only after bdy returns, the range never includes a record the
    /// call has not finished.
    /// </summary>
    internal unsafe static void bsv(std.gw* vec, RoofCalc.CRoofClippDes* value)
    {
        bdy((RoofCalc.CRoofClippDes*)*(int*)((int)vec + 4), value);
        *(int*)((int)vec + 4) = *(int*)((int)vec + 4) + 48;
    }

    /// <summary>
    /// Appends a copy of an area record at the current end through yz and advances the end by 216
    /// bytes.
    /// </summary>
    internal unsafe static void bsw(std.gv* vec, RoofCalc.CRoofArea* value)
    {
        yz((RoofCalc.CRoofArea*)*(int*)((int)vec + 4), value);
        *(int*)((int)vec + 4) = *(int*)((int)vec + 4) + 216;
    }

    /// <summary>
    /// Appends an edge record through bnk and advances the end by 32 bytes.
    /// </summary>
    internal unsafe static void bsx(std.gu* vec, RoofCalc.CRoofEdge* value)
    {
        bnk((RoofCalc.CRoofEdge*)*(int*)((int)vec + 4), value);
        *(int*)((int)vec + 4) = *(int*)((int)vec + 4) + 32;
    }

    /// <summary>
    /// Same append as bsw.
    /// </summary>
    internal unsafe static void bsy(std.gv* vec, RoofCalc.CRoofArea* value)
    {
        yz((RoofCalc.CRoofArea*)*(int*)((int)vec + 4), value);
        *(int*)((int)vec + 4) = *(int*)((int)vec + 4) + 216;
    }

    internal unsafe static RoofCalc.CRoofSection** bsz(RoofCalc.CRoofSection** _First, RoofCalc.CRoofSection** _Last, RoofCalc.CRoofSection** _Dest, std.ef* __unnamed003, std._Really_trivial_ptr_iterator_tag __unnamed004, std.cl __unnamed005)
    {
        uint count = (uint)((byte*)_Last - (byte*)_First);
        memmove(_Dest, _First, count);
        return (RoofCalc.CRoofSection**)((byte*)_Dest + count);
    }

    /// <summary>
    /// Same as bsj; the tag argument is not read.
    /// </summary>
    internal unsafe static void bta(RoofCalc.CRoofSection*** _Where, int _Off, std.random_access_iterator_tag __unnamed002)
    {
        *(int*)_Where = *(int*)_Where + (_Off << 2);
    }

    internal unsafe static void btc(RoofCalc.CRoofClippDes** _Where, int _Off, std.random_access_iterator_tag __unnamed002)
    {
        *(int*)_Where = *(int*)_Where + _Off * 48;
    }

    internal unsafe static void btd(RoofCalc.CRoofArea** _Where, int _Off, std.random_access_iterator_tag __unnamed002)
    {
        *(int*)_Where = *(int*)_Where + _Off * 216;
    }

    internal unsafe static RoofCalc.CRoofClippDes* bte(RoofCalc.CRoofClippDes* _Arg)
    {
        return _Arg;
    }

    internal unsafe static void btf(std.ei* __unnamed000, RoofCalc.CRoofClippDes* _Ptr, RoofCalc.CRoofClippDes* source)
    {
        bdy(_Ptr, source);
    }

    internal unsafe static RoofCalc.CRoofArea* btg(RoofCalc.CRoofArea* _Arg)
    {
        return _Arg;
    }

    internal unsafe static void bth(std.ek* __unnamed000, RoofCalc.CRoofArea* _Ptr, RoofCalc.CRoofArea* source)
    {
        yz(_Ptr, source);
    }

    internal unsafe static RoofCalc.CRoofEdge* bti(RoofCalc.CRoofEdge* _Arg)
    {
        return _Arg;
    }

    internal unsafe static void btj(std.el* __unnamed000, RoofCalc.CRoofEdge* _Ptr, RoofCalc.CRoofEdge* source)
    {
        bnk(_Ptr, source);
    }

    internal unsafe static RoofCalc.CRoofArea* btk(RoofCalc.CRoofArea* _Arg)
    {
        return _Arg;
    }

    internal unsafe static void btl(std.ek* __unnamed000, RoofCalc.CRoofArea* _Ptr, RoofCalc.CRoofArea* source)
    {
        yz(_Ptr, source);
    }

    /// <summary>
    /// Same append as bsv.
    /// </summary>
    internal unsafe static void btm(std.gw* vec, RoofCalc.CRoofClippDes* value)
    {
        bdy((RoofCalc.CRoofClippDes*)*(int*)((int)vec + 4), value);
        *(int*)((int)vec + 4) = *(int*)((int)vec + 4) + 48;
    }

    internal unsafe static RoofCalc.CRoofClippDes* btn(RoofCalc.CRoofClippDes* _Arg)
    {
        return _Arg;
    }

    internal unsafe static void bto(std.ei* __unnamed000, RoofCalc.CRoofClippDes* _Ptr, RoofCalc.CRoofClippDes* source)
    {
        bdy(_Ptr, source);
    }

    /// <summary>
    /// Copies the CRoofEdge fields from offset 4 through 31 from E into edge and returns edge. The
    /// first four bytes of edge keep their value, and only one byte is copied at offset 24.
    /// </summary>
    internal unsafe static RoofCalc.CRoofEdge* btq(RoofCalc.CRoofEdge* edge, RoofCalc.CRoofEdge* E)
    {
        *(int*)((int)edge + 4) = *(int*)((int)E + 4);
        *(int*)((int)edge + 8) = *(int*)((int)E + 8);
        *(int*)((int)edge + 12) = *(int*)((int)E + 12);
        *(int*)((int)edge + 16) = *(int*)((int)E + 16);
        *(byte*)((int)edge + 24) = *(byte*)((int)E + 24);
        *(int*)((int)edge + 20) = *(int*)((int)E + 20);
        *(int*)((int)edge + 28) = *(int*)((int)E + 28);
        return edge;
    }

    /// <summary>
    /// Stores the owning area pointer in the rung list's second word.
    /// </summary>
    internal unsafe static void bts(RoofCalc.CRoofAreaRungList* rungs, RoofCalc.CRoofArea* pArea)
    {
        *(int*)((int)rungs + 4) = (int)pArea;
    }

    /// <summary>
    /// The rung list is embedded in the area record at offset 184, and bye is applied to it in
    /// place.
    /// </summary>
    internal unsafe static void btu(RoofCalc.CRoofArea* area)
    {
        bye((RoofCalc.CRoofAreaRungList*)((byte*)area + 184));
    }

    /// <summary>
    /// Passes the area's embedded rung list, the curve item and the polygon on to byd.
    /// </summary>
    internal unsafe static void btv(RoofCalc.CRoofArea* area, int lCurveItem, RoofCalc.RoofMath.CPolygon* Poly)
    {
        byd((RoofCalc.CRoofAreaRungList*)((byte*)area + 184), lCurveItem, Poly);
    }

    /// <summary>
    /// Copies another rung list into this area's rung list: the owner word at offset 4 directly,
    /// then the sublists at 8 and 20 through zu and zy.
    /// </summary>
    internal unsafe static void btv(RoofCalc.CRoofArea* area, RoofCalc.CRoofAreaRungList* Rungs)
    {
        RoofCalc.CRoofAreaRungList* ptr = (RoofCalc.CRoofAreaRungList*)((byte*)area + 184);
        *(int*)((int)ptr + 4) = *(int*)((int)Rungs + 4);
        // The owner word copied above still names Rungs' owner; btx resets it afterwards whenever
        // it copies a whole area.
        zu((std.cn*)((byte*)ptr + 8), (std.cn*)((int)Rungs + 8));
        zy((std.dp*)((byte*)ptr + 20), (std.dp*)((int)Rungs + 20));
    }

    /// <summary>
    /// Assigns every field of E to area. The polygon, the lists and the rung list are copied
    /// through their own helpers, and the plain integers, flags and doubles are copied word by
    /// word. Returns area.
    /// </summary>
    internal unsafe static RoofCalc.CRoofArea* btx(RoofCalc.CRoofArea* area, RoofCalc.CRoofArea* E)
    {
        bww((std.dn*)((byte*)area + 12), (std.dn*)((int)E + 12));
        ajt((RoofCalc.RoofMath.CPolygon*)((byte*)area + 24), (RoofCalc.RoofMath.CPolygon*)((int)E + 24));
        *(int*)((int)area + 44) = *(int*)((int)E + 44);
        *(int*)((int)area + 48) = *(int*)((int)E + 48);
        *(int*)((int)area + 52) = *(int*)((int)E + 52);
        *(int*)((int)area + 56) = *(int*)((int)E + 56);
        *(int*)((int)area + 60) = *(int*)((int)E + 60);
        *(double*)((int)area + 104 + 8) = *(double*)((int)E + 104 + 8);
        *(double*)((int)area + 104 + 16) = *(double*)((int)E + 104 + 16);
        *(double*)((int)area + 104 + 24) = *(double*)((int)E + 104 + 24);
        *(int*)((int)area + 8) = *(int*)((int)E + 8);
        *(byte*)((int)area + 68) = *(byte*)((int)E + 68);
        *(int*)((int)area + 64) = *(int*)((int)E + 64);
        *(double*)((int)area + 136) = *(double*)((int)E + 136);
        *(double*)((int)area + 144) = *(double*)((int)E + 144);
        *(double*)((int)area + 152) = *(double*)((int)E + 152);
        *(double*)((int)area + 160) = *(double*)((int)E + 160);
        *(double*)((int)area + 168) = *(double*)((int)E + 168);
        *(double*)((int)area + 176) = *(double*)((int)E + 176);
        *(int*)((int)area + 72) = *(int*)((int)E + 72);
        // The lists at 76 and 88 are reassigned through ada only when source and target differ, so
        // copying an area onto itself leaves them untouched.
        std.dp* sourceList = (std.dp*)((byte*)E + 76);
        std.dp* targetList = (std.dp*)((byte*)area + 76);
        if (targetList != sourceList)
        {
            ada(targetList, *(int*)sourceList, *(int*)((int)sourceList + 4));
        }
        sourceList = (std.dp*)((byte*)E + 88);
        targetList = (std.dp*)((byte*)area + 88);
        if (targetList != sourceList)
        {
            ada(targetList, *(int*)sourceList, *(int*)((int)sourceList + 4));
        }
        // After yx copies the rung list, its owner word at 188 (offset 184 plus 4) is pointed back
        // at area. Without this step the copy's rungs would still name E as their owner.
        yx((RoofCalc.CRoofAreaRungList*)((byte*)area + 184), (RoofCalc.CRoofAreaRungList*)((int)E + 184));
        *(int*)((int)area + 188) = (int)area;
        return area;
    }

    /// <summary>
    /// Forwards to akj with the polygon at offset 24 and returns its result.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool btz(RoofCalc.CRoofArea* area, int item, RoofCalc.RoofMath.CXYZ* Point)
    {
        return akj((RoofCalc.RoofMath.CPolygon*)((byte*)area + 24), item, Point);
    }

    /// <summary>
    /// Returns what aju reports for the area's polygon; buc compares item with this value.
    /// </summary>
    internal unsafe static int bua(RoofCalc.CRoofArea* area)
    {
        return aju((RoofCalc.RoofMath.CPolygon*)((byte*)area + 24));
    }

    /// <summary>
    /// Passes akm the addresses of the four doubles at offsets 8 to 32 of Str, so akm writes into
    /// Str directly, and returns akm's result.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool bub(RoofCalc.CRoofArea* area, int item, RoofCalc.CMStrecke* Str)
    {
        return akm((RoofCalc.RoofMath.CPolygon*)((byte*)area + 24), item, (double*)((int)Str + 8), (double*)((int)Str + 16), (double*)((int)Str + 24), (double*)((int)Str + 32));
    }

    /// <summary>
    /// The result of akm is not checked; this overload returns true whatever it produced.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool bub(RoofCalc.CRoofArea* area, int item, RoofCalc.RoofMath.CXYZ* pP1, RoofCalc.RoofMath.CXYZ* pP2)
    {
        akm((RoofCalc.RoofMath.CPolygon*)((byte*)area + 24), item, pP1, pP2);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool bub(RoofCalc.CRoofArea* area, int item, RoofCalc.RoofMath.CXYZ* P1, RoofCalc.RoofMath.CXYZ* P2, double dLenMinus)
    {
        akm((RoofCalc.RoofMath.CPolygon*)((byte*)area + 24), item, P1, P2, dLenMinus);
        return true;
    }

    /// <summary>
    /// Wraps the item index before calling akp: when item equals the value aju returns, it becomes
    /// 0. With 4 there, item 4 reads item 0, so the last item pairs with the first.
    /// </summary>
    internal unsafe static double buc(RoofCalc.CRoofArea* area, int item)
    {
        RoofCalc.RoofMath.CPolygon* polygon = (RoofCalc.RoofMath.CPolygon*)((byte*)area + 24);
        if (item - aju(polygon) == 0)
        {
            item = 0;
        }
        return akp(polygon, item);
    }

    internal unsafe static void bud(RoofCalc.CRoofArea* area, RoofCalc.CRoof* pRoof)
    {
        *(int*)((int)area + 44) = (int)pRoof;
    }

    internal unsafe static RoofCalc.CRoof* bue(RoofCalc.CRoofArea* area)
    {
        return (RoofCalc.CRoof*)*(int*)((int)area + 44);
    }

    /// <summary>
    /// Resets the area. It applies bib to the list at 12 and ajo to the polygon, and applies bye to
    /// the rungs only when bDeleteRungs is true.
    /// </summary>
    internal unsafe static void buf(RoofCalc.CRoofArea* area, [MarshalAs(UnmanagedType.U1)] bool bDeleteRungs)
    {
        bib((std.dn*)((byte*)area + 12));
        ajo((RoofCalc.RoofMath.CPolygon*)((byte*)area + 24));
        if (bDeleteRungs)
        {
            bye((RoofCalc.CRoofAreaRungList*)((byte*)area + 184));
        }
        // The word at 72 is set to -2. The section's slot at 152 is set to -1 only when the area
        // has a roof and bcj finds the section; otherwise no section is touched.
        int sectionNr = *(int*)((int)area + 48);
        RoofCalc.CRoof* roof = (RoofCalc.CRoof*)*(int*)((int)area + 44);
        *(int*)((int)area + 72) = -2;
        if (roof != null)
        {
            RoofCalc.CRoofSection* section = bcj(roof, sectionNr);
            if (section != null)
            {
                *(int*)((int)section + 152) = -1;
            }
        }
    }

    /// <summary>
    /// Reads the flag byte at offset 68; any nonzero value counts as true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool bug(RoofCalc.CRoofArea* area)
    {
        return *(byte*)((int)area + 68) != 0;
    }

    /// <summary>
    /// Returns null when no roof is attached; otherwise returns whatever bcj finds for the stored
    /// section number.
    /// </summary>
    internal unsafe static RoofCalc.CRoofSection* buh(RoofCalc.CRoofArea* area)
    {
        RoofCalc.CRoof* roof = (RoofCalc.CRoof*)*(int*)((int)area + 44);
        if (roof == null)
        {
            return null;
        }
        return bcj(roof, *(int*)((int)area + 48));
    }

    /// <summary>
    /// Stores the section number that buh, bul and bum later pass to bcj.
    /// </summary>
    internal unsafe static void bui(RoofCalc.CRoofArea* area, int lNr)
    {
        *(int*)((int)area + 48) = lNr;
    }

    /// <summary>
    /// Writes lItem into the section's word at 152, not into the area. Without a roof or a matching
    /// section the value is dropped.
    /// </summary>
    internal unsafe static void bul(RoofCalc.CRoofArea* area, int lItem)
    {
        RoofCalc.CRoof* roof = (RoofCalc.CRoof*)*(int*)((int)area + 44);
        int sectionNr = *(int*)((int)area + 48);
        if (roof != null)
        {
            RoofCalc.CRoofSection* section = bcj(roof, sectionNr);
            if (section != null)
            {
                *(int*)((int)section + 152) = lItem;
            }
        }
    }

    /// <summary>
    /// Reads the section slot that bul writes and buf resets.
    /// </summary>
    internal unsafe static int bum(RoofCalc.CRoofArea* area)
    {
        RoofCalc.CRoof* roof = (RoofCalc.CRoof*)*(int*)((int)area + 44);
        int sectionNr = *(int*)((int)area + 48);
        if (roof != null)
        {
            RoofCalc.CRoofSection* section = bcj(roof, sectionNr);
            if (section != null)
            {
                return *(int*)((int)section + 152);
            }
        }
        // A missing roof or section returns -1, the same value buf stores, so callers cannot tell
        // the two cases apart.
        return -1;
    }

    internal unsafe static int bun(RoofCalc.CRoofArea* area)
    {
        return *(int*)((int)area + 48);
    }

    /// <summary>
    /// Tests whether the area's bounding values overlap the line's extent in x and y. The values at
    /// 136 and 144 act as the lower x and y, and those at 160 and 168 as the upper x and y. Each
    /// test allows a 1E-06 tolerance.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool bup(RoofCalc.CRoofArea* area, RoofCalc.RoofMath.CLineXY* Line)
    {
        double x1 = *(double*)((int)Line + 8);
        double x2 = *(double*)((int)Line + 32);
        double minX;
        if (x1 < x2)
        {
            minX = x1;
        }
        else
        {
            minX = x2;
        }
        // The area's upper x must reach the line's smaller x. With line x from 5 to 2, an upper x
        // of 1.9999995 passes, because the limit is 1.999999.
        if (*(double*)((int)area + 160) < minX - 1E-06)
        {
            return false;
        }
        double y1 = *(double*)((int)Line + 16);
        double y2 = *(double*)((int)Line + 40);
        double minY;
        if (y1 < y2)
        {
            minY = y1;
        }
        else
        {
            minY = y2;
        }
        if (*(double*)((int)area + 168) < minY - 1E-06)
        {
            return false;
        }
        double maxX;
        if (x1 > x2)
        {
            maxX = x1;
        }
        else
        {
            maxX = x2;
        }
        // The area's lower x must not pass the line's larger x by more than the tolerance; the y
        // tests follow the same pattern.
        if (*(double*)((int)area + 136) > maxX + 1E-06)
        {
            return false;
        }
        double maxY;
        if (y1 > y2)
        {
            maxY = y1;
        }
        else
        {
            maxY = y2;
        }
        if (*(double*)((int)area + 144) > maxY + 1E-06)
        {
            return false;
        }
        return true;
    }

    /// <summary>
    /// Copies PP1 and PP2 into P1 and P2, moving x, y and z from offsets 0, 8 and 16 to offsets 8,
    /// 16 and 24. It then shifts both points sideways by dTol, perpendicular to the segment in the
    /// xy plane. The z values are left unshifted.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool buq(RoofCalc.CRoofArea* area, RoofCalc.RoofMath.CXYZ* Normale, RoofCalc.RoofMath.CPolygonPoint* PP1, RoofCalc.RoofMath.CPolygonPoint* PP2, RoofCalc.RoofMath.CXYZ* P1, RoofCalc.RoofMath.CXYZ* P2, double dTol)
    {
        double y1 = *(double*)((int)PP1 + 8);
        double z1 = *(double*)((int)PP1 + 16);
        double x1 = *(double*)PP1;
        *(double*)((int)P1 + 8) = x1;
        *(double*)((int)P1 + 16) = y1;
        *(double*)((int)P1 + 24) = z1;
        double y2 = *(double*)((int)PP2 + 8);
        double z2 = *(double*)((int)PP2 + 16);
        double x2 = *(double*)PP2;
        *(double*)((int)P2 + 8) = x2;
        *(double*)((int)P2 + 16) = y2;
        *(double*)((int)P2 + 24) = z2;
        double startY = *(double*)((int)P1 + 16);
        double deltaX = *(double*)((int)P2 + 8) - *(double*)((int)P1 + 8);
        double deltaY = y2 - startY;
        // Only the xy length is used. A segment shorter than 1E-06 returns false after P1 and P2
        // have already been filled with the unshifted points.
        double length = Math.Sqrt(deltaY * deltaY + deltaX * deltaX);
        if (length < 1E-06)
        {
            return false;
        }
        // The offset is the unit direction turned clockwise: for P1 (0,0), P2 (4,0) and dTol 0.5,
        // offsetX is 0 and offsetY is -0.5, so both points move to y -0.5.
        double offsetX = deltaY / length * dTol;
        double offsetY = 0.0 - deltaX / length * dTol;
        *(double*)((int)P1 + 8) = *(double*)((int)P1 + 8) + offsetX;
        *(double*)((int)P1 + 16) = startY + offsetY;
        *(double*)((int)P2 + 8) = offsetX + *(double*)((int)P2 + 8);
        *(double*)((int)P2 + 16) = offsetY + *(double*)((int)P2 + 16);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool bur(RoofCalc.CRoofArea* area, RoofCalc.RoofMath.CPolygon* Test)
    {
        return false;
    }
}
