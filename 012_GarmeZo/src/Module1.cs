/*
 * Module1 holds process-wide native state, the C runtime and kernel32 entry points it binds, and
 * small pointer-level helpers over the raw memory layout of geometry types and vector-like
 * containers. The containers keep 32-bit pointer words: first element at offset 0, one past the
 * last element at offset 4, and end of storage at offset 8. Sizes and capacities are byte spans
 * divided by the element size: 24 for XY entries, 20 for polygons and 40 for polygon points.
 * Iterators are a single pointer word that increment advances by that same element size. The
 * helpers keep no state of their own; each one reads or writes only the memory it is handed and
 * returns its first argument or a reinterpreted pointer.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using RoofCalc;
using RoofCalc.RoofMath;
using h;
using std;

internal partial class Module1
{
	/// <summary>
	/// Each static field below is marked FixedAddressValueType, so it keeps one address that
	/// unmanaged code can hold; none of the helpers in this file reads or writes these fields.
	/// </summary>
	[FixedAddressValueType]
	internal static Progress progress1;

	[FixedAddressValueType]
	internal static int counter1;

	[FixedAddressValueType]
	internal static Progress progress2;

	[FixedAddressValueType]
	internal static int counter2;

	[FixedAddressValueType]
	internal static Progress progress3;

	[FixedAddressValueType]
	internal static bool flag;

	[FixedAddressValueType]
	internal static Progress progress4;

	/// <summary>
	/// Declared as a pointer to parameterless unmanaged function pointers, so each element can be
	/// called directly without marshalling.
	/// </summary>
	[FixedAddressValueType]
	internal unsafe static delegate*<void>* __onexitend_app_domain;

	[FixedAddressValueType]
	internal unsafe static void* nativeHandle;

	[FixedAddressValueType]
	internal static int nativeState;

	[FixedAddressValueType]
	internal static uint __exit_list_size_app_domain;

	[FixedAddressValueType]
	internal unsafe static delegate*<void>* __onexitbegin_app_domain;

	/// <summary>
	/// DecodePointer reverses EncodePointer within the same process, so a pointer has to be encoded
	/// and decoded in matching pairs; the ReliabilityContract allows both calls inside constrained
	/// execution regions.
	/// </summary>
	[SecurityCritical]
	[DllImport("KERNEL32.dll", EntryPoint = "DecodePointer")]
	[SuppressUnmanagedCodeSecurity]
	[ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
	public unsafe static extern void* DecodePointer(void* _Ptr);

	[SecurityCritical]
	[ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
	[DllImport("KERNEL32.dll", EntryPoint = "EncodePointer")]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void* EncodePointer(void* _Ptr);

	/// <summary>
	/// Runtime routines for copying and destroying an exception_ptr; CopyExceptionPtr and
	/// DestroyExceptionPtr below are their only callers in this file.
	/// </summary>
	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[DllImport("msvcp140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	internal unsafe static extern void __ExceptionPtrCopy(void* p0, void* p1);

	[DllImport("msvcp140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern void __ExceptionPtrDestroy(void* p0);

	/// <summary>
	/// Unlike the DllImport entries, this declaration names no library; its unmanaged body is
	/// resolved within the module itself.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern void DeleteMemory(void* p0, uint p1);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern void delete(void* p0, uint p1);

	[SuppressUnmanagedCodeSecurity]
	[DllImport("vcruntime140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern void __std_exception_destroy(__std_exception_data* p0);

	[DllImport("vcruntime140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern void __std_exception_copy(__std_exception_data* p0, __std_exception_data* p1);

	[SuppressUnmanagedCodeSecurity]
	[DllImport("vcruntime140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern void __CxxUnregisterExceptionObject(void* p0, int p1);

	[DllImport("vcruntime140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal static extern int __CxxQueryExceptionSize();

	[DllImport("vcruntime140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern int __CxxDetectRethrow(void* p0);

	[SuppressUnmanagedCodeSecurity]
	[DllImport("vcruntime140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern int __CxxRegisterExceptionObject(void* p0, void* p1);

	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[DllImport("vcruntime140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	internal unsafe static extern int __CxxExceptionFilter(void* p0, void* p1, int p2, void* p3);

	[DllImport("msvcrt", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal static extern void _invalid_parameter_noinfo_noreturn();

	/// <summary>
	/// The sbyte* argument is a native null-terminated character string, not a managed string.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[DllImport("msvcp140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern void ThrowLengthError(sbyte* p0);

	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern void* AllocateMemory(uint p0);

	/// <summary>
	/// Declared StdCall, unlike the Cdecl runtime imports around it; the calling convention must
	/// match the export, or the stack is left unbalanced on return.
	/// </summary>
	[DllImport("vcruntime140", CallingConvention = CallingConvention.StdCall, SetLastError = true)]
	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern void _CxxThrowException(void* p0, _s__ThrowInfo* p1);

	/// <summary>
	/// The @ prefix lets the C# keyword new serve as a method name; AllocateBytes reaches native
	/// allocation through this one-argument overload.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern void* @new(uint p0);

	/// <summary>
	/// memmove copies p2 bytes from p1 to p0 and handles overlapping ranges, with the length given
	/// as an unsigned byte count.
	/// </summary>
	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[DllImport("msvcrt", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	internal unsafe static extern void* memmove(void* p0, void* p1, uint p2);

	[DllImport("msvcp140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern void ThrowRangeError(sbyte* p0);

	[DllImport("msvcrt", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern void* malloc(uint p0);

	[DllImport("msvcrt", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern void free(void* p0);

	[SuppressUnmanagedCodeSecurity]
	[DllImport("msvcrt", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern void* calloc(uint p0, uint p1);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern void DeleteMemory(void* p0);

	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[DllImport("vcruntime140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	internal unsafe static extern void* __RTDynamicCast(void* p0, int p1, void* p2, void* p3, int p4);

	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[DllImport("msvcrt", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	internal unsafe static extern void exit(int p0);

	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[DllImport("msvcrt", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	internal unsafe static extern void terminate();

	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern void* _getFiberPtrId();

	[DllImport("msvcrt", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern void _cexit();

	/// <summary>
	/// The argument is a wait time in milliseconds.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[DllImport("kernel32", CallingConvention = CallingConvention.StdCall, SetLastError = true)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern void Sleep(uint p0);

	[SuppressUnmanagedCodeSecurity]
	[DllImport("msvcrt", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal static extern void abort();

	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal static extern void __security_init_cookie();

	[SuppressUnmanagedCodeSecurity]
	[DllImport("vcruntime140", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal unsafe static extern int __FrameUnwindFilter(_EXCEPTION_POINTERS* p0);

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal static extern void _Init_thread_wait(uint p0);

	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	internal static extern void _Init_thread_notify();

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal static extern void _Init_thread_unlock();

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	internal static extern void _Init_thread_lock();

	/// <summary>
	/// Hands the exception_ptr to the runtime destroy routine; the memory at a is not freed here
	/// and stays with the caller.
	/// </summary>
	internal unsafe static void DestroyExceptionPtr(exception_ptr* a)
	{
		__ExceptionPtrDestroy(a);
	}

	[SpecialName]
	internal unsafe static exception_ptr* CopyExceptionPtr(exception_ptr* a, exception_ptr* _Rhs)
	{
		// a is the destination and _Rhs the source; returning a lets the call chain the way an
		// assignment does.
		__ExceptionPtrCopy(a, _Rhs);
		return a;
	}

	/// <summary>
	/// Only the first 4-byte word of a is zeroed and _Right is never read, so the new container
	/// never takes the source's first word.
	/// </summary>
	[SpecialName]
	internal unsafe static _Container_base12* InitContainer(_Container_base12* a, _Container_base12* _Right)
	{
		*(int*)a = 0;
		return a;
	}

	internal unsafe static void AdoptContainer(_Iterator_base12* a, _Container_base12* _Parent)
	{
		// A null parent leaves the iterator's first word unchanged; otherwise the iterator takes
		// the parent's first word.
		if (_Parent != null)
		{
			*(int*)a = *(int*)_Parent;
		}
	}

	/// <summary>
	/// Copies only the three doubles at offsets 8, 16 and 24, so the first 8 bytes of a keep their
	/// old value; for example, if P holds 1, 2 and 3 there, a ends up with 1, 2 and 3.
	/// </summary>
	internal unsafe static CXYZ* AssignXYZ(CXYZ* a, CXYZ* P)
	{
		*(double*)((nint)a + 8) = *(double*)((nint)P + 8);
		*(double*)((nint)a + 16) = *(double*)((nint)P + 16);
		*(double*)((nint)a + 24) = *(double*)((nint)P + 24);
		return a;
	}

	internal unsafe static void OrphanAll(_Container_base0* a)
	{
	}

	internal unsafe static void AdoptNone(_Iterator_base0* a, void* _Parent)
	{
	}

	internal unsafe static double XYLength(CXY* a)
	{
		// x and y are the doubles at offsets 8 and 16; for x = 3 and y = 4 the result is
		// Math.Sqrt(9 + 16) = 5.
		double x = *(double*)((nint)a + 8);
		double y = *(double*)((nint)a + 16);
		return Math.Sqrt(x * x + y * y);
	}

	internal unsafe static int XYArrayCount([In][Out] CXYArray* a)
	{
		// The byte span between the last and first words is divided by the 24-byte entry size;
		// first 0x1000 and last 0x1048 give 72 / 24 = 3. An empty array, where both words are
		// equal, gives 0.
		return (*(int*)((nint)a + 4) - *(int*)a) / 24;
	}

	internal unsafe static CXYVector* XYArrayVector([In][Out] CXYArray* a)
	{
		// The vector sits at offset 0 of the array, so this cast changes only the pointer's type.
		return (CXYVector*)a;
	}

	/// <summary>
	/// Copies the doubles at offsets 16, 24 and 32 and at 48 through 72; bytes 0 to 15 and 40 to 47
	/// of a are left as they were.
	/// </summary>
	internal unsafe static CEqPlane* AssignPlane(CEqPlane* a, CEqPlane* Plane)
	{
		*(double*)((nint)a + 16) = *(double*)((nint)Plane + 16);
		*(double*)((nint)a + 24) = *(double*)((nint)Plane + 24);
		*(double*)((nint)a + 32) = *(double*)((nint)Plane + 32);
		*(double*)((nint)a + 48) = *(double*)((nint)Plane + 48);
		*(double*)((nint)a + 56) = *(double*)((nint)Plane + 56);
		*(double*)((nint)a + 64) = *(double*)((nint)Plane + 64);
		*(double*)((nint)a + 72) = *(double*)((nint)Plane + 72);
		return a;
	}

	/// <summary>
	/// Copies six doubles and the int at offset 4; bytes 0 to 3, 8 to 15 and 40 to 47 of a are left
	/// untouched.
	/// </summary>
	internal unsafe static CEqRay* AssignRay(CEqRay* a, CEqRay* Ray)
	{
		*(double*)((nint)a + 16) = *(double*)((nint)Ray + 16);
		*(double*)((nint)a + 24) = *(double*)((nint)Ray + 24);
		*(double*)((nint)a + 32) = *(double*)((nint)Ray + 32);
		*(double*)((nint)a + 48) = *(double*)((nint)Ray + 48);
		*(double*)((nint)a + 56) = *(double*)((nint)Ray + 56);
		*(double*)((nint)a + 64) = *(double*)((nint)Ray + 64);
		*(int*)((nint)a + 4) = *(int*)((nint)Ray + 4);
		return a;
	}

	[SpecialName]
	internal unsafe static CPolygonPoint* AssignPolygonPoint(CPolygonPoint* a, CPolygonPoint* P)
	{
		// Passes both pointers to ajs in the same order, then returns a so the call can be
		// chained.
		ajs(a, P);
		return a;
	}

	internal unsafe static int PolygonArrayCount([In][Out] CPolygonArray* a)
	{
		// Same span rule as XYArrayCount but with the 20-byte polygon size; a span of 100 bytes
		// gives 5 polygons.
		return (*(int*)((nint)a + 4) - *(int*)a) / 20;
	}

	internal unsafe static cn* PolygonArrayVector([In][Out] CPolygonArray* a)
	{
		return (cn*)a;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool PolygonConstIteratorNotEqual(co* a, co* _Right)
	{
		// Compares only the pointer word, so two iterators are equal exactly when they address the
		// same element.
		return *(int*)a != *(int*)_Right;
	}

	internal unsafe static CPolygon* PolygonIteratorDeref(cp* a)
	{
		// Returns the stored element address itself, not a copy of the polygon.
		return *(CPolygon**)a;
	}

	internal unsafe static CPolygon* UnfancyPolygon(CPolygon* _Ptr)
	{
		return _Ptr;
	}

	internal unsafe static uint PolygonVectorSize(cn* a)
	{
		// The span is cast to uint, which relies on the last word never being below the first, as
		// holds for any initialised vector.
		return (uint)((*(int*)((nint)a + 4) - *(int*)a) / 20);
	}

	internal unsafe static cp* PolygonVectorEnd(cn* a, cp* b)
	{
		*(int*)b = *(int*)((nint)a + 4);
		return b;
	}

	internal unsafe static cp* PolygonVectorBegin(cn* a, cp* b)
	{
		*(int*)b = *(int*)a;
		return b;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool PointConstIteratorNotEqual(cq* a, cq* _Right)
	{
		return *(int*)a != *(int*)_Right;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool PointConstIteratorEqual(cq* a, cq* _Right)
	{
		return *(int*)a == *(int*)_Right;
	}

	internal unsafe static CPolygonPoint* PointIteratorDeref(ck* a)
	{
		return *(CPolygonPoint**)a;
	}

	internal unsafe static CPolygonPoint* UnfancyPoint(CPolygonPoint* _Ptr)
	{
		return _Ptr;
	}

	internal unsafe static ck* PointVectorEnd(cr* a, ck* b)
	{
		*(int*)b = *(int*)((nint)a + 4);
		return b;
	}

	internal unsafe static ck* PointVectorBegin(cr* a, ck* b)
	{
		*(int*)b = *(int*)a;
		return b;
	}

	internal unsafe static void DestroyPointVector(cr* a)
	{
		// Passes a to xn; this method releases nothing else itself.
		xn(a);
	}

	internal unsafe static cr* InitPointVector(cr* a)
	{
		*(int*)a = 0;
		*(int*)((nint)a + 4) = 0;
		*(int*)((nint)a + 8) = 0;
		return a;
	}

	internal unsafe static uint XYVectorSize([In][Out] ba* a)
	{
		// Same computation as XYArrayCount, returned as unsigned.
		return (uint)((*(int*)((nint)a + 4) - *(int*)a) / 24);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool PolygonConstIteratorEqual(co* a, co* _Right)
	{
		return *(int*)a == *(int*)_Right;
	}

	internal unsafe static CPolygon* PolygonConstIteratorDeref(co* a)
	{
		return *(CPolygon**)a;
	}

	internal unsafe static cp* PolygonIteratorIncrement(cp* a)
	{
		*(int*)a = *(int*)a + 20;
		return a;
	}

	internal unsafe static cp* PolygonIteratorInit(cp* a, CPolygon* _Parg, _Container_base0* _Pvector)
	{
		*(CPolygon**)a = _Parg;
		return a;
	}

	internal unsafe static CPolygon** PolygonLastPointer([In][Out] cs* a)
	{
		// Returns the address of the one-past-last word, so a caller can move the end by writing
		// through it.
		return (CPolygon**)((nint)a + 4);
	}

	internal unsafe static CPolygon** PolygonLastPointerConst([In][Out] cs* a)
	{
		return (CPolygon**)((nint)a + 4);
	}

	internal unsafe static CPolygon** PolygonFirstPointer([In][Out] cs* a)
	{
		return (CPolygon**)a;
	}

	internal unsafe static CPolygon** PolygonFirstPointerConst([In][Out] cs* a)
	{
		return (CPolygon**)a;
	}

	internal unsafe static ct* PolygonAllocator([In][Out] cs* a)
	{
		return (ct*)a;
	}

	internal unsafe static void PointIteratorCompat(cq* a, cq* _Right)
	{
	}

	internal unsafe static CPolygonPoint* PointConstIteratorDeref(cq* a)
	{
		return *(CPolygonPoint**)a;
	}

	internal unsafe static ck* PointIteratorIncrement(ck* a)
	{
		*(int*)a = *(int*)a + 40;
		return a;
	}

	internal unsafe static ck* PointIteratorInit(ck* a, CPolygonPoint* _Parg, _Container_base0* _Pvector)
	{
		*(CPolygonPoint**)a = _Parg;
		return a;
	}

	internal unsafe static CPolygonPoint** PointLastPointer([In][Out] cu* a)
	{
		return (CPolygonPoint**)((nint)a + 4);
	}

	internal unsafe static CPolygonPoint** PointFirstPointer([In][Out] cu* a)
	{
		return (CPolygonPoint**)a;
	}

	internal unsafe static CPolygonPoint** PointFirstPointerConst([In][Out] cu* a)
	{
		return (CPolygonPoint**)a;
	}

	internal unsafe static cv* PointStorageValue([In][Out] cu* a)
	{
		return (cv*)a;
	}

	internal unsafe static cw* PointStorageAllocator([In][Out] cu* a)
	{
		return (cw*)a;
	}

	internal unsafe static void ReleasePointStorage(cu* a)
	{
	}

	internal unsafe static cu* InitPointStorage([In][Out] cu* a)
	{
		*(int*)a = 0;
		*(int*)((nint)a + 4) = 0;
		*(int*)((nint)a + 8) = 0;
		return a;
	}

	/// <summary>
	/// Runs no per-element destruction, so the points between _First and _Last are left as they
	/// are.
	/// </summary>
	internal unsafe static void DestroyPointRange(cr* a, CPolygonPoint* _First, CPolygonPoint* _Last)
	{
	}

	internal unsafe static CXY** XYLastPointer(bd* a)
	{
		return (CXY**)((nint)a + 4);
	}

	internal unsafe static CXY** XYFirstPointer(bd* a)
	{
		return (CXY**)a;
	}

	internal unsafe static ct* PolygonPairAllocator([In][Out] cz* a)
	{
		return (ct*)a;
	}

	internal unsafe static void PolygonIteratorCompat(co* a, co* _Right)
	{
	}

	internal unsafe static co* PolygonConstIteratorIncrement(co* a)
	{
		*(int*)a = *(int*)a + 20;
		return a;
	}

	internal unsafe static co* PolygonConstIteratorInit(co* a, CPolygon* _Parg, _Container_base0* _Pvector)
	{
		*(CPolygon**)a = _Parg;
		return a;
	}

	internal unsafe static ct* PolygonAllocatorConst([In][Out] cs* a)
	{
		return (ct*)a;
	}

	internal unsafe static cv* PointPairValue(db* a)
	{
		return (cv*)a;
	}

	internal unsafe static cw* PointPairAllocator(db* a)
	{
		return (cw*)a;
	}

	internal unsafe static cq* PointConstIteratorIncrement(cq* a)
	{
		*(int*)a = *(int*)a + 40;
		return a;
	}

	internal unsafe static cq* PointConstIteratorInit(cq* a, CPolygonPoint* _Parg, _Container_base0* _Pvector)
	{
		*(CPolygonPoint**)a = _Parg;
		return a;
	}

	internal unsafe static CPolygonPoint** PointEndPointer([In][Out] cu* a)
	{
		// Offset 8 holds the end-of-storage word, which PointVectorCapacity reads.
		return (CPolygonPoint**)((nint)a + 8);
	}

	internal unsafe static CPolygonPoint** PointEndPointerConst([In][Out] cu* a)
	{
		return (CPolygonPoint**)((nint)a + 8);
	}

	internal unsafe static cv* PointStorageValueConst([In][Out] cu* a)
	{
		return (cv*)a;
	}

	internal unsafe static uint PointVectorCapacity(cr* a)
	{
		// End of storage minus first, divided by 40; first 0x3000 and end 0x30C8 give 200 / 40 = 5
		// points of capacity.
		return (uint)((*(int*)((nint)a + 8) - *(int*)a) / 40);
	}

	internal unsafe static bh* XYVectorValue(bd* a)
	{
		return (bh*)a;
	}

	internal unsafe static ct* PolygonPairAllocatorConst(cz* a)
	{
		return (ct*)a;
	}

	internal unsafe static cv* PointPairValueConst(db* a)
	{
		return (cv*)a;
	}

	internal unsafe static bh* XYPairValue(bl* a)
	{
		return (bh*)a;
	}

	internal unsafe static ct* PassPolygonAllocator(ct* _Val)
	{
		return _Val;
	}

	internal unsafe static cv* PassPointValue(cv* _Val)
	{
		return _Val;
	}

	internal unsafe static db* InitPointPair(db* a, _Zero_then_variadic_args_t tag)
	{
		*(int*)a = 0;
		*(int*)((nint)a + 4) = 0;
		*(int*)((nint)a + 8) = 0;
		return a;
	}

	internal unsafe static void DestroyPoints(CPolygonPoint* _First, CPolygonPoint* _Last, cw* _Al)
	{
	}

	internal unsafe static cv* InitPointValue(cv* a)
	{
		*(int*)a = 0;
		*(int*)((nint)a + 4) = 0;
		*(int*)((nint)a + 8) = 0;
		return a;
	}

	internal unsafe static cw* PassPointAllocator(cw* a)
	{
		return a;
	}

	internal unsafe static void DestroyPointsTagged(CPolygonPoint* _First, CPolygonPoint* _Last, cw* _Al, cl tag)
	{
	}

	internal unsafe static void* @new(uint _Size, void* _Where)
	{
		// Placement form: it allocates nothing, ignores _Size and returns _Where unchanged.
		return _Where;
	}

	internal static int MaxSize()
	{
		// The limit is int.MaxValue whatever the element size, since the method takes no element
		// type.
		return int.MaxValue;
	}

	internal unsafe static void* AllocateBytes(uint _Bytes)
	{
		// With a single argument, overload resolution picks the extern allocating @new, not the
		// placement overload above.
		return @new(_Bytes);
	}

	internal static uint ConvertLength(uint _Len)
	{
		// The length is returned unchanged.
		return _Len;
	}

	internal unsafe static void DestroyPolygon(CPolygon* a)
	{
		// The point vector sits at offset 8 inside the polygon, so only that member is passed to
		// xn.
		xn((cr*)((nint)a + 8));
	}

	internal unsafe static CRoofAreaRungList* AssignRungList(CRoofAreaRungList* a, CRoofAreaRungList* R)
	{
		*(int*)((nint)a + 4) = *(int*)((nint)R + 4);
		zu((cn*)((nint)a + 8), (cn*)((nint)R + 8));
		zy((dp*)((nint)a + 20), (dp*)((nint)R + 20));
		return a;
	}

	[SpecialName]
	internal unsafe static CPolyConnectionLine* AssignConnectionLine(CPolyConnectionLine* a, CPolyConnectionLine* C)
	{
		*(int*)a = *(int*)C;
		*(int*)((nint)a + 4) = *(int*)((nint)C + 4);
		return a;
	}

	internal unsafe static CPolyConnectionLine* CopyConnectionLine(CPolyConnectionLine* a, CPolyConnectionLine* C)
	{
		*(int*)a = *(int*)C;
		*(int*)((nint)a + 4) = *(int*)((nint)C + 4);
		return a;
	}

	internal unsafe static CRoofConnectionPairs* AssignConnectionPairs(CRoofConnectionPairs* a, CRoofConnectionPairs* C)
	{
		*(int*)a = *(int*)C;
		*(int*)((nint)a + 4) = *(int*)((nint)C + 4);
		// After the two leading words are copied, the member at offset 8 of each side is passed to
		// zn.
		zn((dj*)((nint)a + 8), (dj*)((nint)C + 8));
		return a;
	}
}
