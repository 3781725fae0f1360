/*
 * Declares the native entry points this module calls, and holds the managed helpers that sit
 * between engine callers and those entry points. The entry points take and return raw pointers to
 * scene-graph, text, manipulator, OpenGL, C runtime and Windows types. The helpers before the
 * C++/CLI region do several jobs: they size and allocate buffers with overflow checks, build
 * objects in @new memory and free that memory with a sized delete if construction throws, drop
 * counted references through bil and clear their slot, and resolve an id to a node with auh before
 * forwarding engine calls. The C++/CLI region keeps load and unload state in static fields. bfz
 * counts the module in ais inside a constrained region and stores per-stage error text in a
 * GCHandle. bfv and bfw undo that count and run the exit callbacks, bgl and bgm count users of a
 * lock object that bgn and bgo lock on, and the _initatexit functions set up encoded 256-byte exit
 * lists.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System.Threading;

internal partial class Module1
{
    /// <summary>
    /// Once-only latch for bfv. Interlocked.Exchange writes 1 and returns the old value, so only
    /// the first caller that finds 0 runs the exit work, and every later caller sees 1 and skips
    /// it. bff writes 0 back, which re-arms the latch. FixedAddressValueType keeps each of these
    /// statics at one memory address for the life of the app domain, so native code can hold a
    /// pointer to it.
    /// </summary>
    [FixedAddressValueType]
    internal static int aik;

    /// <summary>
    /// Progress flag that bfi resets to Undone.
    /// </summary>
    [FixedAddressValueType]
    internal static b.Progress aim;

    /// <summary>
    /// Progress flag that bfk resets to Undone.
    /// </summary>
    [FixedAddressValueType]
    internal static b.Progress aio;

    /// <summary>
    /// Gate for bfv. While it is 0, the unload handler does nothing, and the &amp;&amp; stops
    /// before the Exchange, so aik is not touched either. bfe writes 0 here.
    /// </summary>
    [FixedAddressValueType]
    internal static int ait;

    /// <summary>
    /// Cleared to false by bfg.
    /// </summary>
    [FixedAddressValueType]
    internal static bool aiv;

    /// <summary>
    /// Progress flag that bfh resets to Undone.
    /// </summary>
    [FixedAddressValueType]
    internal static b.Progress aiw;

    /// <summary>
    /// Progress flag that bfj resets to Undone.
    /// </summary>
    [FixedAddressValueType]
    internal static b.Progress aiy;

    /// <summary>
    /// End cursor of the app-domain exit list. _initatexit_app_domain sets it equal to
    /// __onexitbegin_app_domain, so a newly built list has zero entries. It holds an EncodePointer
    /// result, so it must go through DecodePointer before it is used as an address.
    /// </summary>
    [FixedAddressValueType]
    internal static unsafe delegate*<void>* __onexitend_app_domain;

    /// <summary>
    /// Raw GCHandle value for the lock object shared by bgl, bgm, bgn and bgo. bgf turns a non-null
    /// value back into a GCHandle, and bgg sets it to null before passing the new object to bgh.
    /// </summary>
    [FixedAddressValueType]
    internal static unsafe void* ajl;

    /// <summary>
    /// Nesting count for bgl and bgm. bgl resets it to 0 when it creates a fresh lock object and
    /// then adds 1; bgm subtracts 1 and calls bgj when the count reaches 0. For example, two bgl
    /// calls and one bgm call leave it at 1.
    /// </summary>
    [FixedAddressValueType]
    internal static int ajm;

    /// <summary>
    /// Capacity of the app-domain exit list, in entries. _initatexit_app_domain stores 32 after
    /// allocating 256 bytes, which gives 32 slots of 8 bytes each for function pointers in a 64-bit
    /// process.
    /// </summary>
    [FixedAddressValueType]
    internal static ulong __exit_list_size_app_domain;

    /// <summary>
    /// Start of the app-domain exit list, kept in EncodePointer form, like the end cursor.
    /// </summary>
    [FixedAddressValueType]
    internal static unsafe delegate*<void>* __onexitbegin_app_domain;

    /// <summary>
    /// Windows function that reverses EncodePointer; a pointer read from the exit-list fields must
    /// pass through it before it is dereferenced. The reliability contract declares that the call
    /// neither corrupts state nor fails, so it may run inside a constrained execution region.
    /// SuppressUnmanagedCodeSecurity skips the per-call permission stack walk.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("KERNEL32.dll", EntryPoint = "DecodePointer")]
    [SecurityCritical]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    public extern static unsafe void* DecodePointer(void* _Ptr);

    /// <summary>
    /// Windows function that scrambles a pointer with a per-process secret. The _initatexit
    /// functions store only its output, so the block address from Marshal.AllocHGlobal is never
    /// kept in a static field in readable form.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [SecurityCritical]
    [DllImport("KERNEL32.dll", EntryPoint = "EncodePointer")]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    public extern static unsafe void* EncodePointer(void* _Ptr);

    /// <summary>
    /// Cdecl means the caller removes the arguments from the stack after the call. SetLastError =
    /// true makes the marshaller save the thread's last error when the call returns, and
    /// Marshal.GetLastWin32Error reads it. MethodImplOptions.Unmanaged marks the body as native
    /// code, and the same three settings repeat on the declarations below.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Object* bgv(osg.NodeCallback* p0);

    /// <summary>
    /// Same first argument as bgv plus an osg.CopyOp pointer. Several other copying declarations
    /// here (bha, bio, bji) also take a CopyOp as their last argument.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Object* bgw(osg.NodeCallback* p0, osg.CopyOp* p1);

    /// <summary>
    /// The U1 return attribute reads the native result as a single byte, with 0 meaning false and
    /// any other value true, instead of the four-byte Windows BOOL that bool returns use by
    /// default.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [return: MarshalAs(UnmanagedType.U1)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe bool bgx(osg.NodeCallback* p0, osg.Object* p1);

    /// <summary>
    /// Returns a raw byte-string pointer with no length, so a caller reading it as text must stop
    /// at a terminating zero byte.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe sbyte* bgy(osg.NodeCallback* p0);

    /// <summary>
    /// Same shape as bgy: one NodeCallback pointer in, one byte-string pointer out.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe sbyte* bgz(osg.NodeCallback* p0);

    /// <summary>
    /// First of two bha overloads. This one takes two Array pointers and a CopyOp; the later one
    /// takes an Array pointer, an Array.Type, an int and a uint. The argument types alone decide
    /// which native entry a call binds to.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Array* bha(osg.Array* p0, osg.Array* p1, osg.CopyOp* p2);

    /// <summary>
    /// Takes one Array pointer and returns nothing.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bhb(osg.Array* p0);

    /// <summary>
    /// Second bha overload: an Array pointer, an Array.Type, an int and a uint, returning an Array
    /// pointer.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Array* bha(osg.Array* p0, osg.Array.Type p1, int p2, uint p3);

    /// <summary>
    /// Single-precision square root from the C runtime. float is blittable, so the value crosses
    /// without conversion. Under the C standard, a negative argument is a domain error and gives
    /// NaN.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static float sqrtf(float p0);

    /// <summary>
    /// Takes a PlaneProjector pointer and returns a Plane pointer; bhd accepts such a Plane pointer
    /// together with a Vec3d pointer.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Plane* bhc(osgManipulator.PlaneProjector* p0);

    /// <summary>
    /// Takes a Plane pointer and a double-precision vector pointer and returns a Vec3d pointer.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Vec3d* bhd(osg.Plane* p0, osg.Vec3d* p1);

    /// <summary>
    /// Takes and returns a Group pointer, the same in-and-out shape that bhw, bhx, bhz and several
    /// others use for their own types.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Group* bhe(osg.Group* p0);

    /// <summary>
    /// First of three bhf overloads, all returning a Matrixd pointer. This one takes a Quat; a
    /// later one takes only the matrix, and the third takes a second Matrixd.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Matrixd* bhf(osg.Matrixd* p0, osg.Quat* p1);

    /// <summary>
    /// Takes one Drawable pointer and returns nothing.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bhg(osg.Drawable* p0);

    /// <summary>
    /// First bhh overload, with a Vec3f and one float. The later overload takes three floats after
    /// the Vec3f, so passing one float or three selects the entry.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Box* bhh(osg.Box* p0, osg.Vec3f* p1, float p2);

    /// <summary>
    /// Takes a ShapeDrawable, a Shape and a TessellationHints pointer; bjm takes the ShapeDrawable
    /// and hints pair alone.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.ShapeDrawable* bhi(osg.ShapeDrawable* p0, osg.Shape* p1, osg.TessellationHints* p2);

    /// <summary>
    /// Cone pointer and Quat pointer in, nothing out.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bhj(osg.Cone* p0, osg.Quat* p1);

    /// <summary>
    /// Float-vector overload of bhk. A second overload takes Vec3d pointers, so the precision of
    /// the vector arguments picks the native entry.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bhk(osg.Quat* p0, osg.Vec3f* p1, osg.Vec3f* p2);

    /// <summary>
    /// First of four bhl overloads. This one takes only the Quat; the others add a double with a
    /// Vec3f, a double with a Vec3d, or three double-and-Vec3d pairs.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Quat* bhl(osg.Quat* p0);

    /// <summary>
    /// Cone pointer, a Vec3f and two floats, returning the Cone pointer.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Cone* bhm(osg.Cone* p0, osg.Vec3f* p1, float p2, float p3);

    /// <summary>
    /// aog calls this with the StateSet that bho returns and two fixed unsigned values.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bhn(osg.StateSet* p0, uint p1, uint p2);

    /// <summary>
    /// Returns an osg.StateSet pointer for a node; both aog and aok call it on a Geode cast to
    /// Node.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.StateSet* bho(osg.Node* p0);

    /// <summary>
    /// StateSet, StateAttribute and uint, the same argument list as bmr.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bhp(osg.StateSet* p0, osg.StateAttribute* p1, uint p2);

    /// <summary>
    /// LineWidth pointer with a float; bhr takes the same arguments but returns the LineWidth
    /// pointer.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bhq(osg.LineWidth* p0, float p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.LineWidth* bhr(osg.LineWidth* p0, float p1);

    /// <summary>
    /// DrawArrays pointer followed by a uint and three ints, returning the DrawArrays pointer.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.DrawArrays* bhs(osg.DrawArrays* p0, uint p1, int p2, int p3, int p4);

    /// <summary>
    /// One-byte bool result, read the same way as bgx.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [return: MarshalAs(UnmanagedType.U1)]
    internal extern static unsafe bool bht(osg.Geometry* p0, osg.PrimitiveSet* p1);

    /// <summary>
    /// Geometry pointer and Array pointer. bkk and bks have the identical signature, so using one
    /// name in place of another compiles without complaint and only the name picks the entry.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bhu(osg.Geometry* p0, osg.Array* p1);

    /// <summary>
    /// Takes a Referenced pointer and returns an int, the same signature as bil. The release
    /// helpers below call bil, not this one.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe int bhv(osg.Referenced* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Geometry* bhw(osg.Geometry* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Geode* bhx(osg.Geode* p0);

    /// <summary>
    /// Takes a byte-string pointer and returns nothing; biu has the same signature.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bhy(sbyte* p0);

    /// <summary>
    /// C++ runtime routine that works on a std::exception data block; __std_exception_copy takes
    /// two such blocks.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void __std_exception_destroy(__std_exception_data* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void __std_exception_copy(__std_exception_data* p0, __std_exception_data* p1);

    /// <summary>
    /// C++ runtime entry that raises a native C++ exception from an object pointer and its throw
    /// description.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void _CxxThrowException(void* p0, _s__ThrowInfo* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.MatrixTransform* bhz(osg.MatrixTransform* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bia(osg.MatrixTransform* p0, osg.Matrixd* p1);

    /// <summary>
    /// Matrixd pointer with three doubles and no result; bmw and bmx take the same arguments but
    /// return the matrix pointer.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bib(osg.Matrixd* p0, double p1, double p2, double p3);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bic(osg.Matrixd* p0, osg.Vec3f* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bid(osg.Matrixd* p0);

    /// <summary>
    /// Second bhf overload: the matrix alone.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Matrixd* bhf(osg.Matrixd* p0);

    /// <summary>
    /// Node pointer and NodeCallback pointer, no result.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bie(osg.Node* p0, osg.NodeCallback* p1);

    /// <summary>
    /// Native allocation entry with no DllImport; PreserveSig together with Unmanaged binds it to a
    /// native body. It takes a byte count: akj and bbc ask for 144 bytes, bcq and bcs for 96, and
    /// the size helpers pass products below 4096.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void* @new(ulong p0);

    /// <summary>
    /// Takes a Translate2DDragger pointer; ajw passes a CustomDragger pointer cast to this type.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bif(osgManipulator.Translate2DDragger* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osgManipulator.Translate2DDragger* big(osgManipulator.Translate2DDragger* p0);

    /// <summary>
    /// Two-argument bih, with a pointer and a size. The one-argument bih is the one amg and amh
    /// call.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bih(void* p0, ulong p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Matrixd* bii(osg.MatrixTransform* p0);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Vec3d* bij(osg.Matrixd* p0, osg.Vec3d* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bik(osg.NodeCallback* p0);

    /// <summary>
    /// Every shown release helper (aml, ava and the rest) passes its stored pointer here when the
    /// pointer is nonzero, and each ignores the int result.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe int bil(osg.Referenced* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.NodeCallback* bim(osg.NodeCallback* p0, int p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bin(osg.Object* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static void _invalid_parameter_noinfo_noreturn();

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void delete(void* p0, ulong p1);

    /// <summary>
    /// First bio overload, with one Object pointer. The second adds a source Object and a CopyOp.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Object* bio(osg.Object* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void* bip(ulong p0);

    /// <summary>
    /// Windows code-page conversion. The arguments are code page, flags, source bytes, source
    /// length, destination buffer and its length in wide characters. Called as amb calls it, with a
    /// null buffer and length 0, it writes nothing and returns the number of wide characters
    /// needed, and 0 signals failure.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe int MultiByteToWideChar(uint p0, uint p1, sbyte* p2, int p3, char* p4, int p5);

    /// <summary>
    /// Reverse conversion to multibyte text. The last two pointers receive the default character
    /// and the used-default flag, and both may be null in the Windows function.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe int WideCharToMultiByte(uint p0, uint p1, char* p2, int p3, sbyte* p4, int p5, sbyte* p6, int* p7);

    /// <summary>
    /// Second bio overload: target, source and CopyOp, returning the Object pointer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Object* bio(osg.Object* p0, osg.Object* p1, osg.CopyOp* p2);

    /// <summary>
    /// First biq overload, taking a uint. The second takes another CopyOp instead.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.CopyOp* biq(osg.CopyOp* p0, uint p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bir(osg.CopyOp* p0);

    /// <summary>
    /// Third bhf overload, taking a second Matrixd pointer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Matrixd* bhf(osg.Matrixd* p0, osg.Matrixd* p1);

    /// <summary>
    /// One-argument bih; amg and amh pass the first 8 bytes of their argument here as a pointer.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bih(void* p0);

    /// <summary>
    /// C memmove: copies p2 bytes from p1 to p0, handles overlapping ranges correctly unlike
    /// memcpy, and returns p0.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void* memmove(void* p0, void* p1, ulong p2);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void __CxxUnregisterExceptionObject(void* p0, int p1);

    /// <summary>
    /// Takes no arguments and returns the size, as an int, that the C++ runtime uses for an
    /// exception record.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static int __CxxQueryExceptionSize();

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe int __CxxDetectRethrow(void* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe int __CxxRegisterExceptionObject(void* p0, void* p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe int __CxxExceptionFilter(void* p0, void* p1, int p2, void* p3);

    /// <summary>
    /// C++ runtime entry behind dynamic_cast on polymorphic types.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void* __RTDynamicCast(void* p0, int p1, void* p2, void* p3, int p4);

    /// <summary>
    /// CullFace pointer with a Mode, returning the pointer; bnj takes the same pair and returns
    /// nothing.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.CullFace* bis(osg.CullFace* p0, osg.CullFace.Mode p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bit(osg.ComputeBoundsVisitor* p0);

    /// <summary>
    /// Runtime helper that reverses, in place, a range of 8-byte elements given by two pointers.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    internal extern static unsafe void __std_reverse_trivially_swappable_8(void* p0, void* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void biu(sbyte* p0);

    /// <summary>
    /// Matrixd, a std.cp pointer and a bool marshalled as one byte, returning the matrix pointer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Matrixd* biv(osg.Matrixd* p0, std.cp* p1, [MarshalAs(UnmanagedType.U1)] bool p2);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void biw(osg.Quat* p0, double* p1, osg.Vec3f* p2);

    /// <summary>
    /// Float-vector bix overload. A second overload takes Vec3d pointers in the same positions.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bix(osg.Matrixd* p0, osg.Vec3f* p1, osg.Quat* p2, osg.Vec3f* p3, osg.Quat* p4);

    /// <summary>
    /// First biy overload, taking an Image pointer. The second takes only the Texture2D.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Texture2D* biy(osg.Texture2D* p0, osg.Image* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Matrixd* biz(osg.MatrixTransform* p0);

    /// <summary>
    /// Second bhl overload: a double and a Vec3f pointer.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Quat* bhl(osg.Quat* p0, double p1, osg.Vec3f* p2);

    /// <summary>
    /// First of several TextBase entries; bja through bjh each take the TextBase pointer first,
    /// followed by a Quat, Vec3f, alignment, Vec4f, float, two uints or a string.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bja(osgText.TextBase* p0, osg.Quat* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bjb(osgText.TextBase* p0, osg.Vec3f* p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bjc(osgText.TextBase* p0, osgText.TextBase.AlignmentType p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bjd(osgText.Text* p0, osgText.Text.BackdropType p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bje(osgText.TextBase* p0, osg.Vec4f* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bjf(osgText.TextBase* p0, float p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bjg(osgText.TextBase* p0, uint p1, uint p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bjh(osgText.TextBase* p0, std.NativeCharPointer* p1);

    /// <summary>
    /// bji overload with a source Text and a CopyOp. The one-argument bji follows.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osgText.Text* bji(osgText.Text* p0, osgText.Text* p1, osg.CopyOp* p2);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osgText.Text* bji(osgText.Text* p0);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Geode* bjj(osg.Image* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bjk(osg.Texture2D* p0, osg.Image* p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Texture2D* biy(osg.Texture2D* p0);

    /// <summary>
    /// Takes a native string pointer and an Options pointer and returns an Image. bkt takes the
    /// same pair and returns a Node, and bju adds a Node in front and returns a one-byte bool.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Image* bjl(std.NativeCharPointer* p0, osgDB.Options* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bjm(osg.ShapeDrawable* p0, osg.TessellationHints* p1);

    /// <summary>
    /// Double-vector bhk overload.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bhk(osg.Quat* p0, osg.Vec3d* p1, osg.Vec3d* p2);

    /// <summary>
    /// Third bhl overload: a double and a Vec3d pointer.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Quat* bhl(osg.Quat* p0, double p1, osg.Vec3d* p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bjn(osg.Matrixd* p0, osg.Vec3d* p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Quat* bjo(osg.Matrixd* p0, osg.Quat* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bjp(osg.Matrixd* p0, osg.Quat* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Vec3d* bjq(osg.Matrixd* p0, osg.Vec3d* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bjr(osg.Matrixd* p0, osg.Vec3d* p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Quat* bjs(osg.Quat* p0, osg.Quat* p1);

    /// <summary>
    /// Fourth bhl overload: three double and Vec3d pairs.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Quat* bhl(osg.Quat* p0, double p1, osg.Vec3d* p2, double p3, osg.Vec3d* p4, double p5, osg.Vec3d* p6);

    /// <summary>
    /// Material, Face and float; bmn has the same signature.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bjt(osg.Material* p0, osg.Material.Face p1, float p2);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [return: MarshalAs(UnmanagedType.U1)]
    internal extern static unsafe bool bju(osg.Node* p0, std.NativeCharPointer* p1, osgDB.Options* p2);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bjv(osg.StateSet* p0, uint p1, uint p2, uint p3);

    /// <summary>
    /// bjw, bjx, bjy and bjz share one signature (Material, Face, Vec4f pointer). Only the name
    /// selects the entry, so mixing them up is not caught at compile time.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bjw(osg.Material* p0, osg.Material.Face p1, osg.Vec4f* p2);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bjx(osg.Material* p0, osg.Material.Face p1, osg.Vec4f* p2);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bjy(osg.Material* p0, osg.Material.Face p1, osg.Vec4f* p2);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bjz(osg.Material* p0, osg.Material.Face p1, osg.Vec4f* p2);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bka(osg.Material* p0, osg.Material.ColorMode p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Material* bkb(osg.Material* p0);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Image* bkc(osg.Image* p0);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Matrixd* bkd(osg.Matrixd* p0);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bke(osgUtil.Tessellator* p0, osg.Geometry* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bkf(osgUtil.Tessellator* p0, osgUtil.Tessellator.TessellationType p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osgUtil.Tessellator* bkg(osgUtil.Tessellator* p0);

    /// <summary>
    /// Single-precision atan2 from the C runtime. p0 is y and p1 is x, and the result is the angle
    /// in radians in [-π, π] with the quadrant taken from both signs; for example, atan2f(1, -1) is
    /// about 2.356.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static float atan2f(float p0, float p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bkh(osg.PolygonMode* p0, osg.PolygonMode.Face p1, osg.PolygonMode.Mode p2);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.PolygonMode* bki(osg.PolygonMode* p0);

    /// <summary>
    /// bkj and bkr share this Geometry and AttributeBinding signature.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bkj(osg.Geometry* p0, osg.Geometry.AttributeBinding p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bkk(osg.Geometry* p0, osg.Array* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.StateSet* bkl(osg.Drawable* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Sphere* bkm(osg.Sphere* p0, osg.Vec3f* p1, float p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Cylinder* bkn(osg.Cylinder* p0, osg.Vec3f* p1, float p2, float p3);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Capsule* bko(osg.Capsule* p0, osg.Vec3f* p1, float p2, float p3);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.PolygonOffset* bkp(osg.PolygonOffset* p0, float p1, float p2);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bkq(osg.Geometry* p0, std.NativeToken* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bkr(osg.Geometry* p0, osg.Geometry.AttributeBinding p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bks(osg.Geometry* p0, osg.Array* p1);

    /// <summary>
    /// Second bhh overload, with three floats after the Vec3f.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Box* bhh(osg.Box* p0, osg.Vec3f* p1, float p2, float p3, float p4);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Node* bkt(std.NativeCharPointer* p0, osgDB.Options* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osgDB.Options* bku(osgDB.Registry* p0);

    /// <summary>
    /// Takes a bool marshalled as one byte and returns a Registry pointer; bku turns such a
    /// Registry pointer into an Options pointer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osgDB.Registry* bkv([MarshalAs(UnmanagedType.U1)] bool p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.NativePointerHandle* bkw(osg.NativePointerHandle* p0, std.NativeCharPointer* p1, osgDB.Options* p2);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe std.NativeCharPointer* bkx(std.NativeCharPointer* p0, std.NativeCharPointer* p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bky(osgManipulator.Dragger* p0, osg.MatrixTransform* p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bkz(osg.LightModel* p0, [MarshalAs(UnmanagedType.U1)] bool p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.LightModel* bla(osg.LightModel* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void blb(osg.Node* p0, [MarshalAs(UnmanagedType.U1)] bool p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.ScaleFactor* blc(osg.Geode* p0);

    /// <summary>
    /// Float-vector bld overload with a Matrixd; the double-vector overload has the same positions.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Vec3f* bld(osg.Matrixd* p0, osg.Vec3f* p1, osg.Vec3f* p2);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.ScaleFactor* ble(osg.ComputeBoundsVisitor* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.ComputeBoundsVisitor* blf(osg.ComputeBoundsVisitor* p0, osg.NodeVisitor.TraversalMode p1, int p2);

    /// <summary>
    /// Node, std.fn and Node pointers, returning the std.fn pointer; blj and blx follow similar
    /// shapes with their own std types.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe std.fn* blg(osg.Node* p0, std.fn* p1, osg.Node* p2);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Quat* blh(osg.Quat* p0, osg.Quat* p1, osg.Quat* p2);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.PositionAttitudeTransform* bli(osg.PositionAttitudeTransform* p0);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe std.hn* blj(osg.Node* p0, std.hn* p1);

    /// <summary>
    /// blk takes a Group and a uint and returns a Node, bll returns a uint for a Group, and blm
    /// returns a one-byte bool for a Group and Node pair.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Node* blk(osg.Group* p0, uint p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe uint bll(osg.Group* p0);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [return: MarshalAs(UnmanagedType.U1)]
    internal extern static unsafe bool blm(osg.Group* p0, osg.Node* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Group* bln(osg.Node* p0, uint p1);

    /// <summary>
    /// First blo overload, with a VisitorType; the later overload omits it.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.NodeVisitor* blo(osg.NodeVisitor* p0, osg.NodeVisitor.VisitorType p1, osg.NodeVisitor.TraversalMode p2, int p3);

    /// <summary>
    /// First of several PositionAttitudeTransform entries: blp, blr and bls set from a Vec3d or
    /// Quat, and blt, blu and blw return one.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void blp(osg.PositionAttitudeTransform* p0, osg.Vec3d* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Quat* blq(osg.Quat* p0, osg.Quat* p1, osg.Quat* p2);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void blr(osg.PositionAttitudeTransform* p0, osg.Quat* p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bls(osg.PositionAttitudeTransform* p0, osg.Vec3d* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Vec3d* blt(osg.PositionAttitudeTransform* p0);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Quat* blu(osg.PositionAttitudeTransform* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Quat* blv(osg.Quat* p0, osg.Quat* p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Vec3d* blw(osg.PositionAttitudeTransform* p0);

    /// <summary>
    /// Double-vector bix overload.
    /// </summary>
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bix(osg.Matrixd* p0, osg.Vec3d* p1, osg.Quat* p2, osg.Vec3d* p3, osg.Quat* p4);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe std.NativeHandle* blx(osg.Node* p0, std.NativeHandle* p1, osg.Node* p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bly(osg.Object* p0, sbyte* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe std.NativeCharPointer* blz(osg.Object* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.ScaleFactor* bma(osg.Drawable* p0);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bmb(osg.StateSet* p0, uint p1, osg.StateAttribute* p2, uint p3);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bmc(osg.Node* p0, uint p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bmd(osg.NodeVisitor* p0, uint p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bme(osg.StateSet* p0, osg.StateAttribute* p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bmf(osg.Node* p0, osg.StateSet* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.StateSet* bmg(osg.StateSet* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.StateAttribute* bmh(osg.StateSet* p0, osg.StateAttribute.Type p1, uint p2);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bmi(osg.ShapeDrawable* p0, osg.Vec4f* p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe std.NativeCursor* bmj(osg.Geode* p0);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bmk(osg.StateSet* p0, int p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.BlendFunc* bml(osg.BlendFunc* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Vec4f* bmm(osg.Material* p0, osg.Material.Face p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bmn(osg.Material* p0, osg.Material.Face p1, float p2);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bmo(osg.StateSet* p0, osg.StateSet.RenderBinMode p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bmq(osg.Object* p0, osg.Object.DataVariance p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bmr(osg.StateSet* p0, osg.StateAttribute* p1, uint p2);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bms(osg.NodeVisitor* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.NodeVisitor* blo(osg.NodeVisitor* p0, osg.NodeVisitor.TraversalMode p1, int p2);

    [return: MarshalAs(UnmanagedType.U1)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe bool bmt(osg.Matrixd* p0, osg.Matrixd* p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Matrixd* bmu(osg.Matrixd* p0, osg.Matrixd* p1);

    /// <summary>
    /// Double-vector bld overload.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Vec3d* bld(osg.Matrixd* p0, osg.Vec3d* p1, osg.Vec3d* p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Matrixd* bmv(osg.Matrixd* p0, osg.Matrixd* p1, osg.Matrixd* p2);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Matrixd* bmw(osg.Matrixd* p0, double p1, double p2, double p3);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Matrixd* bmx(osg.Matrixd* p0, double p1, double p2, double p3);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Referenced* bmy(osg.Referenced* p0);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bmz(osg.Referenced* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.StateSet* bna(osg.Drawable* p0);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Drawable* bnb(osg.Geode* p0, uint p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe uint bnc(osg.Geode* p0);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bnd(osg.NodeVisitor* p0, osg.Node* p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bne(osg.Matrixd* p0, osg.Matrixd* p1);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Matrixd* bnf(osg.Matrixd* p0, osg.Matrixd* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.OffsetValue* bng(osg.Node* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bnh(osg.Stencil* p0, osg.Stencil.Function p1, int p2, uint p3);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bni(osg.Stencil* p0, osg.Stencil.Operation p1, osg.Stencil.Operation p2, osg.Stencil.Operation p3);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bnj(osg.CullFace* p0, osg.CullFace.Mode p1);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe void bnk(osgFX.Effect* p0, osgFX.Technique* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osgFX.Effect* bnl(osgFX.Effect* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bnm(osgFX.Technique* p0, osg.StateSet* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osgFX.Technique* bnn(osgFX.Technique* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.Stencil* bno(osg.Stencil* p0);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bnp(osgFX.Effect* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bnq(osgFX.Technique* p0);

    /// <summary>
    /// OpenGL immediate-mode entry that reads four floats from p0. glBegin and glEnd must bracket
    /// the glVertex3f, glNormal3f and glTexCoord2f calls, and glPushMatrix must be matched by
    /// glPopMatrix.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void glColor4fv(float* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static void glPopMatrix();

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static void glEnd();

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static void glVertex3f(float p0, float p1, float p2);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static void glTexCoord2f(float p0, float p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static void glNormal3f(float p0, float p1, float p2);

    /// <summary>
    /// OpenGL glBegin: the uint selects the primitive kind, and glEnd closes the block.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static void glBegin(uint p0);

    /// <summary>
    /// Returns a double pointer for a Matrixd, the pointer type glMultMatrixd accepts.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe double* bnr(osg.Matrixd* p0);

    /// <summary>
    /// OpenGL glMultMatrixd: reads 16 doubles in column-major order and multiplies them into the
    /// current matrix.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void glMultMatrixd(double* p0);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Matrixd* bns(osg.Box* p0, osg.Matrixd* p1);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [return: MarshalAs(UnmanagedType.U1)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe bool bnt(osg.Box* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe osg.Vec3f* bnu(osg.Box* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static void glTranslatef(float p0, float p1, float p2);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static void glPushMatrix();

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.Vec3f* bnv(osg.Box* p0);

    /// <summary>
    /// Takes a ConstShapeVisitor pointer and returns nothing; beh calls it with a
    /// DrawShapeVisitorEx pointer cast to that type.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void bnw(osg.ConstShapeVisitor* p0);

    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    internal extern static unsafe osg.ConstShapeVisitor* bnx(osg.ConstShapeVisitor* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void bny(osg.ShapeDrawable* p0);

    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe osg.CopyOp* biq(osg.CopyOp* p0, osg.CopyOp* p1);

    /// <summary>
    /// No DllImport; bound as a native body through PreserveSig and Unmanaged.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void* _getFiberPtrId();

    /// <summary>
    /// C runtime exit processing that does not end the process; bft calls it only while aiu is set.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static void _cexit();

    /// <summary>
    /// Windows Sleep: blocks the calling thread for p0 milliseconds.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static void Sleep(uint p0);

    /// <summary>
    /// C runtime abort: ends the process abnormally without normal exit processing.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static void abort();

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static void __security_init_cookie();

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe int __FrameUnwindFilter(_EXCEPTION_POINTERS* p0);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    [SuppressUnmanagedCodeSecurity]
    internal extern static unsafe void** __current_exception_context();

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static void terminate();

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", CallingConvention = CallingConvention.Cdecl, EntryPoint = "", SetLastError = true)]
    internal extern static unsafe void** __current_exception();

    /// <summary>
    /// Views the CustomDragger as a Translate2DDragger and hands it to bif. The pointer cast
    /// changes no address, so it is valid only while a CustomDragger's memory begins with its
    /// Translate2DDragger part.
    /// </summary>
    internal static unsafe void ajw(Welvoro.Graphics.OSG.CustomDragger* t)
    {
        bif((osgManipulator.Translate2DDragger*)t);
    }

    internal static unsafe osg.Object* akj(osg.ViewCamera* t)
    {
        osg.ViewCamera* package = (osg.ViewCamera*)@new(144uL);
        // Stays false until ajz returns, so the finally block can tell a throw from a normal exit.
        bool success = false;
        osg.ViewCamera* result2;
        try
        {
            // A null allocation skips ajz, and result2 becomes null.
            if (package != null)
            {
                result2 = ajz(package);
            }
            else
            {
                result2 = null;
            }
            // Reached only when ajz did not throw, including the null branch; from here on the 144
            // bytes are not freed.
            success = true;
        }
        finally
        {
            if (!success)
            {
                // Frees the block with the same 144 bytes it was allocated with before the
                // exception keeps travelling up; the delete needs that size.
                delete(package, 144uL);
            }
        }

        return (osg.Object*)result2;
    }

    /// <summary>
    /// Returns storage for _Count 12-byte Vec3f elements, or null for a count of 0.
    /// </summary>
    internal static unsafe osg.Vec3f* akv(std.ar* t, ulong _Count)
    {
        // 1537228672809129301 is the largest count whose product with 12 fits in 64 bits
        // (1537228672809129301 × 12 = 18446744073709551612 ≤ 2^64 − 1). Larger counts are sent to
        // alr before the multiplication.
        if (_Count > 1537228672809129301L)
        {
            alr();
        }
        ulong num = _Count * 12;
        void* result2;
        // Requests of 4096 bytes or more go to alj, smaller nonzero ones to @new, and 0 bytes
        // gives null with no call. For example, 400 elements are 4800 bytes and go to alj, while
        // 10 elements are 120 bytes and go to @new.
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (osg.Vec3f*)result2;
    }

    /// <summary>
    /// Reads the first 8 bytes of t and passes them to alf only when nonzero. Unlike the release
    /// helpers, it leaves the slot as it was, so a second call passes the same value again.
    /// </summary>
    internal static unsafe void akx(std.bn* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            alf(num);
        }
    }

    internal static unsafe void aky(std.at* t)
    {
    }

    internal static unsafe void ald(std.NativeRecord* t, osg.Vec3f* _First, osg.Vec3f* _Last)
    {
    }

    /// <summary>
    /// Returns the number of wide characters needed to convert _count bytes at _str, plus 1 for a
    /// terminator. Too-long input throws, and a failed nonempty conversion throws too.
    /// </summary>
    internal static unsafe ulong amb(sbyte* _str, ulong _count)
    {
        // MultiByteToWideChar takes an int length, so anything above int.MaxValue (2147483647) is
        // rejected before the narrowing cast below could wrap it.
        if (_count > 2147483647L)
        {
            throw new ArgumentOutOfRangeException("Size of string exceeds INT_MAX.");
        }
        // A null destination with length 0 makes the call only measure, so nothing is written.
        ulong num = (ulong)MultiByteToWideChar(3u, 0u, _str, (int)_count, null, 0);
        // A result of 0 means failure only for nonempty input. An empty input also gives 0, but
        // skips the throw and returns 1.
        if (num == 0L && _count != 0)
        {
            throw new ArgumentException("Conversion from MultiByte to WideChar failed.  Please check the content of the string and/or locale settings.");
        }
        // Adds one slot for the terminating character. For example, a call that reports 5 wide
        // characters gives 6.
        return num + 1;
    }

    /// <summary>
    /// Treats the first 8 bytes of t as a native pointer and passes it to the one-argument bih; t
    /// itself is not cleared.
    /// </summary>
    internal static unsafe void amg(msclr.interop.details.PinnedObject* t)
    {
        bih((void*)(*(long*)t));
    }

    /// <summary>
    /// Same as amg but for an ObjectHandle.
    /// </summary>
    internal static unsafe void amh(msclr.interop.details.ObjectHandle* t)
    {
        bih((void*)(*(long*)t));
    }

    /// <summary>
    /// Forwards t to amo.
    /// </summary>
    internal static unsafe void ami(std.cz* t)
    {
        amo(t);
    }

    /// <summary>
    /// Assignment pattern: unless both pointers are the same, runs amp on t and then amq with
    /// _Right. When both are the same object, no call is made. Returns t in either case so calls
    /// can be chained.
    /// </summary>
    internal static unsafe std.cz* amj(std.cz* t, std.cz* _Right)
    {
        if (t != _Right)
        {
            // amp runs before amq, so t's old contents are handled before _Right's are brought in;
            // the self check above keeps amp from running on the source itself.
            amp(t);
            amq(t, _Right);
        }
        return t;
    }

    /// <summary>
    /// Releases a counted reference held in the first 8 bytes of t. A nonzero pointer goes to bil
    /// and its result is ignored, then the slot is set to 0. Because of that zeroing, a second call
    /// finds 0 and makes no call. The helpers from ava to bed that read `*(long*)t` and call bil
    /// follow the same steps.
    /// </summary>
    internal static unsafe void aml(osg.cy* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    /// <summary>
    /// Forwards t and _Val to amn.
    /// </summary>
    internal static unsafe void welvoro(std.dd* t, osg.Vec2f* _Val)
    {
        amn(t, _Val);
    }

    internal static unsafe std.df* anb(std.dh* t, ulong _Count)
    {
        if (_Count > 384307168202282325L)
        {
            alr();
        }
        ulong num = _Count * 48;
        void* result2;
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (std.df*)result2;
    }

    internal static unsafe void anc(std.dl* t)
    {
    }

    /// <summary>
    /// Returns storage for _Count 8-byte Vec2f elements. 2305843009213693951 is 2^61 − 1, and times
    /// 8 it is 2^64 − 8. At 512 elements the size reaches 4096 and alj is used.
    /// </summary>
    internal static unsafe osg.Vec2f* ane(std.di* t, ulong _Count)
    {
        if (_Count > 2305843009213693951L)
        {
            alr();
        }
        ulong num = _Count * 8;
        void* result2;
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (osg.Vec2f*)result2;
    }

    internal static unsafe void anh(std.dd* t, osg.Vec2f* _First, osg.Vec2f* _Last)
    {
    }

    /// <summary>
    /// Forwards t to anj.
    /// </summary>
    internal static unsafe void ank(std.dd* t)
    {
        anj(t);
    }

    /// <summary>
    /// Returns 9223372036854775807 (2^63 − 1, long.MaxValue) whatever t holds.
    /// </summary>
    internal static unsafe ulong anw(std.NativeCharPointer* t)
    {
        return 9223372036854775807uL;
    }

    internal static unsafe void anx(std.cm._Bxty* t)
    {
    }

    internal static unsafe void any(std.cn* t)
    {
    }

    /// <summary>
    /// Gets the geode's StateSet through bho and passes it to bhn with two fixed values.
    /// </summary>
    internal static unsafe void aog(DisableBackfaceCullVisitor* t, osg.Geode* geode)
    {
        bhn(bho((osg.Node*)geode), 2884u, 0u);
    }

    /// <summary>
    /// Removes a shader program from a geode's StateSet when one is present.
    /// </summary>
    internal static unsafe void aok(RemoveShaderVisitor* t, osg.Geode* geode)
    {
        osg.StateSet* node = bho((osg.Node*)geode);
        // Looks up the PROGRAM attribute at index 0 in the geode's StateSet.
        osg.StateAttribute* val = bmh(node, osg.StateAttribute.Type.PROGRAM, 0);
        // bme runs only for a found attribute, so a geode without a program is left untouched and
        // never causes a null argument to be passed.
        if ((long)val != 0)
        {
            bme(node, val);
        }
    }

    /// <summary>
    /// Strict less-than on the first float of each BBoxPATNodeStruct, suitable as a sort
    /// comparison. For example, 1.5 and 2.0 give true, and equal values give false in both orders,
    /// so equal keys count as equivalent.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool arb(Welvoro.Graphics.OSG.BBoxPATNodeStruct* bbox1, Welvoro.Graphics.OSG.BBoxPATNodeStruct* bbox2)
    {
        return *(float*)bbox1 < *(float*)bbox2;
    }

    /// <summary>
    /// Passes the same address to axu twice, viewed once as std.gl and once as std.gp.
    /// </summary>
    internal static unsafe void asd(std.ej* t)
    {
        axu((std.gl*)t, (std.gp*)t);
    }

    /// <summary>
    /// Resolves parent_id through auw and forwards every other argument unchanged to ash, with
    /// auw's result in the parent position. ash, asi, asj, ask, asl, asm, asn, aso and asp below
    /// all follow this pattern.
    /// </summary>
    internal static unsafe void ash(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, std.NativeCharPointer* name, float sizeX, float sizeY, float sizeZ, std.NativeCharPointer* parent_id, Welvoro.Graphics.OSG.ShapeExtensions* ext, Welvoro.Graphics.Base.AlignFaces* text_faces)
    {
        ash(t, id, name, sizeX, sizeY, sizeZ, auw(t, parent_id), ext, text_faces);
    }

    internal static unsafe void asi(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, std.NativeCharPointer* name, float sizeX, float sizeY, float sizeZ, float margin, std.NativeCharPointer* parent_id, Welvoro.Graphics.OSG.ShapeExtensions* ext, Welvoro.Graphics.Base.AlignFaces* text_faces)
    {
        asi(t, id, name, sizeX, sizeY, sizeZ, margin, auw(t, parent_id), ext, text_faces);
    }

    internal static unsafe void asj(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, std.NativeCharPointer* name, float length, float radius, std.NativeCharPointer* parent_id, Welvoro.Graphics.Base.AlignFaces* text_faces)
    {
        asj(t, id, name, length, radius, auw(t, parent_id), text_faces);
    }

    internal static unsafe void ask(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, std.NativeCharPointer* name, float length, float radius, std.NativeCharPointer* parent_id, Welvoro.Graphics.Base.AlignFaces* text_faces)
    {
        ask(t, id, name, length, radius, auw(t, parent_id), text_faces);
    }

    internal static unsafe void asl(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, std.NativeCharPointer* name, float length, float radius, std.NativeCharPointer* parent_id, Welvoro.Graphics.Base.AlignFaces* text_faces)
    {
        asl(t, id, name, length, radius, auw(t, parent_id), text_faces);
    }

    internal static unsafe void asm(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, std.NativeCharPointer* name, float radius, std.NativeCharPointer* parent_id, Welvoro.Graphics.Base.AlignFaces* text_faces)
    {
        asm(t, id, name, radius, auw(t, parent_id), text_faces);
    }

    /// <summary>
    /// Same forwarding, with linecolor, filled, disable_backface_cull and reverse_normals passed
    /// through as given.
    /// </summary>
    internal static unsafe void asn(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, std.NativeCharPointer* name, float sizeX, float sizeY, float sizeZ, float spacingX, float spacingY, float spacingZ, float offsetX, float offsetY, float offsetZ, osg.Vec4f* linecolor, [MarshalAs(UnmanagedType.U1)] bool filled, std.NativeCharPointer* parent_id, Welvoro.Graphics.Base.AlignFaces* text_faces, [MarshalAs(UnmanagedType.U1)] bool disable_backface_cull, [MarshalAs(UnmanagedType.U1)] bool reverse_normals)
    {
        asn(t, id, name, sizeX, sizeY, sizeZ, spacingX, spacingY, spacingZ, offsetX, offsetY, offsetZ, linecolor, filled, auw(t, parent_id), text_faces, disable_backface_cull, reverse_normals);
    }

    internal static unsafe void aso(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, std.NativeCharPointer* name, std.dd* vertices, float height, std.NativeCharPointer* parent_id, Welvoro.Graphics.Base.AlignFaces* text_faces)
    {
        aso(t, id, name, vertices, height, auw(t, parent_id), text_faces);
    }

    internal static unsafe void asp(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, std.NativeCharPointer* name, float length, float radius, float tip_radius, float tip_tail_ratio, std.NativeCharPointer* parent_id, Welvoro.Graphics.Base.AlignFaces* text_faces)
    {
        asp(t, id, name, length, radius, tip_radius, tip_tail_ratio, auw(t, parent_id), text_faces);
    }

    /// <summary>
    /// Resolves id with auh and calls the three-argument asq with false. The node goes on without a
    /// null check, unlike the ath group below.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool asq(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id)
    {
        osg.Node* node = auh(t, id);
        return asq(t, node, false);
    }

    /// <summary>
    /// Same call as the id overload, for a caller that already has the node.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool asq(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, osg.Node* node)
    {
        return asq(t, node, false);
    }

    /// <summary>
    /// Resolves id, then runs asq with true only when aui accepts the node; otherwise it returns
    /// false and asq never runs.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool asr(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id)
    {
        osg.Node* node = auh(t, id);
        byte result;
        if (!aui(t, node))
        {
            result = 0;
        }
        else
        {
            // The byte holds the bool and is turned back into one on return, so the result is
            // exactly asq's answer.
            result = (asq(t, node, true) ? ((byte)1) : ((byte)0));
        }

        return result != 0;
    }

    /// <summary>
    /// Like asq by id but passes true as the third argument, with no aui check, unlike asr.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool ass(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id)
    {
        osg.Node* node = auh(t, id);
        return asq(t, node, true);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool ass(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, osg.Node* node)
    {
        return asq(t, node, true);
    }

    /// <summary>
    /// Resolves id with auh and forwards the node with translation, scale, axis and angle to the
    /// node overload, returning its answer.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool asx(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, osg.Vec3f* translation, osg.Vec3f* scale, osg.Vec3f* axis, double* angle)
    {
        return asx(t, auh(t, id), translation, scale, axis, angle);
    }

    /// <summary>
    /// Returns false when id resolves to no node; otherwise applies rot through the node overload
    /// and returns true. That true means only that the node was found, because the overload returns
    /// nothing. atj, atl, atm, atn, ato, atp, atq and atr below follow the same rule.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool ath(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, osg.Vec3d* rot)
    {
        osg.Node* node = auh(t, id);
        if ((long)node == 0L)
        {
            return false;
        }
        ath(t, node, rot);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool atj(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, osg.Vec3d* scale)
    {
        osg.Node* node = auh(t, id);
        if ((long)node == 0L)
        {
            return false;
        }
        atj(t, node, scale);
        return true;
    }

    /// <summary>
    /// absolute is passed through unchanged; how it is used is up to the node overload.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool atl(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, osg.Vec3d* trans, [MarshalAs(UnmanagedType.U1)] bool absolute)
    {
        osg.Node* node = auh(t, id);
        if ((long)node == 0L)
        {
            return false;
        }
        atl(t, node, trans, absolute);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool atm(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, osg.Vec3d* rot, [MarshalAs(UnmanagedType.U1)] bool absolute)
    {
        osg.Node* node = auh(t, id);
        if ((long)node == 0L)
        {
            return false;
        }
        atm(t, node, rot, absolute);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool atn(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, osg.Vec3d* scale, [MarshalAs(UnmanagedType.U1)] bool absolute)
    {
        osg.Node* node = auh(t, id);
        if ((long)node == 0L)
        {
            return false;
        }
        atn(t, node, scale, absolute);
        return true;
    }

    /// <summary>
    /// Translation, rotation axis, angle, scale and absolute all go to the node overload in one
    /// call, so they are applied together rather than as separate steps.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool ato(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, osg.Vec3d* trans, osg.Vec3d* rot_axis, double* rot_angle, osg.Vec3d* scale, [MarshalAs(UnmanagedType.U1)] bool absolute)
    {
        osg.Node* node = auh(t, id);
        if ((long)node == 0L)
        {
            return false;
        }
        ato(t, node, trans, rot_axis, rot_angle, scale, absolute);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool atp(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, osg.Vec3d* trans, osg.Vec3d* rot_axis, double* rot_angle, osg.Vec3d* scale)
    {
        osg.Node* node = auh(t, id);
        if ((long)node == 0L)
        {
            return false;
        }
        atp(t, node, trans, rot_axis, rot_angle, scale);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool atq(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, osg.Vec3d* direction)
    {
        osg.Node* node = auh(t, id);
        if ((long)node == 0L)
        {
            return false;
        }
        atq(t, node, direction);
        return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool atr(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, std.NativeCharPointer* id, osg.Vec3d* normal, [MarshalAs(UnmanagedType.U1)] bool absolute)
    {
        osg.Node* node = auh(t, id);
        if ((long)node == 0L)
        {
            return false;
        }
        atr(t, node, normal, absolute);
        return true;
    }

    internal static unsafe void aue(Welvoro.Graphics.OSG.GraphicsEngineOSG* t)
    {
    }

    /// <summary>
    /// Node version of asr. The conditional operator runs asq only when aui returns true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool asr(Welvoro.Graphics.OSG.GraphicsEngineOSG* t, osg.Node* node)
    {
        return aui(t, node) ? asq(t, node, true) : false;
    }

    internal static unsafe void ava(osg.en* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avb(osg.eo* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avc(osg.ep* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avd(osg.eq* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    /// <summary>
    /// Forwards t to awp.
    /// </summary>
    internal static unsafe void ave(std.es* t)
    {
        awp(t);
    }

    internal static unsafe void avf(osg.et* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avg(osg.eu* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avh(osg.ev* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avi(osg.ew* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avj(osg.ex* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avk(osg.ey* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avl(osg.fa* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    /// <summary>
    /// Forwards t to awr.
    /// </summary>
    internal static unsafe void avn(std.fb* t)
    {
        awr(t);
    }

    internal static unsafe void avo(osg.fc* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    /// <summary>
    /// Forwards t to awu.
    /// </summary>
    internal static unsafe void avp(std.eh* t)
    {
        awu(t);
    }

    internal static unsafe void avr(osg.fd* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avs(osg.fe* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avt(osg.ff* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avv(osg.fi* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avw(osg.fj* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void avx(osg.fo* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void awa(osg.em* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void awb(osg.dt* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    /// <summary>
    /// Forwards t to the pointer overload of awx.
    /// </summary>
    internal static unsafe void awc(std.NativeCursor* t)
    {
        awx(t);
    }

    internal static unsafe void awe(osg.fv* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    /// <summary>
    /// Passes the stored value to awx only when nonzero, and does not clear the slot afterwards.
    /// </summary>
    internal static unsafe void awm(std.gd* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            awx(num);
        }
    }

    /// <summary>
    /// Stores _Pnode in the first 8 bytes of t and returns t. _Plist is not stored.
    /// </summary>
    internal static unsafe std.er* awn(std.er* t, std.fz* _Pnode, std.ga* _Plist)
    {
        *(long*)t = (long)_Pnode;
        return t;
    }

    /// <summary>
    /// Runs aya with the pointer stored in t, then frees that same block as 32 bytes. The order
    /// matters: aya must see the block before delete releases it. The slot is not cleared.
    /// </summary>
    internal static unsafe void awp(std.es* t)
    {
        aya((std.gk*)t, *(long*)t);
        delete((void*)(*(long*)t), 32uL);
    }

    /// <summary>
    /// Stores _Parg in the first 8 bytes of t and returns t. _Pvector is not stored.
    /// </summary>
    internal static unsafe std.ge* awq(std.ge* t, Welvoro.Graphics.OSG.BBoxPATNodeStruct** _Parg, std._Container_base0* _Pvector)
    {
        *(long*)t = (long)_Parg;
        return t;
    }

    internal static unsafe void aws(std.fb* t, Welvoro.Graphics.OSG.BBoxPATNodeStruct** _First, Welvoro.Graphics.OSG.BBoxPATNodeStruct** _Last)
    {
    }

    /// <summary>
    /// Like awp, but ayb runs on the stored block first and the block is then freed as 24 bytes.
    /// </summary>
    internal static unsafe void awu(std.eh* t)
    {
        ayb((std.gg*)t, *(long*)t);
        delete((void*)(*(long*)t), 24uL);
    }

    internal static unsafe std.fz* axb(std.gk* t, ulong _Count)
    {
        if (_Count > 576460752303423487L)
        {
            alr();
        }
        ulong num = _Count * 32;
        void* result2;
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (std.fz*)result2;
    }

    internal static unsafe std.gb* axd(std.gg* t, ulong _Count)
    {
        if (_Count > 768614336404564650L)
        {
            alr();
        }
        ulong num = _Count * 24;
        void* result2;
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (std.gb*)result2;
    }

    internal static unsafe osg.de* axf(std.gi* t, ulong _Count)
    {
        if (_Count > 2305843009213693951L)
        {
            alr();
        }
        ulong num = _Count * 8;
        void* result2;
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (osg.de*)result2;
    }

    /// <summary>
    /// Forwards t to ayy, viewed as std.gx.
    /// </summary>
    internal static unsafe void ayk(std.gu* t)
    {
        ayy((std.gx*)t);
    }

    /// <summary>
    /// Forwards t to ayz, viewed as std.gy.
    /// </summary>
    internal static unsafe void aym(std.gv* t)
    {
        ayz((std.gy*)t);
    }

    /// <summary>
    /// Storage for _Count pointers of 8 bytes each, with the same limit and 4096-byte threshold as
    /// ane.
    /// </summary>
    internal static unsafe Welvoro.Graphics.OSG.BBoxPATNodeStruct** ayq(std.gf* t, ulong _Count)
    {
        if (_Count > 2305843009213693951L)
        {
            alr();
        }
        ulong num = _Count * 8;
        void* result2;
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (Welvoro.Graphics.OSG.BBoxPATNodeStruct**)result2;
    }

    /// <summary>
    /// Another 8-byte element allocator with the same bounds as ane.
    /// </summary>
    internal static unsafe osg.gw* azw(std.fu* t, ulong _Count)
    {
        if (_Count > 2305843009213693951L)
        {
            alr();
        }
        ulong num = _Count * 8;
        void* result2;
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (osg.gw*)result2;
    }

    internal static unsafe float* azy(std.gq* t, ulong _Count)
    {
        if (_Count > 4611686018427387903L)
        {
            alr();
        }
        ulong num = _Count * 4;
        void* result2;
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (float*)result2;
    }

    /// <summary>
    /// Passes the stored value to bce only when nonzero, and leaves the slot unchanged.
    /// </summary>
    internal static unsafe void azz(std.hk* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bce(num);
        }
    }

    internal static unsafe void baj(osg.fm* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe std.gh* bao(std.gp* t, ulong _Count)
    {
        if (_Count > 288230376151711743L)
        {
            alr();
        }
        ulong num = _Count * 64;
        void* result2;
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (std.gh*)result2;
    }

    /// <summary>
    /// Forwards t to baq, viewed as std.hp.
    /// </summary>
    internal static unsafe void bar(std.hq* t)
    {
        baq((std.hp*)t);
    }

    /// <summary>
    /// Stores _Pnode in the first 8 bytes of t and returns t; _Plist is not stored.
    /// </summary>
    internal static unsafe std.ef* bax(std.ef* t, std.gh* _Pnode, std.gl* _Plist)
    {
        *(long*)t = (long)_Pnode;
        return t;
    }

    internal static unsafe osg.Object* bbc(osg.fw* t)
    {
        osg.fw* package = (osg.fw*)@new(144uL);
        bool success = false;
        osg.fw* result2;
        try
        {
            if (package != null)
            {
                result2 = bbz(package);
            }
            else
            {
                result2 = null;
            }
            success = true;
        }
        finally
        {
            if (!success)
            {
                delete(package, 144uL);
            }
        }

        return (osg.Object*)result2;
    }

    /// <summary>
    /// 16-byte Vec4f elements. 1152921504606846975 is 2^60 − 1. 256 elements make exactly 4096
    /// bytes and go to alj.
    /// </summary>
    internal static unsafe osg.Vec4f* bbk(std.gr* t, ulong _Count)
    {
        if (_Count > 1152921504606846975L)
        {
            alr();
        }
        ulong num = _Count * 16;
        void* result2;
        if (num >= 4096)
        {
            result2 = alj(num);
        }
        else if (num != 0)
        {
            result2 = @new(num);
        }
        else
        {
            result2 = null;
        }

        return (osg.Vec4f*)result2;
    }

    /// <summary>
    /// Passes the stored value to bbu only when nonzero, without clearing it.
    /// </summary>
    internal static unsafe void bbm(std.hu* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bbu(num);
        }
    }

    internal static unsafe void bbn(std.hc* t)
    {
    }

    internal static unsafe void bbs(std.NativeBuffer* t, osg.Vec4f* _First, osg.Vec4f* _Last)
    {
    }

    internal static unsafe void bca(std.fx* t, float* _First, float* _Last)
    {
    }

    /// <summary>
    /// Forwards t to bcc.
    /// </summary>
    internal static unsafe void bcd(std.fx* t)
    {
        bcc(t);
    }

    /// <summary>
    /// Forwards t to the pointer overload of bce.
    /// </summary>
    internal static unsafe void bcf(std.NativeToken* t)
    {
        bce(t);
    }

    internal static unsafe void bcg(osg.fy* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void bck(osg.NativePointerHandle* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void bcl(osg.fs* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void bcm(osg.fl* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void bcn(osg.fk* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe osg.Object* bcq(osg.TessellationHints* t)
    {
        osg.TessellationHints* package = (osg.TessellationHints*)@new(96uL);
        bool success = false;
        osg.TessellationHints* result2;
        try
        {
            if (package != null)
            {
                result2 = bcr(package);
            }
            else
            {
                result2 = null;
            }
            success = true;
        }
        finally
        {
            if (!success)
            {
                delete(package, 96uL);
            }
        }

        return (osg.Object*)result2;
    }

    /// <summary>
    /// Copy form of bcq: the three-argument bcr gets the new block, the source t and copyop. On a
    /// throw, the 96 bytes are freed as in bcq.
    /// </summary>
    internal static unsafe osg.Object* bcs(osg.TessellationHints* t, osg.CopyOp* copyop)
    {
        osg.TessellationHints* package = (osg.TessellationHints*)@new(96uL);
        bool success = false;
        osg.TessellationHints* result2;
        try
        {
            if (package != null)
            {
                result2 = bcr(package, t, copyop);
            }
            else
            {
                result2 = null;
            }
            success = true;
        }
        finally
        {
            if (!success)
            {
                delete(package, 96uL);
            }
        }

        return (osg.Object*)result2;
    }

    /// <summary>
    /// Forwards t to bcx.
    /// </summary>
    internal static unsafe void bcy(std.fn* t)
    {
        bcx(t);
    }

    /// <summary>
    /// Forwards t to bcz.
    /// </summary>
    internal static unsafe void bda(std.hn* t)
    {
        bcz(t);
    }

    /// <summary>
    /// Forwards t to bdc.
    /// </summary>
    internal static unsafe void bdd(std.NativeHandle* t)
    {
        bdc(t);
    }

    internal static unsafe void bdh(osg.ea* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void bdi(osg.ds* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void bec(osg.hy* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    internal static unsafe void bed(osg.hz* t)
    {
        ulong num = (ulong)(*(long*)t);
        if (num != 0)
        {
            bil((osg.Referenced*)num);
        }
        *(long*)t = 0L;
    }

    /// <summary>
    /// Passes the visitor to bnw as its ConstShapeVisitor view, without changing the address.
    /// </summary>
    internal static unsafe void beh(DrawShapeVisitorEx* t)
    {
        bnw((osg.ConstShapeVisitor*)t);
    }

    /// <summary>
    /// Placement form of delete; it reads and frees nothing.
    /// </summary>
    internal static unsafe void delete(void* A_0, void* A_1, c.__clr_placement_new_t A_2)
    {
    }
    #region C++/CLI
    /// <summary>
    /// Throws with both exceptions attached: the one that stopped the module from loading and the
    /// one raised while cleaning up after it.
    /// </summary>
    internal static void bes(Exception innerException, Exception nestedException)
    {
        throw new b.ModuleLoadExceptionHandlerException("A nested exception occurred after the primary exception that caused the C++ module to fail to load.\n", innerException, nestedException);
    }

    /// <summary>
    /// Wraps errorMessage in a b.ModuleLoadException and throws it; bfz passes the message held by
    /// its GCHandle.
    /// </summary>
    internal static void bet(string errorMessage)
    {
        throw new b.ModuleLoadException(errorMessage);
    }

    internal static void bet(string errorMessage, Exception innerException)
    {
        throw new b.ModuleLoadException(errorMessage, innerException);
    }

    /// <summary>
    /// bfq registers bfv through this, so bfv runs when the module unloads.
    /// </summary>
    internal static void beu(EventHandler handler)
    {
        b.ModuleUninitializer._ModuleUninitializer.AddHandler(handler);
    }

    /// <summary>
    /// Returns false while the native loader reason is 0 or 1 and true for any other value.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool __scrt_is_safe_for_managed_code()
    {
        switch (__scrt_native_dllmain_reason)
        {
            default:
                return true;
            case 0u:
            case 1u:
                return false;
        }
    }

    /// <summary>
    /// Returns 0 whatever cookie is; the KeepAlive call changes no field.
    /// </summary>
    [SecuritySafeCritical]
    internal unsafe static int bey(void* cookie)
    {
        GC.KeepAlive(int.MaxValue);
        return 0;
    }

    /// <summary>
    /// True when bez holds and air is false, or when bfa holds, aix is false and the native
    /// start-up state is still uninitialized. &amp;&amp; stops early, so bfa is not called if the
    /// first clause already decides the result.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    [SecuritySafeCritical]
    internal static bool bfb()
    {
        return (bez() && !air) || (bfa() && !aix && __scrt_current_native_startup_state == __scrt_native_startup_state.uninitialized);
    }

    /// <summary>
    /// Reports the aip flag.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool bfc()
    {
        return aip;
    }

    /// <summary>
    /// bfe, bff, bfg and bfh through bfk each reset one static to its starting value; bff re-arms
    /// the once latch that bfv reads.
    /// </summary>
    internal static void bfe()
    {
        ait = 0;
    }

    internal static void bff()
    {
        aik = 0;
    }

    internal static void bfg()
    {
        aiv = false;
    }

    internal static void bfh()
    {
        aiw = b.Progress.Undone;
    }

    internal static void bfi()
    {
        aim = b.Progress.Undone;
    }

    internal static void bfj()
    {
        aiy = b.Progress.Undone;
    }

    internal static void bfk()
    {
        aio = b.Progress.Undone;
    }

    /// <summary>
    /// Stores a message for this stage in the handle held by t before calling bfd. If bfd throws
    /// and the exception reaches bfz's catch, bga reads this text rather than an earlier stage's.
    /// </summary>
    [SecuritySafeCritical]
    internal unsafe static void bfm(b.LanguageSupport* t)
    {
        bgb((ClipPlaneList*)t, "The C++ module failed to load while attempting to initialize the default appdomain.\n");
        Module1.bfd();
    }

    /// <summary>
    /// Stores its stage message first, then registers bfv as an unload handler through beu.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static void bfq(b.LanguageSupport* t)
    {
        bgb((ClipPlaneList*)t, "The C++ module failed to load during registration for the unload events.\n");
        beu(bfv);
    }

    /// <summary>
    /// Runs the app exit callback; bfv and bfw call it after lowering ais.
    /// </summary>
    [SecurityCritical]
    internal static void bfs()
    {
        _app_exit_callback();
    }

    /// <summary>
    /// Shutdown step. It runs the exit callback, clears air, and clears aix last. It ignores cookie
    /// and returns 0.
    /// </summary>
    [SecurityCritical]
    internal unsafe static int bft(void* cookie)
    {
        _exit_callback();
        air = false;
        // _cexit runs only while aiu is set. The start-up state goes back to uninitialized only
        // after _cexit returns, and aiu is cleared, so a second call skips this block.
        if (aiu)
        {
            _cexit();
            __scrt_current_native_startup_state = __scrt_native_startup_state.uninitialized;
            aiu = false;
        }
        aix = false;
        return 0;
    }

    /// <summary>
    /// Unload handler, registered by bfq. It does its work at most once until bff resets aik, and
    /// only when ait is nonzero.
    /// </summary>
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [PrePrepareMethod]
    [SecurityCritical]
    internal static void bfv(object A_0, EventArgs A_1)
    {
        // If ait is 0, the && stops before Interlocked.Exchange, so the latch stays at 0 and a
        // later call can still run.
        if (ait != 0 && Interlocked.Exchange(ref aik, 1) == 0)
        {
            // Interlocked.Decrement returns the new value, so only the caller that brings ais to 0
            // sees true. For example, ais at 2 becomes 1 and bfu is skipped.
            bool flushLogsOnExit = Interlocked.Decrement(ref ais) == 0;
            // bfs runs on every pass through this branch; bfu runs only for the last count.
            bfs();
            if (flushLogsOnExit)
            {
                bfu();
            }
        }
    }

    /// <summary>
    /// Undoes bfz's increment of ais after a failed load, and runs the same exit steps as bfv. Any
    /// exception from those steps is rethrown through bes with the original load failure as the
    /// inner exception.
    /// </summary>
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [DebuggerStepThrough]
    [SecurityCritical]
    internal unsafe static void bfw(b.LanguageSupport* t, Exception innerException)
    {
        try
        {
            bool flushLogsOnExit = Interlocked.Decrement(ref ais) == 0;
            bfs();
            if (flushLogsOnExit)
            {
                bfu();
            }
        }
        catch (Exception ex)
        {
            // Exception-type failures go to bes with the cleanup exception as the nested one.
            bes(innerException, ex);
        }
        catch
        {
            // The catch-all also covers thrown values that do not derive from Exception; bes then
            // gets null as the nested exception.
            bes(innerException, null);
        }
    }

    /// <summary>
    /// Allocates the message handle in t through bgd and returns t.
    /// </summary>
    [SecurityCritical]
    internal unsafe static b.LanguageSupport* bfx(b.LanguageSupport* t)
    {
        bgd((ClipPlaneList*)t);
        return t;
    }

    /// <summary>
    /// Frees the message handle in t through bgc.
    /// </summary>
    [SecurityCritical]
    internal unsafe static void bfy(b.LanguageSupport* t)
    {
        bgc((ClipPlaneList*)t);
    }

    /// <summary>
    /// Module load sequence. It stores a load-failure message and increments ais in a region a
    /// thread abort cannot cut into, then runs bfr. On failure, it undoes the increment when it was
    /// made and rethrows as b.ModuleLoadException with the message current at that moment.
    /// </summary>
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [DebuggerStepThrough]
    [SecurityCritical]
    internal unsafe static void bfz(b.LanguageSupport* t)
    {
        // Records whether ais was incremented, so the catch undoes the increment only when it
        // actually happened.
        bool flag = false;
        // Prepares the constrained region before the try, so what its finally blocks need is ready
        // ahead of time.
        RuntimeHelpers.PrepareConstrainedRegions();
        try
        {
            bgb((ClipPlaneList*)t, "The C++ module failed to load.\n");
            // Empty try with the real work in finally: in the .NET Framework, a thread abort is
            // held back until a finally block ends, so the increment and flag = true happen
            // together or not at all.
            RuntimeHelpers.PrepareConstrainedRegions();
            try
            {
            }
            finally
            {
                Interlocked.Increment(ref ais);
                flag = true;
            }

            // Runs the rest of the load with the count already held. Later stages such as bfm and
            // bfq replace the handle's message with their own.
            bfr(t);
        }
        catch (Exception ex5)
        {
            // Calls bfw only after a successful increment, so ais is not lowered below its value
            // before bfz.
            if (flag)
            {
                bfw(t, ex5);
            }

            // bga reads the handle's message at this point, so the exception carries the text of
            // the last stage that stored one.
            bet(bga((ClipPlaneList*)t), ex5);
        }
        catch
        {
            // Catch-all for thrown values not derived from Exception; it follows the same path
            // with a null inner exception.
            if (flag)
            {
                bfw(t, null);
            }

            bet(bga((ClipPlaneList*)t), null);
        }
    }

    /// <summary>
    /// Reads the GCHandle stored in the first 8 bytes of t and returns its target as a string.
    /// Right after bgd it is null, and after bgb it is the last string stored. A target that is not
    /// a string would make the cast throw InvalidCastException.
    /// </summary>
    [SecuritySafeCritical]
    internal unsafe static string bga(ClipPlaneList* t)
    {
        IntPtr value = new IntPtr(*(long*)t);
        return (string)((GCHandle)value).Target;
    }

    /// <summary>
    /// Replaces the handle's target with t and returns v so calls can be chained. The handle stays
    /// the same; only the object it refers to changes.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static ClipPlaneList* bgb(ClipPlaneList* v, string t)
    {
        IntPtr value = new IntPtr(*(long*)v);
        GCHandle handle = (GCHandle)value;
        handle.Target = t;
        return v;
    }

    /// <summary>
    /// Frees the GCHandle and writes 0 into the slot, so the stored value no longer names a live
    /// handle.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static void bgc(ClipPlaneList* t)
    {
        IntPtr value = new IntPtr(*(long*)t);
        ((GCHandle)value).Free();
        *(long*)t = 0L;
    }

    /// <summary>
    /// Allocates a normal GCHandle with a null target and stores its integer value in the first 8
    /// bytes of t. bga then returns null until bgb stores a message.
    /// </summary>
    [SecuritySafeCritical]
    [DebuggerStepThrough]
    internal unsafe static ClipPlaneList* bgd(ClipPlaneList* t)
    {
        IntPtr value = (IntPtr)GCHandle.Alloc(null);
        *(long*)t = (long)value.ToPointer();
        return t;
    }

    /// <summary>
    /// Returns the handle held in ajl, boxed, or null when ajl is null. The ValueType return type
    /// lets null stand for no handle.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static ValueType bgf()
    {
        if ((nint)ajl != 0L)
        {
            IntPtr value = new IntPtr(ajl);
            return GCHandle.FromIntPtr(value);
        }
        return null;
    }

    /// <summary>
    /// Clears ajl first, then passes value to bgh.
    /// </summary>
    [DebuggerStepThrough]
    [SecurityCritical]
    internal static unsafe void bgg(object value)
    {
        ajl = null;
        bgh(value);
    }

    /// <summary>
    /// True when bgi returns an object. bgl, bgp, bgq and bgr use it to decide whether the lock
    /// object exists.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool bgk()
    {
        return bgi() != null;
    }

    /// <summary>
    /// Adds one user of the lock object, creating it first when none exists. The first call creates
    /// an object and sets ajm to 1, and a second call raises it to 2.
    /// </summary>
    [DebuggerStepThrough]
    [SecurityCritical]
    internal static void bgl()
    {
        if (!bgk())
        {
            bgg(new object());
            // A newly created object starts its count at 0 so the increment below gives 1,
            // whatever value ajm held before.
            ajm = 0;
        }
        ajm++;
    }

    /// <summary>
    /// Removes one user. When the count reaches 0, bgj runs. For example, ajm at 1 becomes 0 and
    /// triggers bgj, while at 3 it becomes 2 and nothing else happens.
    /// </summary>
    [DebuggerStepThrough]
    [SecurityCritical]
    internal static void bgm()
    {
        ajm--;
        if (ajm == 0)
        {
            bgj();
        }
    }

    /// <summary>
    /// Takes the monitor on the lock object. Monitor.Enter throws ArgumentNullException when bgi
    /// returns null, which is why bgp checks bgk first.
    /// </summary>
    [DebuggerStepThrough]
    [SecurityCritical]
    internal static void bgn()
    {
        System.Threading.Monitor.Enter(bgi());
    }

    /// <summary>
    /// Releases the monitor taken by bgn on the same object. Monitor.Exit throws
    /// SynchronizationLockException when the calling thread does not hold the lock.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal static void bgo()
    {
        System.Threading.Monitor.Exit(bgi());
    }

    /// <summary>
    /// Locks only when the lock object exists, and returns whether it did. A true result must be
    /// matched by a later bgq on the same thread.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    [SecurityCritical]
    [DebuggerStepThrough]
    internal static bool bgp()
    {
        bool flag = false;
        if (bgk())
        {
            bgn();
            flag = true;
        }
        return flag;
    }

    /// <summary>
    /// Unlocks only when the lock object exists, and returns whether it did.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    [SecurityCritical]
    [DebuggerStepThrough]
    internal static bool bgq()
    {
        bool flag = false;
        if (bgk())
        {
            bgo();
            flag = true;
        }
        return flag;
    }

    /// <summary>
    /// Adds a user through bgl, then reports whether the lock object now exists; both _initatexit
    /// functions build their lists only on true.
    /// </summary>
    [DebuggerStepThrough]
    [SecurityCritical]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool bgr()
    {
        bgl();
        return bgk();
    }

    /// <summary>
    /// Removes a user through bgm.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal static void bgs()
    {
        bgm();
    }

    /// <summary>
    /// Sets up the module exit list: 256 bytes from Marshal.AllocHGlobal, stored encoded in ajj,
    /// with ajn equal to ajj for an empty list and a capacity of 32 eight-byte slots. Returns 1 on
    /// success and 0 when bgr reports no lock object.
    /// </summary>
    [DebuggerStepThrough]
    [SecurityCritical]
    internal unsafe static int _initatexit_m()
    {
        bool flag = true;
        int result = 0;
        if (bgr() == flag)
        {
            IntPtr value = Marshal.AllocHGlobal(256);
            // Only the encoded pointer is stored; readers must call DecodePointer before using it
            // as an address.
            ajj = (delegate*<void>*)EncodePointer(value.ToPointer());
            ajn = ajj;
            ajk = 32uL;
            result = 1;
        }
        return result;
    }

    /// <summary>
    /// Same set-up as _initatexit_m for the app-domain list fields, except that it returns 1 even
    /// when bgr is false and nothing is allocated.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static int _initatexit_app_domain()
    {
        bool flag = true;
        if (bgr() == flag)
        {
            IntPtr value = Marshal.AllocHGlobal(256);
            __onexitbegin_app_domain = (delegate*<void>*)EncodePointer(value.ToPointer());
            __onexitend_app_domain = __onexitbegin_app_domain;
            __exit_list_size_app_domain = 32uL;
        }
        return 1;
    }

    /// <summary>
    /// Returns the ModuleHandle of the module that defines b.ThisModule, so tokens resolved through
    /// it are looked up in that module's metadata.
    /// </summary>
    [DebuggerStepThrough]
    internal static ModuleHandle bgt()
    {
        return typeof(b.ThisModule).Module.ModuleHandle;
    }

    /// <summary>
    /// Treats the function-pointer value as a metadata token. It narrows it to int, resolves the
    /// method in this module with ResolveMethodHandle, and returns the entry address from
    /// GetFunctionPointer. The narrowing keeps only the low 32 bits, which is the full width of a
    /// metadata token.
    /// </summary>
    [DebuggerStepThrough]
    [SecurityCritical]
    internal unsafe static delegate*<void*> bgu(delegate*<void*> methodToken)
    {
        return (delegate*<void*>)bgt().ResolveMethodHandle((int)(nint)methodToken).GetFunctionPointer().ToPointer();
    }
    #endregion
}
