/*
 * Treats roof sections as raw memory blocks and reads and writes their fields at fixed byte
 * offsets: pitch in degrees at 8, height at 24, the owning roof pointer at 500 and an embedded
 * area at 256. cia builds a section of the requested form and cic attaches it to a roof. The
 * linking helpers then resolve neighbour ids at 104, 108, 128 and 132 into sections through bcj on
 * that roof, and return -1, 0, null or false while no roof is attached. Slope helpers turn heights
 * into horizontal runs and back with tan of the pitch, with guards for vertical and flat pitches.
 * The rest are small dynamic-array helpers over three 32-bit pointers (begin, end, capacity) at 0,
 * 4 and 8, for elements of 20, 8, 40, 4 and 32 bytes.
 */
using System;
using System.Runtime.InteropServices;

internal partial class Module1
{

#pragma warning disable

	/// <summary>
	/// Picks the concrete section by form type: 1 gives a 616-byte block built by cyi, 2 and 3 give
	/// a 656-byte block built by dbv, 4 gives null, and anything else gives a 504-byte block built
	/// by zg. Whenever a constructor throws, the block is released with the same byte size it was
	/// allocated with and the exception is rethrown, so the caller never receives a half-built
	/// section.
	/// </summary>
	internal unsafe static global::RoofCalc.CRoofSection* cia(int lFormTyp)
	{
		// Starts as null and stays null for case 4, so that form type returns null to the caller.
		global::RoofCalc.CRoofSection* section = null;

		switch (lFormTyp)
		{
			case 1:
				global::RoofCalc.CRoofSectionArc* arcMemory;
				global::RoofCalc.CRoofSectionArc* arcSection;
				// The size passed to @new here must equal the one passed to delete in the catch
				// block below.
				arcMemory = (global::RoofCalc.CRoofSectionArc*)@new(616u);
				try
				{
					if ((arcMemory != null))
					{
						arcSection = cyi(arcMemory);
					}
					else
					{
						arcSection = null;
					}
				}
				catch
				{
					delete(arcMemory, 616u);
					throw;
				}
				section = (global::RoofCalc.CRoofSection*)arcSection;
				break;
			case 2:
				global::RoofCalc.CRoofSectionBat* batMemory;
				global::RoofCalc.CRoofSectionBat* batSection;
				batMemory = (global::RoofCalc.CRoofSectionBat*)@new(656u);
				try
				{
					if ((batMemory != null))
					{
						batSection = dbv(batMemory);
					}
					else
					{
						batSection = null;
					}
				}
				catch
				{
					delete(batMemory, 656u);
					throw;
				}
				// Besides the cast, the byte at offset 608 is set to 1. Case 3 builds the same
				// type but writes 0 there, and that is the only difference between the two cases.
				section = (global::RoofCalc.CRoofSection*)batSection;
				*((sbyte*)batSection + 608) = 1;
				break;
			case 3:
				global::RoofCalc.CRoofSectionBat* batMemory2;
				global::RoofCalc.CRoofSectionBat* batSection2;
				batMemory2 = (global::RoofCalc.CRoofSectionBat*)@new(656u);
				try
				{
					if ((batMemory2 != null))
					{
						batSection2 = dbv(batMemory2);
					}
					else
					{
						batSection2 = null;
					}
				}
				catch
				{
					delete(batMemory2, 656u);
					throw;
				}
				section = (global::RoofCalc.CRoofSection*)batSection2;
				*((sbyte*)batSection2 + 608) = 0;
				break;
			// Form type 4 allocates nothing, so the method returns null.
			case 4:
				break;
			// Catches 0, negative values and anything above 4, all of which yield the plain
			// 504-byte section.
			default:
				global::RoofCalc.CRoofSection* plainMemory;
				global::RoofCalc.CRoofSection* plainSection;
				plainMemory = (global::RoofCalc.CRoofSection*)@new(504u);
				try
				{
					if ((plainMemory != null))
					{
						plainSection = zg(plainMemory);
					}
					else
					{
						plainSection = null;
					}
				}
				catch
				{
					delete(plainMemory, 504u);
					throw;
				}
				section = plainSection;
				break;
		}
		return section;
	}

	/// <summary>
	/// Returns the owning roof pointer stored at offset 500, or null if cic has not set one.
	/// </summary>
	internal unsafe static global::RoofCalc.CRoof* cib(global::RoofCalc.CRoofSection* section)
	{
		return *(global::RoofCalc.CRoof**)((byte*)section + 500);
	}

	/// <summary>
	/// Writes the roof pointer at offset 500 and also passes it through bud to the embedded area at
	/// 256. That keeps the section and its area tied to the same roof, which ciz, cjv and ckj rely
	/// on when comparing area ids.
	/// </summary>
	internal unsafe static void cic(global::RoofCalc.CRoofSection* section, global::RoofCalc.CRoof* pRoof)
	{
		*(global::RoofCalc.CRoof**)((byte*)section + 500) = pRoof;
		bud((global::RoofCalc.CRoofArea*)((byte*)section + 256), pRoof);
	}

	/// <summary>
	/// Inclusive range test. With left 2 and right 5, the positions 2, 3.5 and 5 give true, while
	/// 1.9 and 5.1 give false. If xLeft is greater than xRight, no position passes.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static bool cig(double xLeft, double xRight, double xPos)
	{
		bool flag;

		if ((xPos >= xLeft))
		{
			if ((xPos > xRight))
			{
				flag = false;
			}
			else
			{
				flag = true;
			}
		}
		else
		{
			flag = false;
		}
		return flag;
	}

	/// <summary>
	/// Clears the three 4-byte begin, end and capacity words so the vector starts empty. It returns
	/// the same pointer so the call can be chained.
	/// </summary>
	internal unsafe static global::RoofCalc.RoofMath.CXYZVector* cik(global::RoofCalc.RoofMath.CXYZVector* vector)
	{
		*(int*)((byte*)vector + 0u) = 0;
		*(int*)((byte*)vector + 4u) = 0;
		*(int*)((byte*)vector + 8u) = 0;
		return vector;
	}

	internal unsafe static void cil(global::RoofCalc.RoofMath.CXYZVector* vector)
	{
		cpz((global::std.gl*)vector);
	}

