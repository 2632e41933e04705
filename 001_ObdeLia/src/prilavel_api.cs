using System;

namespace ObdeLia
{
    public partial class prilavel_api
    {
        // Declare external function.
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern void GemSetLogHandle(IntPtr handles, int wm);

        /// <summary>
        /// Counterpart of GemSetLogHandle: the handle comes back as the return value, and the int
        /// is written through wm, which is passed by reference so the native side receives its
        /// address. The IntPtr is only a raw value, and nothing in this class ties its lifetime to
        /// managed objects.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern IntPtr GemGetLogHandle(ref int wm);

        /// <summary>
        /// The flag goes by value as a 32-bit int. Because this class has no fields, the setting is
        /// kept only by the native library, and managed code cannot read it back through any
        /// declaration here.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern void GemSetDebug(int flag);

        /// <summary>
        /// Both path strings are copied into temporary null-terminated ANSI buffers because of
        /// CharSet.Ansi. Characters that the system code page cannot represent are best-fit mapped
        /// or replaced during that copy. log_size travels by value as a 32-bit int.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern void GemSetCommonLogFile(string log_dir, string logfile, int log_size);

        /*--------------------------------------------------
        응용 프로그램 초기화
        ---------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetupLibrary(int max_tab, String comm_file);
        /// <summary>
        /// Same export as the IntPtr overload below. Here err_str is a managed byte array that is
        /// pinned for the call, so any text the native side writes into it is visible afterwards.
        /// No length goes with it, so the array must already be large enough for anything written.
        /// sysconf is copied in as ANSI, and restore_bkup is a plain int flag.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetupEquipment(int eqid, String sysconf, int restore_bkup, byte[] err_str);
        /// <summary>
        /// Use this form when the caller manages the error buffer itself, for example with
        /// Marshal.AllocHGlobal. The pointer must stay valid for the whole call, and the caller
        /// frees it afterwards. If text comes back in it, Marshal.PtrToStringAnsi reads it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetupEquipment(int eqid, String sysconf, int restore_bkup, IntPtr err_str);
        /// <summary>
        /// Library-wide teardown that takes no eqid, unlike GemTerminateEquipment below, which
        /// works per equipment id. Callback delegates handed to earlier calls should stay
        /// referenced until teardown is done, because until then the native side still holds their
        /// function pointers.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemTerminateLibrary();
        /// <summary>
        /// Declared void, so this call gives the caller no result to check. GemCheckTerminate below
        /// takes the same eqid and does return an int.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern void GemTerminateEquipment(int eqid);
        /// <summary>
        /// Returns an int for the given eqid. This gives the caller something to query after
        /// GemTerminateEquipment, which reports nothing itself.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckTerminate(int eqid);

        /*--------------------------------------------------
        Confugration Parameter
        ---------------------------------------------------*/
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetS1F13_SEND(int eqid, int x);
        /// <summary>
        /// Getter paired with GemSetS1F13_SEND above. Both key on eqid, and the stored value comes
        /// back directly as the int result rather than through a ref parameter. S1F13 is the
        /// SECS-II Establish Communications Request.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetS1F13_SEND(int eqid);
        /// <summary>
        /// Returns an int per eqid. This class declares no matching setter.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetHSMS_DEVICE(int eqid);
        /// <summary>
        /// Unlike most declarations here, this one takes no eqid. Both x and format are passed by
        /// value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetDataFormat(int x, int format);
        /// <summary>
        /// Reads back the value stored under the same x key that GemSetDataFormat uses, returning
        /// it as the int result.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDataFormat(int x);

        /*----------------------------------------------------
        HSMS Transaction
        ------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendPrimary(int eqid, ref DshMessage smsg, ref IntPtr rmsg, CallbackSendPrimary callback, uint upara);
        /// <summary>
        /// Same native export as the other GemSendPrimary overloads. The overloads differ in how
        /// the reply arrives. This one passes rmsg as the address of a caller-owned DshMessage, so
        /// the native side writes the reply into that struct. upara goes as a 32-bit value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendPrimary(int eqid, ref DshMessage smsg, ref DshMessage rmsg, CallbackSendPrimary callback, uint upara);
        /// <summary>
        /// Pointer-flavoured overload. The reply comes back as a native pointer written into rmsg,
        /// and the caller reads it with Marshal.PtrToStructure using the DshMessage layout. upara
        /// is pointer-sized here, so it can carry an address or handle value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendPrimary(int eqid, ref DshMessage smsg, ref IntPtr rmsg, CallbackSendPrimaryPtr callback, IntPtr upara);
        /// <summary>
        /// Matches the overload above except that the callback has the CallbackSendPrimaryPtrA
        /// delegate type. The runtime builds a native thunk for each delegate instance it marshals.
        /// That delegate must stay referenced, for example in a field, until the native side can no
        /// longer call it. Otherwise the garbage collector may reclaim it while native code still
        /// holds the pointer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendPrimary(int eqid, ref DshMessage smsg, ref IntPtr rmsg, CallbackSendPrimaryPtrA callback, IntPtr upara);
        /// <summary>
        /// Here the reply is filled straight into a managed PrilavelMessage passed by ref, instead
        /// of being returned as an IntPtr.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendPrimary(int eqid, ref DshMessage smsg, ref DshMessage rmsg, CallbackSendPrimaryPtrA callback, IntPtr upara);

        /// <summary>
        /// rmsg is passed by address, and buff is a pinned byte array whose contents the native
        /// side reads during the call. trid is a 32-bit unsigned value and para a 32-bit int, both
        /// passed by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendResponse(int eqid, ref DshMessage rmsg, byte[] buff, uint trid, CallbackSendResponseA callback, int para);
        /// <summary>
        /// Same export with raw pointers. buff and para are caller-owned IntPtr values, and the
        /// callback uses the PtrA delegate type. buff must stay allocated at least until the call
        /// returns.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendResponse(int eqid, ref DshMessage rmsg, IntPtr buff, uint trid, CallbackSendResponsePtrA callback, IntPtr para);


        /*--------------------------------------------------
        GEM API
        ---------------------------------------------------*/

