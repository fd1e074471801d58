/*
 * Helpers over a raw roof record. It holds growable arrays, each a triple of 32-bit addresses
 * (begin at +0, end at +4, capacity end at +8), at fixed byte offsets. Section pointers of 4 bytes
 * sit at 100, area records of 216 bytes at 112, 124, 136 and 148, and clipping descriptors of 48
 * bytes at 160. The roof-level methods first check an index against one of these arrays, then take
 * the element at begin + index × element size and pass it to other helpers. The lower half gives
 * the same triple layout its iterators, size, append with capacity check, assignment and reset. A
 * pair of switches maps edge-type enum values to integer codes and back.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;

internal partial class Module1
{
    /// <summary>
    /// Section count: entries at offset 100 are 4-byte pointers, so the count is (end − begin)
    /// &gt;&gt; 2. For example, begin 0x1000 and end 0x1010 gives 4.
    /// </summary>
    internal static unsafe int bck(RoofCalc.CRoof* self)
    {
        return (*((int*)((byte*)self + 100 + 4)) - *(int*)((byte*)self + 100)) >> 2;
    }

    /// <summary>
    /// Writes the bounds of all sections into Mini and Maxi. Each section's doubles at 192 and 208
    /// feed the CXY double at offset 8, and those at 200 and 216 feed the one at 16. With no
    /// sections it returns false and leaves both records untouched.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bcl(RoofCalc.CRoof* self, RoofCalc.RoofMath.CXY* Mini, RoofCalc.RoofMath.CXY* Maxi)
    {
        double boundY;
        double boundX;
        double value2;
        double value1;
        RoofCalc.CRoofSection* item;
        int index;
        bool result;
        // lastIndex is count − 1, so an empty array gives −1 and takes the false branch.
        int lastIndex = (((*((int*)((byte*)self + 100 + 4)) - *(int*)((byte*)self + 100)) >> 2) - 1);
        int firstIndex = 0;
        if (lastIndex < firstIndex)
        {
            result = false;
        }
        else
        {
            *(double*)((long)(byte*)Mini + 8L * 2) = 1E+30d;
            *(double*)((long)(byte*)Mini + 8L) = 1E+30d;
            *(double*)((long)(byte*)Maxi + 8L * 2) = -1E+30d;
            *(double*)((long)(byte*)Maxi + 8L) = -1E+30d;
            // Mini and Maxi were just seeded with +1e30 and −1e30 so the first non-null section
            // replaces both. If every pointer is null they keep those values and true is still
            // returned.
            index = firstIndex;
            int endIndex = lastIndex;
            if (endIndex >= firstIndex)
            {
                int next;
                do
                {
                    // A null section pointer is skipped and does not move the bounds.
                    item = bcj(self, index);
                    if (item != null)
                    {
                        value1 = *(double*)((long)(byte*)item + 192);
                        value2 = *(double*)((long)(byte*)item + 208);
                        boundX = *(double*)((long)(byte*)Mini + 8L);
                        // The smaller endpoint value competes with the running minimum. For
                        // endpoints 2 and 0 with a running minimum of 1, the new minimum is 0.
                        double smallerX = (value1 < value2 ? value1 : value2);
                        double minX = (boundX < smallerX ? boundX : (value1 < value2 ? value1 : value2));
                        *(double*)((long)(byte*)Mini + 8L) = minX;
                        value1 = *(double*)((long)(byte*)item + 200);
                        value2 = *(double*)((long)(byte*)item + 216);
                        boundY = *(double*)((long)(byte*)Mini + 8L * 2);
                        double smallerY = (value1 < value2 ? value1 : value2);
                        double minY = (boundY < smallerY ? boundY : (value1 < value2 ? value1 : value2));
                        *(double*)((long)(byte*)Mini + 8L * 2) = minY;
                        value1 = *(double*)((long)(byte*)item + 192);
                        value2 = *(double*)((long)(byte*)item + 208);
                        boundX = *(double*)((long)(byte*)Maxi + 8L);
                        // Mirror of the minimum step. For endpoints 2 and 0 with a running maximum
                        // of 1, the new maximum is 2.
                        double largerX = (value1 > value2 ? value1 : value2);
                        double maxX = (boundX > largerX ? boundX : (value1 > value2 ? value1 : value2));
                        *(double*)((long)(byte*)Maxi + 8L) = maxX;
                        value1 = *(double*)((long)(byte*)item + 200);
                        value2 = *(double*)((long)(byte*)item + 216);
                        boundY = *(double*)((long)(byte*)Maxi + 8L * 2);
                        double largerY = (value1 > value2 ? value1 : value2);
                        double maxY = (boundY > largerY ? boundY : (value1 > value2 ? value1 : value2));
                        *(double*)((long)(byte*)Maxi + 8L * 2) = maxY;
                    }
                    // The increment is unchecked, and the loop continues while the new index is
                    // still ≤ endIndex.
                    next = unchecked(index + 1);
                    index = next;
                }
                while (next <= endIndex);
            }
            result = true;
        }
        return result;
    }

    /// <summary>
    /// Forwards to the four-argument overload with both extra flags set to true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bcq(RoofCalc.CRoof* self, [MarshalAs(UnmanagedType.U1)] bool bSetTheSectionWidths)
    {
        return bcq(self, bSetTheSectionWidths, true, true);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bct(RoofCalc.CRoof* self, int item)
    {
        // Indexes the 48-byte descriptor array at offset 160 directly, with no range check. The
        // caller must pass 0 ≤ item < count.
        return bct(self, (RoofCalc.CRoofClippDes*)(*(int*)((byte*)self + 160) + item * 48));
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bcx(RoofCalc.CRoof* self, RoofCalc.CRoofClippDes* Des)
    {
        // The descriptor's int at offset 8 names an area in the 216-byte array at offset 112. A
        // negative or out-of-range value ends in false.
        int areaItem = *(int*)((byte*)Des + 8);
        if (areaItem >= 0)
        {
            std.dm* areas = (std.dm*)((byte*)self + 112);
            if (areaItem < (*((int*)((byte*)areas + 4)) - *(int*)areas) / 216)
            {
                RoofCalc.CRoofArea* area = (RoofCalc.CRoofArea*)(*(int*)areas + areaItem * 216);
                if (area != null)
                {
                    // If buu reports false for the area, the method stops with false before bcw
                    // runs. Otherwise bcw's result is the answer.
                    if (!buu(area))
                    {
                        return false;
                    }
                    return bcw(self, Des);
                }
            }
        }
        return false;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bcy(RoofCalc.CRoof* self, int desItem)
    {
        // Same unchecked descriptor lookup as bct: desItem must already be a valid index.
        return bcy(self, (RoofCalc.CRoofClippDes*)(*(int*)((byte*)self + 160) + desItem * 48));
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bda(RoofCalc.CRoof* self, int itemArea, std.cn* Holes)
    {
        // Same range check on the area array at 112. The area's section comes from buh, and a null
        // section gives false. Once the section overload has run, true is returned without looking
        // at its outcome.
        if (itemArea >= 0)
        {
            std.dm* areas = (std.dm*)((byte*)self + 112);
            if (itemArea < (*((int*)((byte*)areas + 4)) - *(int*)areas) / 216)
            {
                RoofCalc.CRoofArea* area = (RoofCalc.CRoofArea*)(*(int*)areas + itemArea * 216);
                if (area != null)
                {
                    RoofCalc.CRoofSection* section = buh(area);
                    if (section == null)
                    {
                        return false;
                    }
                    bda(self, section, Holes);
                    return true;
                }
            }
        }
        return false;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bdd(RoofCalc.RoofMath.CPolygon* pFlaeche1, RoofCalc.RoofMath.CPolygon* pFlaeche2, double dTol)
    {
        // The double negation cancels out. If bdc is true, !true gives 0, 0 == 0 gives 1, and the
        // result is true, so the result always equals bdc's.
        return (byte)((!bdc(pFlaeche1, pFlaeche2, dTol) ? 1 : 0) == 0 ? 1 : 0) != 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bdj(RoofCalc.CRoof* self, RoofCalc.RoofMath.CPolygon* Poly)
    {
        return false;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bdq(RoofCalc.CRoof* self, int ItemActArea, int ItemActAreaFromClippingPlane, std.cn* NewAreas)
    {
        // Forwards with the check type fixed to eCheckTyp.All.
        return bdq(self, ItemActArea, ItemActAreaFromClippingPlane, NewAreas, RoofCalc.CRoof.eCheckTyp.All);
    }

    internal static unsafe void bdx(RoofCalc.CRoof* self, int desItem)
    {
        // Checked counterpart of the descriptor lookup: a negative or too-large desItem does
        // nothing instead of reaching the pointer overload.
        if (desItem >= 0)
        {
            std.dl* desList = (std.dl*)((byte*)self + 160);
            if (desItem < (*((int*)((byte*)desList + 4)) - *(int*)desList) / 48)
            {
                bdx(self, (RoofCalc.CRoofClippDes*)(*(int*)desList + desItem * 48));
            }
        }
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bee(RoofCalc.CRoof* self, RoofCalc.CRoofClippDes* Des)
    {
        // True when bed reports any level other than Nothing. bef below has the same body.
        return (byte)(bed(self, Des) != RoofCalc.ClippLevelTypes.Nothing ? 1 : 0) != 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bef(RoofCalc.CRoof* self, RoofCalc.CRoofClippDes* Des)
    {
        return (byte)(bed(self, Des) != RoofCalc.ClippLevelTypes.Nothing ? 1 : 0) != 0;
    }

    internal static unsafe int bem(RoofCalc.CRoof* self)
    {
        // Index of the last descriptor, i.e. count − 1, which is −1 when the array at 160 is
        // empty.
        return (*((int*)((byte*)self + 160 + 4)) - *(int*)((byte*)self + 160)) / 48 - 1;
    }

    internal static unsafe void ben(RoofCalc.CRoof* self, int item)
    {
        if (item >= 0)
        {
            std.dm* areas = (std.dm*)((byte*)self + 112);
            if (item < (*((int*)((byte*)areas + 4)) - *(int*)areas) / 216)
            {
                RoofCalc.CRoofArea* area = (RoofCalc.CRoofArea*)(*(int*)areas + item * 216);
                if (area != null)
                {
                    // buf runs first, and only then is the byte at offset 68 cleared. The byte is
                    // therefore zero afterwards regardless of what buf left there.
                    buf(area, true);
                    *(byte*)((byte*)area + 68) = (byte)0;
                }
            }
        }
    }

    internal static unsafe int beo(RoofCalc.CRoof* self)
    {
        // Counts the 216-byte entries of the array at offset 124, not the one at 112 used by the
        // index-based area methods above.
        return (*((int*)((byte*)self + 124 + 4)) - *(int*)((byte*)self + 124)) / 216;
    }

    internal static unsafe RoofCalc.CRoofArea* bep(RoofCalc.CRoof* self, int item)
    {
        // This lookup and the two after it share one pattern, each on its own array (124 here,
        // then 136 and 148). They return null for a negative item or one ≥ the count, otherwise
        // begin + item × 216.
        RoofCalc.CRoofArea* result;
        if (item < 0)
        {
            result = null;
        }
        else
        {
            std.dm* areas = (std.dm*)((byte*)self + 124);
            result = ((item >= (*((int*)((byte*)areas + 4)) - *(int*)areas) / 216) ? null : (RoofCalc.CRoofArea*)(*(int*)areas + item * 216));
        }
        return result;
    }

    internal static unsafe RoofCalc.CRoofArea* beq(RoofCalc.CRoof* self, int item)
    {
        RoofCalc.CRoofArea* result;
        if (item < 0)
        {
            result = null;
        }
        else
        {
            std.dm* areas = (std.dm*)((byte*)self + 136);
            result = ((item >= (*((int*)((byte*)areas + 4)) - *(int*)areas) / 216) ? null : (RoofCalc.CRoofArea*)(*(int*)areas + item * 216));
        }
        return result;
    }

    internal static unsafe RoofCalc.CRoofArea* ber(RoofCalc.CRoof* self, int item)
    {
        RoofCalc.CRoofArea* result;
        if (item < 0)
        {
            result = null;
        }
        else
        {
            std.dm* areas = (std.dm*)((byte*)self + 148);
            result = ((item >= (*((int*)((byte*)areas + 4)) - *(int*)areas) / 216) ? null : (RoofCalc.CRoofArea*)(*(int*)areas + item * 216));
        }
        return result;
    }

    internal static unsafe int bes(RoofCalc.CRoof* self)
    {
        return (*((int*)((byte*)self + 160 + 4)) - *(int*)((byte*)self + 160)) / 48;
    }

    /// <summary>
    /// Maps an edge type to an integer code. Enum value 1 gives 2, 2 gives 4, 3 gives 3, 4 gives 1,
    /// and values 5 through 11 map to themselves.
    /// </summary>
    internal static int bew(RoofCalc.CRoofEdge.eRoofEdgeTyp eTyp)
    {
        int apiTyp = 0;
        // Subtracting 1 turns enum values 1..11 into cases 0..10. Any other value matches no case
        // and returns 0.
        switch ((int)eTyp - 1)
        {
            case 0:
                {
                    apiTyp = 2;
                    break;
                }
            case 1:
                {
                    apiTyp = 4;
                    break;
                }
            case 2:
                {
                    apiTyp = 3;
                    break;
                }
            case 3:
                {
                    apiTyp = 1;
                    break;
                }
            case 4:
                {
                    apiTyp = 5;
                    break;
                }
            case 5:
                {
                    apiTyp = 6;
                    break;
                }
            case 6:
                {
                    apiTyp = 7;
                    break;
                }
            case 7:
                {
                    apiTyp = 8;
                    break;
                }
            case 8:
                {
                    apiTyp = 9;
                    break;
                }
            case 9:
                {
                    apiTyp = 10;
                    break;
                }
            case 10:
                {
                    apiTyp = 11;
                    break;
                }
        }
        return apiTyp;
    }

    /// <summary>
    /// Reverse lookup from an integer code. Codes 1 through 11 select the listed enum members by
    /// case, and any other code yields the enum value 0.
    /// </summary>
    internal static RoofCalc.CRoofEdge.eRoofEdgeTyp bex(int lTypApi)
    {
        RoofCalc.CRoofEdge.eRoofEdgeTyp result = 0;
        switch (lTypApi - 1)
        {
            case 0:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.Gabel;
                    break;
                }
            case 1:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.AnfangGiebel;
                    break;
                }
            case 2:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.Krueppelwalmdach;
                    break;
                }
            case 3:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.Walmdach;
                    break;
                }
            case 4:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.Pultdach;
                    break;
                }
            case 5:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.Gaupenwalmdach;
                    break;
                }
            case 6:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.Fletschdach;
                    break;
                }
            case 7:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.Dachaufstockung;
                    break;
                }
            case 8:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.Satteldach;
                    break;
                }
            case 9:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.SatteldachOberlage;
                    break;
                }
            case 10:
                {
                    result = RoofCalc.CRoofEdge.eRoofEdgeTyp.AsymSatteldach;
                    break;
                }
        }
        return result;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bey(RoofCalc.CRoof* self, RoofCalc.CRoofArea* Hole)
    {
        // The array at offset 124 is handled through a CRoof* temporary but is cast back to the
        // array triple for every access.
        RoofCalc.CRoof* pointer = (RoofCalc.CRoof*)((byte*)self + 124);
        bhw((std.dm*)pointer, Hole);
        std.dm* list = (std.dm*)pointer;
        // Byte offset of the last element after the append: count × 216 − 216. With three entries
        // that is 648 − 216 = 432, so bud receives the element just added together with the owning
        // roof.
        int lastOffset = (*((int*)((byte*)list + 4)) - *((int*)list)) / 216 * 216 - 216;
        bud((RoofCalc.CRoofArea*)(*(int*)pointer + lastOffset), self);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bez(RoofCalc.CRoof* self, RoofCalc.CRoofArea* Hole)
    {
        RoofCalc.CRoof* pointer = (RoofCalc.CRoof*)((byte*)self + 136);
        std.dm* holes = (std.dm*)pointer;
        // bvn gets the count taken before the append, which is the index the new entry occupies
        // once bhw places it at the end. With two existing holes, bvn receives 2.
        bvn(Hole, (*((int*)((byte*)holes + 4)) - *((int*)holes)) / 216);
        bhw((std.dm*)pointer, Hole);
        std.dm* list = (std.dm*)pointer;
        int lastOffset = (*((int*)((byte*)list + 4)) - *((int*)list)) / 216 * 216 - 216;
        bud((RoofCalc.CRoofArea*)(*(int*)pointer + lastOffset), self);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bfa(RoofCalc.CRoof* self, RoofCalc.CRoofArea* Hole)
    {
        RoofCalc.CRoof* pointer = (RoofCalc.CRoof*)((byte*)self + 148);
        std.dm* holes = (std.dm*)pointer;
        // Same sequence as bez, on the array at offset 148: number the entry with the pre-append
        // count, append it, then pass the new last element and the roof to bud.
        bvn(Hole, (*((int*)((byte*)holes + 4)) - *((int*)holes)) / 216);
        bhw((std.dm*)pointer, Hole);
        std.dm* list = (std.dm*)pointer;
        int lastOffset = (*((int*)((byte*)list + 4)) - *((int*)list)) / 216 * 216 - 216;
        bud((RoofCalc.CRoofArea*)(*(int*)pointer + lastOffset), self);
        return true;
    }

    /// <summary>
    /// Sums bua over the areas in the array at offset 112. Areas for which buu is true, and areas
    /// whose int at offset 8 is 1 or 2, are left out.
    /// </summary>
    internal static unsafe int bfb(RoofCalc.CRoof* self)
    {
        int item;
        int offset;
        int total = 0;
        item = 0;
        offset = 0;
        // The normal exit is the item-count test. The offset ≥ 0 test also stops the loop if the
        // unchecked offset ever wraps to a negative value.
        while (offset >= 0)
        {
            std.dm* areas = (std.dm*)((byte*)self + 112);
            if (item >= (*((int*)((byte*)areas + 4)) - *(int*)areas) / 216)
            {
                break;
            }
            RoofCalc.CRoofArea* area = (RoofCalc.CRoofArea*)(*(int*)areas + offset);
            if (area == null)
            {
                break;
            }
            if (!buu(area))
            {
                // Areas whose int at offset 8 is 1 or 2 add nothing; every other value adds
                // bua(area) to the total.
                switch (*((int*)((byte*)area + 8)))
                {
                    case 1:
                    case 2:
                        {
                            break;
                        }
                    default:
                        {
                            total = bua(area) + total;
                            break;
                        }
                }
            }
            item++;
            offset = unchecked(offset + 216);
        }
        return total;
    }

    /// <summary>
    /// Returns −1 when no section exists for lSectionItem, otherwise the section's int at offset
    /// 120.
    /// </summary>
    internal static unsafe int bfe(RoofCalc.CRoof* self, int lSectionItem)
    {
        RoofCalc.CRoofSection* section = bcj(self, lSectionItem);
        if (section == null)
        {
            return -1;
        }
        // A value of −2 at offset 120 makes the int at offset 124 act as the index of another
        // section, whose own value at 120 is returned. Only one hop is taken: if that section also
        // holds −2, −2 is returned. If the linked section is null, the original −2 is returned.
        if (*((int*)((byte*)section + 120)) == -2)
        {
            RoofCalc.CRoofSection* linkedSection = bcj(self, *(int*)((byte*)section + 124));
            if (linkedSection != null)
            {
                return *(int*)((byte*)linkedSection + 120);
            }
        }
        return *(int*)((byte*)section + 120);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bfv(RoofCalc.CRoof* self, RoofCalc.CRoof* Roof)
    {
        RoofCalc.CRoofSection* section;
        // sectionOffset is self's section count before the loop starts. Indexes read from Roof's
        // sections are shifted by that fixed amount, so a stored 2 with five existing sections
        // becomes 7.
        int sectionOffset = ((*((int*)((byte*)self + 100 + 4)) - *(int*)((byte*)self + 100)) >> 2);
        int lastIndex = (((*((int*)((byte*)Roof + 100 + 4)) - *(int*)((byte*)Roof + 100)) >> 2) - 1);
        int index = 0;
        if (lastIndex >= index)
        {
            int next;
            do
            {
                section = bcj(Roof, index);
                if (section != null)
                {
                    if (cji(section))
                    {
                        // When cji reports true, the section is added with its int at offset 112
                        // shifted by sectionOffset through dtb. Otherwise dta adds it unchanged.
                        dtb(self, unchecked(*(int*)((byte*)section + 112) + sectionOffset), section);
                    }
                    else
                    {
                        dta(self, section);
                    }
                }
                next = unchecked(index + 1);
                index = next;
            }
            while (next <= lastIndex);
        }
        return true;
    }

    /// <summary>
    /// Calls bvn with 0, 1, 2, … on each area that bcf(self, true, index) returns, stopping at the
    /// first null.
    /// </summary>
    internal static unsafe void bfw(RoofCalc.CRoof* self)
    {
        int index = 0;
        RoofCalc.CRoofArea* area = bcf(self, true, 0);
        if (area != null)
        {
            do
            {
                bvn(area, index);
                index = unchecked(index + 1);
                area = bcf(self, true, index);
            }
            while (area != null);
        }
    }

    /// <summary>
    /// Iterator inequality: true when the two stored addresses differ.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bfx(std.gd* self, std.gd* _Right)
    {
        return (byte)((byte)((*(int*)self == *(int*)_Right) ? 1 : 0) == 0 ? 1 : 0) != 0;
    }

    internal static unsafe RoofCalc.CRoofSection** bfz(std.ge* self)
    {
        return (RoofCalc.CRoofSection**)(*((int*)self));
    }

    internal static unsafe RoofCalc.CRoofSection** bga(std.di* self, uint _Pos)
    {
        // Bounds-checked element access for the 4-byte array. bis is called when _Pos is not below
        // the count, and the returned address is begin + 4 × _Pos.
        int first = *((int*)self);
        if ((uint)((*((int*)((byte*)self + 4)) - first) >> 2) <= _Pos)
        {
            bis();
        }
        return (RoofCalc.CRoofSection**)((int)(_Pos * 4u) + first);
    }

    internal static unsafe RoofCalc.CRoofSection** bgb(std.di* self, uint _Pos)
    {
        // Same address as bga, without the count check.
        return (RoofCalc.CRoofSection**)((int)(_Pos * 4u) + *((int*)self));
    }

    internal static unsafe uint bgc(std.di* self)
    {
        // Count of 4-byte entries: (end − begin) >> 2.
        return (uint)((*((int*)((byte*)self + 4)) - *((int*)self)) >> 2);
    }

    /// <summary>
    /// Sets the iterator to the end address at offset 4.
    /// </summary>
    internal static unsafe std.ge* bgd(std.di* self, std.ge* iter)
    {
        *((int*)iter) = *((int*)((byte*)self + 4));
        return iter;
    }

    /// <summary>
    /// Sets the iterator to the begin address at offset 0.
    /// </summary>
    internal static unsafe std.ge* bge(std.di* self, std.ge* iter)
    {
        *((int*)iter) = *((int*)self);
        return iter;
    }

    /// <summary>
    /// Empties the array by setting end back to begin. Capacity is kept, and no per-element routine
    /// runs here, unlike the descriptor clear in bgv.
    /// </summary>
    internal static unsafe void bgf(std.di* self)
    {
        *((int*)((byte*)self + 4)) = *((int*)self);
    }

    internal static unsafe std.di* bgg(std.di* self, std.di* _Right)
    {
        // Self-assignment is a no-op. Otherwise bpf receives the source's begin and end together
        // with a forward-iterator tag.
        if (self != _Right)
        {
            std.forward_iterator_tag tag = new std.forward_iterator_tag();
            bpf(self, *((int*)_Right), *((int*)((byte*)_Right + 4)), tag);
        }
        return self;
    }

    internal static unsafe void bgh(std.di* self, RoofCalc.CRoofSection** _Val)
    {
        bgi(self, _Val);
    }

    internal static unsafe void bgk(std.di* self)
    {
        bit(self);
    }

    /// <summary>
    /// Resets begin, end and capacity to 0, the state of an array with no storage.
    /// </summary>
    internal static unsafe std.di* bgl(std.di* self)
    {
        *((int*)self) = 0;
        *((int*)((byte*)self + 4)) = 0;
        *((int*)((byte*)self + 8)) = 0;
        return self;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bgm(std.gc* self, std.gc* _Right)
    {
        // Iterator inequality over the stored address.
        return (byte)((byte)((*(int*)self == *(int*)_Right) ? 1 : 0) == 0 ? 1 : 0) != 0;
    }

    internal static unsafe RoofCalc.CRoofClippDes* bgp(std.gf* self)
    {
        // Dereferences the iterator by returning the descriptor address it holds.
        return (RoofCalc.CRoofClippDes*)(*((int*)self));
    }

    internal static unsafe RoofCalc.CRoofClippDes* bgq(RoofCalc.CRoofClippDes* _Ptr)
    {
        return _Ptr;
    }

    internal static unsafe RoofCalc.CRoofClippDes* bgr(std.dl* self, uint _Pos)
    {
        // Unchecked element address for 48-byte descriptors: begin + 48 × _Pos.
        return (RoofCalc.CRoofClippDes*)((int)(_Pos * 48u) + *((int*)self));
    }

    internal static unsafe uint bgs(std.dl* self)
    {
        // Count of 48-byte descriptors: (end − begin) / 48.
        return unchecked((uint)unchecked(checked(((*((int*)((byte*)self + 4))) - *((int*)self)) / 48)));
    }

    internal static unsafe std.gf* bgt(std.dl* self, std.gf* iter)
    {
        *((int*)iter) = *((int*)((byte*)self + 4));
        return iter;
    }

    internal static unsafe std.gf* bgu(std.dl* self, std.gf* iter)
    {
        *((int*)iter) = *((int*)self);
        return iter;
    }

    internal static unsafe void bgv(std.dl* self)
    {
        // Walks each descriptor from begin up to end, calling cfq on it, then sets end to begin.
        // Capacity is left in place.
        RoofCalc.CRoofClippDes* last = (RoofCalc.CRoofClippDes*)(*((int*)((byte*)self + 4)));
        RoofCalc.CRoofClippDes* pointer = (RoofCalc.CRoofClippDes*)(*((int*)self));
        if (pointer != last)
        {
            do
            {
                cfq(pointer);
                pointer = (RoofCalc.CRoofClippDes*)((byte*)pointer + 48);
            }
            while (pointer != last);
        }
        *((int*)((byte*)self + 4)) = *((int*)self);
    }

    internal static unsafe std.dl* bgx(std.dl* self, std.dl* _Right)
    {
        // Assignment for the descriptor array: skips self-assignment and otherwise passes the
        // source's begin and end to bpk.
        if (self != _Right)
        {
            std.forward_iterator_tag tag = new std.forward_iterator_tag();
            bpk(self, *((int*)_Right), *((int*)((byte*)_Right + 4)), tag);
        }
        return self;
    }

    internal static unsafe void bgy(std.dl* self, RoofCalc.CRoofClippDes* _Val)
    {
        bgz(self, _Val);
    }

    internal static unsafe void bgz(std.dl* self, RoofCalc.CRoofClippDes* val)
    {
        // Append. While end differs from capacity end, bdy builds the value at the end address and
        // end advances by 48. When the array is full, bmj handles the insertion at end.
        uint index = *((uint*)((byte*)self + 4));
        if (*((int*)((byte*)self + 8)) != (int)index)
        {
            bdy(index, val);
            *((int*)((byte*)self + 4)) = *((int*)((byte*)self + 4)) + 48;
        }
        else
        {
            bmj(self, index, val);
        }
    }

    internal static unsafe void bha(std.dl* self, RoofCalc.CRoofClippDes* val)
    {
        // Append without the capacity test. The caller must ensure end < capacity end, or the
        // write lands past the storage.
        bdy(*((uint*)((byte*)self + 4)), val);
        *((int*)((byte*)self + 4)) = *((int*)((byte*)self + 4)) + 48;
    }

    internal static unsafe void bhb(std.dl* self)
    {
        bji(self);
    }

    internal static unsafe std.dl* bhc(std.dl* self)
    {
        *((int*)self) = 0;
        *((int*)((byte*)self + 4)) = 0;
        *((int*)((byte*)self + 8)) = 0;
        return self;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bhd(std.gg* self, std.gg* _Right)
    {
        // Iterator inequality over the stored address.
        return (byte)((byte)((*(int*)self == *(int*)_Right) ? 1 : 0) == 0 ? 1 : 0) != 0;
    }

    internal static unsafe RoofCalc.CRoofArea** bhf(std.gh* self)
    {
        return (RoofCalc.CRoofArea**)(*((int*)self));
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bhg(std.gi* self, std.gi* _Right)
    {
        return (byte)((byte)((*(int*)self == *(int*)_Right) ? 1 : 0) == 0 ? 1 : 0) != 0;
    }

    internal static unsafe RoofCalc.CRoofArea* bhi(std.gj* self)
    {
        // Returns the area address held by the iterator.
        return (RoofCalc.CRoofArea*)(*((int*)self));
    }

    internal static unsafe RoofCalc.CRoofArea* bhj(RoofCalc.CRoofArea* _Ptr)
    {
        return _Ptr;
    }

    internal static unsafe RoofCalc.CRoofArea* bhk(std.gj* self)
    {
        return (RoofCalc.CRoofArea*)(*((int*)self));
    }

    internal static unsafe std.gh* bhl(std.gk* self, std.gh* iter)
    {
        *((int*)iter) = *((int*)((byte*)self + 4));
        return iter;
    }

    internal static unsafe std.gh* bhm(std.gk* self, std.gh* iter)
    {
        *((int*)iter) = *((int*)self);
        return iter;
    }

    internal static unsafe void bhn(std.gk* self)
    {
        bkd(self);
    }

    internal static unsafe std.gk* bho(std.gk* self)
    {
        *((int*)self) = 0;
        *((int*)((byte*)self + 4)) = 0;
        *((int*)((byte*)self + 8)) = 0;
        return self;
    }

    internal static unsafe RoofCalc.CRoofArea* bhp(std.dm* self, uint _Pos)
    {
        // Unchecked address of area _Pos: begin + 216 × _Pos.
        return (RoofCalc.CRoofArea*)((int)(_Pos * 216u) + *((int*)self));
    }

    internal static unsafe uint bhq(std.dm* self)
    {
        // Count of 216-byte areas: (end − begin) / 216.
        return unchecked((uint)unchecked(checked(((*((int*)((byte*)self + 4))) - *((int*)self)) / 216)));
    }

    internal static unsafe std.gj* bhr(std.dm* self, std.gj* iter)
    {
        *((int*)iter) = *((int*)((byte*)self + 4));
        return iter;
    }

    internal static unsafe std.gj* bhs(std.dm* self, std.gj* iter)
    {
        *((int*)iter) = *((int*)self);
        return iter;
    }

    internal static unsafe std.dm* bhu(std.dm* self, std.dm* _Right)
    {
        // Assignment for the area array: skips self-assignment and otherwise passes the source's
        // begin and end to bpn.
        if (self != _Right)
        {
            std.forward_iterator_tag tag = new std.forward_iterator_tag();
            bpn(self, *((int*)_Right), *((int*)((byte*)_Right + 4)), tag);
        }
        return self;
    }

    internal static unsafe void bhv(std.dm* self, RoofCalc.CRoofArea* _Val)
    {
        bhw(self, _Val);
    }

    internal static unsafe void bhw(std.dm* self, RoofCalc.CRoofArea* val)
    {
        // Append for 216-byte areas. With spare capacity, yz receives the end address and end
        // moves by 216. A full array goes to bmr instead.
        uint index = *((uint*)((byte*)self + 4));
        if (*((int*)((byte*)self + 8)) != (int)index)
        {
            yz(index, val);
            *((int*)((byte*)self + 4)) = *((int*)((byte*)self + 4)) + 216;
        }
        else
        {
            bmr(self, index, val);
        }
    }

    internal static unsafe void bhx(std.dm* self, RoofCalc.CRoofArea* val)
    {
        // Append without the capacity test, so end must already be below capacity end.
        yz(*((uint*)((byte*)self + 4)), val);
        *((int*)((byte*)self + 4)) = *((int*)((byte*)self + 4)) + 216;
    }

    internal static unsafe void bhy(std.dm* self)
    {
        bkf(self);
    }

    internal static unsafe std.dm* bhz(std.dm* self)
    {
        *((int*)self) = 0;
        *((int*)((byte*)self + 4)) = 0;
        *((int*)((byte*)self + 8)) = 0;
        return self;
    }

    internal static unsafe uint bia(std.dn* self)
    {
        // Count of 32-byte edges: (end − begin) >> 5, so 96 bytes in use gives 3.
        return (uint)((*((int*)((byte*)self + 4)) - *((int*)self)) >> 5);
    }

    internal static unsafe void bic(std.dn* self, RoofCalc.CRoofEdge* _Val)
    {
        bid(self, _Val);
    }

    internal static unsafe void bid(std.dn* self, RoofCalc.CRoofEdge* val)
    {
        // Append for 32-byte edges. With room, bnk receives the end address and end moves by 32.
        // When full, bmu takes over.
        uint index = *((uint*)((byte*)self + 4));
        if (*((int*)((byte*)self + 8)) != (int)index)
        {
            bnk(index, val);
            *((int*)((byte*)self + 4)) = *((int*)((byte*)self + 4)) + 32;
        }
        else
        {
            bmu(self, index, val);
        }
    }

    internal static unsafe void bie(std.dn* self, RoofCalc.CRoofEdge* val)
    {
        // Append without the capacity test, so the caller must guarantee room for one more 32-byte
        // edge.
        bnk(*((uint*)((byte*)self + 4)), val);
        *((int*)((byte*)self + 4)) = *((int*)((byte*)self + 4)) + 32;
    }

    internal static unsafe void dss(std.dp* self, int* _Val)
    {
        bif(self, _Val);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool bih(std.gd* self, std.gd* _Right)
    {
        // Iterator equality: true when both hold the same address.
        return (byte)((*((int*)self) == *((int*)_Right)) ? 1 : 0) != 0;
    }

    internal static unsafe RoofCalc.CRoofSection** bii(std.gd* self)
    {
        return (RoofCalc.CRoofSection**)(*((int*)self));
    }

    internal static unsafe std.ge* bfy(std.ge* self)
    {
        *(int*)self += 4;
        return self;
    }

    internal static unsafe std.ge* bij(std.ge* self, RoofCalc.CRoofSection** _Parg, std._Container_base0* _Pvector)
    {
        *((int*)self) = (int)_Parg;
        return self;
    }

    internal static unsafe RoofCalc.CRoofSection*** bik(std.dr* self)
    {
        // Returns the address of the end field at offset 4. dtc below does the same.
        return (RoofCalc.CRoofSection***)((byte*)self + 4);
    }

    internal static unsafe RoofCalc.CRoofSection*** dtc(std.dr* self)
    {
        return (RoofCalc.CRoofSection***)((byte*)self + 4);
    }

    internal static unsafe RoofCalc.CRoofSection*** bil(std.dr* self)
    {
        // Returns the address of the begin field at offset 0. dtd below does the same.
        return (RoofCalc.CRoofSection***)self;
    }

    internal static unsafe RoofCalc.CRoofSection*** dtd(std.dr* self)
    {
        return (RoofCalc.CRoofSection***)self;
    }

    internal static unsafe std.eq* bim(std.dr* self)
    {
        return (std.eq*)self;
    }

    internal static unsafe std.ef* bin(std.dr* self)
    {
        return (std.ef*)self;
    }

    internal static unsafe std.ef* dtf(std.dr* self)
    {
        return (std.ef*)self;
    }

    internal static unsafe void bio(std.dr* self)
    {
    }

    internal static unsafe void bip(std.dr* self, std.ef* _Al)
    {
    }

    internal static unsafe std.dr* biq(std.dr* self)
    {
        *((int*)self) = 0;
        *((int*)((byte*)self + 4)) = 0;
        *((int*)((byte*)self + 8)) = 0;
        return self;
    }

    internal static unsafe void bir(std.di* self, RoofCalc.CRoofSection** first, RoofCalc.CRoofSection** last)
    {
    }

    internal static unsafe void biu(std.di* self, RoofCalc.CRoofSection** _First, RoofCalc.CRoofSection** _Last)
    {
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool biv(std.di* self)
    {
        // True when capacity end and end differ, i.e. there is room for at least one more entry
        // without growing.
        return (byte)((*(int*)((byte*)self + 8) != *((int*)((byte*)self + 4))) ? 1 : 0) != 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool biw(std.gc* self, std.gc* _Right)
    {
        // Iterator equality: true when both hold the same address.
        return (byte)((*((int*)self) == *((int*)_Right)) ? 1 : 0) != 0;
    }

    internal static unsafe RoofCalc.CRoofClippDes* bix(std.gc* self)
    {
        return (RoofCalc.CRoofClippDes*)(*((int*)self));
    }

    internal static unsafe std.gf* biy(std.gf* self, int _Off)
    {
        *((int*)self) += _Off * 48;
        return self;
    }

    internal static unsafe std.gf* bgo(std.gf* self)
    {
        *(int*)self += 48;
        return self;
    }

    internal static unsafe std.gf* biz(std.gf* self, RoofCalc.CRoofClippDes* _Parg, std._Container_base0* _Pvector)
    {
        *((int*)self) = (int)_Parg;
        return self;
    }

    internal static unsafe RoofCalc.CRoofClippDes** bja(std.dv* self)
    {
        // Returns the address of the end field at offset 4. dtg below does the same.
        return (RoofCalc.CRoofClippDes**)((byte*)self + 4);
    }

    internal static unsafe RoofCalc.CRoofClippDes** dtg(std.dv* self)
    {
        return (RoofCalc.CRoofClippDes**)((byte*)self + 4);
    }

    internal static unsafe RoofCalc.CRoofClippDes** bjb(std.dv* self)
    {
        // Returns the address of the begin field at offset 0. dth below does the same.
        return (RoofCalc.CRoofClippDes**)self;
    }

    internal static unsafe RoofCalc.CRoofClippDes** dth(std.dv* self)
    {
        return (RoofCalc.CRoofClippDes**)self;
    }

    internal static unsafe std.es* bjc(std.dv* self)
    {
        return (std.es*)self;
    }

    internal static unsafe std.ei* bjd(std.dv* self)
    {
        return (std.ei*)self;
    }

    internal static unsafe std.ei* dtj(std.dv* self)
    {
        return (std.ei*)self;
    }

    internal static unsafe void bje(std.dv* self)
    {
    }

    internal static unsafe void bjf(std.dv* self, std.ei* _Al)
    {
    }

    internal static unsafe std.dv* bjg(std.dv* self)
    {
        *((int*)self) = 0;
        *((int*)((byte*)self + 4)) = 0;
        *((int*)((byte*)self + 8)) = 0;
        return self;
    }
}
