/*
 * Gives low-level access to roof-area, roof and section memory by reading and writing fields at
 * fixed byte offsets. Several area helpers share one path: they read the roof pointer at area+44
 * and the int at area+48, pass both to bcj to get a CRoofSection, and then read a section field or
 * hand the section on, returning false or leaving data unchanged when either pointer is null. Most
 * other members treat three-int blocks (start, end, end of capacity, read as 32-bit addresses) as
 * arrays of 32-byte edges, 4-byte pointers or ints, 8-byte doubles or 20-byte rungs, and their
 * iterators are a single stored address. ProcessSections and ResetFlaggedOffsets walk section
 * indices from zero up to bck's result.
 */
using System;
using System.Runtime.InteropServices;

internal partial class Module1
{
	internal static unsafe RoofCalc.CRoofEdge* GetEdge(RoofCalc.CRoofArea* area, int item)
	{
		// Negative indices are rejected before any memory is read, so callers can pass -1 as a "no
		// edge" marker and get null back.
		if (item < 0)
		{
			return null;
		}
		std.dn* edges;
		// The edge array starts at area+12, with its start address at offset 0 and its end address
		// at offset 4.
		edges = (std.dn*)((IntPtr)area + 12);
		// Subtraction binds tighter than the shift, so the count is (end - start) >> 5, meaning
		// bytes divided by the 32-byte edge size. For example, start 1000 and end 1096 give 3
		// edges, so item 3 returns null and item 2 returns start + 64.
		if (item >= *(int*)((IntPtr)edges + 4) - *(int*)edges >> 5)
		{
			return null;
		}
		return (RoofCalc.CRoofEdge*)((IntPtr)(*(RoofCalc.CRoofEdge**)edges) + item * 32);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IsSectionSpecial(RoofCalc.CRoofArea* area)
	{
		RoofCalc.CRoofSection* section;
		// A null roof pointer or a null result from bcj both end in false, so an area that is not
		// attached to a section reads as "not special" rather than failing.
		RoofCalc.CRoof* roof = *(RoofCalc.CRoof**)((IntPtr)area + 44);
		if (roof == null || (section = Module1.bcj(roof, *(int*)((IntPtr)area + 48))) == null)
		{
			return false;
		}
		return Module1.cju(section);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IsDormer(RoofCalc.CRoofArea* area)
	{
		RoofCalc.CRoofSection* section;
		RoofCalc.CRoof* roof = *(RoofCalc.CRoof**)((IntPtr)area + 44);
		if (roof == null || (section = Module1.bcj(roof, *(int*)((IntPtr)area + 48))) == null)
		{
			return false;
		}
		// The section type lives at section+4. Types 2 and 3 count as dormers here, and
		// ProcessSections uses the same test; IsMainSection tests the same field for 1.
		int sectionType = *(int*)((IntPtr)section + 4);
		return sectionType == 2 || sectionType == 3;
	}

	internal static unsafe RoofCalc.RoofMath.CXYZ* GetNormal(RoofCalc.CRoofArea* area)
	{
		// The normal is stored inside the area at +104, so the returned pointer stays valid only
		// as long as the area does.
		RoofCalc.RoofMath.CXYZ* normal = (RoofCalc.RoofMath.CXYZ*)((IntPtr)area + 104);
		// When dit gives a value below 1E-06 for the stored vector, buk is run on the area before
		// returning. The same field pointer is returned either way, so callers see whatever buk
		// left there.
		if (Module1.dit(normal) < 1E-06)
		{
			Module1.buk(area);
		}
		return normal;
	}

	internal static unsafe void ProjectOntoSegment(RoofCalc.RoofMath.CXYZ* p, RoofCalc.RoofMath.CXYZ* p1, RoofCalc.RoofMath.CXYZ* p2, double* genau, RoofCalc.RoofMath.CXYZ* lot, double* abst, int* schnitt)
	{
		*schnitt = 0;
		*abst = 1E+99;
		// Points keep x, y and z as doubles at offsets 8, 16 and 24. The direction p2 - p1 is
		// built one component at a time.
		double x1 = *(double*)((IntPtr)p1 + 8);
		double dirX = *(double*)((IntPtr)p2 + 8) - x1;
		double y1 = *(double*)((IntPtr)p1 + 16);
		double dirY = *(double*)((IntPtr)p2 + 16) - y1;
		double z1 = *(double*)((IntPtr)p1 + 24);
		double dirZ = *(double*)((IntPtr)p2 + 24) - z1;
		// The squared segment length is compared directly with the tolerance, without a square
		// root. A segment whose squared length is at or below genau counts as a single point.
		double lengthSquared = dirY * dirY + dirX * dirX + dirZ * dirZ;
		if (lengthSquared > *genau)
		{
			// t is the projection parameter along p1→p2: 0 at p1 and 1 at p2. For p1=(0,0,0),
			// p2=(2,0,0) and p=(1,1,0), t = 2/4 = 0.5, so lot=(1,0,0), schnitt=1 and abst=1.
			double t = ((*(double*)((IntPtr)p + 8) - x1) * dirX + (*(double*)((IntPtr)p + 16) - y1) * dirY + (*(double*)((IntPtr)p + 24) - z1) * dirZ) / lengthSquared;
			*(double*)((IntPtr)lot + 8) = dirX * t + x1;
			*(double*)((IntPtr)lot + 16) = dirY * t + *(double*)((IntPtr)p1 + 16);
			*(double*)((IntPtr)lot + 24) = dirZ * t + *(double*)((IntPtr)p1 + 24);
			// The same genau value serves both as the squared-length threshold above and as the
			// band around t = 0 and t = 1 here.
			double tolerance = *genau;
			// schnitt is 1 when the foot lies strictly inside the segment, 2 when it lies near p1
			// and 3 when it lies near p2. It stays 0 when t falls beyond either end, but lot and
			// abst are still written for the foot point on the infinite line.
			if (t > tolerance && t < 1.0 - tolerance)
			{
				*schnitt = 1;
			}
			else if (Math.Abs(t) < tolerance)
			{
				*schnitt = 2;
			}
			else if (Math.Abs(t - 1.0) < tolerance)
			{
				*schnitt = 3;
			}
			// The dir variables are reused to hold lot - p, so abst is the perpendicular distance
			// from p to the line.
			dirX = *(double*)((IntPtr)lot + 8) - *(double*)((IntPtr)p + 8);
			dirY = *(double*)((IntPtr)lot + 16) - *(double*)((IntPtr)p + 16);
			dirZ = *(double*)((IntPtr)lot + 24) - *(double*)((IntPtr)p + 24);
			*abst = Math.Sqrt(dirY * dirY + dirX * dirX + dirZ * dirZ);
			// For a degenerate segment the foot is p itself, schnitt is 2 (treated as lying on the
			// start) and the distance is 0. The 1E+99 sentinel set at entry is therefore always
			// overwritten.
			return;
		}
		*(double*)((IntPtr)lot + 8) = *(double*)((IntPtr)p + 8);
		*(double*)((IntPtr)lot + 16) = *(double*)((IntPtr)p + 16);
		*(double*)((IntPtr)lot + 24) = *(double*)((IntPtr)p + 24);
		*schnitt = 2;
		*abst = 0.0;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool GetSectionPlane(RoofCalc.CRoofArea* area, RoofCalc.RoofMath.CXYZ* P0, RoofCalc.RoofMath.CXYZ* N)
	{
		RoofCalc.CRoofSection* section;
		RoofCalc.CRoof* roof = *(RoofCalc.CRoof**)((IntPtr)area + 44);
		if (roof == null || (section = Module1.bcj(roof, *(int*)((IntPtr)area + 48))) == null)
		{
			return false;
		}
		// The false flag is passed unchanged to ciu, and its result is the method's result once
		// the section is found.
		return Module1.ciu(section, P0, N, false);
	}

	internal static unsafe int GetKind(RoofCalc.CRoofArea* area)
	{
		// GetKind returns the raw int at area+64 with no lookup.
		return *(int*)((IntPtr)area + 64);
	}

	internal static unsafe void ExtendBounds(RoofCalc.CRoofArea* area, double x, double y, double z)
	{
		// The bounding box keeps its minimum corner at +136..+152 and its maximum corner at
		// +160..+176. Each axis is widened independently; for example, minX 5 with x 3 becomes 3,
		// and maxX 9 stays 9.
		double minX = *(double*)((IntPtr)area + 136);
		*(double*)((IntPtr)area + 136) = (minX < x) ? minX : x;
		double minY = *(double*)((IntPtr)area + 144);
		*(double*)((IntPtr)area + 144) = (minY < y) ? minY : y;
		double minZ = *(double*)((IntPtr)area + 152);
		*(double*)((IntPtr)area + 152) = (minZ < z) ? minZ : z;
		double maxX = *(double*)((IntPtr)area + 160);
		*(double*)((IntPtr)area + 160) = (maxX > x) ? maxX : x;
		double maxY = *(double*)((IntPtr)area + 168);
		*(double*)((IntPtr)area + 168) = (maxY > y) ? maxY : y;
		double maxZ = *(double*)((IntPtr)area + 176);
		*(double*)((IntPtr)area + 176) = (maxZ > z) ? maxZ : z;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool SetVertex(RoofCalc.CRoofArea* area, int item, RoofCalc.RoofMath.CXYZ* P)
	{
		// The vertex polygon is embedded at area+24. This method and the three flag helpers below
		// all pass that address to their routines, with P's three coordinates unpacked from
		// offsets 8, 16 and 24.
		return Module1.akk((RoofCalc.RoofMath.CPolygon*)((IntPtr)area + 24), item, *(double*)((IntPtr)P + 8), *(double*)((IntPtr)P + 16), *(double*)((IntPtr)P + 24));
	}

	internal static unsafe void SetAllVertexFlags(RoofCalc.CRoofArea* area, int flag)
	{
		// The 0.0 argument is fixed here, and the flag is applied through the whole polygon rather
		// than a single item.
		Module1.ame((RoofCalc.RoofMath.CPolygon*)((IntPtr)area + 24), 0.0, flag);
	}

	internal static unsafe void SetVertexFlag(RoofCalc.CRoofArea* area, int item, int flag)
	{
		Module1.akl((RoofCalc.RoofMath.CPolygon*)((IntPtr)area + 24), item, flag);
	}

	internal static unsafe int GetVertexFlag(RoofCalc.CRoofArea* area, int item)
	{
		return Module1.ajl((RoofCalc.RoofMath.CPolygon*)((IntPtr)area + 24), item);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IsSameGroup(RoofCalc.CRoofArea* area, RoofCalc.CRoofArea* other)
	{
		// GetGroup may fill the cached group of either area as a side effect, so this comparison
		// can write to both areas.
		byte result = ((Module1.GetGroup(area) == Module1.GetGroup(other)) ? (byte)1 : (byte)0);
		return result != 0;
	}

	internal static unsafe int GetGroup(RoofCalc.CRoofArea* area)
	{
		// The group at area+72 is computed lazily. Any value below -1 means "not yet known" and
		// triggers a cjm lookup; -1 and higher are returned as cached. If the roof or section is
		// missing, the value below -1 stays in place and is returned.
		if (*(int*)((IntPtr)area + 72) < -1)
		{
			RoofCalc.CRoofSection* section;
			RoofCalc.CRoof* roof = *(RoofCalc.CRoof**)((IntPtr)area + 44);
			if (roof != null && (section = Module1.bcj(roof, *(int*)((IntPtr)area + 48))) != null)
			{
				*(int*)((IntPtr)area + 72) = Module1.cjm(section);
			}
		}
		return *(int*)((IntPtr)area + 72);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IsMainSection(RoofCalc.CRoofArea* area)
	{
		RoofCalc.CRoofSection* section;
		RoofCalc.CRoof* roof = *(RoofCalc.CRoof**)((IntPtr)area + 44);
		if (roof == null || (section = Module1.bcj(roof, *(int*)((IntPtr)area + 48))) == null)
		{
			return false;
		}
		// Type 1 at section+4 marks the main section, the same field that IsDormer reads.
		return (byte)((*(int*)((IntPtr)section + 4) == 1) ? 1 : 0) != 0;
	}

	/// <summary>
	/// Setting the end address at area+80 equal to the start at area+76 makes the sequence read as
	/// empty. Its storage is kept for reuse.
	/// </summary>
	internal static unsafe void ClearEdgeLinks(RoofCalc.CRoofArea* area)
	{
		*(int*)((IntPtr)area + 76 + 4) = *(int*)((IntPtr)area + 76);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IsSectionOptionSet(RoofCalc.CRoofArea* area)
	{
		RoofCalc.CRoofSection* section;
		RoofCalc.CRoof* roof = *(RoofCalc.CRoof**)((IntPtr)area + 44);
		if (roof == null || (section = Module1.bcj(roof, *(int*)((IntPtr)area + 48))) == null)
		{
			return false;
		}
		// The option flag is a single byte at section+174; any nonzero value counts as set.
		return *(sbyte*)((IntPtr)section + 174) != 0;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IsSectionUsable(RoofCalc.CRoofArea* area)
	{
		RoofCalc.CRoofSection* section;
		RoofCalc.CRoof* roof = *(RoofCalc.CRoof**)((IntPtr)area + 44);
		if (roof == null || (section = Module1.bcj(roof, *(int*)((IntPtr)area + 48))) == null)
		{
			return false;
		}
		// When cji is false the section is usable without further checks. Only when cji holds does
		// cjj's answer decide the result.
		if (!Module1.cji(section))
		{
			return true;
		}
		return Module1.cjj(section);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool CheckRungs(RoofCalc.CRoofArea* area, double dTol)
	{
		// The rung list starts at area+184, and its array (start at +192, end at +196) is the one
		// at rungList+8 that ClearRungList empties. Elements are 20 bytes, so 40 bytes means 2
		// rungs, and an empty list returns false without calling byf.
		if ((*(int*)((IntPtr)area + 192 + 4) - *(int*)((IntPtr)area + 192)) / 20 < 1)
		{
			return false;
		}
		return Module1.byf((RoofCalc.CRoofAreaRungList*)((IntPtr)area + 184), dTol);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IteratorsDiffer(std.gz* it, std.gz* _Right)
	{
		// Iterators are compared by their stored address alone, as is IteratorsEqual below. Two
		// iterators over different arrays compare equal only if they hold the same address.
		return (byte)((((*(int*)it == *(int*)_Right) ? (byte)1 : (byte)0) == 0) ? 1 : 0) != 0;
	}

	internal static unsafe RoofCalc.CRoofEdge* Dereference(std.ha* it)
	{
		return *(RoofCalc.CRoofEdge**)it;
	}

	internal static unsafe RoofCalc.CRoofEdge* AddressOfEdge(RoofCalc.CRoofEdge* _Ptr)
	{
		return _Ptr;
	}

	/// <summary>
	/// The ResetIterator overloads store a null address, which compares equal only to other reset
	/// iterators.
	/// </summary>
	internal static unsafe std.ha* ResetIterator(std.ha* it)
	{
		*(int*)it = 0;
		return it;
	}

	internal static unsafe RoofCalc.CRoofEdge* EdgeAt(std.dn* edges, uint _Pos)
	{
		// The offset is computed as an unsigned 32-bit product and then cast to int. No bounds
		// check is made, unlike GetEdge.
		return (RoofCalc.CRoofEdge*)((IntPtr)(*(RoofCalc.CRoofEdge**)edges) + (int)(_Pos * 32u));
	}

	internal static unsafe std.ha* EdgeEnd(std.dn* edges, std.ha* result)
	{
		*(int*)result = *(int*)((IntPtr)edges + 4);
		return result;
	}

	internal static unsafe std.ha* EdgeBegin(std.dn* edges, std.ha* result)
	{
		*(int*)result = *(int*)edges;
		return result;
	}

	internal static unsafe std.dn* AssignEdges(std.dn* edges, std.dn* _Right)
	{
		// Self-assignment is skipped. Otherwise bxi would receive the array's own start and end as
		// the source range.
		if (edges != _Right)
		{
			std.forward_iterator_tag tag = default(std.forward_iterator_tag);
			Module1.bxi(edges, *(RoofCalc.CRoofEdge**)_Right, *(RoofCalc.CRoofEdge**)((IntPtr)_Right + 4), tag);
		}
		return edges;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IteratorsEqual(std.gz* it, std.gz* _Right)
	{
		return (byte)((*(int*)it == *(int*)_Right) ? 1 : 0) != 0;
	}

	internal static unsafe RoofCalc.CRoofEdge* Dereference(std.gz* it)
	{
		return *(RoofCalc.CRoofEdge**)it;
	}

	internal static unsafe std.gz* ResetIterator(std.gz* it)
	{
		*(int*)it = 0;
		return it;
	}

	/// <summary>
	/// Edge iterators step by the 32-byte element size, while the pointer and int iterators further
	/// down step by 4.
	/// </summary>
	internal static unsafe std.ha* Increment(std.ha* it)
	{
		*(int*)it = *(int*)it + 32;
		return it;
	}

	internal static unsafe std.ha* InitIterator(std.ha* it, RoofCalc.CRoofEdge* _Parg, std._Container_base0* _Pvector)
	{
		*(RoofCalc.CRoofEdge**)it = _Parg;
		return it;
	}

	internal static unsafe void BindAllocator(std.ea* node, std.el* _Al)
	{
	}

	internal static unsafe void CheckCompatible(std.gz* it, std.gz* _Right)
	{
	}

	internal static unsafe std.gz* Increment(std.gz* it)
	{
		*(int*)it = *(int*)it + 32;
		return it;
	}

	internal static unsafe std.gz* InitIterator(std.gz* it, RoofCalc.CRoofEdge* _Parg, std._Container_base0* _Pvector)
	{
		*(RoofCalc.CRoofEdge**)it = _Parg;
		return it;
	}

	internal static unsafe std.ev* ForwardPair(std.ev* _Val)
	{
		return _Val;
	}

	internal static unsafe std.dn* ForwardEdges(std.dn* _Val)
	{
		return _Val;
	}

	internal static unsafe void AssignEdgeRange(std.dn* edges, RoofCalc.CRoofEdge* _First, RoofCalc.CRoofEdge* _Last)
	{
		std.forward_iterator_tag tag = default(std.forward_iterator_tag);
		Module1.bxi(edges, _First, _Last, tag);
	}

	internal static unsafe void CheckAllocators(std.el* _Left, std.el* _Right)
	{
	}

	internal static unsafe void VerifyEdgeRange(RoofCalc.CRoofEdge** _First, RoofCalc.CRoofEdge** _Last)
	{
	}

	internal static unsafe void CheckAllocators(std.el* left, std.el* right, std.ac allocator)
	{
	}

	/// <summary>
	/// All three addresses are cleared first, so a zero capacity leaves a valid empty array and
	/// returns false without allocating.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool ReserveEdges(std.dn* edges, uint _Newcapacity)
	{
		*(int*)edges = 0;
		*(int*)((IntPtr)edges + 4) = 0;
		*(int*)((IntPtr)edges + 8) = 0;
		if (_Newcapacity == 0u)
		{
			return false;
		}
		// 134217727 × 32 = 4,294,967,264, the largest multiple of 32 below 2^32. Any larger count
		// would overflow the 32-bit byte size computed below, so boo is called instead.
		if (_Newcapacity > 134217727u)
		{
			Module1.boo();
		}
		// After allocation, start and end both point at the buffer, so the array is empty. The
		// capacity end lies _Newcapacity × 32 bytes further on; for example, 4 edges give buffer +
		// 128.
		RoofCalc.CRoofEdge* buffer = Module1.bou((std.el*)edges, _Newcapacity);
		*(RoofCalc.CRoofEdge**)edges = buffer;
		*(RoofCalc.CRoofEdge**)((IntPtr)edges + 4) = buffer;
		*(RoofCalc.CRoofEdge**)((IntPtr)edges + 8) = (RoofCalc.CRoofEdge*)((IntPtr)buffer + (int)_Newcapacity * 32);
		return true;
	}

	internal static unsafe void DestroyEdges(RoofCalc.CRoofEdge** first, RoofCalc.CRoofEdge** last, std.ac allocator)
	{
	}

	internal static unsafe int EdgeDistance(RoofCalc.CRoofEdge* _First, RoofCalc.CRoofEdge* _Last)
	{
		// The byte distance is shifted by 5 to count 32-byte edges; 96 bytes gives 3. The overload
		// below with the random-access tag does the same.
		return (int)((long)_Last - (long)_First >> 5);
	}

	internal static unsafe RoofCalc.CRoofEdge* CopyEdgesUninitialized(std.dn* edges, RoofCalc.CRoofEdge* _First, RoofCalc.CRoofEdge* _Last, RoofCalc.CRoofEdge* _Dest)
	{
		return Module1.bxq(_First, _Last, _Dest, (std.el*)edges);
	}

	internal static unsafe RoofCalc.CRoofEdge* OffsetEdge(RoofCalc.CRoofEdge* _First, int _Off)
	{
		return (RoofCalc.CRoofEdge*)((IntPtr)_First + _Off * 32);
	}

	internal static unsafe RoofCalc.CRoofEdge* CopyEdges(RoofCalc.CRoofEdge* _First, RoofCalc.CRoofEdge* _Last, RoofCalc.CRoofEdge* _Dest)
	{
		RoofCalc.CRoofEdge* source;
		RoofCalc.CRoofEdge* target = _Dest;
		// Each edge is copied by btq in turn. The return value is one slot past the last write, or
		// _Dest itself when the range is empty.
		for (source = _First; source != _Last; source = (RoofCalc.CRoofEdge*)((IntPtr)source + 32))
		{
			Module1.btq(target, source);
			target = (RoofCalc.CRoofEdge*)((IntPtr)target + 32);
		}
		return target;
	}

	internal static unsafe int EdgeDistance(RoofCalc.CRoofEdge* _First, RoofCalc.CRoofEdge* _Last, std.random_access_iterator_tag tag)
	{
		return (int)((long)_Last - (long)_First >> 5);
	}

	internal static unsafe void AdvanceEdge(RoofCalc.CRoofEdge** _Where, int _Off)
	{
		*(int*)_Where = *(int*)_Where + _Off * 32;
	}

	internal static unsafe RoofCalc.CRoofEdge* CopyEdges(RoofCalc.CRoofEdge* _First, RoofCalc.CRoofEdge* _Last, RoofCalc.CRoofEdge* _Dest, std._General_ptr_iterator_tag tag)
	{
		while (_First != _Last)
		{
			Module1.btq(_Dest, _First);
			_Dest = (RoofCalc.CRoofEdge*)((IntPtr)_Dest + 32);
			_First = (RoofCalc.CRoofEdge*)((IntPtr)_First + 32);
		}
		return _Dest;
	}

	internal static unsafe void AdvanceEdge(RoofCalc.CRoofEdge** _Where, int _Off, std.random_access_iterator_tag tag)
	{
		*(int*)_Where = *(int*)_Where + _Off * 32;
	}

	internal static unsafe void PushBackEdge(std.gu* edges, RoofCalc.CRoofEdge* edge)
	{
		// The new edge is built by bnk at the current end address, and the end then moves by one
		// 32-byte slot. Nothing here grows the storage.
		Module1.bnk((RoofCalc.CRoofEdge*)(*(int*)((IntPtr)edges + 4)), edge);
		*(int*)((IntPtr)edges + 4) = *(int*)((IntPtr)edges + 4) + 32;
	}

	internal static unsafe RoofCalc.CRoofEdge* ForwardEdge(RoofCalc.CRoofEdge* _Arg)
	{
		return _Arg;
	}

	internal static unsafe void ConstructEdge(std.el* allocator, RoofCalc.CRoofEdge* _Ptr, RoofCalc.CRoofEdge* value)
	{
		Module1.bnk(_Ptr, value);
	}

	internal static unsafe void ClearRungList(RoofCalc.CRoofAreaRungList* rungList)
	{
		// The rung array sits at rungList+8. adn receives its start and end first, and only after
		// that is the end reset to the start, so the range is still intact while adn runs.
		std.cn* rungs = (std.cn*)((IntPtr)rungList + 8);
		Module1.adn(*(RoofCalc.CRoofAreaRung**)rungs, *(RoofCalc.CRoofAreaRung**)((IntPtr)rungs + 4), (std.da*)rungs);
		*(int*)((IntPtr)rungs + 4) = *(int*)rungs;
		*(int*)((IntPtr)rungList + 20 + 4) = *(int*)((IntPtr)rungList + 20);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IteratorsDiffer(std.hb* it, std.hb* _Right)
	{
		return (byte)((((*(int*)it == *(int*)_Right) ? (byte)1 : (byte)0) == 0) ? 1 : 0) != 0;
	}

	internal static unsafe int* Dereference(std.hc* it)
	{
		return *(int**)it;
	}

	internal static unsafe std.hc* ResetIterator(std.hc* it)
	{
		*(int*)it = 0;
		return it;
	}

	internal static unsafe std.hc* ValueEnd(std.dp* values, std.hc* result)
	{
		*(int*)result = *(int*)((IntPtr)values + 4);
		return result;
	}

	internal static unsafe std.hc* ValueBegin(std.dp* values, std.hc* result)
	{
		*(int*)result = *(int*)values;
		return result;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IteratorsEqual(std.hb* it, std.hb* _Right)
	{
		return (byte)((*(int*)it == *(int*)_Right) ? 1 : 0) != 0;
	}

	internal static unsafe int* Dereference(std.hb* it)
	{
		return *(int**)it;
	}

	internal static unsafe std.hb* ResetIterator(std.hb* it)
	{
		*(int*)it = 0;
		return it;
	}

	internal static unsafe std.hc* Increment(std.hc* it)
	{
		*(int*)it = *(int*)it + 4;
		return it;
	}

	internal static unsafe std.hc* InitIterator(std.hc* it, int* _Parg, std._Container_base0* _Pvector)
	{
		*(int**)it = _Parg;
		return it;
	}

	internal static unsafe void CheckCompatible(std.hb* it, std.hb* _Right)
	{
	}

	internal static unsafe std.hb* Increment(std.hb* it)
	{
		*(int*)it = *(int*)it + 4;
		return it;
	}

	internal static unsafe std.hb* InitIterator(std.hb* it, int* _Parg, std._Container_base0* _Pvector)
	{
		*(int**)it = _Parg;
		return it;
	}

	internal static unsafe std.en* ForwardPair(std.en* _Val)
	{
		return _Val;
	}

	internal static unsafe int GetId(RoofCalc.CRoofArea* area)
	{
		return *(int*)((IntPtr)area + 60);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IsEmpty(RoofCalc.CRoofArea* area)
	{
		// An area counts as empty when the int at area+8 is zero.
		return (byte)((*(int*)((IntPtr)area + 8) == 0) ? 1 : 0) != 0;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool ProcessSections(RoofCalc.CRoof* roof, [MarshalAs(UnmanagedType.U1)] bool bOnlyDormers)
	{
		// With no sections the method returns false before allocating anything.
		if (Module1.bck(roof) < 1)
		{
			return false;
		}
		bool* done;
		// One byte per section records whether bza has already succeeded for it. The buffer comes
		// from dpv and is zeroed by hand before use.
		done = (bool*)Module1.dpv((uint)Module1.bck(roof));
		int i = 0;
		if (Module1.bck(roof) > 0)
		{
			do
			{
				*(sbyte*)((IntPtr)done + i) = 0;
			}
			while (++i < Module1.bck(roof));
		}
		// bck is called again on each pass, so the bound is the current count rather than a saved
		// copy.
		for (i = 0; i < Module1.bck(roof); i++)
		{
			if (*(byte*)((IntPtr)done + i) != 0)
			{
				continue;
			}
			if (bOnlyDormers)
			{
				// With bOnlyDormers set, sections of any type other than 2 or 3 are skipped. A
				// null section is not skipped and is still passed to bza.
				RoofCalc.CRoofSection* section = Module1.bcj(roof, i);
				if (section != null)
				{
					int sectionType = *(int*)((IntPtr)section + 4);
					if (sectionType != 2 && sectionType != 3)
					{
						continue;
					}
				}
			}
			if (Module1.bza(roof, i))
			{
				*(sbyte*)((IntPtr)done + i) = 1;
			}
		}
		// The flag buffer is released with dpt before returning, and true is returned whatever bza
		// reported for each section.
		Module1.dpt((void*)done);
		return true;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool ClipSections(RoofCalc.CRoof* roof, [MarshalAs(UnmanagedType.U1)] bool bWithCrossClipping, double dCatchRadius)
	{
		// Only the cross-clipping switch and the catch radius come from the caller. The other
		// arguments are fixed here.
		return Module1.bzc(roof, bWithCrossClipping, 0.0, 50.0, 1.0, dCatchRadius, true, false);
	}

	internal static unsafe void ResetFlaggedOffsets(RoofCalc.CRoof* roof)
	{
		for (int i = 0; i < Module1.bck(roof); i++)
		{
			RoofCalc.CRoofSection* section = Module1.bcj(roof, i);
			// Each nonzero byte flag clears its own offset: the flag at section+168 zeroes the
			// double at +88, and the flag at +169 zeroes the double at +96.
			if (*(sbyte*)((IntPtr)section + 168) != 0)
			{
				*(double*)((IntPtr)section + 88) = 0.0;
			}
			if (*(sbyte*)((IntPtr)section + 169) != 0)
			{
				*(double*)((IntPtr)section + 96) = 0.0;
			}
		}
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool ClipWithHelpWalls(RoofCalc.CRoof* roof, RoofCalc.CHelpWallSide* pHlps, [MarshalAs(UnmanagedType.U1)] bool bExtentions, double dCatchRadius)
	{
		return Module1.bzp(roof, pHlps, bExtentions, (RoofCalc.CRoofClippDes.eTypeTyp)13, dCatchRadius);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool Flip(RoofCalc.CRoof* roof, [MarshalAs(UnmanagedType.U1)] bool bOpposide)
	{
		return true;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool Rebuild(RoofCalc.CRoof* roof)
	{
		// bcc runs before bbz on the same roof, and the result is true regardless of what either
		// does.
		Module1.bcc(roof);
		Module1.bbz(roof);
		return true;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IteratorsDiffer(std.hf* it, std.hf* _Right)
	{
		return (byte)((((*(int*)it == *(int*)_Right) ? (byte)1 : (byte)0) == 0) ? 1 : 0) != 0;
	}

	internal static unsafe RoofCalc.CRoofEdge** Dereference(std.hg* it)
	{
		return *(RoofCalc.CRoofEdge***)it;
	}

	internal static unsafe std.ge* ResetIterator(std.ge* it)
	{
		*(int*)it = 0;
		return it;
	}

	internal static unsafe std.gh* ResetIterator(std.gh* it)
	{
		*(int*)it = 0;
		return it;
	}

	internal static unsafe RoofCalc.CRoofArea** AreaAt(std.gk* areas, uint _Pos)
	{
		// Area entries are 4-byte pointers, so position 3 is at start + 12.
		return (RoofCalc.CRoofArea**)((IntPtr)(*(RoofCalc.CRoofArea***)areas) + (int)(_Pos * 4u));
	}

	internal static unsafe uint AreaCount(std.gk* areas)
	{
		// The count is (end - start) >> 2; for example, 12 bytes gives 3 areas.
		return (uint)(*(int*)((IntPtr)areas + 4) - *(int*)areas >> 2);
	}

	internal static unsafe void ClearAreas(std.gk* areas)
	{
		*(int*)((IntPtr)areas + 4) = *(int*)areas;
	}

	internal static unsafe void PushBackArea(std.gk* areas, RoofCalc.CRoofArea** _Val)
	{
		Module1.caj(areas, _Val);
	}

	internal static unsafe void AppendArea(std.gk* areas, RoofCalc.CRoofArea** _Val)
	{
		Module1.cal(areas, _Val);
	}

	internal static unsafe std.hg* EdgePtrEnd(std.he* edges, std.hg* result)
	{
		*(int*)result = *(int*)((IntPtr)edges + 4);
		return result;
	}

	internal static unsafe std.hg* EdgePtrBegin(std.he* edges, std.hg* result)
	{
		*(int*)result = *(int*)edges;
		return result;
	}

	internal static unsafe void PushBackEdgePtr(std.he* edges, RoofCalc.CRoofEdge** _Val)
	{
		Module1.caq(edges, _Val);
	}

	internal static unsafe void ReleaseEdgePtrs(std.he* edges)
	{
		Module1.cbl(edges);
	}

	internal static unsafe std.he* InitStorage(std.he* storage)
	{
		*(int*)storage = 0;
		*(int*)((IntPtr)storage + 4) = 0;
		*(int*)((IntPtr)storage + 8) = 0;
		return storage;
	}

	internal static unsafe double* DoubleAt(std.hh* values, uint _Pos)
	{
		// Doubles are 8 bytes, so position 2 is at start + 16.
		return (double*)((IntPtr)(*(double**)values) + (int)(_Pos * 8u));
	}

	internal static unsafe std.k.__l2.hd* BindIterator(std.k.__l2.hd* it, std.hh* _This)
	{
		*(std.hh**)it = _This;
		return it;
	}

	internal static unsafe void ReleaseDoubles(std.hh* values)
	{
		Module1.cbp(values);
	}

	internal static unsafe std.hh* InitStorage(std.hh* storage)
	{
		*(int*)storage = 0;
		*(int*)((IntPtr)storage + 4) = 0;
		*(int*)((IntPtr)storage + 8) = 0;
		return storage;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool IteratorsEqual(std.hf* it, std.hf* _Right)
	{
		return (byte)((*(int*)it == *(int*)_Right) ? 1 : 0) != 0;
	}

	internal static unsafe RoofCalc.CRoofEdge** Dereference(std.hf* it)
	{
		return *(RoofCalc.CRoofEdge***)it;
	}

	internal static unsafe std.hg* Increment(std.hg* it)
	{
		*(int*)it = *(int*)it + 4;
		return it;
	}

	internal static unsafe std.hg* InitIterator(std.hg* it, RoofCalc.CRoofEdge** _Parg, std._Container_base0* _Pvector)
	{
		*(RoofCalc.CRoofEdge***)it = _Parg;
		return it;
	}

	internal static unsafe RoofCalc.CRoofEdge*** EdgePtrEndSlot(std.hi* storage)
	{
		return (RoofCalc.CRoofEdge***)((IntPtr)storage + 4);
	}

	internal static unsafe RoofCalc.CRoofEdge*** EdgePtrBeginSlot(std.hi* storage)
	{
		return (RoofCalc.CRoofEdge***)storage;
	}

	internal static unsafe std.hj* AsConstIterator(std.hi* storage)
	{
		return (std.hj*)storage;
	}

	internal static unsafe std.hk* AsIterator(std.hi* storage)
	{
		return (std.hk*)storage;
	}

	internal static unsafe std.hi* InitStorage(std.hi* storage)
	{
		*(int*)storage = 0;
		*(int*)((IntPtr)storage + 4) = 0;
		*(int*)((IntPtr)storage + 8) = 0;
		return storage;
	}

	internal static unsafe std.gd* ResetIterator(std.gd* it)
	{
		*(int*)it = 0;
		return it;
	}

	internal static unsafe std.gg* ResetIterator(std.gg* it)
	{
		*(int*)it = 0;
		return it;
	}

	internal static unsafe RoofCalc.CRoofArea*** AreaEndSlot(std.gm* storage)
	{
		return (RoofCalc.CRoofArea***)((IntPtr)storage + 4);
	}

	internal static unsafe void DestroyAreas(std.gk* areas, RoofCalc.CRoofArea** first, RoofCalc.CRoofArea** last)
	{
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool HasSpareCapacity(std.gk* areas)
	{
		int result;
		// There is spare room when the end address has not reached the capacity end at +8. A fully
		// used block reports false here.
		if (*(int*)((IntPtr)areas + 8) == *(int*)((IntPtr)areas + 4))
		{
			result = 0;
		}
		else
		{
			result = 1;
		}
		return (byte)result != 0;
	}

	internal static unsafe void DestroyEdgePtrs(std.he* edges, RoofCalc.CRoofEdge** first, RoofCalc.CRoofEdge** last)
	{
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool HasSpareCapacity(std.he* edges)
	{
		int result;
		if (*(int*)((IntPtr)edges + 8) == *(int*)((IntPtr)edges + 4))
		{
			result = 0;
		}
		else
		{
			result = 1;
		}
		return (byte)result != 0;
	}

	internal static unsafe double** DoubleBeginSlot(std.hl* storage)
	{
		return (double**)storage;
	}

	internal static unsafe std.hl* InitStorage(std.hl* storage)
	{
		*(int*)storage = 0;
		*(int*)((IntPtr)storage + 4) = 0;
		*(int*)((IntPtr)storage + 8) = 0;
		return storage;
	}

	internal static unsafe std.hj* AsConstIterator(std.hm* storage)
	{
		return (std.hj*)storage;
	}

	internal static unsafe std.hk* AsIterator(std.hm* storage)
	{
		return (std.hk*)storage;
	}

	internal static unsafe void CheckCompatible(std.hf* it, std.hf* _Right)
	{
	}

	internal static unsafe std.hf* Increment(std.hf* it)
	{
		*(int*)it = *(int*)it + 4;
		return it;
	}

	internal static unsafe std.hf* InitIterator(std.hf* it, RoofCalc.CRoofEdge** _Parg, std._Container_base0* _Pvector)
	{
		*(RoofCalc.CRoofEdge***)it = _Parg;
		return it;
	}

	internal static unsafe RoofCalc.CRoofEdge*** EdgePtrCapacitySlot(std.hi* storage)
	{
		return (RoofCalc.CRoofEdge***)((IntPtr)storage + 8);
	}

	internal static unsafe RoofCalc.CRoofEdge*** EdgePtrCapacityField(std.hi* storage)
	{
		return (RoofCalc.CRoofEdge***)((IntPtr)storage + 8);
	}

	internal static unsafe RoofCalc.CRoofEdge*** EdgePtrEndField(std.hi* storage)
	{
		return (RoofCalc.CRoofEdge***)((IntPtr)storage + 4);
	}

	internal static unsafe void TidyEdgePtrs(std.hi* storage)
	{
	}

	internal static unsafe void DeallocateEdgePtrs(std.he* edges, RoofCalc.CRoofEdge** _First, RoofCalc.CRoofEdge** _Last)
	{
	}

	internal static unsafe uint EdgePtrCapacity(std.he* edges)
	{
		// The capacity is counted from the start to the capacity end, not to the used end. For
		// example, 16 bytes of capacity gives 4 pointer slots.
		return (uint)(*(int*)((IntPtr)edges + 8) - *(int*)edges >> 2);
	}

	internal static unsafe double** DoubleCapacitySlot(std.hl* storage)
	{
		return (double**)((IntPtr)storage + 8);
	}

	internal static unsafe double** DoubleEndSlot(std.hl* storage)
	{
		return (double**)((IntPtr)storage + 4);
	}

	internal static unsafe std.hn* AsIterator(std.hl* storage)
	{
		return (std.hn*)storage;
	}

	internal static unsafe std.ho* AsConstIterator(std.hl* storage)
	{
		return (std.ho*)storage;
	}

	internal static unsafe void TidyDoubles(std.hl* storage)
	{
	}

	internal static unsafe void DestroyDoubles(std.hh* values, double* _First, double* _Last)
	{
	}

	internal static unsafe uint DoubleCapacity(std.hh* values)
	{
		// The same calculation applies to doubles, shifting by 3 for 8-byte elements; 32 bytes
		// gives 4.
		return (uint)(*(int*)((IntPtr)values + 8) - *(int*)values >> 3);
	}

	internal static unsafe RoofCalc.CRoofEdge*** EdgePtrBeginField(std.hi* storage)
	{
		return (RoofCalc.CRoofEdge***)storage;
	}
}