        /*--------------------------------------------------
        GEM API - System Data
        ---------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcCount(int eqid);
        /// <summary>
        /// Writes the value for ecid from a pinned byte array. arraysize goes by value, so it tells
        /// the native side the size and nothing comes back through it. The three overloads of this
        /// export differ only in how the value buffer is supplied.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetEcVal(int eqid, uint ecid, byte[] val, int arraysize);
        /// <summary>
        /// Passes the address of one int as the value buffer. For a contiguous int array, pass ref
        /// arr[0] instead, since the elements follow it in memory. arraysize must not describe more
        /// memory than that location provides, because only it backs the pointer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetEcVal(int eqid, uint ecid, ref int val, int arraysize);
        /// <summary>
        /// The value comes from caller-owned unmanaged memory. The memory must hold at least what
        /// arraysize describes and stay allocated until the call returns.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetEcVal(int eqid, uint ecid, IntPtr val, int arraysize);
        /// <summary>
        /// Reads into a pinned byte array. arraysize is passed by reference, so the native side
        /// gets its address and can both read the size the caller supplies and overwrite it. Check
        /// it after the call rather than assuming it kept its input value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcVal(int eqid, uint ecid, byte[] val, ref int arraysize);
        /// <summary>
        /// Same read into caller-owned unmanaged memory. Marshal.Copy moves the bytes into a
        /// managed array afterwards.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcVal(int eqid, uint ecid, IntPtr val, ref int arraysize);
        /// <summary>
        /// Sized name read. ref arraysize lets the caller state the capacity of val, and the native
        /// side can update it. The three-argument overload below binds to a different export and
        /// sends no size.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcName(int eqid, uint ecid, byte[] val, ref int arraysize);
        /// <summary>
        /// EntryPoint maps this overload to the GemGetEcNameA export. Because no length is sent,
        /// the pinned val array must already be big enough for the whole name plus any terminator
        /// the native side writes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemGetEcNameA")]
        public static extern int GemGetEcName(int eqid, uint ecid, byte[] val);
        /// <summary>
        /// Same shape as the sized GemGetEcName: capacity in, and possibly a length out, through
        /// ref arraysize.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcUnits(int eqid, uint ecid, byte[] val, ref int arraysize);
        /// <summary>
        /// Bound to GemGetEcUnitsA. As with GemGetEcNameA, no capacity is passed, so size val for
        /// the longest unit text up front.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemGetEcUnitsA")]
        public static extern int GemGetEcUnits(int eqid, uint ecid, byte[] val);
        /// <summary>
        /// The format code is written into fmt through its address. Only that int changes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcFormat(int eqid, uint ecid, ref int fmt);
        /// <summary>
        /// Writes the array size for ecid into val by reference.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcArraySize(int eqid, uint ecid, ref int val);
        /// <summary>
        /// Writes two ints, min and max, through their addresses in a single call, so both come
        /// from the same native state.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcSizeMinMax(int eqid, uint ecid, ref int min, ref int max);
        /// <summary>
        /// The min, max and nominal readers share the shape of GemGetEcVal: a pinned byte array
        /// plus a size passed by reference that the native side may rewrite.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcMin(int eqid, uint ecid, byte[] val, ref int arraysize);
        /// <summary>
        /// Upper bound counterpart of GemGetEcMin, with the same buffer rules.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcMax(int eqid, uint ecid, byte[] val, ref int arraysize);
        /// <summary>
        /// Nominal value read with the same pinned-buffer and ref-size pattern.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcNominal(int eqid, uint ecid, byte[] val, ref int arraysize);
        /// <summary>
        /// Takes a candidate value in the same buffer shape as GemSetEcVal. A caller can therefore
        /// test exactly the bytes it would later set. The outcome is the int return value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckEcVal(int eqid, uint ecid, byte[] val, int arraysize);
        /// <summary>
        /// Same check with the candidate held in caller-owned unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckEcVal(int eqid, uint ecid, IntPtr val, int arraysize);
        /// <summary>
        /// The native side writes a pointer into list. Only that pointer value crosses back, and
        /// the data it points to has to be read with the matching native layout, for example
        /// through Marshal.PtrToStructure or Marshal.Copy.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcList(int eqid, ref IntPtr list);
        /// <summary>
        /// Stores ecid in a slot selected by index. GemGetReservedEcid below reads the same slot
        /// back.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetReservedEcid(int eqid, int index, uint ecid);
        /// <summary>
        /// Reads a reserved slot. The id is written into ecid through its address.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetReservedEcid(int eqid, int index, ref uint ecid);
        /// <summary>
        /// The native side fills the caller's TV_INFO through its address. If that struct holds
        /// strings or inline arrays, the marshaller copies it field by field, so its managed
        /// declaration must match the native layout exactly.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcInfo(int eqid, uint ecid, ref TV_INFO info);
        /// <summary>
        /// Takes a TEC_INFO by reference and no separate ecid, so the target entry is whatever the
        /// struct itself identifies.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetEcInfo(int eqid, ref TEC_INFO info);
        /// <summary>
        /// Writes the stored timestamp for ecid into the caller's SYSTEMTIME through its address.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcTimeStamp(int eqid, uint ecid, ref SYSTEMTIME t);

        /// <summary>
        /// list_buff goes as a pointer to its first element. The declaration states SizeConst 16,
        /// while max_buff carries the capacity the caller passes. Keep max_buff no larger than
        /// list_buff.Length, since only that pinned array backs the pointer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEcListVid(int eqid, uint ecid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 16)] uint[] list_buff, int max_buff);
        /// <summary>
        /// Passes the new size by value. The id argument is a uint like the other EC calls.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemResizeEcArray(int eqid, uint svid, int new_asize);
        /// <summary>
        /// Resizes the id list attached to ecid. new_asize goes by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemResizeEcVidList(int eqid, uint ecid, int new_asize);
        /// <summary>
        /// Replaces the whole list from a managed array. size travels separately and should equal
        /// the number of entries actually filled, with the same SizeConst and capacity caveat as
        /// GemGetEcListVid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetEcVidListAll(int eqid, uint ecid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 16)] uint[] ecid_list, int size);
        /// <summary>
        /// Same whole-list write from caller-owned unmanaged memory holding consecutive uint
        /// values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetEcVidListAll(int eqid, uint ecid, IntPtr ecid_list, int size);
        /// <summary>
        /// Writes a single id at position pos instead of replacing the whole list as
        /// GemSetEcVidListAll does.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetEcVidList(int eqid, uint ecid, uint vid_x, int pos);

        /*--------------------------------------------------
        GEM API - DATA ID
        ---------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvCount(int eqid);
        /// <summary>
        /// DV counterpart of GemSetEcVal. The value comes from a pinned byte array, and arraysize
        /// is passed by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetDvVal(int eqid, uint vid, byte[] val, int arraysize);
        /// <summary>
        /// Same DV write from caller-owned unmanaged memory, which must stay allocated for the
        /// call.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetDvVal(int eqid, uint vid, IntPtr val, int arraysize);
        /// <summary>
        /// Reads the DV value into a pinned array. arraysize is passed by reference and may be
        /// rewritten by the native side.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvVal(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// Same DV read into unmanaged memory the caller allocates and later frees.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvVal(int eqid, uint vid, IntPtr val, ref int arraysize);
        /// <summary>
        /// Sized DV name read through ref arraysize.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvName(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// Bound to GemGetDvNameA, with no capacity sent, so val must be large enough before the
        /// call.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemGetDvNameA")]
        public static extern int GemGetDvName(int eqid, uint vid, byte[] val);
        /// <summary>
        /// Sized DV units read.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvUnits(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// Bound to GemGetDvUnitsA. The unsized buffer must already fit the text.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemGetDvUnitsA")]
        public static extern int GemGetDvUnits(int eqid, uint vid, byte[] val);
        /// <summary>
        /// DV format code, written through fmt.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvFormat(int eqid, uint vid, ref int fmt);
        /// <summary>
        /// DV array size, written through val.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvArraySize(int eqid, uint vid, ref int val);
        /// <summary>
        /// Writes both size bounds for the DV in one call.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvSizeMinMax(int eqid, uint vid, ref int min, ref int max);
        /// <summary>
        /// DV minimum into a pinned buffer, with the size by reference.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvMin(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// DV maximum, same buffer rules.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvMax(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// DV nominal value, same buffer rules.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvNominal(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// Tests a candidate DV value without storing it. The result is the int return value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckDvVal(int eqid, uint vid, byte[] val, int arraysize);
        /// <summary>
        /// Candidate DV value held in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckDvVal(int eqid, uint vid, IntPtr val, int arraysize);
        /// <summary>
        /// A native pointer to the DV list is written into list. Read it with the matching native
        /// layout.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvList(int eqid, ref IntPtr list);
        /// <summary>
        /// Stores a DV id in reserved slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetReservedDvid(int eqid, int index, uint vid);
        /// <summary>
        /// Reads reserved DV slot index back into vid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetReservedDvid(int eqid, int index, ref uint vid);
        /// <summary>
        /// Fills the caller's TV_INFO for dvid through its address.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvInfo(int eqid, uint dvid, ref TV_INFO info);
        /// <summary>
        /// Takes a TV_INFO by reference. The same struct type is used by GemGetDvInfo, so a filled
        /// struct can be adjusted and written back.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetDvInfo(int eqid, ref TV_INFO info);
        /// <summary>
        /// Writes the DV timestamp into the caller's SYSTEMTIME.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvTimeStamp(int eqid, uint dvid, ref SYSTEMTIME t);

        /// <summary>
        /// Same pattern as GemGetEcListVid. Keep max_buff within list_buff.Length, because the
        /// pointer covers only that pinned array.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDvListVid(int eqid, uint dvid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 16)] uint[] list_buff, int max_buff);
        /// <summary>
        /// Resizes the DV value array. The new size goes by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemResizeDvArray(int eqid, uint svid, int new_asize);
        /// <summary>
        /// Resizes the id list of the DV.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemResizeDvVidList(int eqid, uint dvid, int new_asize);
        /// <summary>
        /// Whole DV list replacement from a managed array. size should match the filled entries.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetDvVidListAll(int eqid, uint dvid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 16)] uint[] dvid_list, int size);
        /// <summary>
        /// Whole DV list replacement from unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetDvVidListAll(int eqid, uint dvid, IntPtr dvid_list, int size);
        /// <summary>
        /// Writes one id at pos in the DV list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetDvVidList(int eqid, uint dvid, uint vid_x, int pos);

        /*--------------------------------------------------
        GEM API - STATUS VARIABLE
        ---------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvCount(int eqid);
        /// <summary>
        /// SV counterpart of GemSetEcVal: pinned byte array in, size by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSvVal(int eqid, uint svid, byte[] val, int arraysize);
        /// <summary>
        /// SV write from caller-owned unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSvVal(int eqid, uint svid, IntPtr val, int arraysize);
        /// <summary>
        /// SV read into a pinned array. arraysize is by reference and should be checked after the
        /// call.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvVal(int eqid, uint svid, byte[] val, ref int arraysize);
        /// <summary>
        /// SV read into unmanaged memory. Marshal.Copy brings the bytes back into managed code.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvVal(int eqid, uint svid, IntPtr val, ref int arraysize);
        /// <summary>
        /// Sized SV name read.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvName(int eqid, uint svid, byte[] val, ref int arraysize);
        /// <summary>
        /// Bound to GemGetSvNameA. No capacity is sent, so the buffer must be big enough in
        /// advance.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemGetSvNameA")]
        public static extern int GemGetSvName(int eqid, uint svid, byte[] val);
        /// <summary>
        /// Sized SV units read.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvUnits(int eqid, uint svid, byte[] val, ref int arraysize);
        /// <summary>
        /// Bound to GemGetSvUnitsA, with an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemGetSvUnitsA")]
        public static extern int GemGetSvUnits(int eqid, uint svid, byte[] val);
        /// <summary>
        /// SV format code, written through fmt.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvFormat(int eqid, uint svid, ref int fmt);
        /// <summary>
        /// SV array size, written through val.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvArraySize(int eqid, uint svid, ref int val);
        /// <summary>
        /// Both size bounds of the SV in one call.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvSizeMinMax(int eqid, uint svid, ref int min, ref int max);
        /// <summary>
        /// SV minimum into a pinned buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvMin(int eqid, uint svid, byte[] val, ref int arraysize);
        /// <summary>
        /// SV maximum into a pinned buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvMax(int eqid, uint svid, byte[] val, ref int arraysize);
        /// <summary>
        /// SV nominal value into a pinned buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvNominal(int eqid, uint svid, byte[] val, ref int arraysize);
        /// <summary>
        /// Checks a candidate SV value given as bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckSvVal(int eqid, uint svid, byte[] val, int arraysize);
        /// <summary>
        /// Checks a candidate SV value held in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckSvVal(int eqid, uint svid, IntPtr val, int arraysize);
        /// <summary>
        /// A native pointer to the SV list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvList(int eqid, ref IntPtr list);
        /// <summary>
        /// Stores an SV id in reserved slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetReservedSvid(int eqid, int index, uint svid);
        /// <summary>
        /// Reads reserved SV slot index into svid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetReservedSvid(int eqid, int index, ref uint svid);
        /// <summary>
        /// Fills a TV_INFO for svid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvInfo(int eqid, uint svid, ref TV_INFO info);
        /// <summary>
        /// Writes SV details from a TSV_INFO, which is a different struct type from the TV_INFO
        /// that GemGetSvInfo fills.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSvInfo(int eqid, ref TSV_INFO info);
        /// <summary>
        /// Writes the SV timestamp into the caller's SYSTEMTIME.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvTimeStamp(int eqid, uint svid, ref SYSTEMTIME t);

        /// <summary>
        /// Same capacity rule as the EC and DV list readers: keep max_buff within list_buff.Length.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSvListVid(int eqid, uint svid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 16)] uint[] list_buff, int max_buff);
        /// <summary>
        /// Resizes the SV value array.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemResizeSvArray(int eqid, uint svid, int new_asize);
        /// <summary>
        /// Resizes the id list of the SV.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemResizeSvVidList(int eqid, uint svid, int new_asize);
        /// <summary>
        /// Whole SV list replacement from a managed array.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSvVidListAll(int eqid, uint svid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 16)] uint[] svid_list, int size);
        /// <summary>
        /// Whole SV list replacement from unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSvVidListAll(int eqid, uint svid, IntPtr svid_list, int size);
        /// <summary>
        /// Writes one id at pos in the SV list. The id parameter is named svid_x here.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSvVidList(int eqid, uint svid, uint svid_x, int pos);

        /*--------------------------------------------------
        GEM API V Definitions
        ---------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVCount(int eqid);
        /// <summary>
        /// Writes a V value from a pinned byte array, with the size by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetVVal(int eqid, uint vid, byte[] val, int arraysize);
        /// <summary>
        /// V write from caller-owned unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetVVal(int eqid, uint vid, IntPtr val, int arraysize);
        /// <summary>
        /// V read into a pinned array, with the size by reference.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVVal(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// V read into unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVVal(int eqid, uint vid, IntPtr val, ref int arraysize);
        /// <summary>
        /// Sized V name read through ref arraysize.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVName(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// Bound to GemGetVNameA. Unsized, so val must already fit the name.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemGetVNameA")]
        public static extern int GemGetVName(int eqid, uint vid, byte[] val);
        /// <summary>
        /// Also bound to GemGetVNameA, but writing into caller-owned unmanaged memory. That memory
        /// must be large enough before the call because no capacity goes with it, and
        /// Marshal.PtrToStringAnsi reads the result.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemGetVNameA")]
        public static extern int GemGetVName(int eqid, uint vid, IntPtr val);

        /// <summary>
        /// Sized V units read.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVUnits(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// Bound to GemGetVUnitsA, with an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemGetVUnitsA")]
        public static extern int GemGetVUnits(int eqid, uint vid, byte[] val);
        /// <summary>
        /// V format code, written through fmt.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVFormat(int eqid, uint vid, ref int fmt);
        /// <summary>
        /// V array size, written through val.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVArraySize(int eqid, uint vid, ref int val);
        /// <summary>
        /// Both size bounds of the V in one call.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVSizeMinMax(int eqid, uint vid, ref int min, ref int max);
        /// <summary>
        /// V minimum into a pinned buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVMin(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// V maximum into a pinned buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVMax(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// V nominal value into a pinned buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVNominal(int eqid, uint vid, byte[] val, ref int arraysize);
        /// <summary>
        /// Checks a candidate V value given as bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckVVal(int eqid, uint vid, byte[] val, int arraysize);
        /// <summary>
        /// Checks a candidate V value held in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckVVal(int eqid, uint vid, IntPtr val, int arraysize);
        /// <summary>
        /// A native pointer to the V list is written into plist.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVList(int eqid, ref IntPtr plist);
        /// <summary>
        /// Writes V details from a TV_INFO passed by reference.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetVInfo(int eqid, ref TV_INFO info);
        /// <summary>
        /// Fills a TV_INFO for vid. It is the same struct type that GemSetVInfo accepts.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVInfo(int eqid, uint vid, ref TV_INFO info);
        /// <summary>
        /// Writes the V timestamp into the caller's SYSTEMTIME.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVTimeStamp(int eqid, uint vid, ref SYSTEMTIME t);

        /// <summary>
        /// Keep max_buff within list_buff.Length, as with the other list readers.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVListVid(int eqid, uint vid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 16)] uint[] list_buff, int max_buff);
        /// <summary>
        /// Resizes the V value array. The id parameter is named svid, as it is in the other resize
        /// calls.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemResizeVArray(int eqid, uint svid, int new_asize);
        /// <summary>
        /// Resizes the id list of the V.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemResizeVVidList(int eqid, uint vid, int new_asize);
        /// <summary>
        /// Whole V list replacement from a managed array.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetVVidListAll(int eqid, uint vid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 16)] uint[] vid_list, int size);
        /// <summary>
        /// Whole V list replacement from unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetVVidListAll(int eqid, uint vid, IntPtr vid_list, int size);
        /// <summary>
        /// Writes one id at pos in the V list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetVVidList(int eqid, uint vid, uint vid_x, int pos);
        /// <summary>
        /// Sets up the V limit event list with evt passed as a 32-bit value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetupVLimitEventList(int eqid, uint evt);
        /// <summary>
        /// Same export with evt passed as a pointer-sized value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetupVLimitEventList(int eqid, IntPtr evt);
        /// <summary>
        /// Declared void, so tearing down the limit event list gives no result to check.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern void GemTerminateVLimitEventList(int eqid);
        /// <summary>
        /// Passes a TVLIMIT_EVENT_INFO by address to add an entry to the limit event list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemPutVLimitEventList(int eqid, ref TVLIMIT_EVENT_INFO info);
        /// <summary>
        /// Fills the caller's TVLIMIT_EVENT_INFO from the list through its address.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVLimitEventList(int eqid, ref TVLIMIT_EVENT_INFO info);
        /// <summary>
        /// Sets limits for several variables at once from a TLIMIT_LIST, instead of calling
        /// GemSetVLimit once per vid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetMultiVLimit(int eqid, ref TLIMIT_LIST lmtlist);
        /// <summary>
        /// Sets limits for one vid from a TLIMIT_INFO passed by reference.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetVLimit(int eqid, uint vid, ref TLIMIT_INFO lminfo);
        /// <summary>
        /// Fills a TLIMIT_INFO with the limits of vid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVLimit(int eqid, uint vid, ref TLIMIT_INFO lminfo);
        /// <summary>
        /// Removes the limits of vid. Only the ids go across.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelVLimit(int eqid, uint vid);
        /// <summary>
        /// value is sent with no length, so it must be as large as the native side expects for this
        /// variable's limit format and size. GemGetVLimitFormat and GemGetVLimitArraySize below
        /// report those two properties.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckVLimit(int eqid, uint vid, uint limitid, byte[] value);
        /// <summary>
        /// Writes the limit format of vid into fmt.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVLimitFormat(int eqid, uint vid, ref int fmt);
        /// <summary>
        /// Writes the limit array size of vid into asize.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetVLimitArraySize(int eqid, uint vid, ref int asize);


        /*-------------------------------------------------------
         GEM API - All Trace Data Transfer (TR) Definition 
        --------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocTrInfo(int eqid, byte[] trid, ref int index);
        /// <summary>
        /// Same export as the byte[] form above. The String is copied in as a null-terminated ANSI
        /// string, while a byte[] is passed unchanged with nothing appended. The slot index is
        /// written back into index for use with the X calls.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocTrInfo(int eqid, String trid, ref int index);
        /// <summary>
        /// Writes trace settings from a TTRACE_INFO. With no id argument, the entry is the one the
        /// struct identifies.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetTrInfo(int eqid, ref TTRACE_INFO trinfo);
        /// <summary>
        /// X variants address an entry by the index that GemAllocTrInfo wrote back, instead of by
        /// trace id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetTrInfoX(int eqid, int index, ref TTRACE_INFO trinfo);
        /// <summary>
        /// Fills a TTRACE_INFO for the trace whose id is given as bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetTrInfo(int eqid, byte[] trid, ref TTRACE_INFO trinfo);
        /// <summary>
        /// Same lookup with the id given as a String copied to ANSI.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetTrInfo(int eqid, String trid, ref TTRACE_INFO trinfo);
        /// <summary>
        /// Fills a TTRACE_INFO by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetTrInfoX(int eqid, int index, ref TTRACE_INFO trinfo);
        /// <summary>
        /// Deletes the trace whose id is given as bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelTrInfo(int eqid, byte[] trid);
        /// <summary>
        /// Deletes the trace whose id is given as a String.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelTrInfo(int eqid, String trid);
        /// <summary>
        /// Deletes the trace by slot index. Other index values held by the caller may then refer to
        /// freed or reused slots, depending on the native table.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelTrInfoX(int eqid, int index);
        /// <summary>
        /// Deletes every trace entry for the eqid in one call.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelAllTrInfo(int eqid);
        /// <summary>
        /// Enables the trace whose id is given as bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemEnableTrace(int eqid, byte[] trid);
        /// <summary>
        /// Enables the trace whose id is given as a String.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemEnableTrace(int eqid, String trid);
        /// <summary>
        /// Enables the trace by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemEnableTraceX(int eqid, int index);
        /// <summary>
        /// Maps an index back to its trace id. No size is passed, so trid must be large enough for
        /// the longest id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetTrId(int eqid, int index, byte[] trid);
        /// <summary>
        /// Inverse of GemGetTrId: finds the slot index of an id and writes it into index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetTrIdIndex(int eqid, byte[] trid, ref int index);
        /// <summary>
        /// A native pointer to the trace list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetTrList(int eqid, ref IntPtr list);
        /// <summary>
        /// Returns the trace count directly as the int result.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetTraceCount(int eqid);

        /*-----------------------------------------------------------------------
         GEM API - RECIPE PARAMETER DATA
        -------------------------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRpCount(int eqid);
        /// <summary>
        /// name is unsized, so size it for the longest report name before calling.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRpName(int eqid, uint rpid, byte[] name);
        /// <summary>
        /// Returns how many variables the report rpid holds. The count comes back as the return
        /// value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRpVCount(int eqid, uint rpid);
        /// <summary>
        /// order picks one entry of the report. GemGetRpVCount gives the number of entries, and the
        /// native side sets whether order counts from 0 or 1. The id is written through vid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRpVid(int eqid, uint rpid, int order, ref uint vid);
        /// <summary>
        /// Only the address of vid goes across. If several ids are written, pass ref to the first
        /// element of an array sized beforehand, for example from GemGetRpVCount.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRpAllVid(int eqid, uint rpid, ref uint vid);
        /// <summary>
        /// Variable name at position order, written into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRpVName(int eqid, uint rpid, int order, byte[] vname);
        /// <summary>
        /// A native pointer to the report list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRpList(int eqid, ref IntPtr list);
        /// <summary>
        /// Links variables to reports from a TRP_LIST passed by reference.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRpVLink(int eqid, ref TRP_LIST list);
        /// <summary>
        /// Fills a TRP_INFO for rpid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRpInfo(int eqid, uint rpid, ref TRP_INFO info);
        /// <summary>
        /// Writes report details from a TRP_INFO. The target is identified by the struct.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRpInfo(int eqid, ref TRP_INFO info);


        /*----------------------------------------------------------
        GEM API - COLLECTION EVENT ID
        ------------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCeCount(int eqid);
        /// <summary>
        /// name is unsized. Size it for the longest event name.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCeName(int eqid, uint ceid, byte[] name);
        /// <summary>
        /// Returns the enabled state of ceid directly as the int result.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCeEnabled(int eqid, uint ceid);
        /// <summary>
        /// on_off goes by value. GemGetCeEnabled reads the state back.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCeEnabled(int eqid, uint ceid, int on_off);
        /// <summary>
        /// Returns the number of reports linked to ceid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCeRpCount(int eqid, uint ceid);
        /// <summary>
        /// Report id at position order, written through rpid. The count comes from GemGetCeRpCount.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCeRpid(int eqid, uint ceid, int order, ref uint rpid);
        /// <summary>
        /// As with GemGetRpAllVid, pass ref to the first element of a presized array if several
        /// report ids are expected.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCeAllRpid(int eqid, uint ceid, ref uint rpid);
        /// <summary>
        /// Report name at position order, written into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCeRpName(int eqid, uint ceid, int order, byte[] rpname);
        /// <summary>
        /// Links reports to events from a TCE_LIST passed by reference.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCeRpLink(int eqid, ref TCE_LIST list);
        /// <summary>
        /// Stores an event id in reserved slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetReservedCeid(int eqid, int index, uint ceid);
        /// <summary>
        /// Reads reserved event slot index into ceid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetReservedCeid(int eqid, int index, ref uint ceid);
        /// <summary>
        /// A native pointer to the event list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCeList(int eqid, ref IntPtr list);
        /// <summary>
        /// Fills a TCE_INFO for ceid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCeInfo(int eqid, uint ceid, ref TCE_INFO info);
        /// <summary>
        /// Writes event details from a TCE_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCeInfo(int eqid, ref TCE_INFO info);


        /*-------------------------------------------------------
         GEM API - ALARM ID
        --------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetAlCount(int eqid);
        /// <summary>
        /// The alarm name goes into an unsized buffer, so name must already fit it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetAlName(int eqid, uint alid, byte[] name);
        /// <summary>
        /// Returns the enabled state of alid as the int result.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetAlEnabled(int eqid, uint alid);
        /// <summary>
        /// on_off goes by value. GemGetAlEnabled reads it back.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetAlEnabled(int eqid, uint alid, int on_off);
        /// <summary>
        /// Returns one byte rather than an int. In SECS-II, ALCD is a single byte that combines the
        /// alarm category with its set or cleared bit.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern byte GemGetAlcd(int eqid, uint alid);
        /// <summary>
        /// The alarm text goes into an unsized buffer. Size altx for the longest text plus a
        /// terminator.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetAltx(int eqid, uint alid, byte[] altx);
        /// <summary>
        /// Returns an event id directly as a uint, with no separate status value to tell a failure
        /// apart.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern uint GemGetAlCeOn(int eqid, uint alid);
        /// <summary>
        /// Off-side counterpart of GemGetAlCeOn, also returning the id directly.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern uint GemGetAlCeOff(int eqid, uint alid);
        /// <summary>
        /// A native pointer to the alarm list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetAlList(int eqid, ref IntPtr list);
        /// <summary>
        /// Writes alarm details from a TAL_INFO. The alarm is identified by the struct.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetAlInfo(int eqid, ref TAL_INFO info);
        /// <summary>
        /// Fills a TAL_INFO for alid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetAlInfo(int eqid, uint alid, ref TAL_INFO info);

        /*-------------------------------------------------------
         GEM API - PROCESS PROGRAM 
        --------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPpCount(int eqid);
        /// <summary>
        /// Creates a process program entry for an id given as bytes and writes the new slot index
        /// into index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocPpInfo(int eqid, byte[] ppid, ref int index);
        /// <summary>
        /// Same allocation with the id given as a String copied to ANSI.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocPpInfo(int eqid, String ppid, ref int index);
        /// <summary>
        /// Writes program details from a TPP_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPpInfo(int eqid, ref TPP_INFO pinfo);
        /// <summary>
        /// Writes program details into the slot at index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPpInfoX(int eqid, int index, ref TPP_INFO pinfo);
        /// <summary>
        /// Fills a TPP_INFO for an id given as bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPpInfo(int eqid, byte[] ppid, ref TPP_INFO pinfo);
        /// <summary>
        /// Same lookup with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPpInfo(int eqid, String ppid, ref TPP_INFO pinfo);
        /// <summary>
        /// Fills a TPP_INFO from the slot at index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPpInfoX(int eqid, int index, ref TPP_INFO pinfo);
        /// <summary>
        /// Deletes a program by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelPpInfo(int eqid, byte[] pppid);
        /// <summary>
        /// Deletes a program by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelPpInfo(int eqid, String pppid);
        /// <summary>
        /// Deletes a program by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelPpInfoX(int eqid, int index);
        /// <summary>
        /// Maps an index to its program id. ppid is unsized.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPpId(int eqid, int index, byte[] ppid);
        /// <summary>
        /// Maps a byte id to its slot index, written into index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPpIdIndex(int eqid, byte[] ppid, ref int index);
        /// <summary>
        /// Sets the program state by byte id. state goes by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPpState(int eqid, byte[] ppid, int state);
        /// <summary>
        /// Sets the program state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPpState(int eqid, String ppid, int state);
        /// <summary>
        /// Sets the program state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPpStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the program state by byte id into state.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPpState(int eqid, byte[] ppid, ref int state);
        /// <summary>
        /// Reads the program state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPpState(int eqid, String ppid, ref int state);
        /// <summary>
        /// Reads the program state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPpStateX(int eqid, int index, ref int state);
        /// <summary>
        /// A native pointer to the program list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPpList(int eqid, ref IntPtr list);

        /*------------------------------------------------------------
         GEM API - FORMATTED PROCESS PROGRAM 
        --------------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetFppCount(int eqid);
        /// <summary>
        /// Allocates a formatted program entry for a String id. In this section the String
        /// overloads are declared before the byte[] ones.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocFppInfo(int eqid, String ppid, ref int index);
        /// <summary>
        /// Same allocation for a byte id. The bytes go unchanged, so include a terminator if the
        /// native side reads a C string.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocFppInfo(int eqid, byte[] ppid, ref int index);
        /// <summary>
        /// Writes formatted program details from a TFPP_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetFppInfo(int eqid, ref TFPP_INFO pinfo);
        /// <summary>
        /// Writes formatted program details into slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetFppInfoX(int eqid, int index, ref TFPP_INFO pinfo);
        /// <summary>
        /// Fills a TFPP_INFO for a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetFppInfo(int eqid, String ppid, ref TFPP_INFO pinfo);
        /// <summary>
        /// Fills a TFPP_INFO for a byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetFppInfo(int eqid, byte[] ppid, ref TFPP_INFO pinfo);
        /// <summary>
        /// Fills a TFPP_INFO from slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetFppInfoX(int eqid, int index, ref TFPP_INFO pinfo);
        /// <summary>
        /// Deletes a formatted program by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelFppInfo(int eqid, String ppid);
        /// <summary>
        /// Deletes a formatted program by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelFppInfo(int eqid, byte[] ppid);
        /// <summary>
        /// Deletes a formatted program by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelFppInfoX(int eqid, int index);
        /// <summary>
        /// Maps an index to its id. ppid is unsized.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetFppId(int eqid, int index, byte[] ppid);
        /// <summary>
        /// Maps a byte id to its slot index. This section declares no String overload for it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetFppIdIndex(int eqid, byte[] ppid, ref int index);
        /// <summary>
        /// Sets the state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetFppState(int eqid, String ppid, int state);
        /// <summary>
        /// Sets the state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetFppState(int eqid, byte[] ppid, int state);
        /// <summary>
        /// Sets the state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetFppStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the state by byte id. This section declares no String overload for it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetFppState(int eqid, byte[] ppid, ref int state);
        /// <summary>
        /// Reads the state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetFppStateX(int eqid, int index, ref int state);
        /// <summary>
        /// A native pointer to the formatted program list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetFppList(int eqid, ref IntPtr list);

        /*--------------------------------------------------------------
         GEM API - RECIPE
        ----------------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRcpCount(int eqid);
        /// <summary>
        /// Allocates a recipe entry for a byte id and writes its slot index back.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocRcpInfo(int eqid, byte[] rcpid, ref int index);
        /// <summary>
        /// Same allocation with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocRcpInfo(int eqid, String rcpid, ref int index);
        /// <summary>
        /// Writes recipe details from a TRCP_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRcpInfo(int eqid, ref TRCP_INFO pinfo);
        /// <summary>
        /// Writes recipe details into slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRcpInfoX(int eqid, int index, ref TRCP_INFO pinfo);
        /// <summary>
        /// Fills a TRCP_INFO for a byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRcpInfo(int eqid, byte[] rcpid, ref TRCP_INFO pinfo);
        /// <summary>
        /// Fills a TRCP_INFO for a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRcpInfo(int eqid, String rcpid, ref TRCP_INFO pinfo);
        /// <summary>
        /// Fills a TRCP_INFO from slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRcpInfoX(int eqid, int index, ref TRCP_INFO pinfo);
        /// <summary>
        /// Deletes a recipe by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelRcpInfo(int eqid, byte[] rcpid);
        /// <summary>
        /// Deletes a recipe by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelRcpInfo(int eqid, String rcpid);
        /// <summary>
        /// Deletes a recipe by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelRcpInfoX(int eqid, int index);
        /// <summary>
        /// Maps an index to its recipe id. rcpid is unsized.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRcpId(int eqid, int index, byte[] rcpid);
        /// <summary>
        /// Maps a byte id to its slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRcpIdIndex(int eqid, byte[] rcpid, ref int index);
        /// <summary>
        /// Sets the recipe state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRcpState(int eqid, byte[] rcpid, int state);
        /// <summary>
        /// Sets the recipe state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRcpState(int eqid, String rcpid, int state);
        /// <summary>
        /// Sets the recipe state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRcpStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the recipe state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRcpState(int eqid, byte[] rcpid, ref int state);
        /// <summary>
        /// Reads the recipe state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRcpState(int eqid, String rcpid, ref int state);
        /// <summary>
        /// Reads the recipe state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRcpStateX(int eqid, int index, ref int state);
        /// <summary>
        /// Renames a recipe. Both ids go as raw bytes, so each needs its own terminator if the
        /// native side expects C strings.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemRenameRcpId(int eqid, byte[] rcpid, byte[] new_rcpid);
        /// <summary>
        /// Rename with both ids as Strings, each copied separately to ANSI for the call.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemRenameRcpId(int eqid, String rcpid, String new_rcpid);
        /// <summary>
        /// A native pointer to the recipe list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRcpList(int eqid, ref IntPtr list);

        /*------------------------------------------------------
        GEM API - Free-Style Message Spool
        --------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSpoolInfo(int eqid, int stream, int f_count, int[] func_list);
        /// <summary>
        /// Fills func_list with the spooled function numbers of stream. The array goes as a pointer
        /// to its first element and no capacity is passed, so allocate it with at least the 32
        /// entries that SizeConst states. The count is not passed in, unlike GemSetSpoolInfo, which
        /// takes f_count.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSpoolInfo(int eqid, int stream, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] int[] func_list);
        /// <summary>
        /// Sets spooling for all streams at once from a TSPOOL_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetAllSpoolInfo(int eqid, ref TSPOOL_INFO ppinfo);
        /// <summary>
        /// Fills a TSPOOL_INFO with the spooling settings for every stream.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetAllSpoolInfo(int eqid, ref TSPOOL_INFO ppinfo);
        /// <summary>
        /// Clears the spooling settings of one stream.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemResetSpoolInfo(int eqid, int stream);
        /// <summary>
        /// Clears the spooling settings of every stream.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemResetAllSpoolInfo(int eqid);


        /*----------------------------------------------------
        GEM API - SECS-I Carrier Action Request
        ------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarCount(int eqid);
        /// <summary>
        /// Allocates a carrier entry for a byte id and writes its slot index into index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocCarInfo(int eqid, byte[] carid, ref int index);
        /// <summary>
        /// Same allocation with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocCarInfo(int eqid, String carid, ref int index);
        /// <summary>
        /// Writes carrier details from a TCAR_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarInfo(int eqid, ref TCAR_INFO cinfo);
        /// <summary>
        /// Writes carrier details into slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarInfoX(int eqid, int index, ref TCAR_INFO cinfo);
        /// <summary>
        /// Fills a TCAR_INFO for a byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarInfo(int eqid, byte[] carid, ref TCAR_INFO cinfo);
        /// <summary>
        /// Fills a TCAR_INFO for a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarInfo(int eqid, String carid, ref TCAR_INFO cinfo);
        /// <summary>
        /// Fills a TCAR_INFO from slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarInfoX(int eqid, int index, ref TCAR_INFO cinfo);
        /// <summary>
        /// Deletes a carrier by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelCarInfo(int eqid, byte[] carid);
        /// <summary>
        /// Deletes a carrier by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelCarInfo(int eqid, String carid);
        /// <summary>
        /// Deletes a carrier by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelCarInfoX(int eqid, int index);
        /// <summary>
        /// Maps an index to its carrier id. carid is unsized.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarId(int eqid, int index, byte[] carid);
        /// <summary>
        /// Maps a byte id to its slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarIdIndex(int eqid, byte[] carid, ref int index);
        /// <summary>
        /// Sets the carrier state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarState(int eqid, byte[] carid, int state);
        /// <summary>
        /// Sets the carrier state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarState(int eqid, String carid, int state);
        /// <summary>
        /// Sets the carrier state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the carrier state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarState(int eqid, byte[] carid, ref int state);
        /// <summary>
        /// Reads the carrier state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarState(int eqid, String carid, ref int state);
        /// <summary>
        /// Reads the carrier state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarStateX(int eqid, int index, ref int state);
        /// <summary>
        /// Sets the carrier id status by byte id. It is stored separately from the state set by
        /// GemSetCarState.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarIdStatus(int eqid, byte[] carid, int state);
        /// <summary>
        /// Sets the id status by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarIdStatus(int eqid, String carid, int state);
        /// <summary>
        /// Sets the id status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarIdStatusX(int eqid, int index, int state);
        /// <summary>
        /// Reads the id status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarIdStatus(int eqid, byte[] carid, ref int state);
        /// <summary>
        /// Reads the id status by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarIdStatus(int eqid, String carid, ref int state);
        /// <summary>
        /// Reads the id status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarIdStatusX(int eqid, int index, ref int state);
        /// <summary>
        /// Sets the map status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarMapStatus(int eqid, byte[] carid, int map_status);
        /// <summary>
        /// Sets the map status by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarMapStatus(int eqid, String carid, int map_status);
        /// <summary>
        /// Sets the map status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarMapStatusX(int eqid, int index, int map_status);
        /// <summary>
        /// Reads the map status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarMapStatus(int eqid, byte[] carid, ref int map_status);
        /// <summary>
        /// Reads the map status by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarMapStatus(int eqid, String carid, ref int map_status);
        /// <summary>
        /// Reads the map status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarMapStatusX(int eqid, int index, ref int map_status);
        /// <summary>
        /// Sets the location text. Both arguments go as raw bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarLocation(int eqid, byte[] carid, byte[] location);
        /// <summary>
        /// Sets the location with both values as Strings copied to ANSI.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarLocation(int eqid, String carid, String location);
        /// <summary>
        /// Sets the location text by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarLocationX(int eqid, int index, byte[] location);
        /// <summary>
        /// Reads the location into an unsized pinned buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarLocation(int eqid, byte[] carid, byte[] location);
        /// <summary>
        /// The location comes back in caller-owned unmanaged memory. Allocate it large enough
        /// beforehand, read it with Marshal.PtrToStringAnsi after the call, then free it. A String
        /// parameter cannot be used here because String arguments are copied in only.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarLocation(int eqid, String carid, IntPtr location);
        /// <summary>
        /// Reads the location by slot index into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarLocationX(int eqid, int index, byte[] location);
        /// <summary>
        /// Sets the access status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarAccessStatus(int eqid, byte[] carid, int acc_status);
        /// <summary>
        /// Sets the access status by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarAccessStatus(int eqid, String carid, int acc_status);
        /// <summary>
        /// Sets the access status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarAccessStatusX(int eqid, int index, int acc_status);
        /// <summary>
        /// Reads the access status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarAccessStatus(int eqid, byte[] carid, ref int acc_status);
        /// <summary>
        /// Reads the access status by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarAccessStatus(int eqid, String carid, ref int acc_status);
        /// <summary>
        /// Reads the access status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarAccessStatusX(int eqid, int index, ref int acc_status);
        /// <summary>
        /// A native pointer to the carrier list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarList(int eqid, ref IntPtr list);
        /// <summary>
        /// Sets the carrier content from a TCACT_CONTENT passed by address.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarContent(int eqid, byte[] carid, ref TCACT_CONTENT pinfo);
        /// <summary>
        /// Same content write with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarContent(int eqid, String carid, ref TCACT_CONTENT pinfo);
        /// <summary>
        /// Content write by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarContentX(int eqid, int index, ref TCACT_CONTENT pinfo);
        /// <summary>
        /// Fills a TCACT_CONTENT for a byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarContent(int eqid, byte[] carid, ref TCACT_CONTENT pinfo);
        /// <summary>
        /// Fills a TCACT_CONTENT for a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarContent(int eqid, String carid, ref TCACT_CONTENT pinfo);
        /// <summary>
        /// Fills a TCACT_CONTENT by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarContentX(int eqid, int index, ref TCACT_CONTENT pinfo);
        /// <summary>
        /// Sets the usage text with both arguments as raw bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarUsage(int eqid, byte[] carid, byte[] usage);
        /// <summary>
        /// Sets the usage with both values as Strings.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarUsage(int eqid, String carid, String usage);
        /// <summary>
        /// Sets the usage by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarUsageX(int eqid, int index, byte[] usage);
        /// <summary>
        /// Reads the usage into an unsized pinned buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarUsage(int eqid, byte[] carid, byte[] usage);
        /// <summary>
        /// Usage read into caller-owned unmanaged memory. Read it back with
        /// Marshal.PtrToStringAnsi.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarUsage(int eqid, String carid, IntPtr usage);
        /// <summary>
        /// Usage read by slot index into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarUsageX(int eqid, int index, byte[] usage);
        /// <summary>
        /// Sets the lot id at position order within the carrier. Each position holds its own lot
        /// id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarLotid(int eqid, byte[] carid, int order, byte[] lotid);
        /// <summary>
        /// Same per-position write with String values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarLotid(int eqid, String carid, int order, String lotid);
        /// <summary>
        /// Per-position lot id write by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarLotidX(int eqid, int index, int order, byte[] lotid);
        /// <summary>
        /// Reads the lot id at order into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarLotid(int eqid, byte[] carid, int order, byte[] lotid);
        /// <summary>
        /// Reads the lot id at order into unmanaged memory sized by the caller.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarLotid(int eqid, String carid, int order, IntPtr lotid);
        /// <summary>
        /// Reads the lot id at order by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarLotidX(int eqid, int index, int order, byte[] lotid);
        /// <summary>
        /// Sets the substrate id at position order.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarSubstid(int eqid, byte[] carid, int order, byte[] substid);
        /// <summary>
        /// Same per-position write with String values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarSubstid(int eqid, String carid, int order, String substid);
        /// <summary>
        /// Per-position substrate id write by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarSubstidX(int eqid, int index, int order, byte[] substid);
        /// <summary>
        /// Reads the substrate id at order into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarSubstid(int eqid, byte[] carid, int order, byte[] substid);
        /// <summary>
        /// Reads the substrate id at order into caller-owned unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarSubstid(int eqid, String carid, int order, IntPtr substid);
        /// <summary>
        /// Reads the substrate id at order by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarSubstidX(int eqid, int index, int order, byte[] substid);
        /// <summary>
        /// Sets the slot map value at position order. The value is an int passed by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarSlotmap(int eqid, byte[] carid, int order, int slotmap);
        /// <summary>
        /// Same with a String carrier id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarSlotmap(int eqid, String carid, int order, int slotmap);
        /// <summary>
        /// Same by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarSlotmapX(int eqid, int index, int order, int slotmap);
        /// <summary>
        /// Reads the slot map value at order into slotmap.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarSlotmap(int eqid, byte[] carid, int order, ref int slotmap);
        /// <summary>
        /// Same read with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarSlotmap(int eqid, String carid, int order, ref int slotmap);
        /// <summary>
        /// Same read by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarSlotmapX(int eqid, int index, int order, ref int slotmap);
        /// <summary>
        /// Sets the slot count by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarSlotCount(int eqid, byte[] carid, int count);
        /// <summary>
        /// Sets the slot count by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarSlotCount(int eqid, String carid, int count);
        /// <summary>
        /// Sets the slot count by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarSlotCountX(int eqid, int index, int count);
        /// <summary>
        /// Reads the slot count by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarSlotCount(int eqid, byte[] carid, ref int count);
        /// <summary>
        /// Reads the slot count by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarSlotCount(int eqid, String carid, ref int count);
        /// <summary>
        /// Reads the slot count by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarSlotCountX(int eqid, int index, ref int count);
        /// <summary>
        /// Sets the capacity. No X variant is declared for this one.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarCapacity(int eqid, byte[] carid, int count);
        /// <summary>
        /// Sets the capacity by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCarCapacity(int eqid, String carid, int count);
        /// <summary>
        /// Reads the capacity into count.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarCapacity(int eqid, byte[] carid, ref int count);
        /// <summary>
        /// Reads the capacity by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCarCapacity(int eqid, String carid, ref int count);
        /// <summary>
        /// Returns the default capacity directly as the int result, independent of any carrier id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetDefaultCarCapacity(int eqid);

        /*----------------------------------------------------------
        GEM API - SUBSTRATE ID                   
        ------------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstCount(int eqid);
        /// <summary>
        /// Allocates a substrate entry for a byte id and writes its slot index back.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocSubstInfo(int eqid, byte[] substid, ref int index);
        /// <summary>
        /// Same allocation with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocSubstInfo(int eqid, String substid, ref int index);
        /// <summary>
        /// Writes substrate details from a TSUBST_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstInfo(int eqid, ref TSUBST_INFO pinfo);
        /// <summary>
        /// Writes substrate details into slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstInfoX(int eqid, int index, ref TSUBST_INFO pinfo);
        /// <summary>
        /// Fills a TSUBST_INFO for a byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstInfo(int eqid, byte[] substid, ref TSUBST_INFO pinfo);
        /// <summary>
        /// Fills a TSUBST_INFO for a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstInfo(int eqid, String substid, ref TSUBST_INFO pinfo);
        /// <summary>
        /// Fills a TSUBST_INFO from slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstInfoX(int eqid, int index, ref TSUBST_INFO pinfo);
        /// <summary>
        /// Deletes a substrate by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelSubstInfo(int eqid, byte[] substid);
        /// <summary>
        /// Deletes a substrate by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelSubstInfo(int eqid, String substid);
        /// <summary>
        /// Deletes a substrate by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelSubstInfoX(int eqid, int index);
        /// <summary>
        /// Maps an index to its substrate id. substid is unsized.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstId(int eqid, int index, byte[] substid);
        /// <summary>
        /// substid receives the identifier; its capacity must hold it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstId(int eqid, int index, System.Text.StringBuilder substid);
        /// <summary>
        /// Maps a byte id to its slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstIdIndex(int eqid, byte[] substid, ref int index);
        /// <summary>
        /// Same lookup with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstIdIndex(int eqid, String substid, ref int index);
        /// <summary>
        /// Sets the info state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstInfoState(int eqid, byte[] substid, int state);
        /// <summary>
        /// Sets the info state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstInfoState(int eqid, String substid, int state);
        /// <summary>
        /// Sets the info state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstInfoStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the info state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstInfoState(int eqid, byte[] substid, ref int state);
        /// <summary>
        /// Reads the info state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstInfoState(int eqid, String substid, ref int state);
        /// <summary>
        /// Reads the info state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstInfoStateX(int eqid, int index, ref int state);
        /// <summary>
        /// Sets the acquired id. Both values go as raw bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstAcquiredId(int eqid, byte[] substid, byte[] acqid);
        /// <summary>
        /// Mixed overload: the substrate id is a String copied to ANSI, while acqid stays a raw
        /// byte array.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstAcquiredId(int eqid, String substid, byte[] acqid);
        /// <summary>
        /// Sets the acquired id by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstAcquiredIdX(int eqid, int index, byte[] acqid);
        /// <summary>
        /// Reads the acquired id into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstAcquiredId(int eqid, byte[] substid, byte[] acqid);
        /// <summary>
        /// Same read with a String substrate id. The result still lands in the pinned acqid array.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstAcquiredId(int eqid, String substid, byte[] acqid);
        /// <summary>
        /// Reads the acquired id by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstAcquiredIdX(int eqid, int index, byte[] acqid);
        /// <summary>
        /// Sets the lot id with both values as bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLotId(int eqid, byte[] substid, byte[] lotid);
        /// <summary>
        /// Sets the lot id with both values as Strings.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLotId(int eqid, String substid, String lotid);
        /// <summary>
        /// Sets the lot id by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLotIdX(int eqid, int index, byte[] lotid);
        /// <summary>
        /// Reads the lot id into an unsized byte buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLotId(int eqid, byte[] substid, byte[] lotid);
        /// <summary>
        /// lotid receives the lot id; its capacity must hold it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLotId(int eqid, String substid, System.Text.StringBuilder lotid);
        /// <summary>
        /// Reads the lot id by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLotIdX(int eqid, int index, byte[] lotid);
        /// <summary>
        /// Sets the location with both values as bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLocId(int eqid, byte[] substid, byte[] location);
        /// <summary>
        /// Sets the location with String values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLocId(int eqid, String substid, String location);
        /// <summary>
        /// Sets the location by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLocIdX(int eqid, int index, byte[] location);
        /// <summary>
        /// Reads the location into an unsized byte buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLocId(int eqid, byte[] substid, byte[] location);
        /// <summary>
        /// location receives the value; its capacity must hold it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLocId(int eqid, String substid, System.Text.StringBuilder location);
        /// <summary>
        /// Reads the location by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLocIdX(int eqid, int index, byte[] location);
        /// <summary>
        /// Sets the source with byte values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstSource(int eqid, byte[] substid, byte[] source);
        /// <summary>
        /// Sets the source with String values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstSource(int eqid, String substid, String source);
        /// <summary>
        /// Sets the source by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstSourceX(int eqid, int index, byte[] source);
        /// <summary>
        /// Reads the source into an unsized byte buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstSource(int eqid, byte[] substid, byte[] source);
        /// <summary>
        /// source receives the value; its capacity must hold it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstSource(int eqid, String substid, System.Text.StringBuilder source);
        /// <summary>
        /// Reads the source by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstSourceX(int eqid, int index, byte[] source);
        /// <summary>
        /// Sets the destination with byte values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstDestination(int eqid, byte[] substid, byte[] dest);
        /// <summary>
        /// Sets the destination with String values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstDestination(int eqid, String substid, String dest);
        /// <summary>
        /// Sets the destination by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstDestinationX(int eqid, int index, byte[] dest);
        /// <summary>
        /// Reads the destination into an unsized byte buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstDestination(int eqid, byte[] substid, byte[] dest);
        /// <summary>
        /// dest receives the value; its capacity must hold it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstDestination(int eqid, String substid, System.Text.StringBuilder dest);
        /// <summary>
        /// Reads the destination by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstDestinationX(int eqid, int index, byte[] dest);
        /// <summary>
        /// Sets the batch location with byte values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstBatchLocId(int eqid, byte[] substid, byte[] blocid);
        /// <summary>
        /// Sets the batch location with String values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstBatchLocId(int eqid, String substid, String blocid);
        /// <summary>
        /// Sets the batch location by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstBatchLocIdX(int eqid, int index, byte[] blocid);
        /// <summary>
        /// Reads the batch location into an unsized byte buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstBatchLocId(int eqid, byte[] substid, byte[] blocid);
        /// <summary>
        /// blocid receives the value; its capacity must hold it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstBatchLocId(int eqid, String substid, System.Text.StringBuilder blocid);
        /// <summary>
        /// Reads the batch location by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstBatchLocIdX(int eqid, int index, byte[] blocid);
        /// <summary>
        /// Sets the position in batch with byte values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstPosInBatch(int eqid, byte[] substid, byte[] posid);
        /// <summary>
        /// Sets the position in batch with String values.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstPosInBatch(int eqid, String substid, String posid);
        /// <summary>
        /// Sets the position in batch by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstPosInBatchX(int eqid, int index, byte[] posid);
        /// <summary>
        /// Reads the position in batch into an unsized byte buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstPosInBatch(int eqid, byte[] substid, byte[] posid);
        /// <summary>
        /// posid receives the value; its capacity must hold it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstPosInBatch(int eqid, String substid, System.Text.StringBuilder posid);
        /// <summary>
        /// Reads the position in batch by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstPosInBatchX(int eqid, int index, byte[] posid);
        /// <summary>
        /// Sets the substrate state by byte id. It is stored apart from the info state set by
        /// GemSetSubstInfoState.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstState(int eqid, byte[] substid, int state);
        /// <summary>
        /// Sets the substrate state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstState(int eqid, String substid, int state);
        /// <summary>
        /// Sets the substrate state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the substrate state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstState(int eqid, byte[] substid, ref int state);
        /// <summary>
        /// Reads the substrate state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstState(int eqid, String substid, ref int state);
        /// <summary>
        /// Reads the substrate state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstStateX(int eqid, int index, ref int state);
        /// <summary>
        /// Sets the material status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstMaterialStatus(int eqid, byte[] substid, int state);
        /// <summary>
        /// Sets the material status by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstMaterialStatus(int eqid, String substid, int state);
        /// <summary>
        /// Sets the material status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstMaterialStatusX(int eqid, int index, int state);
        /// <summary>
        /// Reads the material status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstMaterialStatus(int eqid, byte[] substid, ref int state);
        /// <summary>
        /// Reads the material status by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstMaterialStatus(int eqid, String substid, ref int state);
        /// <summary>
        /// Reads the material status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstMaterialStatusX(int eqid, int index, ref int state);
        /// <summary>
        /// Sets the processing state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstProcState(int eqid, byte[] substid, int state);
        /// <summary>
        /// Sets the processing state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstProcState(int eqid, String substid, int state);
        /// <summary>
        /// Sets the processing state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstProcStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the processing state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstProcState(int eqid, byte[] substid, ref int state);
        /// <summary>
        /// Reads the processing state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstProcState(int eqid, String substid, ref int state);
        /// <summary>
        /// Reads the processing state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstProcStateX(int eqid, int index, ref int state);
        /// <summary>
        /// Sets the location state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLocState(int eqid, byte[] substid, int state);
        /// <summary>
        /// Sets the location state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLocState(int eqid, String substid, int state);
        /// <summary>
        /// Sets the location state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLocStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the location state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLocState(int eqid, byte[] substid, ref int state);
        /// <summary>
        /// Reads the location state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLocState(int eqid, String substid, ref int state);
        /// <summary>
        /// Reads the location state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLocStateX(int eqid, int index, ref int state);
        /// <summary>
        /// Sets the id status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstIdStatus(int eqid, byte[] substid, int status);
        /// <summary>
        /// Sets the id status by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstIdStatus(int eqid, String substid, int status);
        /// <summary>
        /// Sets the id status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstIdStatusX(int eqid, int index, int status);
        /// <summary>
        /// Reads the id status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstIdStatus(int eqid, byte[] substid, ref int status);
        /// <summary>
        /// Reads the id status by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstIdStatus(int eqid, String substid, ref int status);
        /// <summary>
        /// Reads the id status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstIdStatusX(int eqid, int index, ref int status);
        /// <summary>
        /// Sets the usage as an int. In the carrier calls, usage is passed as text instead.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstUsage(int eqid, byte[] substid, int usage);
        /// <summary>
        /// Sets the usage by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstUsage(int eqid, String substid, int usage);
        /// <summary>
        /// Sets the usage by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstUsageX(int eqid, int index, int usage);
        /// <summary>
        /// Reads the usage into usage.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstUsage(int eqid, byte[] substid, ref int usage);
        /// <summary>
        /// Reads the usage by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstUsage(int eqid, String substid, ref int usage);
        /// <summary>
        /// Reads the usage by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstUsageX(int eqid, int index, ref int usage);
        /// <summary>
        /// Sets the substrate type code by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstType(int eqid, byte[] substid, int stype);
        /// <summary>
        /// Sets the type by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstType(int eqid, String substid, int stype);
        /// <summary>
        /// Sets the type by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstTypeX(int eqid, int index, int stype);
        /// <summary>
        /// Reads the type by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstType(int eqid, byte[] substid, ref int stype);
        /// <summary>
        /// Reads the type by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstType(int eqid, String substid, ref int stype);
        /// <summary>
        /// Reads the type by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstTypeX(int eqid, int index, ref int stype);
        /// <summary>
        /// Writes the location history from a TSUBST_LOC_HIST passed by address.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLocHistory(int eqid, byte[] substid, ref TSUBST_LOC_HIST hinfo);
        /// <summary>
        /// Same history write with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLocHistory(int eqid, String substid, ref TSUBST_LOC_HIST hinfo);
        /// <summary>
        /// History write by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetSubstLocHistoryX(int eqid, int index, ref TSUBST_LOC_HIST hinfo);
        /// <summary>
        /// Fills a TSUBST_LOC_HIST for a byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLocHistory(int eqid, byte[] substid, ref TSUBST_LOC_HIST hinfo);
        /// <summary>
        /// Fills a TSUBST_LOC_HIST for a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLocHistory(int eqid, String substid, ref TSUBST_LOC_HIST hinfo);
        /// <summary>
        /// Fills a TSUBST_LOC_HIST by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstLocHistoryX(int eqid, int index, ref TSUBST_LOC_HIST hinfo);
        /// <summary>
        /// Adds one history record. The location and both times go as separate raw byte buffers,
        /// each needing its own terminator if the native side reads C strings.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAddSubstLocHistory(int eqid, byte[] substid, byte[] loc, byte[] time_in, byte[] time_out);
        /// <summary>
        /// Same addition with every value as a String. Each one is copied to its own temporary ANSI
        /// buffer for the call.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAddSubstLocHistory(int eqid, String substid, String loc, String time_in, String time_out);
        /// <summary>
        /// Adds a history record by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAddSubstLocHistoryX(int eqid, int index, byte[] loc, byte[] time_in, byte[] time_out);
        /// <summary>
        /// Writes the number of history records into count. This is useful for sizing before
        /// reading the history.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstHistCount(int eqid, byte[] substid, ref int count);
        /// <summary>
        /// History count with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstHistCount(int eqid, String substid, ref int count);
        /// <summary>
        /// History count by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstHistCountX(int eqid, int index, ref int count);
        /// <summary>
        /// A native pointer to the substrate list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSubstList(int eqid, ref IntPtr list);

        /*-----------------------------------------------------
        GEM API - CONTROL JOB
        ------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjCount(int eqid);
        /// <summary>
        /// Allocates a control job entry for a byte id and writes its slot index back.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocCjInfo(int eqid, byte[] cjid, ref int index);
        /// <summary>
        /// Same allocation with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocCjInfo(int eqid, String cjid, ref int index);
        /// <summary>
        /// Writes control job details from a TOBJ_INFO. This is the same struct type that
        /// GemSendS14F9 sends.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCjInfo(int eqid, ref TOBJ_INFO pinfo);
        /// <summary>
        /// Writes control job details into slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCjInfoX(int eqid, int index, ref TOBJ_INFO pinfo);
        /// <summary>
        /// Fills a TOBJ_INFO for a byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjInfo(int eqid, byte[] cjid, ref TOBJ_INFO pinfo);
        /// <summary>
        /// Fills a TOBJ_INFO for a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjInfo(int eqid, String cjid, ref TOBJ_INFO pinfo);
        /// <summary>
        /// Fills a TOBJ_INFO from slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjInfoX(int eqid, int index, ref TOBJ_INFO pinfo);
        /// <summary>
        /// Deletes a control job by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelCjInfo(int eqid, byte[] cjid);
        /// <summary>
        /// Deletes a control job by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelCjInfo(int eqid, String cjid);
        /// <summary>
        /// Deletes a control job by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelCjInfoX(int eqid, int index);
        /// <summary>
        /// Maps an index to its control job id. cjid is unsized.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjId(int eqid, int index, byte[] cjid);
        /// <summary>
        /// Maps a byte id to its slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjIdIndex(int eqid, byte[] cjid, ref int index);
        /// <summary>
        /// Same lookup with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjIdIndex(int eqid, String cjid, ref int index);
        /// <summary>
        /// Sets the control job state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCjState(int eqid, byte[] cjid, int state);
        /// <summary>
        /// Sets the state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCjState(int eqid, String cjid, int state);
        /// <summary>
        /// Sets the state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetCjStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjState(int eqid, byte[] cjid, ref int state);
        /// <summary>
        /// Reads the state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjState(int eqid, String cjid, ref int state);
        /// <summary>
        /// Reads the state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjStateX(int eqid, int index, ref int state);
        /// <summary>
        /// A native pointer to the control job list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCjList(int eqid, ref IntPtr list);

        /*-----------------------------------------------------
        GEM API - PROCESS JOB
        ------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjCount(int eqid);
        /// <summary>
        /// Allocates a process job entry for a byte id and writes its slot index back.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocPrjInfo(int eqid, byte[] prjid, ref int index);
        /// <summary>
        /// Same allocation with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocPrjInfo(int eqid, String prjid, ref int index);
        /// <summary>
        /// Writes process job details from a TPRJ_INFO. This is the same struct type that
        /// GemSendS16F11 sends.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPrjInfo(int eqid, ref TPRJ_INFO pinfo);
        /// <summary>
        /// Writes process job details into slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPrjInfoX(int eqid, int index, ref TPRJ_INFO pinfo);
        /// <summary>
        /// Fills a TPRJ_INFO for a byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjInfo(int eqid, byte[] prjid, ref TPRJ_INFO pinfo);
        /// <summary>
        /// Fills a TPRJ_INFO for a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjInfo(int eqid, String prjid, ref TPRJ_INFO pinfo);
        /// <summary>
        /// Fills a TPRJ_INFO from slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjInfoX(int eqid, int index, ref TPRJ_INFO pinfo);
        /// <summary>
        /// Deletes a process job by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelPrjInfo(int eqid, byte[] prjid);
        /// <summary>
        /// Deletes a process job by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelPrjInfo(int eqid, String prjid);
        /// <summary>
        /// Deletes a process job by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelPrjInfoX(int eqid, int index);
        /// <summary>
        /// Maps an index to its process job id. prjid is unsized.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjId(int eqid, int index, byte[] prjid);
        /// <summary>
        /// Maps a byte id to its slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjIdIndex(int eqid, byte[] prjid, ref int index);
        /// <summary>
        /// Same lookup with a String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjIdIndex(int eqid, String prjid, ref int index);
        /// <summary>
        /// Sets the process job state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPrjState(int eqid, byte[] prjid, int state);
        /// <summary>
        /// Sets the state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPrjState(int eqid, String prjid, int state);
        /// <summary>
        /// Sets the state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPrjStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjState(int eqid, byte[] prjid, ref int state);
        /// <summary>
        /// Reads the state by String id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjState(int eqid, String prjid, ref int state);
        /// <summary>
        /// Reads the state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjStateX(int eqid, int index, ref int state);
        /// <summary>
        /// A native pointer to the process job list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPrjList(int eqid, ref IntPtr list);

        /*-----------------------------------------------------
        GEM API - SECSI Message
        ------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetCommDeviceStatus(int device);
        /// <summary>
        /// Returns an int per eqid. GemGetCommDeviceStatus above takes a device number instead of
        /// an eqid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEqCommDevice(int eqid);
        /// <summary>
        /// The only declaration here with the Eng prefix. It takes a port number rather than an
        /// eqid.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int EngGetCommPortStatus(int port);
        /// <summary>
        /// Returns the communication state for eqid directly as the int result.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetEqCommState(int eqid);


        /*-----------------------------------------------------
        초기화
        ------------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemEnable(int eqid, CallbackDefault callback, uint upara);
        /// <summary>
        /// Pointer-sized upara with the Ptr delegate type. As with every callback here, keep that
        /// delegate referenced until the native side no longer uses it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemEnable(int eqid, CallbackDefaultPtr callback, IntPtr upara);
        /// <summary>
        /// Cancels an enable request for eqid. Only the id goes across.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCancelEnable(int eqid);

        //.Disable API
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDisable(int eqid, uint ceid, CallbackDefault DisableCallback, uint upara);
        /// <summary>
        /// Pointer-sized flavour of GemDisable. ceid is passed alongside the eqid, and the callback
        /// delegate must stay alive while it is pending.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDisable(int eqid, uint ceid, CallbackDefaultPtr DisableCallback, IntPtr upara);


        /*--------------------------------------------------
        GEM Event
        ---------------------------------------------------*/

