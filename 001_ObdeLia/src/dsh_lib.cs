/*
 * Exposes native functions of dshgemlib64.dll, plus some USER32 and kernel32 calls, as static
 * extern P/Invoke methods, so each member is a direct native call with no managed body. The
 * signatures fall into families per message. Init and Put/Add calls take a structure by ref,
 * together with counts or single items. Encode and Make...Response calls write into a DshMessage
 * using a caller-supplied byte buffer and its length, and Decode calls read a DshMessage into a
 * structure. Overloads that differ only in Byte[], string, StringBuilder or IntPtr parameters
 * share one export, while those given an EntryPoint bind to a differently named export.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public partial class dsh_lib
    {
////////
// Encode (VID list)
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeVidList(
            ref DshMessage smsg,
            int s,
            int f,
            Byte[] buff, int bufflen,
            ref UInt32 list,
            int count
        );

////////
// Generic Command
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeVarValMsg(ref DshMessage smsg, ref TV_VALUE_LIST list);
        /// <summary>
        /// Encoders here take the output buffer as a Byte[] plus a separate length. The marshaler
        /// pins the array and passes only the address of its first byte, so bufflen is the only
        /// size the native side learns, and passing buff.Length keeps the two in step. The
        /// TV_VALUE_LIST goes by address, so the encoder reads the very list the caller built with
        /// DshInitTV_VALUE_LIST and the DshAddTV_VALUE_LIST overloads.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeVarValMsg(
            ref DshMessage smsg,
            int s,
            int f,
            Byte[] buff, int bufflen,
            ref TV_VALUE_LIST list
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTV_VALUE_LIST(ref TV_VALUE_LIST list);
        /// <summary>
        /// count crosses by value, and the list goes by address. Whatever the native side sets in
        /// it therefore lands in the caller's own instance, which the DshAddTV_VALUE_LIST and
        /// DshPutTV_VALUE_LIST_vid calls then take in turn.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTV_VALUE_LIST(ref TV_VALUE_LIST list, int count);
        /// <summary>
        /// In this Byte[] form, value is pinned and passed as a bare pointer to its first byte, and
        /// the marshaler attaches no length. fmt and asize are therefore the only description of
        /// that data the native side receives. Bytes built with BitConverter arrive in the order
        /// BitConverter produced, which is little-endian on x64, because nothing in this call
        /// reorders them.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTV_VALUE_LIST(
            ref TV_VALUE_LIST list, UInt32 vid, int fmt, int asize, Byte[] value
        );
        /// <summary>
        /// This IntPtr form of the same export is for data already in unmanaged memory, such as a
        /// block from Marshal.AllocHGlobal or the address of a pinned GCHandle. The marshaler
        /// passes the address unchanged and neither allocates, pins nor frees anything for it, so
        /// the block must stay valid for the whole call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTV_VALUE_LIST(
            ref TV_VALUE_LIST list, UInt32 vid, int fmt, int asize, IntPtr value
        );

////////
// Discrete variables
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeEcNameMsg(ref DshMessage smsg, ref TEC_NAME_LIST list);
        /// <summary>
        /// The encoders in this class keep one argument order: the message by ref, here two ints,
        /// then the buffer and its length, then the source structure by ref. The EC and SV name
        /// encoders differ only in the list type they take, TEC_NAME_LIST or TSV_NAME_LIST.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeEcNameMsg(
            ref DshMessage smsg,
            int s,
            int f,
            Byte[] buff, int bufflen,
            ref TEC_NAME_LIST list
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTEC_NAME_LIST(ref TEC_NAME_LIST list);
        /// <summary>
        /// This works in the opposite direction to DshEncodeSvNameMsg on the same TSV_NAME_LIST
        /// type, so a list filled from a received message has the shape the encoder reads.
        /// DshFreeTSV_NAME_LIST takes that same type.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeSvNameMsg(ref DshMessage smsg, ref TSV_NAME_LIST list);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeSvNameMsg(
            ref DshMessage smsg,
            int s,
            int f,
            Byte[] buff, int bufflen,
            ref TSV_NAME_LIST list
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTSV_NAME_LIST(ref TSV_NAME_LIST list);
        /// <summary>
        /// The vid comes back as the return value, and two more results come back through ref ints.
        /// fmt and asize are passed as the addresses of the caller's variables, so they hold what
        /// the native side wrote once the call returns. C# requires both to be assigned before the
        /// call, because a ref argument, unlike an out argument, may be read on entry.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern UInt32 DshGetTV_VALUE_LIST_vid(
            ref TV_VALUE_LIST list, int v_order, ref int fmt, ref int asize
        );
        /// <summary>
        /// This setter pairs with DshGetTV_VALUE_LIST_vid and takes the same v_order argument. vid
        /// goes by value as a UInt32, so nothing comes back except the int result.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTV_VALUE_LIST_vid(
            ref TV_VALUE_LIST list, int v_order, UInt32 vid
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTV_INFO(ref TV_INFO info);

        /// <summary>
        /// In SECS-II numbering an odd function is the primary message and the next even function
        /// is its reply. This decoder therefore pairs with DshMakeS2F23Response below, which writes
        /// the S2F24 reply into a caller buffer.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F23(ref DshMessage smsg, ref TTRACE_INFO info);
        /// <summary>
        /// The acknowledge code goes as a plain int ahead of the message, whereas builders such as
        /// DshMakeS2F41Response take structures instead. buff and buff_size follow the same
        /// buffer-then-length rule as the encoders.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS2F23Response(
            int tiaack,
            ref DshMessage smsg,
            Byte[] buff, int buff_size
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS2F23(
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TTRACE_INFO info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTTRACE_INFO(ref TTRACE_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTTRACE_INFO(ref TTRACE_INFO pinfo, ref TTRACE_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshSetupDsper(
            ref TTRACE_INFO info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCheckTraceSV(ref TTRACE_INFO info);
        /// <summary>
        /// In this Byte[] overload, trid and dsper cross as raw byte pointers with nothing
        /// appended. If the native side reads them as C strings, the terminating zero must already
        /// be in each array. Encoding.ASCII.GetBytes on a three-character string yields three bytes
        /// and no terminator.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshInitTTRACE_INFO(
            ref TTRACE_INFO info,
            Byte[] trid,
            Byte[] dsper,
            int totsmp,
            int repgsz,
            int svid_count
        );
        /// <summary>
        /// In this string overload of the same export, each string becomes a temporary
        /// null-terminated ANSI copy that lives only for the call. Changes the native side makes to
        /// those bytes therefore never reach the managed strings. The three counts that follow are
        /// identical in both overloads.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshInitTTRACE_INFO(
            ref TTRACE_INFO info,
            string trid,
            string dsper,
            int totsmp,
            int repgsz,
            int svid_count
        );
        /// <summary>
        /// svid is a UInt32, so an id such as 3000000000, which is above int.MaxValue, passes
        /// through as its plain value with no cast. The order argument stays a signed int.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTTRACE_INFO(
            ref TTRACE_INFO info,
            int order,
            UInt32 svid
        );
        /// <summary>
        /// The string is marshaled as an ANSI copy. Any character outside ASCII is turned into
        /// bytes of the system ANSI code page before the native side sees it, and the result comes
        /// back as an int.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDsperToBin(string dsper);
        /// <summary>
        /// The S2F33 and S2F35 encoders take no extra ints before the buffer: only the message, the
        /// buffer with its length, and the source list by ref. Their decoders take just the message
        /// and the list, with no buffer at all.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS2F33(
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TRP_LIST list
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F33(
            ref DshMessage smsg,
            ref TRP_LIST list
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRP_LIST(ref TRP_LIST list);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRP_INFO(ref TRP_INFO list);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS2F35(
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TCE_LIST list
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F35(
            ref DshMessage smsg,
            ref TCE_LIST list
        );

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCE_LIST(ref TCE_LIST list);

        /// <summary>
        /// Building a TCE_LIST uses three calls that share a ce_order argument. This one takes a
        /// count, DshInitTCE_LINK takes ce_order, ceid and rp_count, and DshAddTCE_LINK takes
        /// ce_order and one rpid per call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]

        public static extern void DshInitTCE_LIST(
                ref TCE_LIST list,
                int count
        );
        [DllImport("dshgemlib64.dll")]

        public static extern int DshInitTCE_LINK(
                ref TCE_LIST list,
                int ce_order,
                UInt32 ceid,
                int rp_count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTCE_LINK(
            ref TCE_LIST list,
            int ce_order,
            UInt32 rpid
        );
        /// <summary>
        /// The TRP_LIST calls follow the TCE_LIST pattern. This one takes the count,
        /// DshInitTRP_LINK takes rp_order, rpid and a count, and DshAddTRP_LINK takes rp_order and
        /// a single vid per call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTRP_LIST(
                ref TRP_LIST list,
                int count
        );
        [DllImport("dshgemlib64.dll")]

        public static extern int DshInitTRP_LINK(
                ref TRP_LIST list,
                int rp_order,
                UInt32 rpid,
                int rp_count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTRP_LINK(
            ref TRP_LIST list,
            int rp_order,
            UInt32 vid
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCE_INFO(ref TCE_INFO info);
////////
// Event report
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS2F37(
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref UInt32 list,
            int count,
            int ceed
        );
        /// <summary>
        /// list, count and ceed are all by ref, so each is the address of a caller variable the
        /// native side may write. To provide room for several ids, pass ref ids[0] of a UInt32[]:
        /// the array is pinned and only its first element's address crosses, with no length
        /// attached. For example, new UInt32[64] offers 64 slots of 4 bytes, 256 bytes in all.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F37(
            ref DshMessage smsg,
            ref UInt32 list,
            ref int count,
            ref int ceed
        );
        // S2F41
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F41(ref DshMessage smsg,
                    ref TRCMD_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS2F41(ref DshMessage smsg,
                     Byte[] buffer, int bufflen,
                     ref TRCMD_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCMD_INFO(ref TRCMD_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCMD_ERR_INFO(ref TRCMD_ERR_INFO info);

        /// <summary>
        /// This builder takes the decoded request as well as the error info, whereas
        /// DshMakeS2F41HResponse below takes only a TRCMD_HERR_INFO. Both write into smsg using the
        /// caller's buff and buff_size.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS2F41Response( ref TRCMD_INFO info,
                          ref TRCMD_ERR_INFO erinfo,
                          ref DshMessage smsg,
                          Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS2F41HResponse( ref TRCMD_HERR_INFO erinfo,
                          ref DshMessage smsg,
                          Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTRCMD_INFO(ref TRCMD_INFO dinfo, ref TRCMD_INFO sinfo);

        /// <summary>
        /// DshInitTRCMD_ERR_INFO and DshPutTRCMD_ERR_PARA both take the request info next to the
        /// error info, and so does DshMakeS2F41Response. The same TRCMD_INFO instance therefore
        /// goes to each of these calls while the error info is built and sent.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshInitTRCMD_ERR_INFO(ref TRCMD_INFO info, ref TRCMD_ERR_INFO erinfo,
                 int hcack, int err_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRCMD_ERR_PARA(ref TRCMD_INFO info, ref TRCMD_ERR_INFO erinfo,
                int order, int cpack);

        // S2F42

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F42(
            ref DshMessage smsg,
            ref TRCMD_HERR_INFO info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCMD_HERR_INFO(ref TRCMD_HERR_INFO info);
        [DllImport("dshgemlib64.dll")]

        public static extern void DshInitTRCMD_HERR_INFO(
                 ref TRCMD_HERR_INFO info,
                 int hcack,
                 int err_count
        );

        /// <summary>
        /// The HERR form names a parameter by cpname, a string converted to a temporary ANSI copy.
        /// DshPutTRCMD_ERR_PARA instead identifies a parameter by order within a TRCMD_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRCMD_HERR_PARA(
            ref TRCMD_HERR_INFO info,
            int order,
            string cpname,
            int cpack
        );


        // S2F41 Common Function
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTRCMD_INFO(
            ref TRCMD_INFO info,
            Byte[] rcmd,
            int cp_count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTRCMD_INFO(
            ref TRCMD_INFO info,
            string rcmd,
            int cp_count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTRCMD_INFO(
            ref TRCMD_INFO info,
            Byte[] cp_name,
            int fmt,
            int asize,
            Byte[] cp_val
        );

        /// <summary>
        /// This mixed overload passes cp_name as a string converted for the call and cp_val as a
        /// raw address. A 4-byte value can go this way: allocate 4 bytes with Marshal.AllocHGlobal,
        /// store the value with Marshal.WriteInt32 and pass that pointer. The marshaler neither
        /// sizes nor frees the block, so the caller releases it with Marshal.FreeHGlobal.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTRCMD_INFO(
            ref TRCMD_INFO info,
            string cp_name,
            int fmt,
            int asize,
            IntPtr cp_val
        );

        /// <summary>
        /// This function takes an order where DshAddTRCMD_INFO takes a cp_name. This Byte[]
        /// overload and the IntPtr one below reach the same export and differ only in how cp_val is
        /// passed.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTRCMD_PARA(
            ref TRCMD_INFO info,
            int order,
            int fmt,
            int asize,
            Byte[] cp_val
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTRCMD_PARA(
            ref TRCMD_INFO info,
            int order,
            int fmt,
            int asize,
            IntPtr cp_val
        );



////////
// Spooling
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F43(
            ref DshMessage smsg,
            ref TSPOOL_INFO info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTSPOOL_INFO(ref TSPOOL_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTSPOOL_INFO(ref TSPOOL_INFO pinfo, ref TSPOOL_INFO sinfo);

        /// <summary>
        /// This builds the S2F44 reply from both the decoded TSPOOL_INFO and the error info. The
        /// overload below takes only the error info.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS2F43Response(
            ref TSPOOL_INFO info, ref TSPOOL_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS2F43ResponseExt. C# picks it over the overload above
        /// purely by argument list, so a call without a TSPOOL_INFO lands on the Ext export. Both
        /// write into the same kind of caller buffer.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS2F43ResponseExt")]
        public static extern int DshMakeS2F43Response(
            ref TSPOOL_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS2F43(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TSPOOL_INFO info);
        /// <summary>
        /// This binds to an export named without the Dsh prefix and takes no buffer or length,
        /// unlike DshEncodeS2F43 above. smsg and info are its only inputs and outputs.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int EncodeSpoolMsg(ref DshMessage smsg,
                    ref TSPOOL_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTSPOOL_ERR_INFO(ref TSPOOL_ERR_INFO info);
        /// <summary>
        /// Spool errors nest two levels. DshInitTSTRE_ERR_INFO fills one TSTRE_ERR_INFO with
        /// strack, stream and f_count, and DshPutTSTRE_ERR_INFO then adds one f_code with func_err
        /// per call. DshPutTSPOOL_ERR_INFO takes that struct by ref into the TSPOOL_ERR_INFO set up
        /// here with rsack and err_count.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTSPOOL_ERR_INFO( ref TSPOOL_ERR_INFO info,
                          int rsack, int err_count);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTSPOOL_ERR_INFO(
            ref TSPOOL_ERR_INFO info, ref TSTRE_ERR_INFO errinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTSTRE_ERR_INFO(ref TSTRE_ERR_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTSTRE_ERR_INFO( ref TSTRE_ERR_INFO pinfo,
                 int strack, int stream, int f_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTSTRE_ERR_INFO(ref TSTRE_ERR_INFO info, int f_code,
                int func_err);

        /// <summary>
        /// The request side nests the same way. DshInitTSTRE_INFO and DshPutTSTRE_INFO fill a
        /// TSTRE_INFO with one f_code per call, and DshPutTSPOOL_INFO takes it by ref into the
        /// TSPOOL_INFO sized here by s_count.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTSPOOL_INFO(ref TSPOOL_INFO info, int s_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTSPOOL_INFO(ref TSPOOL_INFO info, ref TSTRE_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTSTRE_INFO(
                ref TSTRE_INFO pinfo, int stream, int f_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTSTRE_INFO(ref TSTRE_INFO info, int f_code);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTSTRE_INFO(ref TSTRE_INFO info);

        /// <summary>
        /// S2F44 is the reply to S2F43 in SECS-II numbering. This decoder therefore reads into the
        /// TSPOOL_ERR_INFO type that DshMakeS2F43Response takes when it builds that reply.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F44(
            ref DshMessage smsg,
            ref TSPOOL_ERR_INFO erinfo
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeLimit(ref DshMessage smsg, ref TLIMIT_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTLIMIT_INFO(ref TLIMIT_INFO pinfo, ref TLIMIT_INFO sinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeLimit(ref DshMessage smsg, Byte[] buff, int bufflen,
                    ref TLIMIT_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTLIMIT_INFO(ref TLIMIT_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F45(ref DshMessage smsg, ref TLIMIT_LIST info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS2F45(ref DshMessage smsg, Byte[] buff, int bufflen,
                    ref TLIMIT_LIST info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTLIMIT_LIST(ref TLIMIT_LIST info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTLIMIT_ERR_INFO(
            ref TLIMIT_ERR_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTLIMIT_LIST(
        ref TLIMIT_LIST pinfo, ref TLIMIT_LIST sinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS2F45Response(
            ref TLIMIT_LIST info, ref TLIMIT_ERR_LIST erlist,
            ref DshMessage smsg, Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS2F45ResponseExt. Leaving out the TLIMIT_LIST argument
        /// is what selects this export over DshMakeS2F45Response, because the two C# overloads
        /// share a name but not a parameter list.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS2F45ResponseExt")]
        public static extern int DshMakeS2F45Response( ref TLIMIT_ERR_LIST erlist,
           ref DshMessage smsg, Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F46(ref DshMessage smsg, ref TLIMIT_ERR_LIST erlist);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTLIMIT_ERR_LIST(
            ref TLIMIT_ERR_LIST info);

        /// <summary>
        /// Limit errors nest like spool errors. DshInitTLIMIT_ERR_INFO fills one TLIMIT_ERR_INFO
        /// with a vid, lvack and lmt_count, and DshPutTLIMIT_ERR_ID then adds one limit_id with
        /// limitack per call. DshPutTLIMIT_ERR_LIST takes that struct by ref into this list, which
        /// is sized by err_count.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTLIMIT_ERR_LIST(
            ref TLIMIT_ERR_LIST list, int vlaack, int err_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTLIMIT_ERR_LIST(
            ref TLIMIT_ERR_LIST list,
            ref TLIMIT_ERR_INFO errinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTLIMIT_ERR_INFO(
            ref TLIMIT_ERR_INFO pinfo,
            UInt32 vid, int lvack, int lmt_count);

        [DllImport("dshgemlib64.dll")]

        public static extern int DshPutTLIMIT_ERR_ID(
            ref TLIMIT_ERR_INFO pinfo,
            int limit_id,
            int limitack
        );

        /// <summary>
        /// fmt and asize are given once here for the vid, and DshPutTLIMIT_INFO below takes
        /// neither. The upper and lower values that call receives are therefore described only by
        /// these two arguments.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTLIMIT_INFO(ref TLIMIT_INFO info,
            UInt32 vid, int fmt, int asize, int count);

        /// <summary>
        /// upperdb and lowerdb are pinned separately for the call and passed as bare addresses. The
        /// IntPtr overload below reaches the same export for values already held in unmanaged
        /// memory.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTLIMIT_INFO(ref TLIMIT_INFO info, int limit_id,
                   Byte[] upperdb, Byte[] lowerdb);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTLIMIT_INFO(ref TLIMIT_INFO info, int limit_id,
                   IntPtr upperdb, IntPtr lowerdb);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTLIMIT_LIST(ref TLIMIT_LIST list, int count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTLIMIT_LIST(ref TLIMIT_LIST list, ref TLIMIT_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F48(ref DshMessage smsg, ref TLIMIT_RSP_LIST list);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTLIMIT_RSP_LIST(ref TLIMIT_RSP_LIST list);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTVLIMIT_EVENT_INFO(ref TVLIMIT_EVENT_INFO info);

        /// <summary>
        /// This Copy function is declared void, so it returns no status, unlike DshCopyTRCMD_INFO
        /// and the other int-returning Copy functions. dinfo and sinfo are both taken by ref.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshCopyTVLIMIT_EVENT_INFO(ref TVLIMIT_EVENT_INFO dinfo,
             ref TVLIMIT_EVENT_INFO sinfo);
//////////
// S2F49 enhanced remote cmd
//////////
        // S2F49
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS2F49(ref DshMessage smsg,
                    ref TERCMD_INFO info);

        /// <summary>
        /// This encoder takes eqid ahead of the message, unlike DshEncodeS2F41. The S3F17, S6F11,
        /// S14F19, S14F21 and S16F11 encoders also lead with eqid.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS2F49(int eqid, ref DshMessage smsg,
                     Byte[] buff, int bufflen,
                     ref TERCMD_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTERCMD_INFO(ref TERCMD_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeEnRCmdPara(ref TERCMD_PARA pinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTERCMD_ERR_INFO(ref TERCMD_ERR_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTERCMD_HERR_INFO(ref TERCMD_HERR_INFO info);

        /// <summary>
        /// This builder takes the decoded request and an error info built with
        /// DshInitTERCMD_ERR_INFO and DshPutTERCMD_ERR_PARA. Both of those calls also take that
        /// same request.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS2F49Response(ref TERCMD_INFO info,
                          ref TERCMD_ERR_INFO erinfo,
                          ref DshMessage smsg,
                          Byte[] buff, int buff_size);
        /// <summary>
        /// This overload is bound to DshMakeS2F49ResponseH, the form that takes a TERCMD_HERR_INFO
        /// alone. The two overloads differ in parameter count, so the compiler picks between them
        /// without ambiguity.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS2F49ResponseH")]
        public static extern int DshMakeS2F49Response(ref TERCMD_HERR_INFO erinfo,
                          ref DshMessage smsg,
                          Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTERCMD_INFO(
            ref TERCMD_INFO dinfo, ref TERCMD_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshInitTERCMD_ERR_INFO(ref TERCMD_INFO info,
            ref TERCMD_ERR_INFO erinfo, int hcack, int err_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTERCMD_ERR_PARA(ref TERCMD_INFO info,
            ref TERCMD_ERR_INFO erinfo, int order, int cepack);

        /// <summary>
        /// The HERR error info is built without the request. This init takes only hcack and
        /// err_count, and DshPutTERCMD_HERR_PARA names each parameter by cpname.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshInitTERCMD_HERR_INFO(ref TERCMD_HERR_INFO erinfo,
            int hcack, int err_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTERCMD_HERR_PARA(ref TERCMD_HERR_INFO erinfo,
            int order, string cpname, int cepack);

        /// <summary>
        /// This reaches the same export as the string overload above. With a Byte[] cpname the
        /// bytes go across as they are, so text in an encoding other than the system ANSI code page
        /// reaches the native side unchanged, which the string overload cannot do.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTERCMD_HERR_PARA(ref TERCMD_HERR_INFO erinfo,
            int order, Byte[] cpname, int cepack);

        // S2F49 Common Function
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTERCMD_INFO(
            ref TERCMD_INFO info,
            Byte[] objspec,
            Byte[] rcmd,
            int cp_count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTERCMD_INFO(
            ref TERCMD_INFO info,
            string objspec,
            string rcmd,
            int cp_count
        );
        /// <summary>
        /// This function comes in a Byte[] form and a string-with-IntPtr form of one export, like
        /// the other Add functions here. The name and the value are separate pointers, and fmt with
        /// asize describe the value.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTERCMD_INFO_PARA(
            ref TERCMD_INFO info,
            Byte[] cp_name,
            int fmt,
            int asize,
            Byte[] cp_val
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTERCMD_INFO_PARA(
            ref TERCMD_INFO info,
            string cp_name,
            int fmt,
            int asize,
            IntPtr cp_val
        );
        /// <summary>
        /// This function takes two indices, pindex and vindex, where DshAddTERCMD_INFO_PARA takes a
        /// cp_name. DshGetTERCMD_PARA_VAL reads values back with the same pair of indices.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTERCMD_PARA_VAL(
            ref TERCMD_INFO info,
            int pindex,
            int vindex,
            int fmt,
            int asize,
            Byte[] cp_val
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTERCMD_PARA_VAL(
            ref TERCMD_INFO info,
            int pindex,
            int vindex,
            int fmt,
            int asize,
            IntPtr cp_val
        );

        /// <summary>
        /// This function takes both a cp_name and a pindex, combining the two ways the calls above
        /// address a parameter. DshGetTERCMD_PARA_EXT reads with a pindex and a pxindex.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTERCMD_PARA_EXT(
            ref TERCMD_INFO info,
            Byte[] cp_name,
            int pindex,
            int fmt,
            int asize,
            Byte[] cp_val
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTERCMD_PARA_EXT(
            ref TERCMD_INFO info,
            string cp_name,
            int pindex,
            int fmt,
            int asize,
            IntPtr cp_val
        );

        /// <summary>
        /// This is the Byte[] form of the lookup whose StringBuilder overload follows. The native
        /// side can write the name straight into the pinned array, and count travels by reference
        /// in both directions, so it must be assigned before the call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetTERCMD_PARA(
            ref TERCMD_INFO info,
            int pindex,
            Byte[] cp_name,
            ref int count
        );

        /// <summary>
        /// cp_name receives the name; its capacity must hold it.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetTERCMD_PARA(
            ref TERCMD_INFO info,
            int pindex,
            System.Text.StringBuilder cp_name,
            ref int count
        );

        /// <summary>
        /// fmt and asize come back through ref ints. cp_val is a pinned byte array, so any bytes
        /// the native side writes into it are already in the managed array on return, with no
        /// copy-back step.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetTERCMD_PARA_VAL(
            ref TERCMD_INFO info,
            int pindex,
            int vindex,
            ref int fmt,
            ref int asize,
            Byte[] cp_val
        );
        /// <summary>
        /// In this IntPtr overload of the same export, the caller provides the destination block.
        /// Neither form passes a length for cp_val, so the block has to be large enough for the
        /// value being read.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetTERCMD_PARA_VAL(
            ref TERCMD_INFO info,
            int pindex,
            int vindex,
            ref int fmt,
            ref int asize,
            IntPtr cp_val
        );

        /// <summary>
        /// In this Byte[] form, cp_name and cp_val are both pinned arrays the native side can write
        /// into, and fmt and asize are reported through ref ints.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetTERCMD_PARA_EXT(
            ref TERCMD_INFO info,
            int pindex,
            int pxindex,
            Byte[] cp_name,
            ref int fmt,
            ref int asize,
            Byte[] cp_val
        );
        /// <summary>
        /// This overload mixes marshaling styles. cp_name comes back through a StringBuilder,
        /// converted from ANSI and copied into the builder after the call. cp_val is a raw address
        /// whose block the caller allocates and later frees itself, for example with
        /// Marshal.AllocHGlobal and Marshal.FreeHGlobal.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetTERCMD_PARA_EXT(
            ref TERCMD_INFO info,
            int pindex,
            int pxindex,
            System.Text.StringBuilder cp_name,
            ref int fmt,
            ref int asize,
            IntPtr cp_val
        );


//////////
// S3F17
//////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetS3F17ActionObjectIndex(ref DshMessage smsg);

        /// <summary>
        /// This decoder fills a TCACT_INFO. DshGetContentMap and DshGetSlotMap below take the
        /// message again, together with a TCACT_PARA, a count and a byte buffer.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F17(
            ref DshMessage smsg,
            ref TCACT_INFO info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS3F17(int eqid,
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TCACT_INFO info
        );
        /// <summary>
        /// buff is pinned for the call and passed with no length. count is the only size-like value
        /// the native side receives alongside it.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetContentMap(
            ref DshMessage smsg,
            ref TCACT_PARA info,
            int count,
            Byte[] buff
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetSlotMap(
            ref DshMessage smsg,
            ref TCACT_PARA info,
            int count,
            Byte[] buff
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCACT_INFO(
            ref TCACT_INFO info
        );

        /// <summary>
        /// This builder takes the decoded TCACT_INFO and an error info built with
        /// DshInitTCACT_ERR_INFO and DshPutTCACT_ERR_INFO. The Ext form below takes the error info
        /// alone.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS3F17Response(
            ref TCACT_INFO info,
            ref TCACT_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size
        );
        /// <summary>
        /// This overload is bound to DshMakeS3F17ResponseExt. The pod replies use a separately
        /// named export, DshMakeS3F17ResponsePod, yet they share the TCACT_ERR_INFO type with this
        /// one.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS3F17ResponseExt")]
        public static extern int DshMakeS3F17Response(
            ref TCACT_ERR_INFO erinfo, ref DshMessage smsg,
            Byte[] buff, int buff_size
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTCACT_INFO(ref TCACT_INFO dinfo, ref TCACT_INFO sinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCACT_ERR_INFO(ref TCACT_ERR_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCACT_CONTENT(ref TCACT_CONTENT cinfo);

        /// <summary>
        /// caack and errcount set up the error info here. Each DshPutTCACT_ERR_INFO call then
        /// supplies an order, an errcode and a text.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTCACT_ERR_INFO(
            ref TCACT_ERR_INFO errinfo,
            int caack,
            int errcount
        );

        /// <summary>
        /// Three overloads of one export differ only in how errtext crosses: as raw bytes, as a
        /// caller-owned address, or as a string converted to a temporary ANSI copy. A null array,
        /// IntPtr.Zero and a null string each reach the native side as a null pointer.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshPutTCACT_ERR_INFO(
            ref TCACT_ERR_INFO errinfo,
            int order,
            int errcode,
            Byte[] errtext
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshPutTCACT_ERR_INFO(
            ref TCACT_ERR_INFO errinfo,
            int order,
            int errcode,
            IntPtr errtext
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshPutTCACT_ERR_INFO(
            ref TCACT_ERR_INFO errinfo,
            int order,
            int errcode,
            string errtext
        );

        /// <summary>
        /// The Byte[] and string overloads share the export, and action_x and ptn are plain ints.
        /// attr_count comes before the DshAddTCACT_INFO calls, each of which takes a TCACT_PARA
        /// made by DshMakeTCACT_PARA.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTCACT_INFO(
            ref TCACT_INFO info,
            int action_x,
            Byte[] carid,
            int ptn,
            int attr_count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTCACT_INFO(
            ref TCACT_INFO info,
            int action_x,
            string carid,
            int ptn,
            int attr_count
        );

        /// <summary>
        /// The attribute is passed by ref, so the native side reads the caller's TCACT_PARA in
        /// place. The DshMakeTCACT_PARA overloads below fill one from attr_x and either an int or a
        /// string.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTCACT_INFO(
            ref TCACT_INFO info,
            ref TCACT_PARA attrdata
        );

        [DllImport("dshgemlib64.dll")]
        public static extern void DshMakeTCACT_PARA(
            ref TCACT_PARA info,
            int attr_x,
            int attrdata
        );
        /// <summary>
        /// In this string overload, attrdata becomes a temporary ANSI copy that is freed when the
        /// call returns. If the native side keeps the text in the TCACT_PARA, it has to copy the
        /// text before returning.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshMakeTCACT_PARA(
            ref TCACT_PARA info,
            int attr_x,
            string attrdata
        );



        /// <summary>
        /// The Byte[] and string overloads both pass lotid and substid. The string pair is
        /// converted into two separate ANSI copies for the duration of the call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTCACT_CONTENT(
            ref TCACT_PARA info,
            int order,
            Byte[] lotid,
            Byte[] substid
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTCACT_CONTENT(
            ref TCACT_PARA info,
            int order,
            string lotid,
            string substid
        );
        /// <summary>
        /// mapdata goes by value as an int, unlike the content form above, which passes two text
        /// values.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTCACT_SLOT_INFO(
            ref TCACT_PARA info,
            int order,
            int mapdata
        );


        /// <summary>
        /// The native side returns a bare pointer, and the marshaler converts and frees nothing.
        /// The text is read with Marshal.PtrToStringAnsi, which returns null for IntPtr.Zero.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern IntPtr DshGetCaActionName(int index);
        /// <summary>
        /// The Byte[] and string forms of this setter share one export. DshGetCaActionName and
        /// DshGetCaActionIndex take the same index and name in the other direction.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetCaActionName(int index, Byte[] name);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetCaActionName(int index, string name);

        /// <summary>
        /// For ASCII text, the string overload and a Byte[] holding the same bytes plus a trailing
        /// zero give the native side identical input. For other text the string form goes through
        /// the system ANSI code page.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetCaActionIndex(Byte[] ca_action);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetCaActionIndex(string ca_action);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetCaAttrIdIndex(Byte[] attrid);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetCaAttrIdIndex(string attrid);

        /// <summary>
        /// This getter returns a raw pointer like DshGetCaActionName, to be read with
        /// Marshal.PtrToStringAnsi.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern IntPtr DshGetCaAttrName(int index);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetCaAttrName(int index, Byte[] name);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetCaAttrName(int index, string name);

        // for port pod S3F17
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTPOD_INFO(ref TPOD_INFO info, ref TPOD_INFO sinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPOD_INFO(ref TPOD_INFO info);
        /// <summary>
        /// Byte[] is the only overload for pod setup, so podid and location get no terminator added
        /// by the marshaler. The four trailing status ints are positional and all of one type, so
        /// the compiler cannot catch two of them swapped.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitPodInfo(ref TPOD_INFO info,
             Byte[] podid, int capacity, Byte[] location,
             int id_status, int acc_status, int lock_status, int slotmap_status);
        /// <summary>
        /// DshPutPodSlotid and DshPutPodSlomap both take an order. The first gives a slotid as
        /// bytes, and the second gives a slotmap as an int.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutPodSlotid(ref TPOD_INFO info, int order,
                   Byte[] slotid);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutPodSlomap(ref TPOD_INFO info, int order,
                   int slotmap);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F17_Pod(
            ref DshMessage smsg,
            ref TPACT_INFO info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetPodContentMap(
            ref DshMessage smsg,
            ref TPACT_PARA info,
            int count,
            Byte[] buff
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetPodSlotMap(
            ref DshMessage smsg,
            ref TPACT_PARA info,
            int count,
            Byte[] buff
        );
        /// <summary>
        /// Two exports take a TPACT_INFO for freeing: this _ALL form and DshFreeTPACT_INFO just
        /// below. Both accept the same type, and the difference between them lies in the native
        /// code.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPACT_INFO_ALL(
            ref TPACT_INFO info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPACT_INFO(
            ref TPACT_INFO info
        );
        /// <summary>
        /// The pod reply builder is a separately named export rather than an overload, and it
        /// reuses TCACT_ERR_INFO from the carrier form. DshInitTCACT_ERR_INFO and
        /// DshPutTCACT_ERR_INFO therefore build its error info as well.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS3F17ResponsePod(
            ref TPACT_INFO info,
            ref TCACT_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTPACT_INFO(ref TPACT_INFO info, ref TPACT_INFO sinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPACT_CONTENTMAP(ref TPACT_CONTENTMAP cinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitPodContent(ref TPACT_CONTENTMAP info, int count);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutPodContent(ref TPACT_CONTENTMAP info, int order,
                   Byte[] slotid);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS3F17Pod(int eqid,
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TPACT_INFO info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutPodContentMap(
            ref DshMessage smsg,
            ref TPACT_INFO info,
            int x
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutPodSlotMap(
            ref DshMessage smsg,
            ref TPACT_INFO info,
            int x
        );
        /// <summary>
        /// This decoder reads the S3F18 reply into TCACT_ERR_INFO, the same type the carrier and
        /// pod reply builders take.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F18Pod(
            ref DshMessage smsg,
            ref TCACT_ERR_INFO erinfo
        );

        /// <summary>
        /// Only a Byte[] podid overload exists for this init. Attributes are added afterward
        /// through DshAddTPACT_INFO, using a TPACT_PARA made by DshMakeTPACT_PARA.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPACT_INFO(
            ref TPACT_INFO info,
            int action_x,
            Byte[] podid,
            int ptn,
            int attr_count
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPACT_INFO(
            ref TPACT_INFO info,
            ref TPACT_PARA attrdata
        );

        /// <summary>
        /// Three DshMakeTPACT_PARA overloads share one export and differ in attrdata: a pinned byte
        /// array, an int passed by value, or a raw address. Only the int form passes the value
        /// itself, while the other two pass an address in that argument slot. The native side has
        /// only attr_x to tell which kind was meant.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshMakeTPACT_PARA(
            ref TPACT_PARA para,
            int attr_x,
            Byte[] attrdata
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshMakeTPACT_PARA(
            ref TPACT_PARA para,
            int attr_x,
            int attrdata
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshMakeTPACT_PARA(
            ref TPACT_PARA para,
            int attr_x,
            IntPtr attrdata
        );

        /// <summary>
        /// The content and slot maps of a TPACT_PARA are filled one order at a time: a slotid as
        /// bytes here, and a mapdata int in DshPutTPACT_SLOTMAP.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTPACT_CONTENTMAP(
            ref TPACT_PARA info,
            int order,
            Byte[] slotid
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTPACT_SLOTMAP(
            ref TPACT_PARA info,
            int order,
            int mapdata
        );

//////////
// S3F25
//////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F25(
            ref DshMessage smsg,
            ref TPORT_INFO info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPORT_INFO(ref TPORT_INFO info);

        /// <summary>
        /// This builds the S3F26 reply from the decoded TPORT_INFO and a TCACT_ERR_INFO.
        /// DshDecodeS3F26 reads that same error type from a received reply.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS3F25Response(
            ref TPORT_INFO info, ref TCACT_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS3F25ResponseExt, the form without the TPORT_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS3F25ResponseExt")]
        public static extern int DshMakeS3F25Response(
            ref TCACT_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTPORT_INFO(ref TPORT_INFO dinfo, ref TPORT_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS3F25(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TPORT_INFO info);

//////////
// S3F26
//////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F26(
            ref DshMessage smsg,
            ref TCACT_ERR_INFO erinfo
        );
//////////
// S3F23
//////////

        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPORT_INFO(
            ref TPORT_INFO info,
            Byte[] paction,
            int ptn,
            int para_count
        );
        /// <summary>
        /// This is the string overload of the port init. paction becomes an ANSI copy, while ptn
        /// and para_count pass by value, as in the Byte[] form above.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPORT_INFO(
            ref TPORT_INFO info,
            string paction,
            int ptn,
            int para_count
        );

        /// <summary>
        /// Each DshAddTPORT_INFO call adds one named value: pname, fmt, asize, and the value either
        /// as bytes or, in the string overload, as a raw address.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPORT_INFO(
            ref TPORT_INFO info,
            Byte[] pname,
            int fmt,
            int asize,
            Byte[] pval
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPORT_INFO(
            ref TPORT_INFO info,
            string pname,
            int fmt,
            int asize,
            IntPtr pval
        );

        /// <summary>
        /// S3F23 uses its own TPORTG_INFO type, with encode, decode, copy, free and reply functions
        /// separate from the TPORT_INFO family used by S3F25.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F23(
            ref DshMessage smsg,
            ref TPORTG_INFO info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS3F23(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TPORTG_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPORTG_INFO(ref TPORTG_INFO info);
        [DllImport("dshgemlib64.dll")]

        public static extern int DshMakeS3F23Response(
            ref TPORTG_INFO info, ref TCACT_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);
        /// <summary>
        /// This overload is bound to DshMakeS3F23ResponseExt, the form that takes only the error
        /// info.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS3F23ResponseExt")]

        public static extern int DshMakeS3F23Response(
            ref TCACT_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTPORTG_INFO(ref TPORTG_INFO dinfo, ref TPORTG_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPORTG_INFO(
            ref TPORTG_INFO info,
            Byte[] paction,
            int ptn,
            int para_count
        );


        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPORTG_INFO(
            ref TPORTG_INFO info,
            string paction,
            string group_name,
            int para_count
        );

        /// <summary>
        /// This function adds named values to a TPORTG_INFO, with the same argument shape as
        /// DshAddTPORT_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPORTG_INFO(
            ref TPORTG_INFO info,
            Byte[] pname,
            int fmt,
            int asize,
            Byte[] pval
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPORTG_INFO(
            ref TPORTG_INFO info,
            string pname,
            int fmt,
            int asize,
            IntPtr pval
        );

//////////
// S3F27
//////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F27(
            ref DshMessage smsg,
            ref TACCESS_INFO info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTACCESS_INFO(ref TACCESS_INFO info);

        /// <summary>
        /// This reply builder takes a TACCESS_ERR_INFO rather than the TCACT_ERR_INFO used by the
        /// S3F17, S3F23 and S3F25 replies.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS3F27Response(
            ref TACCESS_INFO info, ref TACCESS_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS3F27ResponseExt, the form without the TACCESS_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS3F27ResponseExt")]
        public static extern int DshMakeS3F27Response(
            ref TACCESS_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTACCESS_INFO(
            ref TACCESS_INFO dinfo, ref TACCESS_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTACCESS_ERR_INFO(ref TACCESS_ERR_INFO info);

        /// <summary>
        /// This error-info init also takes the decoded TACCESS_INFO. The Ext overload below drops
        /// it and keeps only caack and errcount.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshInitTACCESS_ERR_INFO(ref TACCESS_ERR_INFO errinfo,
                 ref TACCESS_INFO info, int caack, int errcount);
        /// <summary>
        /// This overload is bound to DshInitTACCESS_ERR_INFO_Ext. Its first argument type matches
        /// the overload above, so C# tells the two apart only by the absent TACCESS_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshInitTACCESS_ERR_INFO_Ext")]
        public static extern int DshInitTACCESS_ERR_INFO(ref TACCESS_ERR_INFO errinfo,
                 int caack, int errcount);
        /// <summary>
        /// This function takes the decoded info and an order, with errtext as raw bytes.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTACCESS_ERR_INFO(
            ref TACCESS_ERR_INFO errinfo, ref TACCESS_INFO info, int order,
            int errcode, Byte[] errtext);
        /// <summary>
        /// This overload is bound to DshPutTACCESS_ERR_INFO_Ext. An int port takes the place of the
        /// info and order, and errtext is a string converted to a temporary ANSI copy rather than
        /// raw bytes.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshPutTACCESS_ERR_INFO_Ext")]
        public static extern int DshPutTACCESS_ERR_INFO(
            ref TACCESS_ERR_INFO errinfo, int port,
            int errcode, string errtext);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS3F27(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TACCESS_INFO info);

//////////
// S3F28
//////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F28(
            ref DshMessage smsg,
            ref TACCESS_ERR_INFO erinfo
        );

        /// <summary>
        /// accessmode and port_count are set here, and DshAddTACCESS_INFO then adds one ptn per
        /// call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTACCESS_INFO(
            ref TACCESS_INFO info,
            int accessmode,
            int port_count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTACCESS_INFO(
            ref TACCESS_INFO info,
            int ptn
        );
//////////
// S3F35
//////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F35(
            ref DshMessage smsg,
            ref TS3F35_INFO info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTS3F35_INFO(ref TS3F35_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTS3F35_INFO(ref TS3F35_INFO dst, ref TS3F35_INFO src);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS3F35(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TS3F35_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F36(
            ref DshMessage smsg,
            ref TS3F36_ERR_INFO erinfo
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTS3F36_ERR_INFO(ref TS3F36_ERR_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTS3F36_ERR_INFO(ref TS3F36_ERR_INFO dinfo, ref TS3F36_ERR_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS3F35Response(
            ref TS3F36_ERR_INFO erinfo, ref DshMessage smsg,
            Byte[] buff, int buff_size);

        /// <summary>
        /// Three counts are given at init: attr_count, remove_inst_count and place_inst_count. Each
        /// part is then added by its own call: DshAddTS3F35_INFO_ATTR_INFO,
        /// DshAddTRTC_REMOVE_INST_INFO and DshAddTRTC_PLACE_INST_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTS3F35_INFO(
            ref TS3F35_INFO info,
            Byte[] jobaction,
            Byte[] podid,
            int in_ptn,
            int out_ptn,
            int attr_count,
            int remove_inst_count,
            int place_inst_count
        );

        [DllImport("dshgemlib64.dll")]

        public static extern int DshAddTS3F35_INFO_ATTR_INFO(
            ref TS3F35_INFO info,
            ref TRTC_ATTR_INFO ainfo
        );

        /// <summary>
        /// An attribute is set by attr_index, with its data as bytes here or as an int passed by
        /// value in the overload below. Content and slot maps for the same TRTC_ATTR_INFO go
        /// through DshPutS3F35_ContentMap and DshPutS3F35_SlotMap.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshSetTRTC_ATTR_INFO(
            ref TRTC_ATTR_INFO info,
            int attr_index,
            Byte[] attrdata
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshSetTRTC_ATTR_INFO(
            ref TRTC_ATTR_INFO info,
            int attr_index,
            int attrdata
        );


        [DllImport("dshgemlib64.dll")]
        public static extern void DshPutS3F35_ContentMap(
            ref TRTC_ATTR_INFO info,
            int order,
            Byte[] slotid
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshPutS3F35_SlotMap(
            ref TRTC_ATTR_INFO info,
            int order,
            int slotmap
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRTC_ATTR_INFO(ref TRTC_ATTR_INFO info);

        /// <summary>
        /// A remove instruction is built in its own TRTC_REMOVE_INST_INFO. It is set up here with
        /// ret_id, inst and a count, given attributes through DshAddTRTC_REMOVE_INST_ATTR, and then
        /// passed by ref to DshAddTRTC_REMOVE_INST_INFO on the TS3F35_INFO. Place instructions are
        /// added directly with ret_id and inst by DshAddTRTC_PLACE_INST_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTRTC_REMOVE_INST_INFO(
            ref TRTC_REMOVE_INST_INFO info,
            Byte[] ret_id, Byte[] inst, int count);
        [DllImport("dshgemlib64.dll")]

        public static extern int DshAddTRTC_REMOVE_INST_ATTR(
            ref TRTC_REMOVE_INST_INFO info,
            ref TRTC_ATTR_INFO ainfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRTC_REMOVE_INST_INFO(
            ref TRTC_REMOVE_INST_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTRTC_REMOVE_INST_INFO(
            ref TS3F35_INFO info,
            ref TRTC_REMOVE_INST_INFO ainfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTRTC_REMOVE_INST_INFO(
            ref TRTC_REMOVE_INST_INFO dst,
            ref TRTC_REMOVE_INST_INFO src);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRTC_PLACE_INST_INFO(
            ref TRTC_PLACE_INST_INFO info);
        [DllImport("dshgemlib64.dll")]

        public static extern int DshAddTRTC_PLACE_INST_INFO(
            ref TS3F35_INFO info,
            Byte[] ret_id,
            Byte[] inst);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTRTC_PLACE_INST_INFO(
            ref TRTC_PLACE_INST_INFO dst,
            ref TRTC_PLACE_INST_INFO src);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshCopyTRTC_ATTR_INFO(ref TRTC_ATTR_INFO dst,
           ref TRTC_ATTR_INFO src);

        /// <summary>
        /// ack and err_count set up the error info, and DshAddTS3F36_ERR_INFO then adds one
        /// err_code with its text per call. DshMakeS3F35Response takes the finished struct.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTS3F36_ERR_INFO(
            ref TS3F36_ERR_INFO info,
            int ack, int err_count
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTS3F36_ERR_INFO(
            ref TS3F36_ERR_INFO info,
            int err_code,
            Byte[] err_text
        );
//////////
// Process program management S5
//////////

        // S5F1
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS5F1(ref DshMessage smsg,
                    ref TAL_S5F1_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTAL_S5F1_INFO(ref TAL_S5F1_INFO info);

        /// <summary>
        /// ackc5 is a byte, so it spans 0 to 255, and passing an int needs an explicit cast. The
        /// cast keeps only the low 8 bits: (byte)256 is 0 and (byte)257 is 1, so any range check
        /// belongs before the cast.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS5F1Response(byte ackc5,
                          ref DshMessage smsg, Byte[] buff, int buff_size);


////////
// S5F6
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS5F6(
            ref DshMessage smsg,
            ref TAL_S5F6_LIST list
        );

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTAL_S5F6_LIST(ref TAL_S5F6_LIST list);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTAL_INFO(ref TAL_INFO info);

/////////
// S6F1
/////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS6F1(ref DshMessage smsg,
                    ref TTRACE_DATA info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTTRACE_DATA(
                ref TTRACE_DATA info);

        /// <summary>
        /// ackc6 is also a byte parameter, with the same 0 to 255 range and cast rule as the S5F1
        /// builder.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS6F1Response(byte ackc6,
                          ref DshMessage smsg, Byte[] buff, int buff_size);

////////
// S6F11
////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS6F11(int eqid,
            ref DshMessage smsg,
            ref TCE_CONTENT info
        );

        /// <summary>
        /// This encoder takes its buffer only as an IntPtr, so a managed array must be pinned
        /// first, for example with GCHandle.Alloc(arr, GCHandleType.Pinned) and
        /// AddrOfPinnedObject(). The array must stay pinned while the native side uses it, and
        /// buflen is the byte count of that block. ceid is a UInt32, while dataid is an int.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS6F11(int eqid, UInt32 ceid, int dataid,
            ref DshMessage smsg,
            IntPtr buff, int buflen);

////////
// S6F13
////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS6F13(int eqid,
            ref DshMessage smsg,
            ref TCE_CONTENT info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCE_CONTENT(ref TCE_CONTENT info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRP_CONTENT(ref TRP_CONTENT info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTV_CONTENT(ref TV_CONTENT info);

        /// <summary>
        /// The S6F11 and S6F13 reply builders have the same shape, with a byte code first, but they
        /// are separate exports.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS6F11Response(byte ackc6,
             ref DshMessage smsg, Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS6F13Response(byte ackc6,
             ref DshMessage smsg, Byte[] buff, int buff_size);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitGetTCE_CONTENT(ref TCE_CONTENT info);

////////
// S6F20
////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS6F20(int eqid,
           ref DshMessage smsg,
           UInt32 rpid,
           ref TRP_CONTENT info
        );

////////
// Process program management S7
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F3(ref DshMessage smsg,
                     ref TPP_INFO info);

        /// <summary>
        /// This decoder fills the same TPP_INFO type that DshDecodeS7F3 fills, but through a
        /// separate export.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodePp(ref DshMessage smsg,
                     ref TPP_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPP_INFO(
                ref TPP_INFO info);

////////
// S7F3
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS7F3(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TPP_INFO info);

        /// <summary>
        /// This is like DshEncodeS7F3 but has no buffer or length; it takes only the message and
        /// the TPP_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodePp(ref DshMessage smsg,
                     ref TPP_INFO info);

        /// <summary>
        /// ackc7 is a byte here, whereas DshMakeS7F23Response takes ackc7 as an int.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS7F3Response(byte ackc7,
                          ref DshMessage smsg, Byte[] buff,
                          int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F1(ref DshMessage smsg,
                    ref TPPINQ_INFO pinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreePpInqInfo(ref TPPINQ_INFO info);
        /// <summary>
        /// ppgnt is a byte, so the explicit-cast rule of the other byte codes applies here too.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS7F1Response(byte ppgnt,
                          ref DshMessage smsg, Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTPP_INFO(
            ref TPP_INFO pinfo,
            ref TPP_INFO sinfo
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTPPINQ_INFO(
            ref TPPINQ_INFO pinfo,
            ref TPPINQ_INFO sinfo
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F3XX(
            ref DshMessage smsg,
            ref TPP_INFO info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS7F3XX(ref DshMessage smsg,
                     ref TPP_INFO info);

        /// <summary>
        /// ppid and ppbody each carry their own fmt and size, so binary content can be described by
        /// its length rather than by a terminator. Both arrays are pinned only for this call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitPpInfo(ref TPP_INFO info,
        int ppid_fmt, int ppid_size, Byte[] ppid,
        int ppbody_fmt, int ppbody_size, Byte[] ppbody
        );
        /// <summary>
        /// This overload is bound to DshInitPpInfoExt, which takes no format or size arguments. The
        /// strings arrive as null-terminated ANSI copies, so the terminator the marshaler appends
        /// is the only length marker the native side receives.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshInitPpInfoExt")]
        public static extern void DshInitPpInfo(ref TPP_INFO info,
        string ppid, string ppbody);


//////////
// Process program management S7
//////////

        // S7F17

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F20(ref DshMessage smsg,
                     ref TPPID_LIST list);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPPID_LIST(ref TPPID_LIST list);

        /// <summary>
        /// S7F17 and S7F20 decode into the same TPPID_LIST type, which is freed with
        /// DshFreeTPPID_LIST.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F17(
            ref DshMessage smsg,
            ref TPPID_LIST list
        );

////////
// S7F27
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F27(
            ref DshMessage smsg,
            ref TPP_PVS_LIST list
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPP_PVS_LIST(
            ref TPP_PVS_LIST list);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS7F27(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TPP_PVS_LIST list);
        /// <summary>
        /// ppid and err_count set up the list. Each DshAddTPP_PVS_LIST call then supplies ackc7a,
        /// seqnum and errw7, as bytes or as a string.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPP_PVS_LIST(
            ref TPP_PVS_LIST list,
            Byte[] ppid,
            int err_count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPP_PVS_LIST(
            ref TPP_PVS_LIST list,
            string ppid,
            int err_count
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPP_PVS_LIST(
            ref TPP_PVS_LIST list,
            int ackc7a,
            int seqnum,
            Byte[] errw7
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPP_PVS_LIST(
            ref TPP_PVS_LIST list,
            int ackc7a,
            int seqnum,
            string errw7
        );

        /// <summary>
        /// The only output is length, which the native side writes into the caller's int through
        /// ref.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F29(
            ref DshMessage smsg,
            ref int length
        );

////////
// S7F5
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F5(
            ref DshMessage smsg,
            Byte[] ppid,
            int buffsize
        );
        /// <summary>
        /// This IntPtr form is for a destination block in unmanaged memory. buffsize gives the
        /// destination's size in both overloads, and for the Byte[] form above, ppid.Length is the
        /// matching value.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F5(
            ref DshMessage smsg,
            IntPtr ppid_ptr,
            int buffsize
        );

////////
// S7F23
////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F23(ref DshMessage smsg,
                    ref TFPP_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeFpp(ref DshMessage smsg,
                    ref TFPP_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTFPP_INFO(ref TFPP_INFO info, ref TFPP_INFO sinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTFPP_INFO(ref TFPP_INFO info);

        /// <summary>
        /// This binds to an export named without the Dsh prefix, and it takes a single TFPP_CCODE
        /// rather than a whole TFPP_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void FreeTFPP_CCODE(ref TFPP_CCODE info);

        /// <summary>
        /// This builder takes the code as an int and also takes the decoded TFPP_INFO, unlike the
        /// byte-code builders of S5, S6 and S7F3.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS7F23Response(int ackc7,
                            ref TFPP_INFO info,
                            ref DshMessage smsg,
                            Byte[] buff, int buff_size);

////////
// S7F23
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS7F23(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TFPP_INFO info);
        /// <summary>
        /// Like DshEncodePp and DshEncodeCar, DshEncodeFpp takes no buffer.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeFpp(ref DshMessage smsg,
                    ref TFPP_INFO info);

////////
// S7F231
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F231(ref DshMessage smsg,
                    ref TFPP_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS7F231(ref DshMessage smsg,
                    ref TFPP_INFO info);

        /// <summary>
        /// In this string overload of the FPP init, ppid, mdln and softrev become three ANSI
        /// copies. ccode_count comes before the codes added by DshPutFppCCode.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitFppInfo(ref TFPP_INFO info,
           string ppid, string mdln, string softrev, int ccode_count);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitFppInfo(
           ref TFPP_INFO info,
           Byte[] ppid,
           Byte[] mdln,
           Byte[] softrev,
           int ccode_count);

        /// <summary>
        /// This function takes a current size and a max_ccode_size beside the data pointer, plus
        /// ppara_count. DshPutFppPPara and DshPutFppPParaInfo below carry the same size pair for
        /// each ppara.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutFppCCode(
           ref TFPP_INFO info,
           int ccode_fmt,
           int ccode_size, int max_ccode_size, IntPtr ccode,
           int ppara_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutFppCCode(
           ref TFPP_INFO info,
           int ccode_fmt,
           int ccode_size, int max_ccode_size, Byte[] ccode,
           int ppara_count);

        /// <summary>
        /// There are two ways to add a ppara: this one works on a TFPP_CCODE directly, and
        /// DshPutFppPParaInfo works on the whole TFPP_INFO with an index. Both come in IntPtr and
        /// Byte[] forms.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutFppPPara(
           ref TFPP_CCODE info,
           int ppara_fmt,
           int ppara_size, int max_ppara_size, IntPtr ppara);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutFppPPara(
           ref TFPP_CCODE info,
           int ppara_fmt,
           int ppara_size, int max_ppara_size, Byte[] ppara);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutFppPParaInfo(
           ref TFPP_INFO pinfo,
           int index,
           int ppara_fmt,
           int ppara_size, int max_ppara_size, IntPtr ppara);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutFppPParaInfo(
           ref TFPP_INFO pinfo,
           int index,
           int ppara_fmt,
           int ppara_size, int max_ppara_size, Byte[] ppara);

////////
// S7F25
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F25(
            ref DshMessage smsg,
            System.Text.StringBuilder ppid,
            int buffsize
        );

        /// <summary>
        /// In this Byte[] form of the S7F25 decoder, the pinned array receives bytes directly, with
        /// buffsize as its capacity. Unlike the StringBuilder form, no ANSI conversion happens on
        /// the way back.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F25(
            ref DshMessage smsg,
            Byte[] ppid,
            int buffsize
        );

        /// <summary>
        /// This IntPtr form is for a caller-allocated unmanaged block, with buffsize as its size.
        /// The marshaler copies nothing back, so the text is read from the block afterward, for
        /// example with Marshal.PtrToStringAnsi.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS7F25(
            ref DshMessage smsg,
            IntPtr ppid_ptr,
            int buffsize
        );




////////
// S10F1
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS10F1(ref DshMessage smsg, ref int tid,
                    Byte[] text);

        /// <summary>
        /// tid comes back through ref. This IntPtr form of text is for an unmanaged destination
        /// block, while the Byte[] form above is for a pinned managed array.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS10F1(ref DshMessage smsg, ref int tid,
                    IntPtr text);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS10F3(ref DshMessage smsg, ref int tid,
                    Byte[] text);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS10F3(ref DshMessage smsg, ref int tid,
                    IntPtr text);

////////
// S10F5
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS10F5(ref DshMessage smsg, ref TTERMTEXT_INFO pinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS10F5(ref DshMessage smsg, Byte[] buff, int bufflen,
                    ref TTERMTEXT_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTTERMTEXT_INFO(ref TTERMTEXT_INFO info);

        /// <summary>
        /// This Copy function is declared void, so no status comes back from it.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshCopyTTERMTEXT_INFO(
            ref TTERMTEXT_INFO pinfo,
            ref TTERMTEXT_INFO info
        );

        /// <summary>
        /// tid and count set up the terminal text, and DshAddTTERMTEXT_INFO then adds one text per
        /// call, as bytes or as a string.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTTERMTEXT_INFO(
            ref TTERMTEXT_INFO info, int tid, int count
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTTERMTEXT_INFO(
            ref TTERMTEXT_INFO info,
            Byte[] text
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTTERMTEXT_INFO(
            ref TTERMTEXT_INFO info,
            string text
        );




////////
// S3F101
////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS3F101(ref DshMessage smsg, ref TCAR_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeCar(ref DshMessage smsg, ref TCAR_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS3F101(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TCAR_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeCar(ref DshMessage smsg, ref TCAR_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTCAR_INFO(ref TCAR_INFO info, ref TCAR_INFO sinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTSLOT_INFO(ref TSLOT_INFO dinfo, ref TSLOT_INFO sinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCAR_INFO(ref TCAR_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTSLOT_INFO(ref TSLOT_INFO info);
        /// <summary>
        /// This Byte[] overload passes carid, usage and location as raw bytes. In both overloads
        /// location comes after the three status ints, so positional calls must keep that order.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCarInfo(ref TCAR_INFO info,
           Byte[] carid, Byte[] usage, int map_status, int id_status,
           int acc_status, Byte[] location, int slot_count);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCarInfo(ref TCAR_INFO info,
           string carid, string usage, int map_status, int id_status,
           int acc_status, string location, int slot_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCarSlotInfo(ref TCAR_INFO info,
                    ref TSLOT_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCarSlotInfoCopy(
            ref TCAR_INFO info,
            ref TSLOT_INFO sinfo
        );

        /// <summary>
        /// Slot info is built separately. DshInitCarSlotInfo sets slotid, mid, substid and
        /// substloc, and DshPutCarSlotInfo or DshPutCarSlotInfoCopy then takes the TSLOT_INFO by
        /// ref into a TCAR_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCarSlotInfo(ref TSLOT_INFO sinfo,
           int slotid, Byte[] mid, Byte[] substid, Byte[] substloc);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCarSlotInfo(ref TSLOT_INFO sinfo,
           int slotid, string mid, string substid, string substloc);

        /// <summary>
        /// count sets up a TCACT_CONTENT, and each DshPutCarContent call supplies an order with
        /// lotid and substid as bytes.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCarContent(
             ref TCACT_CONTENT info,
             int count
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCarContent(
             ref TCACT_CONTENT info,
             int order,
             Byte[] lotid,
             Byte[] substid
        );


////////
// Substrate
////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTSUBST_INFO(ref TSUBST_INFO info, ref TSUBST_INFO sinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTSUBST_INFO(ref TSUBST_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTSUBST_LOC_HIST(
            ref TSUBST_LOC_HIST sinfo
        );

        /// <summary>
        /// This function takes a TOBJ_INFO, the type the S14 object decoders fill, and writes into
        /// a TSUBST_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshObjToSubstInfo(ref TOBJ_INFO info,
             ref TSUBST_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeLocHistory(ref DshMessage smsg, ref TSUBST_LOC_HIST info);

        /// <summary>
        /// This encoder puts the buffer and its length after the structure, the reverse of the
        /// message, buffer, length, structure order that the S-numbered encoders use, so positional
        /// arguments must follow this order.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeLocHistory(
                   ref DshMessage smsg,
                   ref TSUBST_LOC_HIST info,
                   Byte[] buff,
                   int length
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTSUBST_LOC_HIST(ref TSUBST_LOC_HIST dinfo, ref TSUBST_LOC_HIST sinfo);

        /// <summary>
        /// The EntryPoint here names the same export the method name would bind to by default, so
        /// it changes nothing, and both this overload and the string one below call
        /// DshInitSubstInfo. The eight text arguments come before the seven ints. Because all eight
        /// share one type, the compiler cannot catch two of them swapped.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshInitSubstInfo")]
        public static extern void DshInitSubstInfo(ref TSUBST_INFO info,
           Byte[] substid,
           Byte[] acquiredID,
           Byte[] lotID,
           Byte[] subst_locID,
           Byte[] subst_source,
           Byte[] subst_destination,
           Byte[] batch_locID,
           Byte[] subst_pos_in_batch,

           int substIDstatus,
           int material_status,
           int subst_proc_state,
           int subst_state,
           int subst_loc_state,
           int subst_usage,
           int subst_type);

        [DllImport("dshgemlib64.dll", EntryPoint = "DshInitSubstInfo")]
        public static extern void DshInitSubstInfo(ref TSUBST_INFO info,
           string substid,
           string acquiredID,
           string lotID,
           string subst_locID,
           string subst_source,
           string subst_destination,
           string batch_locID,
           string subst_pos_in_batch,

           int substIDstatus,
           int material_status,
           int subst_proc_state,
           int subst_state,
           int subst_loc_state,
           int subst_usage,
           int subst_type);

        /// <summary>
        /// This adds one location entry to a TSUBST_INFO. loc, time_in and time_out are three
        /// separate text arguments, and the string overload converts each one to its own ANSI copy.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutSubstLocHist(
            ref TSUBST_INFO info,
            Byte[] loc,
            Byte[] time_in,
            Byte[] time_out
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutSubstLocHist(
            ref TSUBST_INFO info,
            string loc,
            string time_in,
            string time_out
        );

        /// <summary>
        /// DshInitSubstLocHist sets a count on a standalone TSUBST_LOC_HIST. DshAddSubstLocHist
        /// adds entries using the same three texts that DshPutSubstLocHist takes for a TSUBST_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitSubstLocHist(
                   ref TSUBST_LOC_HIST info,
                   int count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddSubstLocHist(
            ref TSUBST_LOC_HIST info,
            Byte[] loc,
            Byte[] time_in,
            Byte[] time_out
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddSubstLocHist(
            ref TSUBST_LOC_HIST info,
            string loc,
            string time_in,
            string time_out
        );

////////
// S14F1 Version 1.0
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F1(ref DshMessage smsg,
                    ref TATTR_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTATTR_INFO(ref TATTR_INFO info);

        /// <summary>
        /// objack and errcount set up the error info, and DshPutTOBJ_ERR_INFO then adds one errcode
        /// with its text per call. DshMakeS14F9Response and DshMakeS14F11Response take the result.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTOBJ_ERR_INFO(ref TOBJ_ERR_INFO obj_errinfo,
                 int objack, int errcount);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTOBJ_ERR_INFO(
            ref TOBJ_ERR_INFO errinfo,
            int errcode,
            Byte[] errtext
        );


        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTOBJ_ERR_INFO(
            ref TOBJ_ERR_INFO errinfo,
            int errcode,
            string errtext
        );

        /// <summary>
        /// erlist is passed by ref together with list_size, so passing ref errs[0] of a TERR_INFO[]
        /// hands over the first element's address. If TERR_INFO is blittable, the array is pinned
        /// and the rest of it follows that address. If it is not blittable, the marshaler copies
        /// only that one element in and out.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTERR_INFO_LIST(ref TERR_INFO erlist,
                int list_size,
                int errcode, Byte[] errtext);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTERR_INFO_LIST(ref TERR_INFO erlist,
                int list_size,
                int errcode, string errtext);
        /// <summary>
        /// This single-entry counterpart of DshPutTERR_INFO_LIST has no list_size and is declared
        /// void.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshPutTERR_INFO(ref TERR_INFO erinfo,
                int errcode, Byte[] errtext);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshPutTERR_INFO(ref TERR_INFO erinfo,
                int errcode, string errtext);

        /// <summary>
        /// This takes the same erlist and list_size pair as DshPutTERR_INFO_LIST.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTERR_INFO_LIST(ref TERR_INFO erlist, int list_size);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTERR_INFO(ref TERR_INFO erinfo);

////////
// S14F9 General CREATE Message
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F9(ref DshMessage smsg,
                    ref TOBJ_INFO info);
        /// <summary>
        /// This decoder fills the same TOBJ_INFO as DshDecodeS14F9, through a separate export.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeObject(ref DshMessage smsg,
                    ref TOBJ_INFO info);

        /// <summary>
        /// This decoder takes the message again, with a TOBJ_ATTR_INFO, a count and a byte buffer,
        /// the same argument shape as DshDecodeMOSpec and DshDecodePrCtrlSpec.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeMOStat(ref DshMessage smsg,
                    ref TOBJ_ATTR_INFO ainfo, int count, Byte[] buff);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeMOSpec(ref DshMessage smsg,
                    ref TOBJ_ATTR_INFO info, int count, Byte[] buff);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodePrCtrlSpec(ref DshMessage smsg,
                    ref TOBJ_ATTR_INFO info, int count, Byte[] buff);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS14F9(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    Byte[] pinfo);

        /// <summary>
        /// This encoder has no buffer or length; it takes only the message and a TOBJ_INFO by ref.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeObjAttr(ref DshMessage smsg,
                     ref TOBJ_INFO pinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTOBJ_INFO(ref TOBJ_INFO info, ref TOBJ_INFO sinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTOBJ_INFO(ref TOBJ_INFO info);
        /// <summary>
        /// This builds the S14F10 reply from the decoded TOBJ_INFO and the error info.
        /// DshMakeS14F11Response has the same shape for S14F12.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS14F9Response(
            ref TOBJ_INFO pinfo,
            ref TOBJ_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTOBJ_ERR_INFO(ref TOBJ_ERR_INFO info);

////////
// Process management - 14
////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F11(ref DshMessage smsg,
                    ref TOBJ_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS14F11(ref DshMessage smsg,
            Byte[] buff, int bufflen,
            Byte[] pinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS14F11Response(
            ref TOBJ_INFO pinfo,
            ref TOBJ_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);
        /// <summary>
        /// This Byte[] overload passes objid, objspec and objtype as raw bytes. attr_count comes
        /// before the attributes put by index with DshPutCjAttrInfo.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjInfo(ref TOBJ_INFO info,
              Byte[] objid, Byte[] objspec, Byte[] objtype, int attr_count);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjInfo(ref TOBJ_INFO info,
              string objid, string objspec, string objtype, int attr_count);
        /// <summary>
        /// Eight overloads of one export differ only in attr_info, which is a raw pointer, a
        /// string, an int, or one of five structures by ref. The int form passes the number itself
        /// in that argument slot, while every other form passes an address. The native side has
        /// only info and attr_index to tell which kind arrived.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjAttrInfo(
                   ref TOBJ_INFO info,
                   int attr_index, IntPtr attr_info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjAttrInfo(
                   ref TOBJ_INFO info,
                   int attr_index, string attr_info);
        /// <summary>
        /// This form puts the integer value itself into the argument slot that the other overloads
        /// fill with an address.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjAttrInfo(
                   ref TOBJ_INFO info,
                   int attr_index, int attr_info);
        /// <summary>
        /// The TCJ_TEXT_INFO for this overload is built with DshInitCjTextInfo and
        /// DshPutCjTextInfo.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjAttrInfo(
                   ref TOBJ_INFO info,
                   int attr_index, ref TCJ_TEXT_INFO attr_info);
        /// <summary>
        /// The TVOID_LIST for this overload is built with DshInitCjVoidList and the
        /// DshPutCjVoidList functions.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjAttrInfo(
                   ref TOBJ_INFO info,
                   int attr_index, ref TVOID_LIST attr_info);
        /// <summary>
        /// The TPAUSE_EVENT for this overload comes from DshInitCjPauseEvent and
        /// DshPutCjPauseEvent.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjAttrInfo(
                   ref TOBJ_INFO info,
                   int attr_index, ref TPAUSE_EVENT attr_info);
        /// <summary>
        /// The TCTRL_SPEC for this overload comes from DshInitCjProcessCtrlSpec, with
        /// DshPutCjCtrlRuleInfo and DshPutCjOutRuleInfo.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjAttrInfo(
                   ref TOBJ_INFO info,
                   int attr_index, ref TCTRL_SPEC attr_info);
        /// <summary>
        /// The TPRJ_STATE_LIST for this overload comes from DshInitCjPRJobStatusList and
        /// DshPutCjPRJobStatus.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjAttrInfo(
                   ref TOBJ_INFO info,
                   int attr_index, ref TPRJ_STATE_LIST attr_info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTMTRL_OUT_STAT(
                 ref TMTRL_OUT_STAT info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTMTRL_OUT_SPEC(
                 ref TMTRL_OUT_SPEC info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCTRL_SPEC(
                 ref TCTRL_SPEC info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCJ_TEXT_INFO(
                 ref TCJ_TEXT_INFO info);
        /// <summary>
        /// Three exports take a TVOID_LIST: this one, DshFreeMtrlOutSpec and
        /// DshFreeProcessingCtrlSpec. They sit alongside the three typed ways of filling one:
        /// DshPutCjVoidList_TMTRL_OUT_STAT, _TMTRL_OUT_SPEC and _TCTRL_SPEC.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeMtrlOutByStatus(
                 ref TVOID_LIST info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeMtrlOutSpec(
                 ref TVOID_LIST info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeProcessingCtrlSpec(
                 ref TVOID_LIST info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPAUSE_EVENT(
                 ref TPAUSE_EVENT info);
        /// <summary>
        /// void_count sets up the list. DshPutCjVoidList adds raw bytes, while the three suffixed
        /// Put functions below add a typed structure by ref.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjVoidList(
                 ref TVOID_LIST info, int void_count);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjVoidList(
                 ref TVOID_LIST info, Byte[] void_info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjVoidList_TMTRL_OUT_STAT(
                 ref TVOID_LIST info, ref TMTRL_OUT_STAT void_info);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjVoidList_TMTRL_OUT_SPEC(
         ref TVOID_LIST info, ref TMTRL_OUT_SPEC minfo);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjVoidList_TCTRL_SPEC(
         ref TVOID_LIST info, ref TCTRL_SPEC minfo);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjTextInfo(
              ref TCJ_TEXT_INFO info, int text_count);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjTextInfo(
              ref TCJ_TEXT_INFO info, Byte[] text);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjTextInfo(
              ref TCJ_TEXT_INFO info, string text);
        /// <summary>
        /// mtrl_status, carid and slot_count set up the entry, and DshPutCjMtrlOutByStatus adds one
        /// slotid per call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjMtrlOutByStatus(
              ref TMTRL_OUT_STAT info,
              int mtrl_status,
              Byte[] carid,
              int slot_count);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjMtrlOutByStatus(
              ref TMTRL_OUT_STAT info,
              int mtrl_status,
              string carid,
              int slot_count);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjMtrlOutByStatus(
              ref TMTRL_OUT_STAT info, int slotid);
        /// <summary>
        /// The source and the destination each get their own carrier id and slot count.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjMtrlOutSpec(
              ref TMTRL_OUT_SPEC info,
              Byte[] src_carid,
              int src_slot_count,
              Byte[] dst_carid,
              int dst_slot_count);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjMtrlOutSpec(
              ref TMTRL_OUT_SPEC info,
              string src_carid,
              int src_slot_count,
              string dst_carid,
              int dst_slot_count);
        /// <summary>
        /// This adds a source slot and a destination slot in one call. DshPutCjMtrlOutSpecSrc and
        /// DshPutCjMtrlOutSpecDst add one side at a time, matching the separate counts given at
        /// init.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjMtrlOutSpec(
              ref TMTRL_OUT_SPEC info,
              int src_slotid,
              int dst_slotid);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjMtrlOutSpecSrc(
              ref TMTRL_OUT_SPEC info,
              int src_slotid);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjMtrlOutSpecDst(
              ref TMTRL_OUT_SPEC info,
              int dst_slotid);
        /// <summary>
        /// prjobid comes with two counts: ctrl_rule_count for the DshPutCjCtrlRuleInfo entries and
        /// out_rule_count for the DshPutCjOutRuleInfo entries.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjProcessCtrlSpec(
             ref TCTRL_SPEC info,
             Byte[] prjobid,
             int ctrl_rule_count,
             int out_rule_count);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjProcessCtrlSpec(
             ref TCTRL_SPEC info,
             string prjobid,
             int ctrl_rule_count,
             int out_rule_count);
        /// <summary>
        /// A control rule pairs a name with a value described by fmt and asize. The value is passed
        /// as bytes here, or as a raw address in the string overload below.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjCtrlRuleInfo(
             ref TCTRL_SPEC info,
             Byte[] name,
             int fmt,
             int asize,
             Byte[] value);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjCtrlRuleInfo(
             ref TCTRL_SPEC info,
             string name,
             int fmt,
             int asize,
             IntPtr value);
        /// <summary>
        /// An output rule is keyed by an int status instead of a name, with the same fmt, asize and
        /// value forms as a control rule.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjOutRuleInfo(
             ref TCTRL_SPEC info,
             int status,
             int fmt,
             int asize,
             Byte[] value);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjOutRuleInfo(
             ref TCTRL_SPEC info,
             int status,
             int fmt,
             int asize,
             IntPtr value);
        /// <summary>
        /// prj_count sets up the list, and DshPutCjPRJobStatus adds one prjid with its state per
        /// call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjPRJobStatusList(
             ref TPRJ_STATE_LIST info, int prj_count);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjPRJobStatus(
             ref TPRJ_STATE_LIST info, Byte[] prjid, int state);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjPRJobStatus(
             ref TPRJ_STATE_LIST info, string prjid, int state);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitCjPauseEvent(
             ref TPAUSE_EVENT info, int ce_count);
        /// <summary>
        /// ceid is an int here, while DshInitTCE_LINK takes ceid as a UInt32. An id above
        /// int.MaxValue needs an unchecked cast: unchecked((int)3000000000u) is -1294967296, which
        /// has the same 32 bits.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutCjPauseEvent(
             ref TPAUSE_EVENT info, int ceid);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F10(ref DshMessage smsg,
                     ref TOBJ_S14_ERR_INFO erinfo);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTOBJ_S14_ERR_INFO(ref TOBJ_S14_ERR_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTOBJ_ATTR_INFO(ref TOBJ_ATTR_INFO ainfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeTOBJ_ATTR(ref DshMessage smsg, ref TOBJ_ATTR_INFO info);

        /// <summary>
        /// This decoder fills a TOBJ_S14_ERR_INFO, the type that DshDecodeS14F10 and
        /// DshDecodeS14F12 also fill.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F1XAttr(
            ref DshMessage smsg,
            ref TOBJ_S14_ERR_INFO info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeTOBJ_ATTR_INFO(ref DshMessage smsg, ref TOBJ_ATTR_INFO ainfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F12(ref DshMessage smsg,
                     ref TOBJ_S14_ERR_INFO erinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeTERR_INFO(ref DshMessage smsg, ref TERR_INFO erinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetObjTypeName(int index, Byte[] name);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetObjTypeIndex(Byte[] objtype);

        /// <summary>
        /// This getter returns a raw pointer, to be read with Marshal.PtrToStringAnsi like the
        /// other name getters.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern IntPtr DshGetCjObjAttrIdByIndex(int index);

        /// <summary>
        /// These lookups mix argument types: this one takes a string, while DshGetObjAttrIdIndex
        /// below takes bytes.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetCjObjAttrIdIndex(string attrid);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetObjAttrIdIndex(Byte[] attrid);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetCjObjAttrIdName(int index, Byte[] name);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetCjObjAttrIdName(int index, string name);

        /// <summary>
        /// The Byte[] and string forms of the command-name setter share one export.
        /// DshGetCjCmdIndex looks up in the other direction, also in both forms.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetCjCmdName(int index, Byte[] name);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetCjCmdName(int index, string name);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetCjCmdIndex(Byte[] cmd);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetCjCmdIndex(string cmd);

        /// <summary>
        /// The substrate name setters and DshGetSubstCmdIndex come only in Byte[] form, so any
        /// terminator the native side reads has to be in the array.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetSubstObjAttrIdName(int index, Byte[] name);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetSubstCmdName(int index, Byte[] name);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetSubstCmdIndex(Byte[] cmd);

////////
// S14F19 Version 1.0
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F19_Rtc(ref DshMessage smsg, ref TRACT_INFO info);

        /// <summary>
        /// Two free exports take a TRACT_INFO: this _ALL form and DshFreeTRACT_INFO below.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRACT_INFO_ALL(ref TRACT_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRACT_INFO(ref TRACT_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS14F19_RtcResponse(
            ref TRACT_ERR_INFO erinfo, ref DshMessage smsg,
            Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTRACT_INFO(ref TRACT_INFO dinfo, ref TRACT_INFO sinfo);

        /// <summary>
        /// opid, objspec, action_index and spcount set up the request, and DshPutTRACT_PARA_INFO
        /// then sets each parameter by sp_index.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTRACT_INFO(
            ref TRACT_INFO info,
            int opid,
            Byte[] objspec,
            int action_index,
            int spcount);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTRACT_INFO(
            ref TRACT_INFO info,
            int opid,
            string objspec,
            int action_index,
            int spcount);

        /// <summary>
        /// Three forms take sp_index: with bytes, with a raw address, or with an int passed by
        /// value. All three bind to one export, so only sp_index and info tell the native side what
        /// arrived.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRACT_PARA_INFO(
            ref TRACT_INFO info,
            int sp_index,
            Byte[] spval);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRACT_PARA_INFO(
            ref TRACT_INFO info,
            int sp_index,
            IntPtr spval);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRACT_PARA_INFO(
            ref TRACT_INFO info,
            int sp_index,
            int spval);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS14F19_Rtc(int eqid,
            ref DshMessage smsg, Byte[] buff, int bufflen,
            ref TRACT_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F20_Rtc(
            ref DshMessage smsg,
            ref TRACT_ERR_INFO erinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRACT_ERR_INFO(ref TRACT_ERR_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTRACT_ERR_INFO(
            ref TRACT_ERR_INFO info, ref TRACT_ERR_INFO sinfo);

        /// <summary>
        /// linkid is a UInt32 among int counts. sp_count and err_count set up the two parts that
        /// DshPutTRACT_ERR_INFO_PARA and DshPutTRACT_ERR_INFO then fill.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTRACT_ERR_INFO(ref TRACT_ERR_INFO erinfo,
                 int svcack, UInt32 linkid, int sp_count, int err_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRACT_ERR_INFO_PARA(ref TRACT_ERR_INFO erinfo,
             int sp_index, Byte[] spval);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRACT_ERR_INFO_PARA(ref TRACT_ERR_INFO erinfo,
             int sp_index, IntPtr spval);

        /// <summary>
        /// errtext is Byte[] only here, so text must be converted to bytes first, including any
        /// terminator the native side reads.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRACT_ERR_INFO(ref TRACT_ERR_INFO erinfo,
                int errcode, Byte[] errtext);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTRTC_INFO(ref TRTC_INFO info, ref TRTC_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRTC_INFO_ALL(ref TRTC_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRTC_INFO(ref TRTC_INFO info);

        /// <summary>
        /// This init is Byte[] only. rtcid, location and rtc_type are raw bytes, with four ints
        /// between rtcid and location, all positional as written.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitRtcInfo(ref TRTC_INFO info,
           Byte[] rtcid, int expo_count, int q_time, int id_status, int alloc_status,
           Byte[] location, Byte[] rtc_type);

        /// <summary>
        /// This call takes and returns nothing, so any table it sets up lives only in native state.
        /// DshTermSvcNameTab is its counterpart, and DshGetSvcNameIndex and DshSetSvcName take no
        /// table handle.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitSvcNameTab();

        [DllImport("dshgemlib64.dll")]
        public static extern void DshTermSvcNameTab();

        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetSvcNameIndex(Byte[] ca_action);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetSvcName(int index, Byte[] name);

        /// <summary>
        /// The parameter-name table follows the same pattern, with DshTermSvParaNameTab,
        /// DshGetSpNameIndex and DshSetSpName.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitSvParaNameTab();

        [DllImport("dshgemlib64.dll")]
        public static extern void DshTermSvParaNameTab();

        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetSpNameIndex(Byte[] attrid);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshSetSpName(int index, Byte[] name);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F19(
            ref DshMessage smsg,
            ref TS14F19_INFO info);

        /// <summary>
        /// This Copy function is declared void, unlike DshCopyTS14F20_ERR_INFO, which returns an
        /// int.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshCopyTS14F19_INFO(
            ref TS14F19_INFO dinfo, ref TS14F19_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTS14F19_INFO(ref TS14F19_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTGSV_PARA(ref TGSV_PARA pinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS14F19Response(ref TS14F20_ERR_INFO erinfo,
                          ref DshMessage smsg, Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTS14F20_ERR_INFO(
            ref TS14F20_ERR_INFO dinfo, ref TS14F20_ERR_INFO sinfo);

        /// <summary>
        /// opid, objspec, svcname and spcount set up the request. DshPutTS14F19_SP_INFO then adds
        /// named values with fmt and size.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTS14F19_INFO(ref TS14F19_INFO info,
              UInt32 opid, Byte[] objspec, Byte[] svcname, int spcount);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTS14F19_SP_INFO(
            ref TS14F19_INFO info,
            Byte[] spname,
            int fmt,
            int size,
            Byte[] spval);

        /// <summary>
        /// The reply info carries both parameters and errors. sp_count and err_count are given at
        /// init, and DshPutTS14F20_SP_INFO and DshPutTS14F20_ERR_INFO then fill each part.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTS14F20_ERR_INFO(ref TS14F20_ERR_INFO erinfo,
                 int svcack, UInt32 linkid, int sp_count, int err_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTS14F20_SP_INFO(ref TS14F20_ERR_INFO erinfo,
            Byte[] spname, int fmt, int size, Byte[] spval);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTS14F20_ERR_INFO(ref TS14F20_ERR_INFO erinfo,
                int errcode, Byte[] errtext);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS14F19(
            int eqid,
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TS14F19_INFO info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F20(
            ref DshMessage smsg,
            ref TS14F20_ERR_INFO erinfo
        );

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTS14F20_ERR_INFO(ref TS14F20_ERR_INFO info);

////////
// S14F21 Pair
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS14F21(
            ref DshMessage smsg,
            ref TS14F21_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTS14F21_INFO(ref TS14F21_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTS14F21_INFO(
            ref TS14F21_INFO dinfo, ref TS14F21_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS14F21(
            int eqid,
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TS14F21_INFO info
        );

        /// <summary>
        /// dataack is an int here, unlike the byte codes of the S5, S6 and S7F3 builders.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS14F21Response(int dataack,
                                  ref DshMessage smsg,
                                  Byte[] buff, int buff_size);

        /// <summary>
        /// One struct carries both parameters and errors: spcount and errcount are given with
        /// svcack. DshPutTS14F21_SP_INFO and DshPutTS14F21_ERR_INFO then add to each part.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTS14F21_INFO(
            ref TS14F21_INFO info,
            UInt32 opid,
            UInt32 linkid,
            int spcount,
            int svcack,
            int errcount
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTS14F21_SP_INFO(
            ref TS14F21_INFO info,
            Byte[] spname,
            int fmt,
            int size,
            Byte[] spval
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTS14F21_ERR_INFO(
            ref TS14F21_INFO info,
            int errcode,
            Byte[] errtext
        );

////
//  EncodeS15F3  for host command
////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS15F3(
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TRCP_ACT_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS15F3(
            ref DshMessage smsg,
            ref TRCP_ACT_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_ACT_INFO(ref TRCP_ACT_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTRCP_ACT_INFO(
            ref TRCP_ACT_INFO dinfo, ref TRCP_ACT_INFO sinfo);

        /// <summary>
        /// This builds the S15F4 reply from the decoded TRCP_ACT_INFO and a TRCP_ERR_INFO built
        /// with DshInitTRCP_ERR_INFO and DshPutTRCP_ERR_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS15F3Response(
            ref TRCP_ACT_INFO pinfo,
            ref TRCP_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS15F3ResponseExt, the error-only form. The S15F5 and
        /// S15F13 builders have matching Ext forms.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS15F3ResponseExt")]
        public static extern int DshMakeS15F3Response(
            ref TRCP_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);

////
//  DecodeS15F5  for host command
////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS15F5(
            ref DshMessage smsg,
            ref TRCP_RENAME_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_RENAME_INFO(ref TRCP_RENAME_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTRCP_RENAME_INFO(
            ref TRCP_RENAME_INFO dinfo, ref TRCP_RENAME_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS15F5Response(
            ref TRCP_RENAME_INFO pinfo,
            ref TRCP_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS15F5ResponseExt, so a call made without a
        /// TRCP_RENAME_INFO resolves here.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS15F5ResponseExt")]
        public static extern int DshMakeS15F5Response(
            ref TRCP_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);

////
//  DecodeS15F8
////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS15F8(
                          ref DshMessage smsg, ref TRCP_S15F8_INFO erinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_S15F8_INFO(ref TRCP_S15F8_INFO info);

////
//  RCP - Eservice
////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS15F13(
            ref DshMessage smsg,
            ref TRCP_INFO info,
            ref int updt_flag
);

        /// <summary>
        /// updt_flag goes in by value here and comes back by ref from DshDecodeS15F13, so a decoded
        /// flag can be passed straight through.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS15F13(
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TRCP_INFO rinfo,
            int updt_flag
            );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS15F13Response(
            ref TRCP_INFO pinfo,
            ref TRCP_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS15F13ResponseExt and takes the error info alone.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS15F13ResponseExt")]
        public static extern int DshMakeS15F13Response(
            ref TRCP_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_ERR_INFO(ref TRCP_ERR_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_INFO(ref TRCP_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_PARA(ref TRCP_PARA info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshCopyTRCP_PARA(ref TRCP_PARA info, ref TRCP_PARA sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTRCP_INFO(ref TRCP_INFO info, ref TRCP_INFO sinfo);

        /// <summary>
        /// This builder takes an int sect between the error info and the message, beside the
        /// TRCP_INFO. The Ext form below takes a TRCP_S15F18_INFO instead.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS15F17Response(
            ref TRCP_INFO pinfo,
            ref TRCP_ERR_INFO erinfo, int sect,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS15F17ResponseExt. Its TRCP_S15F18_INFO is built with
        /// DshInitTRCP_S15F18_INFO and the section, attribute and error Put functions further down.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS15F17ResponseExt")]
        public static extern int DshMakeS15F17Response(
            ref TRCP_S15F18_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS15F131(
            ref DshMessage smsg,
            ref TRCP_INFO info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS15F131(
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TRCP_INFO rinfo);

        /// <summary>
        /// This encoder has no buffer or length; it takes only the message and the TRCP_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeRcp(
            ref DshMessage smsg,
            ref TRCP_INFO rinfo
            );


////
//  DecodeS15F5X  for extended command
////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS15F5X(
            ref DshMessage smsg,
            Byte[] rcpid,
            Byte[] new_rcpid
        );

        /// <summary>
        /// rcpid and new_rcpid are raw byte arrays in both the S15F5X encoder and decoder. The
        /// decoder receives them as pinned arrays it can write into, with no size passed.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS15F5X(
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            Byte[] rcpid,
            Byte[] new_rcpid
        );

        /// <summary>
        /// rcpspec, rcpbody and para_count set up the recipe. DshPutRcpPara then adds one named
        /// parameter per call, with para_fmt and para_size describing its value.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitRcpInfo(ref TRCP_INFO info,
               Byte[] rcpspec,
               Byte[] rcpbody,
               int para_count);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitRcpInfo(ref TRCP_INFO info,
               string rcpspec,
               string rcpbody,
               int para_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutRcpPara(
               ref TRCP_INFO info,
               Byte[] rcpparnm,
               int para_fmt, int para_size, Byte[] rcpparval
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutRcpPara(
               ref TRCP_INFO info,
               string rcpparnm,
               int para_fmt, int para_size, IntPtr rcpparval
        );

        /// <summary>
        /// This decoder reads a reply into TRCP_ERR_INFO, the type the S15 response builders take,
        /// and has no function number in its name.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS15FRsp(ref DshMessage smsg, ref TRCP_ERR_INFO erinfo);

////
//  DecodeS15F17 Version 1.2 and S15F18
////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS15F17(ref DshMessage smsg, ref TRCP_RETRIEVE_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_RETRIEVE_INFO(ref TRCP_RETRIEVE_INFO info);


        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS15F18(ref DshMessage smsg, ref TRCP_S15F18_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeTRCP_SECNM(ref DshMessage smsg, Byte[] buff, ref RecipeSectionName info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_S15F18_INFO(ref TRCP_S15F18_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_SECNM(ref RecipeSectionName info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_ATTR(ref TRCP_ATTR info);

        /// <summary>
        /// The Byte[] and string overloads differ only in rcpbody. The counts and rmack are the
        /// same ints in both.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshInitTRCP_S15F18_INFO(ref TRCP_S15F18_INFO info,
                    int q_count, int r_count, Byte[] rcpbody, int s_count,
                    int rmack,int err_count);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshInitTRCP_S15F18_INFO(ref TRCP_S15F18_INFO info,
                    int q_count, int r_count, string rcpbody, int s_count,
                    int rmack,int err_count);
        /// <summary>
        /// Sections are added by name with an attribute count. Their attributes then go through
        /// DshPutTRCP_M_SECNM_ATTR, which takes no order, or through DshPutTRCP_SECNM_ATTR, which
        /// takes one.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRCP_S15F18_M_SECNM_INFO(ref TRCP_S15F18_INFO info,
                       string rcpsecname, int attrcount);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRCP_S15F18_SECNM_INFO(ref TRCP_S15F18_INFO info,
                       string rcpsecname, int attrcount);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRCP_M_SECNM_ATTR(ref TRCP_S15F18_INFO info,
                       string attrid, int fmt, int size, IntPtr val);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRCP_SECNM_ATTR(ref TRCP_S15F18_INFO info,
                   int order, string attrid, int fmt, int size, IntPtr val);
        /// <summary>
        /// This adds one errcode with a string text, which is converted to a temporary ANSI copy.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTRCP_S15F18_ERR(ref TRCP_S15F18_INFO info,
                       int errcode, string errtext);

//
// DecodeS15F10
//
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS15F10(ref DshMessage smsg,
                    ref TRCP_S15F10_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTRCP_S15F10_INFO(ref TRCP_S15F10_INFO info);
////
//  DecodeS15F18 - general
////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeTERR_INFO_LIST(
            ref DshMessage smsg,
            Byte[] buff,
            ref TERR_INFO list,
            int count
);
        /// <summary>
        /// rmack and errcount set up the error info. DshPutTRCP_ERR_INFO then adds one errcode with
        /// its text per call, as bytes or as a string.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTRCP_ERR_INFO(ref TRCP_ERR_INFO obj_errinfo,
                 int rmack, int errcount);
        [DllImport("dshgemlib64.dll")]

        public static extern int DshPutTRCP_ERR_INFO(
            ref TRCP_ERR_INFO errinfo, int errcode, Byte[] errtext);
        [DllImport("dshgemlib64.dll")]

        public static extern int DshPutTRCP_ERR_INFO(
            ref TRCP_ERR_INFO errinfo, int errcode, string errtext);

/////////
// S16F11 : Create PRJob
/////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS16F11(ref DshMessage smsg,
                    ref TPRJ_INFO info);

        /// <summary>
        /// S16F15 decodes into a TPRJ_LIST, while S16F11 decodes into a single TPRJ_INFO.
        /// DshDecodePrj takes both types plus an int.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS16F15(
            ref DshMessage smsg,
            ref TPRJ_LIST tlist);

////////
// decode
////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodePrj(ref DshMessage smsg,
                    ref TPRJ_INFO info,
                    ref TPRJ_LIST tlist,
                    int lx);

////////
// encode
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS16F11(int eqid,
            ref DshMessage smsg,
            Byte[] buff, int bufflen,
            ref TPRJ_INFO info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS16F15(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TPRJ_LIST plist);

        /// <summary>
        /// DshEncodePrj takes no buffer; it takes only the message and one TPRJ_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodePrj(ref DshMessage smsg,
                    ref TPRJ_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTPRJ_LIST(
            ref TPRJ_LIST list, ref TPRJ_LIST slist
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTPRJ_INFO(
            ref TPRJ_INFO info,
            ref TPRJ_INFO sinfo
        );

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPRJ_LIST(ref TPRJ_LIST list);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPRJ_INFO(ref TPRJ_INFO info);

////////
// S16F12 response : Create PRJob
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS16F11Response(
            ref TPRJ_INFO pinfo,
            ref TPRJ_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS16F11ResponseExt, the error-only form for a reply
        /// built from a TPRJ_ERR_INFO alone.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS16F11ResponseExt")]
        public static extern int DshMakeS16F11Response(
            ref TPRJ_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size
);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS16F15Response(
            ref TPRJ_LIST pinfo,
            ref TPRJ_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS16F15ResponseExt, the list reply's error-only form.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS16F15ResponseExt")]
        public static extern int DshMakeS16F15Response(
            ref TPRJ_ERR_INFO erinfo,
            ref DshMessage smsg,
            Byte[] buff, int buff_size
            );
        /// <summary>
        /// This function takes the error info and a TPRJ_LIST by ref and returns nothing.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshCopyPrjObId(
            ref TPRJ_ERR_INFO erinfo,
            ref TPRJ_LIST plist
        );

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPRJ_ERR_INFO(ref TPRJ_ERR_INFO info);

        /// <summary>
        /// prj_count and errcount are set here and filled by separate Put functions.
        /// DshPutTPRJ_ERR_PRJID adds one prjid per call, and DshPutTPRJ_ERR_INFO adds one errcode
        /// with its text.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPRJ_ERR_INFO(
            ref TPRJ_ERR_INFO errinfo,
            int prj_count,
            int acka,
            int errcount
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTPRJ_ERR_PRJID(
            ref TPRJ_ERR_INFO errinfo,
            Byte[] prjid
            );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTPRJ_ERR_PRJID(
            ref TPRJ_ERR_INFO errinfo,
            string prjid
            );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTPRJ_ERR_INFO(
            ref TPRJ_ERR_INFO errinfo,
            int errcode,
            Byte[] errtext
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTPRJ_ERR_INFO(
            ref TPRJ_ERR_INFO errinfo,
            int errcode,
            string errtext
        );

        /// <summary>
        /// Six int arguments follow prjobid. Without named arguments at the call site, swapping
        /// m_count and ceid_count compiles silently. DshPutPrjMid and DshPutPrjPauseCeid add
        /// entries afterward.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitPrjInfo(
            ref TPRJ_INFO info,
            Byte[] prjobid,
            int mf,
            int cj_index,
            int m_count,
            int prrecipemethod,
            int prprocessstart,
            int ceid_count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitPrjInfo(
            ref TPRJ_INFO info,
            string prjobid,
            int mf,
            int cj_index,
            int m_count,
            int prrecipemethod,
            int prprocessstart,
            int ceid_count
        );

        /// <summary>
        /// Recipe and carrier data go in as whole structures by ref: a TRCP_INFO built with
        /// DshInitRcpInfo, and a TCAR_INFO built with DshInitCarInfo.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshPutPrjRcpInfo(
            ref TPRJ_INFO info, ref TRCP_INFO rcp_info
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutPrjCarInfo(
            ref TPRJ_INFO info, ref TCAR_INFO cinfo
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutPrjMid(
                    ref TPRJ_INFO info,
                    Byte[] mid);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutPrjMid(
                    ref TPRJ_INFO info,
                    string mid);

        /// <summary>
        /// ceid is an int here, as it is in DshPutCjPauseEvent.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutPrjPauseCeid(ref TPRJ_INFO info, int ceid);

        /// <summary>
        /// prj_count sets up the list, and DshAddTPRJ_LIST adds one TPRJ_INFO by ref per call.
        /// DshEncodeS16F15 takes the resulting list.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPRJ_LIST(
            ref TPRJ_LIST list, int prj_count);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPRJ_LIST(ref TPRJ_LIST list,
               ref TPRJ_INFO prj_info);
        /// <summary>
        /// This decoder reads an S16 reply into TPRJ_ERR_INFO, the type the S16F11 and S16F15
        /// builders take.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS16FRsp(ref DshMessage smsg, ref TPRJ_ERR_INFO erinfo);


// S16F20
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS16F20(ref DshMessage smsg,
                     ref TPRJ_STATE_LIST list);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPRJ_STATE_LIST(
            ref TPRJ_STATE_LIST list);

////////
// S16F5 Version 1.0
////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS16F5(
            ref DshMessage smsg,
            ref TPRJ_CMD_INFO info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS16F5(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TPRJ_CMD_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPRJ_CMD_INFO(ref TPRJ_CMD_INFO info);

        /// <summary>
        /// This builds the S16F6 reply, and DshDecodeS16F6 reads the same TPRJ_CMD_ERR_INFO type.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS16F5Response(
            ref TPRJ_CMD_INFO info, ref TPRJ_CMD_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS16F5ResponseExt and takes the error info alone.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS16F5ResponseExt")]
        public static extern int DshMakeS16F5Response(
            ref TPRJ_CMD_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);

////////
// S16F5 Version 1.0
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTPRJ_CMD_INFO(
            ref TPRJ_CMD_INFO dinfo, ref TPRJ_CMD_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPRJ_CMD_ERR_INFO(ref TPRJ_CMD_ERR_INFO info);
        /// <summary>
        /// prjobid is passed as bytes here or as a string below, followed by acka and errcount.
        /// DshPutTPRJ_CMD_ERR_INFO then adds one errcode with its text per call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]

        public static extern void DshInitTPRJ_CMD_ERR_INFO(
            ref TPRJ_CMD_ERR_INFO errinfo,
            Byte[] prjobid,
            int acka,
            int errcount
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPRJ_CMD_ERR_INFO(
            ref TPRJ_CMD_ERR_INFO errinfo,
            string prjobid,
            int acka,
            int errcount
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTPRJ_CMD_ERR_INFO(
            ref TPRJ_CMD_ERR_INFO errinfo,
            int errcode,
            Byte[] errtext
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutTPRJ_CMD_ERR_INFO(
            ref TPRJ_CMD_ERR_INFO errinfo,
            int errcode,
            string errtext
        );

        /// <summary>
        /// prjobid, cmd and cp_count set up the command, and DshAddTPRJ_CMD_INFO then adds one
        /// named parameter per call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPRJ_CMD_INFO(
            ref TPRJ_CMD_INFO info,
            Byte[] prjobid,
            Byte[] cmd,
            int cp_count
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPRJ_CMD_INFO(
            ref TPRJ_CMD_INFO info,
            string prjobid,
            string cmd,
            int cp_count
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPRJ_CMD_INFO(
            ref TPRJ_CMD_INFO info,
            Byte[] cpname,
            int cpval_fmt, int cpval_size,
            Byte[] cpval
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPRJ_CMD_INFO(
            ref TPRJ_CMD_INFO info,
            string cpname,
            int cpval_fmt, int cpval_size,
            IntPtr cpval
        );
////////
// S16F6
////////

        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS16F6(
            ref DshMessage smsg,
            ref TPRJ_CMD_ERR_INFO info
        );
//////////
// S16F17
//////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS16F17(
            ref DshMessage smsg,
            ref TPRJ_DEQ_INFO info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS16F17(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TPRJ_DEQ_INFO info);
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPRJ_DEQ_INFO(ref TPRJ_DEQ_INFO info);


        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS16F17Response(
            ref TPRJ_DEQ_INFO info, ref TPRJ_DEQ_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS16F17ResponseExt and takes a TPRJ_DEQ_ERR_INFO alone.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS16F17ResponseExt")]
        public static extern int DshMakeS16F17Response(
            ref TPRJ_DEQ_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);

        /// <summary>
        /// A third form, bound to DshMakeS16F17ResponseExt2, takes the TPRJ_ERR_INFO type that the
        /// S16F11 and S16F15 builders use. An error info filled with DshInitTPRJ_ERR_INFO can
        /// therefore be sent through this builder as well.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS16F17ResponseExt2")]
        public static extern int DshMakeS16F17Response(
            ref TPRJ_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);


        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTPRJ_DEQ_INFO(ref TPRJ_DEQ_INFO dinfo, ref TPRJ_DEQ_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTPRJ_DEQ_ERR_INFO(ref TPRJ_DEQ_ERR_INFO info);

        /// <summary>
        /// This function takes the dequeue request and its error info together by ref, and the
        /// result comes back as an int.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDeqPrjId(ref TPRJ_DEQ_INFO info,
            ref TPRJ_DEQ_ERR_INFO erinfo);

        /// <summary>
        /// This error init also takes the decoded TPRJ_DEQ_INFO, ahead of acka and errcount.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPRJ_DEQ_ERR_INFO(
            ref TPRJ_DEQ_ERR_INFO errinfo,
            ref TPRJ_DEQ_INFO info, int acka, int errcount);

        /// <summary>
        /// prj_count sets up the request, and DshAddTPRJ_DEQ_INFO adds one prjid per call.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTPRJ_DEQ_INFO(
            ref TPRJ_DEQ_INFO info, int prj_count);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPRJ_DEQ_INFO(
            ref TPRJ_DEQ_INFO info,
            Byte[] prjid
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTPRJ_DEQ_INFO(
            ref TPRJ_DEQ_INFO info,
            string prjid
        );
//////////
// S16F27
//////////
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeS16F27(
            ref DshMessage smsg,
            ref TCJ_CMD_INFO info
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeS16F27(ref DshMessage smsg,
                    Byte[] buff, int bufflen,
                    ref TCJ_CMD_INFO info);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCJ_CMD_INFO(ref TCJ_CMD_INFO info);

        /// <summary>
        /// This builds the S16F28 reply from the decoded TCJ_CMD_INFO and a TCJ_CMD_ERR_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshMakeS16F27Response(
            ref TCJ_CMD_INFO info, ref TCJ_CMD_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);

        /// <summary>
        /// This overload is bound to DshMakeS16F27ResponseExt and takes the error info alone.
        /// </summary>
        [DllImport("dshgemlib64.dll", EntryPoint = "DshMakeS16F27ResponseExt")]
        public static extern int DshMakeS16F27Response(
            ref TCJ_CMD_ERR_INFO erinfo,
            ref DshMessage smsg, Byte[] buff, int buff_size);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshCopyTCJ_CMD_INFO(
            ref TCJ_CMD_INFO dinfo, ref TCJ_CMD_INFO sinfo);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTCJ_CMD_ERR_INFO(ref TCJ_CMD_ERR_INFO info);

        /// <summary>
        /// Three overloads share one export and differ in the types of err_flag and errtext. This
        /// form takes err_flag as an int and errtext as bytes, and the next form takes errtext as a
        /// raw address.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTCJ_CMD_ERR_INFO(
            ref TCJ_CMD_ERR_INFO errinfo,
            int acka, int err_flag, int errcode, Byte[] errtext
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTCJ_CMD_ERR_INFO(
            ref TCJ_CMD_ERR_INFO errinfo,
            int acka, int err_flag, int errcode, IntPtr errtext
        );
        /// <summary>
        /// The bool overload reaches the same export as the two int forms. By default a C# bool is
        /// marshaled as a 4-byte Win32 BOOL, so true arrives as 1 and false as 0, the same width
        /// and values an int err_flag of 1 or 0 gives. errtext goes as an ANSI copy.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTCJ_CMD_ERR_INFO(
            ref TCJ_CMD_ERR_INFO errinfo,
            int acka, bool err_flag, int errcode, string errtext
        );

        /// <summary>
        /// ctljobid is passed as bytes here or as a string below, and cmd as an int. Parameters are
        /// then added with DshAddTCJ_CMD_INFO.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTCJ_CMD_INFO(
            ref TCJ_CMD_INFO info,
            Byte[] ctljobid,
            int cmd
        );
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitTCJ_CMD_INFO(
            ref TCJ_CMD_INFO info,
            string ctljobid,
            int cmd
        );

        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTCJ_CMD_INFO(
            ref TCJ_CMD_INFO info,
            Byte[] cpname,
            int cpval_fmt, int cpval_size,
            Byte[] cpval
        );
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTCJ_CMD_INFO(
            ref TCJ_CMD_INFO info,
            string cpname,
            int cpval_fmt, int cpval_size,
            IntPtr cpval
        );

//////
// List
//////
        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeTBIN_DLIST(IntPtr list);
        /// <summary>
        /// id is a UInt32 and name is a raw byte array. The list is taken by ref here, whereas
        /// DshFreeTBIN_DLIST takes an IntPtr.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddBinDlist(ref TBIN_DLIST list, int i, UInt32 id, Byte[] name);
        /// <summary>
        /// Like DshEncodeLocHistory, this encoder puts the buffer and its length after the list
        /// rather than before it.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeBinDlist(
            ref DshMessage smsg,
            ref TBIN_DLIST list,
            Byte[] buff,
            int bufflen);
        [DllImport("dshgemlib64.dll")]

        public static extern void DshFreeTTEXT_DLIST(IntPtr list);
        /// <summary>
        /// Text list entries take both id and name as raw bytes.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshAddTextDlist(ref TTEXT_DLIST list, int i, Byte[] id, Byte[] name);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshDecodeTextDlist(
            ref DshMessage smsg,
            ref TTEXT_DLIST list);
        [DllImport("dshgemlib64.dll")]
        public static extern int DshEncodeTextDlist(
            ref DshMessage smsg,
            ref TTEXT_DLIST list,
            Byte[] buff,
            int bufflen);

////////
// common
////////
  		[DllImport("dshgemlib64.dll")]
		public static extern void DshSetupMsgForSend(ref DshMessage smsg,
		             int s, int f, int wbit,
	                     Byte[] buff, int len );
		/// <summary>
		/// The Byte[] overload above pins the array only while that call runs. If the native side
		/// keeps the buff address inside smsg for a later send, this IntPtr overload with memory
		/// the caller keeps fixed, such as an AllocHGlobal block or a pinned GCHandle, stays valid
		/// after the call. A plain managed array may be moved by the garbage collector once
		/// unpinned.
		/// </summary>
		[DllImport("dshgemlib64.dll")]
		public static extern void DshSetupMsgForSend(ref DshMessage smsg,
		             int s, int f, int wbit,
	                     IntPtr buff, int len );

		[DllImport("dshgemlib64.dll")]
		public static extern void DshFreeMsg(ref DshMessage smsg);
		/// <summary>
		/// This IntPtr form of DshFreeMsg is for a DshMessage held in unmanaged memory. The ref
		/// form passes the address of the caller's managed value instead.
		/// </summary>
		[DllImport("dshgemlib64.dll")]
		public static extern void DshFreeMsg(IntPtr smsg);

		/// <summary>
		/// Passing ref tab[0] of a TPRI_PRO_INFO[] gives the native side the array's start address,
		/// the same idiom as the ref UInt32 lists. Only a blittable struct type is pinned in place
		/// this way; otherwise the marshaler copies that single element alone.
		/// </summary>
		[DllImport("dshgemlib64.dll")]
		public static extern int DshRegDefaultSxFyFunc(int eqid, ref TPRI_PRO_INFO pri_pro_info_tab);
////////
// Protocol - ETC
////////
		[DllImport("dshgemlib64.dll")]
		public static extern void U_FreeMsg(ref DshMessage smsg);
		/// <summary>
		/// The delegate is marshaled as a native function pointer through a runtime thunk. The
		/// caller must keep a managed reference to it for as long as the native side may call it,
		/// because a collected delegate leaves that pointer invalid.
		/// </summary>
		[DllImport("dshgemlib64.dll")]
		public static extern
		int DshResponseSxFy(int eqix, UInt32 trid, ref DshMessage prmsg,
			prilavel_api.CallbackSendResponse callback);

		[DllImport("dshgemlib64.dll")]
		public static extern void DshGetSerialNo(IntPtr bb);

		[DllImport("dshgemlib64.dll")]
		public static extern void DshGetSerialNo(Byte[] bb);

		/// <summary>
		/// The Byte[] dir overloads pass the directory as raw bytes, so if the native side reads
		/// dir as a C string, the zero terminator must be in the array. The string overloads
		/// further down append the terminator automatically.
		/// </summary>
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupEcInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupSvInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupDvInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupPpInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupFppInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupRcpInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupCarInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupSubstInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupCjInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupPrjInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupRtcInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupPodInfo(Byte[] dir, int up_flag, ref TBACKUP_INFO info);

		/// <summary>
		/// In the string overloads of the backup checks, dir becomes a null-terminated ANSI copy.
		/// The Rp and Ce checks exist only in this form.
		/// </summary>
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupEcInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupSvInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupDvInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupRpInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupCeInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupPpInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupFppInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupRcpInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupCarInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupSubstInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupCjInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupPrjInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupRtcInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		[DllImport("dshgemlib64.dll")]
		public static extern int DshCkBkupPodInfo(string dir, int up_flag, ref TBACKUP_INFO info);
		/// <summary>
		/// This Free function returns an int, unlike the void Free functions elsewhere in this
		/// class.
		/// </summary>
		[DllImport("dshgemlib64.dll")]

		public static extern int DshFreeTBACKUP_INFO(ref TBACKUP_INFO info);

		[DllImport("dshgemlib64.dll")]
		public static extern void DshStartPerformanceTimer(int eqid);
		/// <summary>
		/// This returns a 32-bit float. Start and Stop take the same eqid argument.
		/// </summary>
		[DllImport("dshgemlib64.dll")]
		public static extern float DshStopPerformanceTimer(int eqid);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshBeep(int n, int interval);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshBeepAccept();

		/// <summary>
		/// buff is written through the pinned array with no size argument. fmt comes as bytes here
		/// and as an ANSI string copy in the overload below.
		/// </summary>
		[DllImport("dshgemlib64.dll")]
		public static extern void DshFormatDateTime(Byte[] buff, Byte[] fmt);
		[DllImport("dshgemlib64.dll")]
		public static extern void DshFormatDateTime(Byte[] buff, string fmt);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshSetMemLeakCkFlag(int flag);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutNullChar(IntPtr ptr, int pos, int max_size);

        /// <summary>
        /// Every list function here takes the TDshList by ref, so each call works on the caller's
        /// own variable.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void DshInitList(ref TDshList list, int max_list, int wtime);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshTermList(ref TDshList list);

        /// <summary>
        /// In this Byte[] form the array is pinned only during the call, so any address the native
        /// side keeps from it is not fixed afterward. The IntPtr overload passes an address whose
        /// lifetime the caller controls.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutList(ref TDshList list, Byte[] tab);

        /// <summary>
        /// The ref overload passes the caller's struct by address for the call. A non-blittable
        /// struct is marshaled to a temporary native copy that is released on return, so an address
        /// kept from it is no longer valid afterward.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutList(ref TDshList list, ref TMSG_QUEUE_INFO minfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutList(ref TDshList list, IntPtr minfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetList(ref TDshList list, Byte[] tab);

        /// <summary>
        /// ref IntPtr passes the address of the caller's pointer variable, so the native side can
        /// store a pointer there. A structure at that address is read with Marshal.PtrToStructure.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern int DshGetList(ref TDshList list, ref IntPtr minfo);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshListCount(ref TDshList list);

        [DllImport("dshgemlib64.dll")]
        public static extern int DshPutBackList(ref TDshList list, Byte[] tab);

        [DllImport("dshgemlib64.dll")]
        public static extern void DshFreeMem(IntPtr ptr);

        /// <summary>
        /// title goes as an ANSI copy, while ptr and bytesize describe raw memory. A managed byte
        /// array is dumped by pinning it and passing AddrOfPinnedObject() with the array's Length.
        /// </summary>
        [DllImport("dshgemlib64.dll")]
        public static extern void hex_dump(string title, IntPtr ptr, int bytesize);

	/// <summary>
	/// With no CharSet or ExactSpelling set, the runtime binds the ANSI export SendMessageA,
	/// because USER32 exports only suffixed names. The call is synchronous: it returns only after
	/// the target window procedure has handled the message, and its LRESULT comes back as an
	/// IntPtr.
	/// </summary>
	[DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wp, int lp);

	/// <summary>
	/// The IntPtr parameters carry pointer-width values, such as a handle or the address of a
	/// pinned buffer. The int forms pass plain numbers.
	/// </summary>
	[DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, int lp);

	[DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wp, IntPtr lp);

	[DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, IntPtr lp);

        /// <summary>
        /// This binds to CreateMutexA for the same reason SendMessage binds to SendMessageA. The
        /// Byte[] name is passed as an ANSI string, so it must end in a zero byte. When own is
        /// true, the calling thread takes initial ownership, and WaitForSingleObject and
        /// ReleaseMutex below work on the returned handle.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateMutex(IntPtr attr, bool own, Byte[] name);

        /// <summary>
        /// The string form adds the terminator itself. If a mutex with that name already exists, a
        /// handle to it is returned and own is ignored.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateMutex(IntPtr attr, bool own, string name);

        /// <summary>
        /// With man_reset true, the event stays signaled until ResetEvent is called. With man_reset
        /// false, it resets itself after releasing one waiting thread. init_state true creates it
        /// signaled, and IntPtr.Zero as the name makes it unnamed.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateEvent(Int32 security, Boolean man_reset, Boolean init_state, IntPtr evt_name);

        /// <summary>
        /// Signals the event, which releases the threads waiting in WaitForSingleObject on it, as
        /// governed by the event's reset mode.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern Boolean SetEvent(IntPtr hevent);

        [DllImport("kernel32.dll")]
        public static extern Boolean ResetEvent(IntPtr hevent);

        /// <summary>
        /// t is in milliseconds: 0 tests the object and returns at once, and 0xFFFFFFFF waits
        /// without limit. The result is 0 when the object is signaled, 0x80 when a mutex was
        /// abandoned by an owner thread that exited, 0x102 on timeout, and 0xFFFFFFFF on failure.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern UInt32 WaitForSingleObject(IntPtr h, UInt32 t);

        /// <summary>
        /// Only the thread that owns the mutex can release it. That thread releases it once for
        /// each time it gained ownership, including through a wait that returned 0 or 0x80.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern void ReleaseMutex(IntPtr h);

        /// <summary>
        /// Closes a handle from CreateMutex or CreateEvent. The object itself is destroyed once its
        /// last handle is closed.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern Boolean CloseHandle(IntPtr h);

        [DllImport("kernel32.dll")]
        public static extern Int32 GetLastError();

        /// <summary>
        /// Binds to RtlMoveMemory, which copies correctly even when the source and destination
        /// overlap. For example, moving 16 bytes from p to p+4 within one block reads the source as
        /// if through a temporary. The count is a UInt32, so one call moves at most 4294967295
        /// bytes.
        /// </summary>
        [DllImport("Kernel32.Dll", EntryPoint = "RtlMoveMemory")]
        public static extern void CopyMemory(IntPtr outDest, IntPtr inSrc, UInt32 inNumOfBytes);

    }
}