	/// <summary>
	/// Sets the height at 24 to hight plus tan(pitch) times the run stored at 64. For example,
	/// pitch 45°, run 3.0 and hight 2.0 give about 5.0. When |cos| is at most 1e-6 (pitch near
	/// 90°), the rise stays 0 so tan cannot blow up, and the height becomes hight alone.
	/// </summary>
	internal unsafe static void cip(global::RoofCalc.CRoofSection* section, double hight)
	{
		double angle;
		double rise;

		rise = 0.0;
		angle = *(double*)((byte*)section + 8) * 3.1415926535897931 / 180.0;
		if ((System.Math.Abs(System.Math.Cos(angle)) > 1.0E-06))
		{
			rise = System.Math.Tan(angle) * *(double*)((byte*)section + 64);
		}
		*(double*)((byte*)section + 24) = rise + hight;
	}

	/// <summary>
	/// Returns the height at 24 minus the rise over dOverhang, which is the height at the outer end
	/// of an overhang. Height 5, pitch 45° and overhang 1 give about 4. The same near-vertical
	/// guard as cip leaves the height unchanged there.
	/// </summary>
	internal unsafe static double cir(global::RoofCalc.CRoofSection* section, double dOverhang)
	{
		double angle;
		double rise;

		rise = 0.0;
		angle = *(double*)((byte*)section + 8) * 3.1415926535897931 / 180.0;
		if ((System.Math.Abs(System.Math.Cos(angle)) > 1.0E-06))
		{
			rise = System.Math.Tan(angle) * dOverhang;
		}
		return *(double*)((byte*)section + 24) - rise;
	}

	/// <summary>
	/// Returns the id of the embedded area at offset 256, as read by bun.
	/// </summary>
	internal unsafe static int ciy(global::RoofCalc.CRoofSection* section)
	{
		return bun((global::RoofCalc.CRoofArea*)((byte*)section + 256));
	}