        //@ Alarm 및 이벤트 통지
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemNotifyAlarm(int eqid, uint alid, int on_off, CallbackNotifyAlarm AlarmCallback, uint upara);
        /// <summary>
        /// Pointer-sized flavour of GemNotifyAlarm. on_off is an int by value, and the
        /// CallbackNotifyAlarmPtr delegate must stay referenced until it has run.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemNotifyAlarm(int eqid, uint alid, int on_off, CallbackNotifyAlarmPtr AlarmCallback, IntPtr upara);

        /// <summary>
        /// Reports collection event ceid, with a 32-bit upara and a CallbackNotifyEvent delegate.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemNotifyEvent(int eqid, uint ceid, CallbackNotifyEvent NEventCallback, uint upara);
        /// <summary>
        /// Same export with the Ptr delegate type and a pointer-sized upara.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemNotifyEvent(int eqid, uint ceid, CallbackNotifyEventPtr NEventCallback, IntPtr upara);
        /// <summary>
        /// A separate native export from GemNotifyEvent, with the same argument shape as its 32-bit
        /// overload, including the CallbackNotifyEvent delegate type.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemNotifyAnEvent(int eqid, uint ceid, CallbackNotifyEvent PrilavelEndNotifyEvent, uint upara);

        /*--------------------------------------------------
        Secs Message
        ---------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemRegSecsMsg(int eqid, int stream, int function, int queue_flag, CallbackDefault Callback);
        /// <summary>
        /// Same export as the overload above, with an int in the callback position instead of a
        /// delegate. No managed function pointer is created, so there is no delegate lifetime to
        /// manage.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemRegSecsMsg(int eqid, int stream, int function, int queue_flag, int Callback);
        /// <summary>
        /// Returns an int for eqid. Only the id goes across.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemCheckMsgQueueList(int eqid);

        /*--------------------------------------------------
        Message Generator
        ---------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS1F3(int eqid, ref uint svid_list, int count, ref TV_VALUE_LIST val_list, CallbackS1F3 callback, uint upara);
        /// <summary>
        /// Array overload of the S1F3 Selected Equipment Status Request sender. svid_list goes as a
        /// pointer to its first element, so count must not exceed svid_list.Length. The reply
        /// values are written into val_list through its address. The overload above takes ref uint
        /// instead, which works when passed ref ids[0].
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS1F3(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] svid_list, int count, ref TV_VALUE_LIST val_list, CallbackS1F3Ptr callback, IntPtr upara);
        /// <summary>
        /// Same S1F3 send, with the reply list in caller-owned unmanaged memory that must outlive
        /// the exchange.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS1F3(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] svid_list, int count, IntPtr val_list, CallbackS1F3Ptr callback, IntPtr upara);


        //GEM_S1F11
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS1F11(int eqid, ref uint svid_list, int count, ref TSV_NAME_LIST name_list, CallbackS1F11 callback, uint upara);
        /// <summary>
        /// S1F11 Status Variable Namelist Request, array form. count must stay within
        /// svid_list.Length, and the names are written into name_list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS1F11(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] svid_list, int count, ref TSV_NAME_LIST name_list, CallbackS1F11Ptr callback, IntPtr upara);
        /// <summary>
        /// Same S1F11 send, with the result area in caller-owned unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS1F11(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] svid_list, int count, IntPtr name_list, CallbackS1F11Ptr callback, IntPtr upara);

        //GEM_S2F13
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F13(int eqid, ref uint ecid_list, int count, ref TV_VALUE_LIST val_list, CallbackS2F13 callback, uint upara);
        /// <summary>
        /// S2F13 Equipment Constant Request, array form. The ids go as a pointer to the first
        /// element, and values come back into val_list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F13(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] ecid_list, int count, ref TV_VALUE_LIST val_list, CallbackS2F13Ptr callback, IntPtr upara);
        /// <summary>
        /// S2F13 with the value list in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F13(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] ecid_list, int count, IntPtr val_list, CallbackS2F13Ptr callback, IntPtr upara);

        //GEM_S2F15
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F15(int eqid, ref TV_VALUE_LIST ecid_list, ref int eac, CallbackS2F15 callback, uint upara);
        /// <summary>
        /// S2F15 New Equipment Constant Send, pointer-flavoured. The ids and values travel in one
        /// TV_VALUE_LIST, and EAC comes back through eac.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F15(int eqid, ref TV_VALUE_LIST ecid_list, ref int eac, CallbackS2F15Ptr callback, IntPtr upara);
        /// <summary>
        /// S2F15 with eac as a raw pointer, so the caller supplies the memory for the acknowledge.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F15(int eqid, ref TV_VALUE_LIST ecid_list, IntPtr eac, CallbackS2F15Ptr callback, IntPtr upara);
        /// <summary>
        /// S2F29 Equipment Constant Namelist Request. ref ids[0] passes the first element's
        /// address, and count tells how many follow.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F29(int eqid, ref uint ecid_list, int count, ref TEC_NAME_LIST name_list, CallbackS2F29 callback, uint upara);
        /// <summary>
        /// S2F29 array form. Keep count within ecid_list.Length.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F29(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] ecid_list, int count, ref TEC_NAME_LIST name_list, CallbackS2F29Ptr callback, IntPtr upara);
        /// <summary>
        /// S2F29 with the name list in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F29(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] ecid_list, int count, IntPtr name_list, CallbackS2F29Ptr callback, IntPtr upara);

        //GEM_S1F15
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS1F15(int eqid, ref int oflack, CallbackS1F15 callback, uint upara);
        /// <summary>
        /// S1F15 Request OFF-LINE, pointer-flavoured. The acknowledge is written through oflack.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS1F15(int eqid, ref int oflack, CallbackS1F15Ptr callback, IntPtr upara);

        //GEM_S1F17
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS1F17(int eqid, ref int onlack, CallbackS1F17 callback, uint upara);
        /// <summary>
        /// S1F17 Request ON-LINE, pointer-flavoured. The acknowledge is written through onlack.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS1F17(int eqid, ref int onlack, CallbackS1F17Ptr callback, IntPtr upara);

        //GEM_S2F17
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F17(int eqid, byte[] ddata, CallbackDefault callback, uint upara);

        //GEM_S2F23
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F23(int eqid, ref TTRACE_INFO info, ref int tiaack, CallbackS2F23 callback, uint upara);
        /// <summary>
        /// S2F23 Trace Initialize Send, pointer-flavoured. The trace settings go by address, and
        /// TIAACK comes back through tiaack.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F23(int eqid, ref TTRACE_INFO info, ref int tiaack, CallbackS2F23Ptr callback, IntPtr upara);

        //GEM_S2F31
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F31(int eqid, byte[] datime, ref int tiack, CallbackS2F31 callback, uint upara);
        /// <summary>
        /// S2F31 Date and Time Set Request. The explicit LPStr matches CharSet.Ansi, so datime goes
        /// as a null-terminated ANSI copy, and TIACK comes back through tiack.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F31(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)]string datime, ref int tiack, CallbackS2F31Ptr callback, IntPtr upara);

        //GEM_S2F33
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F33(int eqid, ref TRP_LIST list, ref int drack, CallbackS2F33 callback, uint upara);
        /// <summary>
        /// S2F33 Define Report, pointer-flavoured. The report definitions go in a TRP_LIST, and
        /// DRACK is written through drack.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F33(int eqid, ref TRP_LIST list, ref int drack, CallbackS2F33Ptr callback, IntPtr upara);

        //GEM_S2F35
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F35(int eqid, ref TCE_LIST list, ref int lrack, CallbackS2F35 callback, uint upara);
        /// <summary>
        /// S2F35 Link Event Report, pointer-flavoured. LRACK is written through lrack.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F35(int eqid, ref TCE_LIST list, ref int lrack, CallbackS2F35Ptr callback, IntPtr upara);

        //GEM_S2F37
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F37(int eqid, ref uint list, int count, int ceed, ref int erack, CallbackS2F37 callback, uint upara);
        /// <summary>
        /// S2F37 Enable/Disable Event Report. The event ids go as a pointer to list[0], count must
        /// stay within list.Length, ceed is passed by value, and ERACK comes back through erack.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F37(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] list, int count, int ceed, ref int erack, CallbackS2F37Ptr callback, IntPtr upara);

        //GEM_S2F41
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F41(int eqid, ref TRCMD_INFO info, ref TRCMD_HERR_INFO erinfo, CallbackS2F41 callback, uint upara);
        /// <summary>
        /// S2F41 Host Command Send, pointer-flavoured. Error details are written into erinfo.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F41(int eqid, ref TRCMD_INFO info, ref TRCMD_HERR_INFO erinfo, CallbackS2F41Ptr callback, IntPtr upara);
        /// <summary>
        /// S2F41 with the error area as caller-owned unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F41(int eqid, ref TRCMD_INFO info, IntPtr erinfo, CallbackS2F41Ptr callback, IntPtr upara);

        //GEM_S2F43
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F43(int eqid, ref TSPOOL_INFO info, ref TSPOOL_ERR_INFO erinfo, CallbackS2F43 callback, uint upara);
        /// <summary>
        /// S2F43 Reset Spooling Streams and Functions, pointer-flavoured. Per-stream errors go into
        /// erinfo.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F43(int eqid, ref TSPOOL_INFO info, ref TSPOOL_ERR_INFO erinfo, CallbackS2F43Ptr callback, IntPtr upara);
        /// <summary>
        /// S2F43 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F43(int eqid, ref TSPOOL_INFO info, IntPtr erinfo, CallbackS2F43Ptr callback, IntPtr upara);

        //GEM_S2F45
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F45(int eqid, ref TLIMIT_LIST info, ref TLIMIT_ERR_LIST erlist, CallbackS2F45 callback, uint upara);
        /// <summary>
        /// S2F45 Define Variable Limit Attributes, pointer-flavoured. The errors list is filled
        /// through erlist.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F45(int eqid, ref TLIMIT_LIST info, ref TLIMIT_ERR_LIST erlist, CallbackS2F45Ptr callback, IntPtr upara);
        /// <summary>
        /// S2F45 with the error list in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F45(int eqid, ref TLIMIT_LIST info, IntPtr erlist, CallbackS2F45Ptr callback, IntPtr upara);

        //GEM_S2F47
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F47(int eqid, ref uint vid_list, int count, ref TLIMIT_RSP_LIST list, CallbackS2F47 callback, uint upara);
        /// <summary>
        /// S2F47 Variable Limit Attribute Request. The array is declared with SizeConst 20 rather
        /// than 32, and count must stay within vid_list.Length.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F47(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 20)] uint[] vid_list, int count, ref TLIMIT_RSP_LIST list, CallbackS2F47Ptr callback, IntPtr upara);
        /// <summary>
        /// S2F47 with the response list in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F47(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 20)] uint[] vid_list, int count, IntPtr list, CallbackS2F47Ptr callback, IntPtr upara);

        //GEM_S2F49
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F49(int eqid, ref TERCMD_INFO info, ref TERCMD_HERR_INFO erinfo, CallbackS2F49 callback, uint upara);
        /// <summary>
        /// S2F49 Enhanced Remote Command, pointer-flavoured. The delegate type here is named
        /// S2F49CallbackPtr.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F49(int eqid, ref TERCMD_INFO info, ref TERCMD_HERR_INFO erinfo, S2F49CallbackPtr callback, IntPtr upara);
        /// <summary>
        /// S2F49 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS2F49(int eqid, ref TERCMD_INFO info, IntPtr erinfo, S2F49CallbackPtr callback, IntPtr upara);

        /*--------------------------------------------------
        Material Transport
        ---------------------------------------------------*/

        //GEM_SEND_S3F17
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F17(int eqid, ref TCACT_INFO info, ref TCACT_ERR_INFO erinfo, CallbackS3F17 callback, uint upara);
        /// <summary>
        /// S3F17 Carrier Action Request, pointer-flavoured. Errors are written into the
        /// TCACT_ERR_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F17(int eqid, ref TCACT_INFO info, ref TCACT_ERR_INFO erinfo, CallbackS3F17Ptr callback, IntPtr upara);
        /// <summary>
        /// S3F17 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F17(int eqid, ref TCACT_INFO info, IntPtr erinfo, CallbackS3F17Ptr callback, IntPtr upara);

        // Pod Support
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F17Pod(int eqid, ref TPACT_INFO info, ref TCACT_ERR_INFO erinfo, CallbackS3F17 callback, uint upara);
        /// <summary>
        /// Pod form of S3F17 on a separate export. It takes a TPACT_INFO but the same error struct
        /// and delegate types as the carrier form.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F17Pod(int eqid, ref TPACT_INFO info, ref TCACT_ERR_INFO erinfo, CallbackS3F17Ptr callback, IntPtr upara);

        //GEM_SEND_S3F23
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F23(int eqid, ref TPORTG_INFO info, ref TCACT_ERR_INFO erinfo, CallbackS3F23 callback, uint upara);
        /// <summary>
        /// S3F23 sender, pointer-flavoured. Its delegate type is named S3F23CallbackPtr.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F23(int eqid, ref TPORTG_INFO info, ref TCACT_ERR_INFO erinfo, S3F23CallbackPtr callback, IntPtr upara);
        /// <summary>
        /// S3F23 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F23(int eqid, ref TPORTG_INFO info, IntPtr erinfo, S3F23CallbackPtr callback, IntPtr upara);