	/// <summary>
	/// Walks the roof's areas from index 0 to bce(pRoof)-1 and counts those whose bun id matches
	/// this section's area id. It returns the roof index of the match whose zero-based count equals
	/// lAreaItem. For example, with matches at indexes 2, 5 and 7, lAreaItem 1 returns 5. It
	/// returns -1 with no roof, with too few matches, or with a negative lAreaItem. Null areas are
	/// skipped without being counted.
	/// </summary>
	internal unsafe static int ciz(global::RoofCalc.CRoofSection* section, int lAreaItem)
	{
		int index;

		global::RoofCalc.CRoof* pRoof;
		pRoof = *(global::RoofCalc.CRoof**)((byte*)section + 500);
		if ((pRoof == null))
		{
			return -1;
		}
		int matchCount = 0;
		index = 0;
		if ((0 < bce(pRoof)))
		{
			do
			{
				global::RoofCalc.CRoofArea* area;
				area = bcf(pRoof, index);
				if ((area != null))
				{
					int sectionAreaId;
					sectionAreaId = bun((global::RoofCalc.CRoofArea*)((byte*)section + 256));
					if ((bun(area) == sectionAreaId))
					{
						if ((matchCount == lAreaItem))
						{
							return index;
						}
						matchCount++;
					}
				}
				index++;
			} while (index < bce(pRoof));
		}
		return -1;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cjb(global::RoofCalc.CRoofSection* section, global::std.dp* AreaItems)
	{
		return cjb(section, AreaItems, true);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cjc(global::RoofCalc.CRoofSection* section, global::RoofCalc.RoofMath.CPolygon* Poly, double dEavesOverhang, double dHelpOverhang)
	{
		return cjc(section, Poly, dEavesOverhang, dHelpOverhang, dHelpOverhang, dHelpOverhang);
	}

	/// <summary>
	/// Counts this section plus every section reached by following the id at offset 104 through
	/// bcj. For example, this → A → B with B's successor unresolved gives 3. The result is 0
	/// without a roof and at least 1 otherwise. The loop stops only when bcj returns null.
	/// </summary>
	internal unsafe static int cje(global::RoofCalc.CRoofSection* section)
	{
		int count;

		global::RoofCalc.CRoof* pRoof;
		global::RoofCalc.CRoofSection* nextSection;
		pRoof = *(global::RoofCalc.CRoof**)((byte*)section + 500);
		if ((pRoof == null))
		{
			return 0;
		}
		else
		{
			count = 1;
			nextSection = bcj(pRoof, *(int*)((byte*)section + 104));
			if ((nextSection != null))
			{
				do
				{
					count++;
					nextSection = bcj(pRoof, *(int*)((byte*)nextSection + 104));
				} while (nextSection != null);
			}
		}
		return count;
	}

	/// <summary>
	/// Follows the offset-104 links to the last section that resolves and returns that section's
	/// area id. With no successor it returns this section's own area id, and it returns -1 without
	/// a roof.
	/// </summary>
	internal unsafe static int cjf(global::RoofCalc.CRoofSection* section)
	{
		int areaId;

		global::RoofCalc.CRoof* pRoof;
		global::RoofCalc.CRoofSection* nextSection;
		pRoof = *(global::RoofCalc.CRoof**)((byte*)section + 500);
		if ((pRoof == null))
		{
			return -1;
		}
		else
		{
			areaId = bun((global::RoofCalc.CRoofArea*)((byte*)section + 256));
			nextSection = bcj(pRoof, *(int*)((byte*)section + 104));
			if ((nextSection != null))
			{
				do
				{
					areaId = bun((global::RoofCalc.CRoofArea*)((byte*)nextSection + 256));
					nextSection = bcj(pRoof, *(int*)((byte*)nextSection + 104));
				} while (nextSection != null);
			}
		}
		return areaId;
	}

	/// <summary>
	/// Same walk as cjf, but along the offset-108 links, returning the area id of the last section
	/// reached that way.
	/// </summary>
	internal unsafe static int cjg(global::RoofCalc.CRoofSection* section)
	{
		int areaId;

		global::RoofCalc.CRoof* pRoof;
		global::RoofCalc.CRoofSection* nextSection;
		pRoof = *(global::RoofCalc.CRoof**)((byte*)section + 500);
		if ((pRoof == null))
		{
			return -1;
		}
		else
		{
			areaId = bun((global::RoofCalc.CRoofArea*)((byte*)section + 256));
			nextSection = bcj(pRoof, *(int*)((byte*)section + 108));
			if ((nextSection != null))
			{
				do
				{
					areaId = bun((global::RoofCalc.CRoofArea*)((byte*)nextSection + 256));
					nextSection = bcj(pRoof, *(int*)((byte*)nextSection + 108));
				} while (nextSection != null);
			}
		}
		return areaId;
	}

	/// <summary>
	/// True only when both link ids, at 108 and at 104, are negative, so the section is linked in
	/// neither direction.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cjh(global::RoofCalc.CRoofSection* section)
	{
		int result;

		if ((((*(int*)((byte*)section + 108) < 0) && (*(int*)((byte*)section + 104) < 0))))
		{
			result = 1;
		}
		else
		{
			result = 0;
		}
		return (result != 0);
	}

	/// <summary>
	/// Exact complement of cjh, because for ints "&lt;= -1" equals "&lt; 0". It is true when either
	/// link id is set.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cji(global::RoofCalc.CRoofSection* section)
	{
		int result;

		if ((((*(int*)((byte*)section + 108) <= -1) && (*(int*)((byte*)section + 104) <= -1))))
		{
			result = 0;
		}
		else
		{
			result = 1;
		}
		return (result != 0);
	}

	/// <summary>
	/// True when only the offset-108 link is set (0 or above) and the offset-104 link is negative.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cjj(global::RoofCalc.CRoofSection* section)
	{
		int result;

		if ((((*(int*)((byte*)section + 108) > -1) && (*(int*)((byte*)section + 104) < 0))))
		{
			result = 1;
		}
		else
		{
			result = 0;
		}
		return (result != 0);
	}

	/// <summary>
	/// Mirror of cjj: the offset-104 link is set and the offset-108 link is negative.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cjk(global::RoofCalc.CRoofSection* section)
	{
		int result;

		if ((((*(int*)((byte*)section + 108) < 0) && (*(int*)((byte*)section + 104) > -1))))
		{
			result = 1;
		}
		else
		{
			result = 0;
		}
		return (result != 0);
	}

	/// <summary>
	/// Returns how many sections are reached by following offset-108 links from here, not counting
	/// this one. It returns -1 when neither link id is set or when no roof is attached.
	/// </summary>
	internal unsafe static int cjl(global::RoofCalc.CRoofSection* section)
	{
		int count;
		global::RoofCalc.CRoof* pRoof;
		int nC3ElemID;
		int hasNeighbour;

		nC3ElemID = *(int*)((byte*)section + 108);
		// Repeats the test cji makes; a section with no links at all returns -1 before the roof is
		// consulted.
		if ((nC3ElemID <= -1) && (*(int*)((byte*)section + 104) <= -1))
		{
			hasNeighbour = 0;
		}
		else
		{
			hasNeighbour = 1;
		}
		if ((hasNeighbour == 0))
		{
			return -1;
		}
		pRoof = *(global::RoofCalc.CRoof**)((byte*)section + 500);
		global::RoofCalc.CRoofSection* nextSection;
		if ((pRoof == null))
		{
			return -1;
		}
		count = 0;
		nextSection = bcj(pRoof, nC3ElemID);
		if ((nextSection != null))
		{
			do
			{
				count++;
				nextSection = bcj(pRoof, *(int*)((byte*)nextSection + 108));
			} while (nextSection != null);
		}
		return count;
	}

	/// <summary>
	/// Follows offset-108 links to the section whose own 108 id is negative and returns that
	/// section's int at 120. If this section is already that end, its own value at 120 is returned.
	/// It returns -1 when no roof is attached, when a link fails to resolve, or after 1000 steps,
	/// which stops the walk if the links ever loop.
	/// </summary>
	internal unsafe static int cjm(global::RoofCalc.CRoofSection* section)
	{
		global::RoofCalc.CRoofSection* nextSection;
		int followingId;
		int steps;
		int currentId;
		int nC3ElemID;

		nC3ElemID = *(int*)((byte*)section + 108);
		if ((nC3ElemID < 0))
		{
			return *(int*)((byte*)section + 120);
		}
		// Reads the roof pointer as a 32-bit int, so comparing it to 0 is the null-roof test used
		// elsewhere.
		if ((*(int*)((byte*)section + 500) == 0))
		{
			return -1;
		}
		currentId = nC3ElemID;
		steps = 0;
		do
		{
			nextSection = bcj(*(global::RoofCalc.CRoof**)((byte*)section + 500), currentId);
			if ((nextSection == null))
			{
				return -1;
			}
			followingId = *(int*)((byte*)nextSection + 108);
			if ((followingId < 0))
			{
				return *(int*)((byte*)nextSection + 120);
			}
			currentId = followingId;
			steps++;
		} while (steps < 1000);
		return -1;
	}

	/// <summary>
	/// Runs the same walk as cjm but returns the end section itself, or null wherever cjm would
	/// return -1. cjp starts from this result.
	/// </summary>
	internal unsafe static global::RoofCalc.CRoofSection* cjn(global::RoofCalc.CRoofSection* section)
	{
		global::RoofCalc.CRoofSection* nextSection;
		int followingId;
		int steps;
		int currentId;
		int nC3ElemID;

		nC3ElemID = *(int*)((byte*)section + 108);
		if ((nC3ElemID < 0))
		{
			return section;
		}
		if ((*(int*)((byte*)section + 500) == 0))
		{
			return null;
		}
		currentId = nC3ElemID;
		steps = 0;
		do
		{
			nextSection = bcj(*(global::RoofCalc.CRoof**)((byte*)section + 500), currentId);
			if ((nextSection == null))
			{
				return null;
			}
			followingId = *(int*)((byte*)nextSection + 108);
			if ((followingId < 0))
			{
				return nextSection;
			}
			currentId = followingId;
			steps++;
		} while (steps < 1000);
		return null;
	}

	/// <summary>
	/// Pairs this section with the section named by its offset-108 id. The horizontal offset is
	/// (this height − neighbour height) / tan(neighbour pitch); heights 5 and 3 at 45° give 2. That
	/// offset is stored at the neighbour's offset 16. Then azr receives this section's line at 184
	/// together with the neighbour's line, bah gets the negated offset, and the int at 4 is taken
	/// from the neighbour. It returns false when no roof is attached or when the neighbour does not
	/// resolve.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cjo(global::RoofCalc.CRoofSection* section)
	{
		double angle;
		double slopeOffset;
		global::RoofCalc.CRoofSection* nextSection;
		global::RoofCalc.CRoof* pRoof;
		global::RoofCalc.CMStrecke* line;

		pRoof = *(global::RoofCalc.CRoof**)((byte*)section + 500);
		bool result;
		if ((pRoof == null))
		{
			result = false;
		}
		else
		{
			nextSection = bcj(pRoof, *(int*)((byte*)section + 108));
			if ((nextSection == null))
			{
				result = false;
			}
			else
			{
				slopeOffset = 0.0;
				angle = *(double*)((byte*)nextSection + 8) * 3.1415926535897931 / 180.0;
				// The cosine is tested without Abs, so a pitch whose cosine is negative or near
				// zero leaves the offset at 0.
				if ((System.Math.Cos(angle) > 1.0E-06))
				{
					slopeOffset = (*(double*)((byte*)section + 24) - *(double*)((byte*)nextSection + 24)) / System.Math.Tan(angle);
				}
				*(double*)((byte*)nextSection + 16) = slopeOffset;
				line = (global::RoofCalc.CMStrecke*)((byte*)section + 184);
				azr(line, (global::RoofCalc.CMStrecke*)((byte*)nextSection + 184));
				bah(line, -slopeOffset);
				*(int*)((byte*)section + 4) = *(int*)((byte*)nextSection + 4);
				result = true;
			}
		}
		return result;
	}

	/// <summary>
	/// Starts at the end of the offset-108 chain (cjn) and steps back along offset-104 links
	/// ItemCrease times. ItemCrease 0 returns that end section and 2 returns the section two links
	/// back. It gives null when no roof is attached, when a link breaks, or when ItemCrease is
	/// negative or 1000 or more.
	/// </summary>
	internal unsafe static global::RoofCalc.CRoofSection* cjp(global::RoofCalc.CRoofSection* section, int ItemCrease)
	{
		int item;
		global::RoofCalc.CRoofSection* nextSection;

		if ((*(int*)((byte*)section + 500) == 0))
		{
			return null;
		}
		nextSection = cjn(section);
		if ((nextSection == null))
		{
			return null;
		}
		item = 0;
		do
		{
			if ((item == ItemCrease))
			{
				return nextSection;
			}
			nextSection = bcj(*(global::RoofCalc.CRoof**)((byte*)section + 500), *(int*)((byte*)nextSection + 104));
			if ((nextSection == null))
			{
				return null;
			}
			item++;
		} while (item < 1000);
		return null;
	}

	/// <summary>
	/// Same walk as cjm, but it reports whether the flag byte at 173 of the chain's end section is
	/// nonzero. Any failure, including the 1000-step cap, gives false.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cjq(global::RoofCalc.CRoofSection* section)
	{
		global::RoofCalc.CRoofSection* nextSection;
		int followingId;
		int steps;
		int currentId;
		int nC3ElemID;

		nC3ElemID = *(int*)((byte*)section + 108);
		if ((nC3ElemID < 0))
		{
			return *((byte*)section + 173) != 0;
		}
		if ((*(int*)((byte*)section + 500) == 0))
		{
			return false;
		}
		currentId = nC3ElemID;
		steps = 0;
		do
		{
			nextSection = bcj(*(global::RoofCalc.CRoof**)((byte*)section + 500), currentId);
			if ((nextSection == null))
			{
				return false;
			}
			followingId = *(int*)((byte*)nextSection + 108);
			if ((followingId < 0))
			{
				return *((byte*)nextSection + 173) != 0;
			}
			currentId = followingId;
			steps++;
		} while (steps < 1000);
		return false;
	}

	/// <summary>
	/// Byte span of the array whose begin and end sit at 472 and 476, divided by 40. That gives its
	/// element count, with the same 40-byte stride cno and cnp use.
	/// </summary>
	internal unsafe static int cjt(global::RoofCalc.CRoofSection* section)
	{
		return (*(int*)((byte*)section + 476) - *(int*)((byte*)section + 472)) / 40;
	}

	/// <summary>
	/// Vertical test: a pitch within 0.1001° of 90 counts as vertical. 89.9 passes (0.1 &lt;
	/// 0.1001) and 89.8 fails.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cju(global::RoofCalc.CRoofSection* section)
	{
		if ((System.Math.Abs(*(double*)((byte*)section + 8) - 90.0) < 0.1001))
		{
			return true;
		}
		return false;
	}

	/// <summary>
	/// Sums bua over every roof area sharing this section's area id. Areas for which buu is true
	/// are skipped, and so are those whose int at 8 is 1 or 2. Unlike ciz, it stops at the first
	/// null area from bcf rather than using bce, so areas after a gap are not counted.
	/// </summary>
	internal unsafe static int cjv(global::RoofCalc.CRoofSection* section)
	{
		global::RoofCalc.CRoof* pRoof;
		int total;

		pRoof = *(global::RoofCalc.CRoof**)((byte*)section + 500);
		if ((pRoof == null))
		{
			return 0;
		}
		total = 0;
		int index = 0;
		global::RoofCalc.CRoofArea* area;
		area = bcf(pRoof, 0);
		if ((area != null))
		{
			global::RoofCalc.CRoofArea* sectionArea;
			sectionArea = (global::RoofCalc.CRoofArea*)((byte*)section + 256);
			do
			{
				int sectionAreaId;
				sectionAreaId = bun(sectionArea);
				if ((bun(area) == sectionAreaId) && (!buu(area)))
				{
					int areaFunction;
					areaFunction = *(int*)((byte*)area + 8);
					if ((areaFunction != 1) && (areaFunction != 2))
					{
						total = bua(area) + total;
					}
				}
				index++;
				area = bcf(pRoof, index);
			} while (area != null);
		}
		return total;
	}

	/// <summary>
	/// Returns false when the byte at 170 is zero or when the int at 4 is 1. When that int is 2 or
	/// 3 and cjm finds a chain-end value of 0 or more, it returns true. Every other case defers to
	/// cjq's flag at the chain's end.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cjx(global::RoofCalc.CRoofSection* section)
	{
		int edgeType;
		int isCrease;

		if ((*((byte*)section + 170) == 0))
		{
			return false;
		}
		edgeType = *(int*)((byte*)section + 4);
		if ((edgeType == 1))
		{
			return false;
		}
		switch (edgeType)
		{
			case 2:
			case 3:
				isCrease = 1;
				break;
			default:
				isCrease = 0;
				break;
		}
		if ((isCrease != 0) && (cjm(section) >= 0))
		{
			return true;
		}
		return cjq(section);
	}

	/// <summary>
	/// Rung 0 gives the run stored at 64. Any other rung gives the negated offset at 16, which is
	/// the value cjo writes into a neighbour.
	/// </summary>
	internal unsafe static double cjy(global::RoofCalc.CRoofSection* section, int lRung)
	{
		if ((lRung == 0))
		{
			return *(double*)((byte*)section + 64);
		}
		return -*(double*)((byte*)section + 16);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool ckh(global::RoofCalc.CRoofSection* section)
	{
		return ckh(section, false);
	}

	/// <summary>
	/// Hands Area to this section's roof: it receives the roof pointer, this section's area id via
	/// bui and a flag byte of 1 at 68, and is then passed to bcd. The result is bce − 1, the last
	/// index in the roof's area list. Without a roof nothing is changed and 0 is returned.
	/// </summary>
	internal unsafe static int ckj(global::RoofCalc.CRoofSection* section, global::RoofCalc.CRoofArea* Area)
	{
		global::RoofCalc.CRoof* pRoof;

		pRoof = *(global::RoofCalc.CRoof**)((byte*)section + 500);
		if ((pRoof == null))
		{
			return 0;
		}
		else
		{
			bud(Area, pRoof);
			bui(Area, bun((global::RoofCalc.CRoofArea*)((byte*)section + 256)));
			*((sbyte*)Area + 68) = 1;
			bcd(*(global::RoofCalc.CRoof**)((byte*)section + 500), Area);
			return bce(*(global::RoofCalc.CRoof**)((byte*)section + 500)) - 1;
		}
	}

	/// <summary>
	/// Allocates a new plain 504-byte section, builds it with zg and fills it from the source with
	/// chy. The plain layout is used whatever form type the source was created with in cia.
	/// </summary>
	internal unsafe static global::RoofCalc.CRoofSection* ckl(global::RoofCalc.CRoofSection* section)
	{
		global::RoofCalc.CRoofSection* copy;
		global::RoofCalc.CRoofSection* memory;

		memory = (global::RoofCalc.CRoofSection*)@new(504u);
		try
		{
			if ((memory != null))
			{
				copy = zg(memory);
			}
			else
			{
				copy = null;
			}
		}
		catch
		{
			delete(memory, 504u);
			throw;
		}
		chy(copy, section);
		return copy;
	}

	/// <summary>
	/// Height at the horizontal offset stored at 16: tan(pitch) × offset + height. Pitch 45°,
	/// offset 2 and height 3 give about 5. Vertical sections return the sentinel -1e30, since tan
	/// is unbounded there.
	/// </summary>
	internal unsafe static double cli(global::RoofCalc.CRoofSection* section)
	{
		double pitch;

		pitch = *(double*)((byte*)section + 8);
		if ((System.Math.Abs(pitch - 90.0) < 0.1001))
		{
			return -1E+30;
		}
		return System.Math.Tan(pitch * 3.1415926535897931 / 180.0) * *(double*)((byte*)section + 16) + *(double*)((byte*)section + 24);
	}

	/// <summary>
	/// Writes the two points stored at 192/200 and 208/216 into P1 and P2 at CXYZ offsets 8 and 16,
	/// gives both the section height from 24 at offset 24, and leaves offset 0 of each untouched.
	/// It always returns true.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool clk(global::RoofCalc.CRoofSection* section, global::RoofCalc.RoofMath.CXYZ* P1, global::RoofCalc.RoofMath.CXYZ* P2)
	{
		double leftY;
		double leftZ;
		double rightY;
		double rightZ;

		leftY = *(double*)((byte*)section + 200);
		leftZ = *(double*)((byte*)section + 24);
		*(double*)((byte*)P1 + 8u) = *(double*)((byte*)section + 192);
		*(double*)((byte*)P1 + 16u) = leftY;
		*(double*)((byte*)P1 + 24u) = leftZ;
		rightY = *(double*)((byte*)section + 216);
		rightZ = *(double*)((byte*)section + 24);
		*(double*)((byte*)P2 + 8u) = *(double*)((byte*)section + 208);
		*(double*)((byte*)P2 + 16u) = rightY;
		*(double*)((byte*)P2 + 24u) = rightZ;
		return true;
	}

	/// <summary>
	/// Resolves the id at 128. If that section's int at 120 is -2, the id at its offset 124 is
	/// returned instead, a single level of redirection. Otherwise the id at 128 is returned
	/// unchanged. The roof pointer is passed to bcj without a null check here.
	/// </summary>
	internal unsafe static int cll(global::RoofCalc.CRoofSection* section)
	{
		global::RoofCalc.CRoofSection* nextSection;

		nextSection = bcj(*(global::RoofCalc.CRoof**)((byte*)section + 500), *(int*)((byte*)section + 128));
		if ((nextSection != null) && (*(int*)((byte*)nextSection + 120) == -2))
		{
			return *(int*)((byte*)nextSection + 124);
		}
		return *(int*)((byte*)section + 128);
	}

	/// <summary>
	/// Same one-step redirection as cll, applied to the id at 132.
	/// </summary>
	internal unsafe static int clm(global::RoofCalc.CRoofSection* section)
	{
		global::RoofCalc.CRoofSection* nextSection;

		nextSection = bcj(*(global::RoofCalc.CRoof**)((byte*)section + 500), *(int*)((byte*)section + 132));
		if ((nextSection != null) && (*(int*)((byte*)nextSection + 120) == -2))
		{
			return *(int*)((byte*)nextSection + 124);
		}
		return *(int*)((byte*)section + 132);
	}

	/// <summary>
	/// Returns the section for the id at 128 when bBegin is true and for the id at 132 otherwise.
	/// It returns null when no roof is attached.
	/// </summary>
	internal unsafe static global::RoofCalc.CRoofSection* cln(global::RoofCalc.CRoofSection* section, [MarshalAs(UnmanagedType.U1)] bool bBegin)
	{
		global::RoofCalc.CRoof* pRoof;

		pRoof = *(global::RoofCalc.CRoof**)((byte*)section + 500);
		if ((pRoof == null))
		{
			return null;
		}
		else
		{
			if (bBegin)
			{
				return bcj(pRoof, *(int*)((byte*)section + 128));
			}
			return bcj(pRoof, *(int*)((byte*)section + 132));
		}
	}

	/// <summary>
	/// Releases the inner array at offset 8 through aai. When bit 0 of flags is set, it also frees
	/// the whole 20-byte object, which is the same stride cmw divides by. The incoming pointer is
	/// returned in either case.
	/// </summary>
	internal unsafe static void* cmd(global::RoofCalc.CRoofConnectionPairs* pairs, uint flags)
	{
		aai((global::std.dj*)((byte*)pairs + 8u));
		if (((flags & 1u) != 0u))
		{
			delete(pairs, 20u);
		}
		return (void*)pairs;
	}

	/// <summary>
	/// Same teardown of the inner array at offset 8 as cmd, without freeing the object.
	/// </summary>
	internal unsafe static void cme(global::RoofCalc.CRoofConnectionPairs* pairs)
	{
		aai((global::std.dj*)((byte*)pairs + 8u));
	}

	/// <summary>
	/// lRung is not consulted; every rung reports the section's single pitch and the result is
	/// always true.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cmi(global::RoofCalc.CRoofSection* section, int lRung, double* dPitch)
	{
		*dPitch = *(double*)((byte*)section + 8);
		return true;
	}

	/// <summary>
	/// lRung is not consulted; the matrix comes from cie for the section as a whole.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cmj(global::RoofCalc.CRoofSection* section, int lRung, global::RoofCalc.RoofMath.CMatrix43* M)
	{
		return cie(section, M);
	}

	/// <summary>
	/// Lowers both the value at 56 and the height at 24 by dDistance / cos(pitch). At 60° (cos
	/// 0.5), a distance of 1 lowers each by 2. When the cosine is below 1e-6 nothing changes, yet
	/// true is still returned.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cml(global::RoofCalc.CRoofSection* section, double dDistance)
	{
		double shift;
		double cosine;

		cosine = System.Math.Cos(*(double*)((byte*)section + 8) * 3.1415926535897931 / 180.0);
		if ((cosine >= 1.0E-06))
		{
			shift = dDistance / cosine;
			*(double*)((byte*)section + 56) = *(double*)((byte*)section + 56) - shift;
			*(double*)((byte*)section + 24) = *(double*)((byte*)section + 24) - shift;
		}
		return true;
	}

	/// <summary>
	/// Stores the run read by cip and by cjy for rung 0.
	/// </summary>
	internal unsafe static void cmq(global::RoofCalc.CRoofSection* section, double dVal)
	{
		*(double*)((byte*)section + 64) = dVal;
	}

	/// <summary>
	/// Horizontal run needed for a height change: dDeltaH / tan(pitch), so 2 at 45° gives about 2.
	/// Vertical pitches (within 0.1001° of 90) and flat ones (|pitch| &lt; 1e-6) return 0 and never
	/// reach the division.
	/// </summary>
	internal unsafe static double cmr(global::RoofCalc.CRoofSection* section, double dYPos, double dDeltaH)
	{
		double pitch;

		pitch = *(double*)((byte*)section + 8);
		if ((System.Math.Abs(pitch - 90.0) < 0.1001))
		{
			return 0.0;
		}
		if ((System.Math.Abs(pitch) < 1.0E-06))
		{
			return 0.0;
		}
		return dDeltaH / System.Math.Tan(pitch * 3.1415926535897931 / 180.0);
	}

	/// <summary>
	/// Iterator inequality test on the stored 32-bit element pointers; cor is its complement.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cms(global::std.hw* iterator, global::std.hw* _Right)
	{
		bool flag;

		if ((*(int*)((byte*)iterator + 0u) != *(int*)((byte*)_Right + 0u)))
		{
			flag = true;
		}
		else
		{
			flag = false;
		}
		return flag;
	}

	internal unsafe static global::RoofCalc.CRoofConnectionPairs* cmu(global::std.hx* iterator)
	{
		return *(global::RoofCalc.CRoofConnectionPairs**)((byte*)iterator + 0u);
	}

	internal unsafe static global::RoofCalc.CRoofConnectionPairs* cmv(global::RoofCalc.CRoofConnectionPairs* _Ptr)
	{
		return _Ptr;
	}

	/// <summary>
	/// Element count for 20-byte elements: a 60-byte span between begin and end gives 3.
	/// </summary>
	internal unsafe static uint cmw(global::std.hv* vector)
	{
		return (uint)((*(int*)((byte*)vector + 4u) - *(int*)((byte*)vector + 0u)) / 20);
	}

	/// <summary>
	/// Writes the end pointer into result, while cmy writes the begin pointer; together they
	/// delimit the elements.
	/// </summary>
	internal unsafe static global::std.hx* cmx(global::std.hv* vector, global::std.hx* result)
	{
		*(int*)result = *(int*)((byte*)vector + 4u);
		return result;
	}

	internal unsafe static global::std.hx* cmy(global::std.hv* vector, global::std.hx* result)
	{
		*(int*)result = *(int*)((byte*)vector + 0u);
		return result;
	}

	/// <summary>
	/// Passes every element in [begin, end) to csj, then sets end back to begin. The array is left
	/// empty while the capacity pointer at 8 is kept.
	/// </summary>
	internal unsafe static void cmz(global::std.hv* vector)
	{
		csj(*(global::RoofCalc.CRoofConnectionPairs**)((byte*)vector + 0u), *(global::RoofCalc.CRoofConnectionPairs**)((byte*)vector + 4u), (global::std.id*)vector);
		*(int*)((byte*)vector + 4u) = *(int*)((byte*)vector + 0u);
	}

	internal unsafe static void cna(global::std.hv* vector, global::RoofCalc.CRoofConnectionPairs* _Val)
	{
		cnb(vector, _Val);
	}

	/// <summary>
	/// Append: when end has not reached capacity, ze builds the element in place at end and end
	/// moves on by 20 bytes. Otherwise crh takes over, with end as the insertion point.
	/// </summary>
	internal unsafe static void cnb(global::std.hv* vector, global::RoofCalc.CRoofConnectionPairs* _Val)
	{
		global::RoofCalc.CRoofConnectionPairs* last;
		int hasCapacity;

		last = *(global::RoofCalc.CRoofConnectionPairs**)((byte*)vector + 4u);
		if ((*(global::RoofCalc.CRoofConnectionPairs**)((byte*)vector + 8u) == last))
		{
			hasCapacity = 0;
		}
		else
		{
			hasCapacity = 1;
		}
		if ((hasCapacity != 0))
		{
			ze(last, _Val);
			*(int*)((byte*)vector + 4u) = *(int*)((byte*)vector + 4u) + 20;
		}
		else
		{
			crh(vector, last, _Val);
		}
	}

	/// <summary>
	/// Append without the capacity test, so the caller must already know there is room past end.
	/// </summary>
	internal unsafe static void cnc(global::std.hv* vector, global::RoofCalc.CRoofConnectionPairs* _Val)
	{
		ze(*(global::RoofCalc.CRoofConnectionPairs**)((byte*)vector + 4u), _Val);
		*(int*)((byte*)vector + 4u) = *(int*)((byte*)vector + 4u) + 20;
	}

	internal unsafe static void cnd(global::std.hv* vector)
	{
		cpg(vector);
	}

	/// <summary>
	/// Sets begin, end and capacity to 0, giving an empty array with no storage.
	/// </summary>
	internal unsafe static global::std.hv* cne(global::std.hv* vector)
	{
		*(int*)((byte*)vector + 0u) = 0;
		*(int*)((byte*)vector + 4u) = 0;
		*(int*)((byte*)vector + 8u) = 0;
		return vector;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cnf(global::std.hy* iterator, global::std.hy* _Right)
	{
		bool flag;

		if ((*(int*)((byte*)iterator + 0u) != *(int*)((byte*)_Right + 0u)))
		{
			flag = true;
		}
		else
		{
			flag = false;
		}
		return flag;
	}

	internal unsafe static global::RoofCalc.CPolyConnectionLine* cnh(global::std.hz* iterator)
	{
		return *(global::RoofCalc.CPolyConnectionLine**)((byte*)iterator + 0u);
	}

	internal unsafe static global::RoofCalc.CPolyConnectionLine* cni(global::RoofCalc.CPolyConnectionLine* _Ptr)
	{
		return _Ptr;
	}

	/// <summary>
	/// Writes the end pointer into result; cnk writes the begin pointer.
	/// </summary>
	internal unsafe static global::std.hz* cnj(global::std.dj* vector, global::std.hz* result)
	{
		*(int*)result = *(int*)((byte*)vector + 4u);
		return result;
	}

	internal unsafe static global::std.hz* cnk(global::std.dj* vector, global::std.hz* result)
	{
		*(int*)result = *(int*)((byte*)vector + 0u);
		return result;
	}

	internal unsafe static void cnl(global::std.dj* vector, global::RoofCalc.CPolyConnectionLine* _Val)
	{
		cnm(vector, _Val);
	}

	/// <summary>
	/// Append for 8-byte elements. With room, the element is copied as two ints and end advances by
	/// 8 bytes; otherwise crl grows the storage.
	/// </summary>
	internal unsafe static void cnm(global::std.dj* vector, global::RoofCalc.CPolyConnectionLine* _Val)
	{
		global::RoofCalc.CPolyConnectionLine* last;
		int hasCapacity;

		last = *(global::RoofCalc.CPolyConnectionLine**)((byte*)vector + 4u);
		if ((*(global::RoofCalc.CPolyConnectionLine**)((byte*)vector + 8u) == last))
		{
			hasCapacity = 0;
		}
		else
		{
			hasCapacity = 1;
		}
		if ((hasCapacity != 0))
		{
			*(int*)last = *(int*)_Val;
			*(int*)((byte*)last + 4u) = *(int*)((byte*)_Val + 4u);
			*(int*)((byte*)vector + 4u) = *(int*)((byte*)vector + 4u) + 8;
		}
		else
		{
			crl(vector, last, _Val);
		}
	}

	/// <summary>
	/// Same in-place copy as cnm's fast path, with no capacity test; room must already exist.
	/// </summary>
	internal unsafe static void cnn(global::std.dj* vector, global::RoofCalc.CPolyConnectionLine* _Val)
	{
		global::RoofCalc.CPolyConnectionLine* last;

		last = *(global::RoofCalc.CPolyConnectionLine**)((byte*)vector + 4u);
		*(int*)last = *(int*)_Val;
		*(int*)((byte*)last + 4u) = *(int*)((byte*)_Val + 4u);
		*(int*)((byte*)vector + 4u) = *(int*)((byte*)vector + 4u) + 8;
	}

	/// <summary>
	/// Address of element _Pos in an array of 40-byte elements. Nothing checks the index, so _Pos
	/// must be below cnp's count.
	/// </summary>
	internal unsafe static global::RoofCalc.CEavesPoint* cno(global::std.dk* vector, uint _Pos)
	{
		return (global::RoofCalc.CEavesPoint*)(*(byte**)vector + _Pos * 40u);
	}

	internal unsafe static uint cnp(global::std.dk* vector)
	{
		return (uint)((*(int*)((byte*)vector + 4u) - *(int*)((byte*)vector + 0u)) / 40);
	}

	/// <summary>
	/// Assignment: unless both point to the same object, cul replaces the contents with _Right's
	/// [begin, end) range. Self-assignment leaves the contents as they are, and vector is returned.
	/// </summary>
	internal unsafe static global::std.dk* cnq(global::std.dk* vector, global::std.dk* _Right)
	{
		if (((IntPtr)vector != (IntPtr)_Right))
		{
			global::std.forward_iterator_tag forwardIteratorTag = default(global::std.forward_iterator_tag);
			cul(vector, *(global::RoofCalc.CEavesPoint**)((byte*)_Right + 0u), *(global::RoofCalc.CEavesPoint**)((byte*)_Right + 4u), forwardIteratorTag);
		}
		return vector;
	}

	internal unsafe static void cnr(global::std.dk* vector, global::RoofCalc.CEavesPoint* _Val)
	{
		cns(vector, _Val);
	}

	/// <summary>
	/// Append for 40-byte elements: cho builds the element at end when there is room, otherwise crq
	/// inserts at end.
	/// </summary>
	internal unsafe static void cns(global::std.dk* vector, global::RoofCalc.CEavesPoint* _Val)
	{
		global::RoofCalc.CEavesPoint* last;
		int hasCapacity;

		last = *(global::RoofCalc.CEavesPoint**)((byte*)vector + 4u);
		if ((*(global::RoofCalc.CEavesPoint**)((byte*)vector + 8u) == last))
		{
			hasCapacity = 0;
		}
		else
		{
			hasCapacity = 1;
		}
		if ((hasCapacity != 0))
		{
			cho(last, _Val);
			*(int*)((byte*)vector + 4u) = *(int*)((byte*)vector + 4u) + 40;
		}
		else
		{
			crq(vector, last, _Val);
		}
	}

	/// <summary>
	/// Address of slot _Pos in an array of 4-byte polygon pointers; cnw gives the count by shifting
	/// right by 2, so 12 bytes give 3.
	/// </summary>
	internal unsafe static global::RoofCalc.RoofMath.CPolygon** cnv(global::std.ia* vector, uint _Pos)
	{
		return (global::RoofCalc.RoofMath.CPolygon**)(*(byte**)vector + _Pos * 4u);
	}

	internal unsafe static uint cnw(global::std.ia* vector)
	{
		return (uint)(*(int*)((byte*)vector + 4u) - *(int*)((byte*)vector + 0u) >> 2);
	}

	internal unsafe static void cnx(global::std.ia* vector, global::RoofCalc.RoofMath.CPolygon** _Val)
	{
		cny(vector, _Val);
	}

	internal unsafe static void coa(global::std.ia* vector)
	{
		cpr(vector);
	}

	/// <summary>
	/// Sets begin, end and capacity to 0, giving an empty array with no storage.
	/// </summary>
	internal unsafe static global::std.ia* cob(global::std.ia* vector)
	{
		*(int*)((byte*)vector + 0u) = 0;
		*(int*)((byte*)vector + 4u) = 0;
		*(int*)((byte*)vector + 8u) = 0;
		return vector;
	}

	/// <summary>
	/// Stores the container pointer in the holder's first field and returns the holder.
	/// </summary>
	internal unsafe static global::std.l.__l2.hu* coe(global::std.l.__l2.hu* holder, global::std.cn* _This)
	{
		*(global::std.cn**)((byte*)holder + 0u) = _This;
		return holder;
	}

	internal unsafe static void dso(global::std.cn* vector, global::RoofCalc.RoofMath.CPolygon* _Val)
	{
		cof(vector, _Val);
	}

	/// <summary>
	/// Append: cog when end is below capacity, otherwise crx with end as the insertion point.
	/// </summary>
	internal unsafe static void cof(global::std.cn* vector, global::RoofCalc.RoofMath.CPolygon* _Val)
	{
		global::RoofCalc.RoofMath.CPolygon* last;
		int hasCapacity;

		last = *(global::RoofCalc.RoofMath.CPolygon**)((byte*)vector + 4u);
		if ((*(global::RoofCalc.RoofMath.CPolygon**)((byte*)vector + 8u) == last))
		{
			hasCapacity = 0;
		}
		else
		{
			hasCapacity = 1;
		}
		if ((hasCapacity != 0))
		{
			cog(vector, _Val);
		}
		else
		{
			crx(vector, last, _Val);
		}
	}

	/// <summary>
	/// Address of element _Pos in an array of 32-byte points. coi gives the count by shifting right
	/// by 5, so 96 bytes give 3.
	/// </summary>
	internal unsafe static global::RoofCalc.RoofMath.CXYZ* coh(global::std.gl* vector, uint _Pos)
	{
		return (global::RoofCalc.RoofMath.CXYZ*)(*(byte**)vector + _Pos * 32u);
	}

	internal unsafe static uint coi(global::std.gl* vector)
	{
		return (uint)(*(int*)((byte*)vector + 4u) - *(int*)((byte*)vector + 0u) >> 5);
	}

	internal unsafe static void coj(global::std.gl* vector, global::RoofCalc.RoofMath.CXYZ* _Val)
	{
		cok(vector, _Val);
	}

	/// <summary>
	/// Append: col when end is below capacity, otherwise csb with end as the insertion point.
	/// </summary>
	internal unsafe static void cok(global::std.gl* vector, global::RoofCalc.RoofMath.CXYZ* _Val)
	{
		global::RoofCalc.RoofMath.CXYZ* last;
		int hasCapacity;

		last = *(global::RoofCalc.RoofMath.CXYZ**)((byte*)vector + 4u);
		if ((*(global::RoofCalc.RoofMath.CXYZ**)((byte*)vector + 8u) == last))
		{
			hasCapacity = 0;
		}
		else
		{
			hasCapacity = 1;
		}
		if ((hasCapacity != 0))
		{
			col(vector, _Val);
		}
		else
		{
			csb(vector, last, _Val);
		}
	}

	internal unsafe static void com(global::std.gl* vector)
	{
		cpz(vector);
	}

	internal unsafe static global::std.gl* con(global::std.gl* vector)
	{
		*(int*)((byte*)vector + 0u) = 0;
		*(int*)((byte*)vector + 4u) = 0;
		*(int*)((byte*)vector + 8u) = 0;
		return vector;
	}

	internal unsafe static void coo(global::std.hh* vector, double* _Val)
	{
		cop(vector, _Val);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool cor(global::std.hw* iterator, global::std.hw* _Right)
	{
		bool flag;

		if ((*(int*)((byte*)iterator + 0u) == *(int*)((byte*)_Right + 0u)))
		{
			flag = true;
		}
		else
		{
			flag = false;
		}
		return flag;
	}

	internal unsafe static global::RoofCalc.CRoofConnectionPairs* cos(global::std.hw* iterator)
	{
		return *(global::RoofCalc.CRoofConnectionPairs**)((byte*)iterator + 0u);
	}

	/// <summary>
	/// Moves the iterator forward by one 20-byte element and returns that same iterator.
	/// </summary>
	internal unsafe static global::std.hx* cmt(global::std.hx* iterator)
	{
		*(int*)((byte*)iterator + 0u) = *(int*)((byte*)iterator + 0u) + 20;
		return iterator;
	}

	/// <summary>
	/// Stores only the element pointer; the container argument is not kept.
	/// </summary>
	internal unsafe static global::std.hx* cot(global::std.hx* iterator, global::RoofCalc.CRoofConnectionPairs* _Parg, global::std._Container_base0* _Pvector)
	{
		*(global::RoofCalc.CRoofConnectionPairs**)((byte*)iterator + 0u) = _Parg;
		return iterator;
	}

	/// <summary>
	/// cou and duu both return the address of the second word at offset 4, while cov and duv return
	/// the first word at offset 0.
	/// </summary>
	internal unsafe static global::RoofCalc.CRoofConnectionPairs** cou(global::std.ib* storage)
	{
		return (global::RoofCalc.CRoofConnectionPairs**)((byte*)storage + 4u);
	}

	internal unsafe static global::RoofCalc.CRoofConnectionPairs** duu(global::std.ib* storage)
	{
		return (global::RoofCalc.CRoofConnectionPairs**)((byte*)storage + 4u);
	}

	internal unsafe static global::RoofCalc.CRoofConnectionPairs** cov(global::std.ib* storage)
	{
		return (global::RoofCalc.CRoofConnectionPairs**)((byte*)storage + 0u);
	}

	internal unsafe static global::RoofCalc.CRoofConnectionPairs** duv(global::std.ib* storage)
	{
		return (global::RoofCalc.CRoofConnectionPairs**)((byte*)storage + 0u);
	}

	/// <summary>
	/// Reinterprets the same storage block as an ic without touching its contents.
	/// </summary>
	internal unsafe static global::std.ic* cow(global::std.ib* storage)
	{
		return (global::std.ic*)storage;
	}
}