        //GEM_SEND_S3F25
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F25(int eqid, ref TPORT_INFO info, ref TCACT_ERR_INFO erinfo, CallbackS3F25 callback, uint upara);
        /// <summary>
        /// S3F25 sender, pointer-flavoured. It shares the TCACT_ERR_INFO error struct with S3F17.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F25(int eqid, ref TPORT_INFO info, ref TCACT_ERR_INFO erinfo, CallbackS3F25Ptr callback, IntPtr upara);
        /// <summary>
        /// S3F25 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F25(int eqid, ref TPORT_INFO info, IntPtr erinfo, CallbackS3F25Ptr callback, IntPtr upara);

        //GEM_SEND_S3F27
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F27(int eqid, ref TACCESS_INFO info, ref TACCESS_ERR_INFO erinfo, CallbackS3F27 callback, uint upara);
        /// <summary>
        /// S3F27 sender, pointer-flavoured, with its own TACCESS_ERR_INFO error struct.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F27(int eqid, ref TACCESS_INFO info, ref TACCESS_ERR_INFO erinfo, S3F27CallbackPtr callback, IntPtr upara);
        /// <summary>
        /// S3F27 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F27(int eqid, ref TACCESS_INFO info, IntPtr erinfo, S3F27CallbackPtr callback, IntPtr upara);

        // GEM_SEND_S3F35
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS3F35(int eqid, ref TS3F35_INFO info, ref TS3F36_ERR_INFO erinfo, CallbackS3F35 callback, uint upara);

        /*--------------------------------------------------
        Alarm Transmission
        ---------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS5F3(int eqid, uint alid, int aled, int all_flag, ref int ackc5, CallbackS5F3 callback, uint upara);
        /// <summary>
        /// S5F3 Enable/Disable Alarm Send, pointer-flavoured. aled and all_flag go by value, and
        /// ACKC5 is written through ackc5.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS5F3(int eqid, uint alid, int aled, int all_flag, ref int ackc5, CallbackS5F3Ptr callback, IntPtr upara);

        //GEM_S5F5
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS5F5(int eqid, ref uint al_list, int count, ref TAL_S5F6_LIST list, CallbackS5F5 callback, uint upara);
        /// <summary>
        /// S5F5 List Alarms Request with a pointer-sized upara. ref ids[0] passes the first alarm
        /// id's address, and count says how many follow.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS5F5(int eqid, ref uint al_list, int count, ref TAL_S5F6_LIST list, CallbackS5F5Ptr callback, IntPtr upara);
        /// <summary>
        /// S5F5 array form. Keep count within al_list.Length.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS5F5(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] al_list, int count, ref TAL_S5F6_LIST list, CallbackS5F5Ptr callback, IntPtr upara);
        /// <summary>
        /// S5F5 with the reply list in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS5F5(int eqid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeConst = 32)] uint[] al_list, int count, IntPtr list, CallbackS5F5Ptr callback, IntPtr upara);

        /*--------------------------------------------------
        Data Collection Establishment
        ---------------------------------------------------*/

        //GEM_S6F15
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS6F15(int eqid, uint ceid, ref TCE_CONTENT info, CallbackS6F15 callback, uint upara);
        /// <summary>
        /// S6F15 Event Report Request, pointer-flavoured. The report for ceid is written into the
        /// TCE_CONTENT.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS6F15(int eqid, uint ceid, ref TCE_CONTENT info, CallbackS6F15Ptr callback, IntPtr upara);
        /// <summary>
        /// S6F15 with the content area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS6F15(int eqid, uint ceid, IntPtr info, CallbackS6F15Ptr callback, IntPtr upara);

        //GEM_S6F19
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS6F19(int eqid, uint rpid, ref TRP_CONTENT info, CallbackS6F19 callback, uint upara);
        /// <summary>
        /// S6F19 Individual Report Request, pointer-flavoured. The report for rpid is written into
        /// the TRP_CONTENT.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS6F19(int eqid, uint rpid, ref TRP_CONTENT info, CallbackS6F19Ptr callback, IntPtr upara);
        /// <summary>
        /// S6F19 with the content area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS6F19(int eqid, uint rpid, IntPtr info, CallbackS6F19Ptr callback, IntPtr upara);

        //GEM_S6F23
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS6F23(int eqid, int rsdc, ref int rsda, CallbackS6F23 callback, uint upara);
        /// <summary>
        /// S6F23 Request Spooled Data, pointer-flavoured. rsdc goes by value, and RSDA comes back
        /// through rsda.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS6F23(int eqid, int rsdc, ref int rsda, CallbackS6F23Ptr callback, IntPtr upara);

        /*--------------------------------------------------
        Recipe Management
        ---------------------------------------------------*/

        //GEM_S7F17
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F17(int eqid, byte[] ppid, int count, ref int ackc7, CallbackS7F17 callback, uint upara);
        /// <summary>
        /// S7F17 Delete Process Program Send with several ids. Each IntPtr must point to a
        /// null-terminated ANSI string the caller allocated, for example with
        /// Marshal.StringToHGlobalAnsi, and frees after the exchange ends. count gives how many
        /// entries ppid holds.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F17(int eqid, IntPtr[] ppid, int count, ref int ackc7, CallbackS7F17Ptr callback, IntPtr upara);

        //GEM_S7F19
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F19(int eqid, ref TPPID_LIST list, CallbackS7F19 callback, uint upara);
        /// <summary>
        /// S7F19 Current EPPD Request, pointer-flavoured. The id list is written into the
        /// TPPID_LIST.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F19(int eqid, ref TPPID_LIST list, CallbackS7F19Ptr callback, IntPtr upara);
        /// <summary>
        /// S7F19 with the list area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F19(int eqid, IntPtr list, CallbackS7F19Ptr callback, IntPtr upara);

        //GEM_S7F23
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemSendS7F23Ext")]
        public static extern int GemSendS7F23(int eqid, ref TFPP_INFO info, ref int ackc7, CallbackS7F23 callback, uint upara);
        /// <summary>
        /// S7F23 Formatted Process Program Send, bound to the GemSendS7F23 export and taking only
        /// the program id as a String. The TFPP_INFO overloads use the Ext export instead.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F23(int eqid, String ppid, ref int ackc7, CallbackS7F23 callback, uint upara);
        /// <summary>
        /// Same export with a byte id. This overload pairs the CallbackS7F23 delegate with a
        /// pointer-sized upara.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F23(int eqid, byte[] ppid, ref int ackc7, CallbackS7F23 callback, IntPtr upara);

        /// <summary>
        /// EntryPoint binds this overload to GemSendS7F23Ext, which takes the full TFPP_INFO by
        /// address together with the Ptr delegate type.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemSendS7F23Ext")]
        public static extern int GemSendS7F23(int eqid, ref TFPP_INFO info, ref int ackc7, CallbackS7F23Ptr callback, IntPtr upara);
        /// <summary>
        /// GemSendS7F23 export with a String id and the Ptr delegate type. Here upara is 32-bit.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F23(int eqid, String ppid, ref int ackc7, CallbackS7F23Ptr callback, uint upara);
        /// <summary>
        /// GemSendS7F23 export with a byte id, the Ptr delegate type and a pointer-sized upara.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F23(int eqid, byte[] ppid, ref int ackc7, CallbackS7F23Ptr callback, IntPtr upara);

        //GEM_S7F25
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F25(int eqid, String ppid, ref TFPP_INFO ppinfo, CallbackS7F25 callback, uint upara);
        /// <summary>
        /// S7F25 Formatted Process Program Request with a byte id. The program is written into
        /// ppinfo.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F25(int eqid, byte[] ppid, ref TFPP_INFO ppinfo, CallbackS7F25 callback, uint upara);
        /// <summary>
        /// S7F25 with the result area in unmanaged memory that must outlive the exchange.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F25(int eqid, String ppid, IntPtr ppinfo, CallbackS7F25Ptr callback, IntPtr upara);
        /// <summary>
        /// S7F25 with a String id and the Ptr delegate type.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F25(int eqid, String ppid, ref TFPP_INFO ppinfo, CallbackS7F25Ptr callback, IntPtr upara);
        /// <summary>
        /// S7F25 with a byte id and the Ptr delegate type.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F25(int eqid, byte[] ppid, ref TFPP_INFO ppinfo, CallbackS7F25Ptr callback, IntPtr upara);

        //GEM_S7F1
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F1(int eqid, byte[] ppid, uint length, ref int ackc7, CallbackS7F1 callback, uint upara);
        /// <summary>
        /// S7F1 Process Program Load Inquire with a String id. length goes by value, and ACKC7
        /// comes back through ackc7.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F1(int eqid, String ppid, uint length, ref int ackc7, CallbackS7F1Ptr callback, IntPtr upara);

        //GEM_S7F3
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F3(int eqid, byte[] ppid, ref int ackc7, CallbackS7F3 callback, uint upara);
        /// <summary>
        /// S7F3 Process Program Send with a String id. ACKC7 is written through ackc7.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F3(int eqid, String ppid, ref int ackc7, CallbackS7F3Ptr callback, IntPtr upara);
        /// <summary>
        /// EntryPoint binds this overload to GemSendS7F3_Ext, which takes a whole TPP_INFO instead
        /// of an id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi, EntryPoint = "GemSendS7F3_Ext")]
        public static extern int GemSendS7F3(int eqid, ref TPP_INFO info, ref int ackc7, CallbackS7F3Ptr callback, IntPtr upara);

        //GEM_S7F5
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F5(int eqid, byte[] ppid, ref TPP_INFO ppinfo, CallbackS7F5 callback, uint upara);
        /// <summary>
        /// S7F5 Process Program Request with a String id. The body is written into the TPP_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F5(int eqid, String ppid, ref TPP_INFO ppinfo, CallbackS7F5Ptr callback, IntPtr upara);
        /// <summary>
        /// S7F5 with the result area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F5(int eqid, String ppid, IntPtr ppinfo, CallbackS7F5Ptr callback, IntPtr upara);

        //GEM_S7F27
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F27(int eqid, ref TPP_PVS_LIST list, CallbackS7F27 callback, uint upara);
        /// <summary>
        /// S7F27 Process Program Verification Send, pointer-flavoured.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F27(int eqid, ref TPP_PVS_LIST list, CallbackS7F27Ptr callback, IntPtr upara);
        /// <summary>
        /// S7F27 with the list in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F27(int eqid, IntPtr list, CallbackS7F27Ptr callback, IntPtr upara);

        //GEM_S7F29
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F29(int eqid, uint length, ref int ppgnt, CallbackS7F29 callback, uint upara);
        /// <summary>
        /// S7F29 Process Program Verification Inquire. length goes by value, and PPGNT comes back
        /// through ppgnt.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS7F29(int eqid, uint length, ref int ppgnt, CallbackS7F29Ptr callback, IntPtr upara);

        /*--------------------------------------------------
        Terminal Services
        ---------------------------------------------------*/

        //GEM_TERM_TEXT
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemTerminalText(int eqid, int tid, byte[] text, CallbackDefault TerminalCallback, uint upara);
        /// <summary>
        /// Same export as the overload above. The only difference is that upara is pointer-sized
        /// here.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemTerminalText(int eqid, int tid, byte[] text, CallbackDefault TerminalCallback, IntPtr upara);

        //GEM_S10F1
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS10F1(int eqid, int tid, byte[] text, ref int ackc10, CallbackS10F1 TerminalCallback, uint upara);
        /// <summary>
        /// S10F1 Terminal Request with the text as a String copied to ANSI. ACKC10 comes back
        /// through ackc10.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS10F1(int eqid, int tid, String text, ref int ackc10, CallbackS10F1Ptr TerminalCallback, IntPtr upara);

        //GEM_S10F3
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS10F3(int eqid, int tid, byte[] text, ref int ackc10, CallbackS10F3 callback, uint upara);
        /// <summary>
        /// S10F3 Terminal Display, Single, with String text.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS10F3(int eqid, int tid, String text, ref int ackc10, CallbackS10F3Ptr callback, IntPtr upara);

        //GEM_S10F5
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS10F5(int eqid, ref TTERMTEXT_INFO info, ref int ackc10, CallbackS10F5 callback, uint upara);
        /// <summary>
        /// S10F5 Terminal Display, Multi-Block, pointer-flavoured. The lines travel in a
        /// TTERMTEXT_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS10F5(int eqid, ref TTERMTEXT_INFO info, ref int ackc10, CallbackS10F5Ptr callback, IntPtr upara);

        /*--------------------------------------------------
        Object Services
        ---------------------------------------------------*/

        //GEM_S14F9
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F9(int eqid, ref TOBJ_INFO info, ref TOBJ_S14_ERR_INFO erinfo, CallbackS14F9 callback, uint upara);
        /// <summary>
        /// S14F9 Create Object Request, pointer-flavoured. Its delegate type is named
        /// GemS14F9PtrCallback.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F9(int eqid, ref TOBJ_INFO info, ref TOBJ_S14_ERR_INFO erinfo, GemS14F9PtrCallback callback, IntPtr upara);
        /// <summary>
        /// S14F9 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F9(int eqid, ref TOBJ_INFO info, IntPtr erinfo, GemS14F9PtrCallback callback, IntPtr upara);

        //GEM_S14F11
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F11(int eqid, ref TOBJ_INFO info, ref TOBJ_S14_ERR_INFO erinfo, CallbackS14F11 callback, uint upara);
        /// <summary>
        /// S14F11 Delete Object Request, pointer-flavoured.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F11(int eqid, ref TOBJ_INFO info, ref TOBJ_S14_ERR_INFO erinfo, CallbackS14F11Ptr callback, IntPtr upara);
        /// <summary>
        /// S14F11 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F11(int eqid, ref TOBJ_INFO info, IntPtr erinfo, CallbackS14F11Ptr callback, IntPtr upara);

        //GEM_S14F19
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F19(int eqid, ref TS14F19_INFO info, ref TS14F20_ERR_INFO erinfo, CallbackS14F19 callback, uint upara);
        /// <summary>
        /// S14F19 sender, pointer-flavoured, with TS14F20_ERR_INFO as its error struct.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F19(int eqid, ref TS14F19_INFO info, ref TS14F20_ERR_INFO erinfo, CallbackS14F19Ptr callback, IntPtr upara);

        //GEM_S14F19_RTC
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F19_Rtc(int eqid, ref TRACT_INFO info, ref TRACT_ERR_INFO erinfo, CallbackS14F19_Rtc callback, uint upara);
        /// <summary>
        /// RTC flavour of S14F19 on a separate export. It takes TRACT_INFO and TRACT_ERR_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F19_Rtc(int eqid, ref TRACT_INFO info, ref TRACT_ERR_INFO erinfo, CallbackS14F19_RtcPtr callback, IntPtr upara);

        //GEM_S14F21
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F21(int eqid, ref TS14F21_INFO info, ref int dataack, CallbackS14F21 callback, uint upara);
        /// <summary>
        /// S14F21 sender, pointer-flavoured. DATAACK comes back through dataack.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS14F21(int eqid, ref TS14F21_INFO info, ref int dataack, CallbackS14F21Ptr callback, IntPtr upara);

        //GEM_S15F13
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F13(int eqid, ref TRCP_INFO info, int updt_flag, ref TRCP_ERR_INFO erinfo, CallbackS15F13 callback, uint upara);
        /// <summary>
        /// S15F13 sender, pointer-flavoured. updt_flag goes by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F13(int eqid, ref TRCP_INFO info, int updt_flag, ref TRCP_ERR_INFO erinfo, GemS15F13PtrCallback callback, IntPtr upara);
        /// <summary>
        /// S15F13 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F13(int eqid, ref TRCP_INFO info, int updt_flag, IntPtr erinfo, GemS15F13PtrCallback callback, IntPtr upara);

        //GEM_S15F3
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F3(int eqid, byte[] rmnsspec, int rmnscmd, ref TRCP_ERR_INFO erinfo, CallbackS15F3 callback, uint upara);
        /// <summary>
        /// S15F3 with a String rmnsspec, and rmnscmd by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F3(int eqid, String rmnsspec, int rmnscmd, ref TRCP_ERR_INFO erinfo, GemS15F3PtrCallback callback, IntPtr upara);
        /// <summary>
        /// S15F3 with a String spec and the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F3(int eqid, String rmnsspec, int rmnscmd, IntPtr erinfo, GemS15F3PtrCallback callback, IntPtr upara);
        /// <summary>
        /// S15F3 with a byte spec and the pointer-sized callback form.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F3(int eqid, byte[] rmnsspec, int rmnscmd, ref TRCP_ERR_INFO erinfo, GemS15F3PtrCallback callback, IntPtr upara);
        /// <summary>
        /// S15F3 with a byte spec and the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F3(int eqid, byte[] rmnsspec, int rmnscmd, IntPtr erinfo, GemS15F3PtrCallback callback, IntPtr upara);

        //GEM_S15F5
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F5(int eqid, byte[] rmnsspec, byte[] rmnewns, ref TRCP_ERR_INFO erinfo, CallbackS15F5 callback, uint upara);
        /// <summary>
        /// S15F5 with both namespace names as Strings, each copied to ANSI.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F5(int eqid, String rmnsspec, String rmnewns, ref TRCP_ERR_INFO erinfo, CallbackS15F5Ptr callback, IntPtr upara);
        /// <summary>
        /// S15F5 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F5(int eqid, String rmnsspec, String rmnewns, IntPtr erinfo, CallbackS15F5Ptr callback, IntPtr upara);

        //GEM_S15F7
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F7(int eqid, byte[] objspec, ref TRCP_S15F8_INFO erinfo, CallbackS15F7 callback, uint upara);
        /// <summary>
        /// S15F7 with objspec as a String. Results go into the TRCP_S15F8_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F7(int eqid, String objspec, ref TRCP_S15F8_INFO erinfo, CallbackS15F7Ptr callback, IntPtr upara);
        /// <summary>
        /// S15F7 with the result area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F7(int eqid, String objspec, IntPtr erinfo, CallbackS15F7Ptr callback, IntPtr upara);

        //GEM_S15F9
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F9(int eqid, byte[] rcpspec, ref TRCP_S15F10_INFO erinfo, CallbackS15F9 callback, uint upara);
        /// <summary>
        /// S15F9 with rcpspec as a String. Results go into the TRCP_S15F10_INFO.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F9(int eqid, String rcpspec, ref TRCP_S15F10_INFO erinfo, CallbackS15F9Ptr callback, IntPtr upara);
        /// <summary>
        /// S15F9 with the result area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F9(int eqid, String rcpspec, IntPtr erinfo, CallbackS15F9Ptr callback, IntPtr upara);

        //GEM_S15F17
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F17(int eqid, byte[] rcpspec, int rcpseccode, ref TRCP_S15F18_INFO erinfo, CallbackS15F17 callback, uint upara);
        /// <summary>
        /// S15F17 with rcpspec as a String and rcpseccode by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F17(int eqid, String rcpspec, int rcpseccode, ref TRCP_S15F18_INFO erinfo, GemS15F17PtrCallback callback, IntPtr upara);
        /// <summary>
        /// S15F17 with the result area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS15F17(int eqid, String rcpspec, int rcpseccode, IntPtr erinfo, GemS15F17PtrCallback callback, IntPtr upara);

        /*--------------------------------------------------
        Recipe Management Extension
        ---------------------------------------------------*/

        //GEM_S16F5
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F5(int eqid, ref TPRJ_CMD_INFO info, ref TPRJ_CMD_ERR_INFO erinfo, CallbackS16F5 callback, uint upara);
        /// <summary>
        /// S16F5 Process Job Command, pointer-flavoured.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F5(int eqid, ref TPRJ_CMD_INFO info, ref TPRJ_CMD_ERR_INFO erinfo, CallbackS16F5Ptr callback, IntPtr upara);
        /// <summary>
        /// S16F5 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F5(int eqid, ref TPRJ_CMD_INFO info, IntPtr erinfo, CallbackS16F5Ptr callback, IntPtr upara);

        //GEM_S16F11
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F11(int eqid, ref TPRJ_INFO info, ref TPRJ_ERR_INFO erinfo, CallbackS16F11 callback, uint upara);
        /// <summary>
        /// S16F11 Process Job Create Enhanced, pointer-flavoured. It sends the same TPRJ_INFO type
        /// used by GemSetPrjInfo.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F11(int eqid, ref TPRJ_INFO info, ref TPRJ_ERR_INFO erinfo, CallbackS16F11Ptr callback, IntPtr upara);
        /// <summary>
        /// S16F11 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F11(int eqid, ref TPRJ_INFO info, IntPtr erinfo, CallbackS16F11Ptr callback, IntPtr upara);

        //GEM_S16F15
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F15(int eqid, ref TPRJ_LIST list, ref TPRJ_ERR_INFO erinfo, CallbackS16F15 callback, uint upara);
        /// <summary>
        /// S16F15 Process Job Multi Create, pointer-flavoured. The jobs travel in a TPRJ_LIST.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F15(int eqid, ref TPRJ_LIST list, ref TPRJ_ERR_INFO erinfo, CallbackS16F15Ptr callback, IntPtr upara);
        /// <summary>
        /// S16F15 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F15(int eqid, ref TPRJ_LIST list, IntPtr erinfo, CallbackS16F15Ptr callback, IntPtr upara);

        //GEM_S16F17
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F17(int eqid, ref TPRJ_DEQ_INFO info, ref TPRJ_ERR_INFO erinfo, CallbackS16F17 callback, uint upara);
        /// <summary>
        /// S16F17 Process Job Dequeue, pointer-flavoured.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F17(int eqid, ref TPRJ_DEQ_INFO info, ref TPRJ_ERR_INFO erinfo, CallbackS16F17Ptr callback, IntPtr upara);
        /// <summary>
        /// S16F17 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F17(int eqid, ref TPRJ_DEQ_INFO info, IntPtr erinfo, CallbackS16F17Ptr callback, IntPtr upara);

        //GEM_S16F19
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F19(int eqid, ref TPRJ_STATE_LIST list, CallbackS16F19 callback, uint upara);
        /// <summary>
        /// S16F19 sender, pointer-flavoured. The job states are written into the TPRJ_STATE_LIST.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F19(int eqid, ref TPRJ_STATE_LIST list, CallbackS16F19Ptr callback, IntPtr upara);
        /// <summary>
        /// S16F19 with the list area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F19(int eqid, IntPtr list, CallbackS16F19Ptr callback, IntPtr upara);

        //GEM_S16F21
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F21(int eqid, ref int prjobspace, CallbackS16F21 callback, uint upara);
        /// <summary>
        /// S16F21 sender, pointer-flavoured. The space value comes back through prjobspace.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F21(int eqid, ref int prjobspace, CallbackS16F21Ptr callback, IntPtr upara);

        //GEM_S16F27
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F27(int eqid, ref TCJ_CMD_INFO info, ref TCJ_CMD_ERR_INFO erinfo, CallbackS16F27 callback, uint upara);
        /// <summary>
        /// S16F27 Control Job Command, pointer-flavoured.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F27(int eqid, ref TCJ_CMD_INFO info, ref TCJ_CMD_ERR_INFO erinfo, CallbackS16F27Ptr callback, IntPtr upara);
        /// <summary>
        /// S16F27 with the error area in unmanaged memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSendS16F27(int eqid, ref TCJ_CMD_INFO info, IntPtr erinfo, CallbackS16F27Ptr callback, IntPtr upara);

        /*--------------------------------------------------
        Secs Message Management
        ---------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemRegMsgFunc(int eqid, int stream, int function);
        /// <summary>
        /// Fills the caller's TMSG_QUEUE_INFO for eqid through its address.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSecsMsgReq(int eqid, ref TMSG_QUEUE_INFO msg);
        /// <summary>
        /// Declared void. count goes by value, and evt is a 32-bit value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern void GemInitSecsMsgReq(int eqid, int count, uint evt);
        /// <summary>
        /// Same export with evt passed as a pointer-sized value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern void GemInitSecsMsgReq(int eqid, int count, IntPtr evt);

        /*--------------------------------------------------
        GEM API - Remote Trace Control
        ---------------------------------------------------*/

        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocRtcInfo(int eqid, byte[] rtcid, ref int index);
        /// <summary>
        /// Writes RTC details from a TRTC_INFO. RTC calls take byte ids only, with no String
        /// overloads.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcInfo(int eqid, ref TRTC_INFO cinfo);
        /// <summary>
        /// Writes RTC details into the slot index that GemAllocRtcInfo wrote back.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcInfoX(int eqid, int index, ref TRTC_INFO cinfo);
        /// <summary>
        /// Fills a TRTC_INFO for a byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcInfo(int eqid, byte[] rtcid, ref TRTC_INFO cinfo);
        /// <summary>
        /// Fills a TRTC_INFO from slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcInfoX(int eqid, int index, ref TRTC_INFO cinfo);
        /// <summary>
        /// Deletes an RTC entry by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelRtcInfo(int eqid, byte[] rtcid);
        /// <summary>
        /// Deletes an RTC entry by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelRtcInfoX(int eqid, int index);
        /// <summary>
        /// Maps an index to its RTC id. rtcid is unsized.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcId(int eqid, int index, byte[] rtcid);
        /// <summary>
        /// Maps a byte id to its slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcIdIndex(int eqid, byte[] rtcid, ref int index);
        /// <summary>
        /// Sets the RTC state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcState(int eqid, byte[] rtcid, int state);
        /// <summary>
        /// Sets the RTC state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the RTC state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcState(int eqid, byte[] rtcid, ref int state);
        /// <summary>
        /// Reads the RTC state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcStateX(int eqid, int index, ref int state);
        /// <summary>
        /// Sets the exposure count by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcExpoCount(int eqid, byte[] rtcid, int expo_count);
        /// <summary>
        /// Sets the exposure count by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcExpoCountX(int eqid, int index, int expo_count);
        /// <summary>
        /// Reads the exposure count into expo_count.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcExpoCount(int eqid, byte[] rtcid, ref int expo_count);
        /// <summary>
        /// Reads the exposure count by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcExpoCountX(int eqid, int index, ref int expo_count);
        /// <summary>
        /// Sets the qualify time by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcQualifyTime(int eqid, byte[] rtcid, int q_time);
        /// <summary>
        /// Sets the qualify time by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcQualifyTimeX(int eqid, int index, int q_time);
        /// <summary>
        /// Reads the qualify time into q_time.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcQualifyTime(int eqid, byte[] rtcid, ref int q_time);
        /// <summary>
        /// Reads the qualify time by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcQualifyTimeX(int eqid, int index, ref int q_time);
        /// <summary>
        /// Sets the id status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcIdStatus(int eqid, byte[] rtcid, int state);
        /// <summary>
        /// Sets the id status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcIdStatusX(int eqid, int index, int state);
        /// <summary>
        /// Reads the id status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcIdStatus(int eqid, byte[] rtcid, ref int state);
        /// <summary>
        /// Reads the id status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcIdStatusX(int eqid, int index, ref int state);
        /// <summary>
        /// Sets the allocation status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcAllocStatus(int eqid, byte[] rtcid, int alloc_status);
        /// <summary>
        /// Sets the allocation status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcAllocStatusX(int eqid, int index, int alloc_status);
        /// <summary>
        /// Reads the allocation status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcAllocStatus(int eqid, byte[] rtcid, ref int alloc_status);
        /// <summary>
        /// Reads the allocation status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcAllocStatusX(int eqid, int index, ref int alloc_status);
        /// <summary>
        /// Sets the location with both values as raw bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcLocation(int eqid, byte[] rtcid, byte[] location);
        /// <summary>
        /// Sets the location by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcLocationX(int eqid, int index, byte[] location);
        /// <summary>
        /// Reads the location into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcLocation(int eqid, byte[] rtcid, byte[] location);
        /// <summary>
        /// Reads the location by slot index into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcLocationX(int eqid, int index, byte[] location);
        /// <summary>
        /// A native pointer to the RTC list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcList(int eqid, ref IntPtr list);
        /// <summary>
        /// Sets the type text with both values as raw bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcType(int eqid, byte[] rtcid, byte[] type);
        /// <summary>
        /// Sets the type by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetRtcTypeX(int eqid, int index, byte[] type);
        /// <summary>
        /// Reads the type into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcType(int eqid, byte[] rtcid, byte[] type);
        /// <summary>
        /// Reads the type by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRtcTypeX(int eqid, int index, byte[] type);

        /*--------------------------------------------------
        Remote Pod Management
        ---------------------------------------------------*/
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAllocPodInfo(int eqid, byte[] podid, ref int index);
        /// <summary>
        /// Writes pod details from a TPOD_INFO. Pod calls take byte ids only.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodInfo(int eqid, ref TPOD_INFO cinfo);
        /// <summary>
        /// Writes pod details into the slot index that GemAllocPodInfo wrote back.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodInfoX(int eqid, int index, ref TPOD_INFO cinfo);
        /// <summary>
        /// Fills a TPOD_INFO for a byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodInfo(int eqid, byte[] podid, ref TPOD_INFO cinfo);
        /// <summary>
        /// Fills a TPOD_INFO from slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodInfoX(int eqid, int index, ref TPOD_INFO cinfo);
        /// <summary>
        /// Deletes a pod by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelPodInfo(int eqid, byte[] podid);
        /// <summary>
        /// Deletes a pod by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemDelPodInfoX(int eqid, int index);
        /// <summary>
        /// Maps an index to its pod id. podid is unsized.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodId(int eqid, int index, byte[] podid);
        /// <summary>
        /// Maps a byte id to its slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodIdIndex(int eqid, byte[] podid, ref int index);
        /// <summary>
        /// Sets the pod state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodState(int eqid, byte[] podid, int state);
        /// <summary>
        /// Sets the pod state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodStateX(int eqid, int index, int state);
        /// <summary>
        /// Reads the pod state by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodState(int eqid, byte[] podid, ref int state);
        /// <summary>
        /// Reads the pod state by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodStateX(int eqid, int index, ref int state);
        /// <summary>
        /// Sets the capacity by value.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodCapacity(int eqid, byte[] podid, int capacity);
        /// <summary>
        /// Sets the capacity by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodCapacityX(int eqid, int index, int capacity);
        /// <summary>
        /// Reads the capacity into capacity.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodCapacity(int eqid, byte[] podid, ref int capacity);
        /// <summary>
        /// Reads the capacity by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodCapacityX(int eqid, int index, ref int capacity);
        /// <summary>
        /// Sets the id status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodIdStatus(int eqid, byte[] podid, int id_status);
        /// <summary>
        /// Sets the id status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodIdStatusX(int eqid, int index, int id_status);
        /// <summary>
        /// Reads the id status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodIdStatus(int eqid, byte[] podid, ref int id_status);
        /// <summary>
        /// Reads the id status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodIdStatusX(int eqid, int index, ref int id_status);
        /// <summary>
        /// Sets the access status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodAccessStatus(int eqid, byte[] podid, int acc_status);
        /// <summary>
        /// Sets the access status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodAccessStatusX(int eqid, int index, int acc_status);
        /// <summary>
        /// Reads the access status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodAccessStatus(int eqid, byte[] podid, ref int acc_status);
        /// <summary>
        /// Reads the access status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodAccessStatusX(int eqid, int index, ref int acc_status);
        /// <summary>
        /// Sets the slot id at position order as raw bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodSlotid(int eqid, byte[] podid, int order, byte[] slotid);
        /// <summary>
        /// Per-position slot id write by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodSlotidX(int eqid, int index, int order, byte[] slotid);
        /// <summary>
        /// Reads the slot id at order into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodSlotid(int eqid, byte[] podid, int order, byte[] slotid);
        /// <summary>
        /// Reads the slot id at order by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodSlotidX(int eqid, int index, int order, byte[] slotid);
        /// <summary>
        /// Sets the location with raw bytes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodLocation(int eqid, byte[] podid, byte[] location);
        /// <summary>
        /// Sets the location by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodLocationX(int eqid, int index, byte[] location);
        /// <summary>
        /// Reads the location into an unsized buffer.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodLocation(int eqid, byte[] podid, byte[] location);
        /// <summary>
        /// Reads the location by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodLocationX(int eqid, int index, byte[] location);
        /// <summary>
        /// Sets the lock status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodLockStatus(int eqid, byte[] podid, int lock_status);
        /// <summary>
        /// Sets the lock status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodLockStatusX(int eqid, int index, int lock_status);
        /// <summary>
        /// Reads the lock status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodLockStatus(int eqid, byte[] podid, ref int lock_status);
        /// <summary>
        /// Reads the lock status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodLockStatusX(int eqid, int index, ref int lock_status);
        /// <summary>
        /// Only the address of slotmap crosses, so to pass the whole map use ref arr[0] of an int
        /// array sized for every slot. GemGetPodCapacity gives one bound to check against.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodAllSlotmap(int eqid, byte[] podid, ref int slotmap);
        /// <summary>
        /// Whole-map write by slot index, with the same ref arr[0] rule.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodAllSlotmapX(int eqid, int index, ref int slotmap);
        /// <summary>
        /// Whole-map read into memory starting at slotmap. Pass ref arr[0] of a presized int array
        /// so the native writes stay inside it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodAllSlotmap(int eqid, byte[] podid, ref int slotmap);
        /// <summary>
        /// Whole-map read by slot index, with the same sizing rule.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodAllSlotmapX(int eqid, int index, ref int slotmap);
        /// <summary>
        /// A native pointer to the pod list is written into list.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodList(int eqid, ref IntPtr list);
        /// <summary>
        /// Sets a single slot map value at order, unlike the whole-map calls above.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodSlotmap(int eqid, byte[] podid, int order, int slotmap);
        /// <summary>
        /// Single-position write by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodSlotmapX(int eqid, int index, int order, int slotmap);
        /// <summary>
        /// Reads a single slot map value at order.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodSlotmap(int eqid, byte[] podid, int order, ref int slotmap);
        /// <summary>
        /// Single-position read by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodSlotmapX(int eqid, int index, int order, ref int slotmap);
        /// <summary>
        /// Sets the slot map status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodSlotmapStatus(int eqid, byte[] podid, int status);
        /// <summary>
        /// Sets the slot map status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetPodSlotmapStatusX(int eqid, int index, int status);
        /// <summary>
        /// Reads the slot map status by byte id.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodSlotmapStatus(int eqid, byte[] podid, ref int status);
        /// <summary>
        /// Reads the slot map status by slot index.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetPodSlotmapStatusX(int eqid, int index, ref int status);


        /***************** Developer Internal Function Declaration ******************/
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemSetMdlnLenFree(int f);
        /// <summary>
        /// Returns an int for eqid. It is one of four calls with the same shape, covering sent and
        /// received requests and responses.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAnySendReqTransaction(int eqid);
        /// <summary>
        /// Same shape as GemAnySendReqTransaction, for received responses.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAnyRecvRspTransaction(int eqid);
        /// <summary>
        /// Same shape, for received requests.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAnyRecvReqTransaction(int eqid);
        /// <summary>
        /// Same shape, for sent responses.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemAnySendRspTransaction(int eqid);

        /// <summary>
        /// buff is caller-owned unmanaged memory. No size is passed, so it must already be large
        /// enough for whatever the native side writes.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetSendReqMgrTabInfo(int eqid, IntPtr buff);
        /// <summary>
        /// Receive-side counterpart of GemGetSendReqMgrTabInfo, with the same unsized buffer rule.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern int GemGetRecvReqMgrTabInfo(int eqid, IntPtr buff);

        /// <summary>
        /// Declared void. log_mode and log_life both go by value, and neither takes an eqid, so the
        /// setting is not tied to one equipment.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dshgemlib64.dll", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
        public static extern void GemSetLogMode(int log_mode, int log_life);
    }
}
