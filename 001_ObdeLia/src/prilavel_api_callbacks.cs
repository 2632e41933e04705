/*
 * Delegate types for callbacks, nested in the partial class prilavel_api, so outside code names
 * them as prilavel_api.CallbackS1F3 and so on. Nearly all share one shape: an int eqid, an int
 * end_status, one typed payload and a trailing upara. All of them return int except
 * PrilavelMsgPollEventHandler, which returns void. The set is declared twice: first with upara as
 * uint, then again from CallbackDefaultPtr onward with upara as IntPtr, with one Ptr form for each
 * uint form. No state and no call order live here; the file only fixes the signatures that handler
 * methods must match.
 */
using System;


namespace ObdeLia
{
	public partial class prilavel_api
	{
		#region callback_def
		/// <summary>
		/// Carries only eqid, end_status and upara, for cases with nothing to pass beyond the
		/// status.
		/// </summary>
		public delegate int CallbackDefault( int eqid , int end_status , uint upara) ;
		/// <summary>
		/// ack comes as an int[] rather than a ref int, so it can hold several values. The
		/// signature fixes neither its length nor that it is non-null, so a handler should check
		/// for null and read ack.Length before indexing.
		/// </summary>
		public delegate int CallbackAck( int eqid , int end_status , int[] ack, uint upara ) ;
		/// <summary>
		/// As with CallbackAck, the array's length is not part of the signature, so a handler
		/// should read ptr.Length rather than assume a size.
		/// </summary>
		public delegate int CallbackByte( int eqid , int end_status , byte[] ptr, uint upara ) ;
		/// <summary>
		/// ptr is a raw address. Reading it needs Marshal calls and knowledge of a layout that the
		/// signature does not give, and it may be IntPtr.Zero.
		/// </summary>
		public delegate int CallbackIntPtr( int eqid , int end_status , IntPtr ptr, uint upara ) ;

		/// <summary>
		/// CallbackS10F1, S10F3 and S10F5 have identical signatures but are distinct delegate
		/// types. One method converts to any of them, but an instance of one cannot be assigned to
		/// another without wrapping, e.g. new CallbackS10F3(existing.Invoke). With ref int, the
		/// handler works on the caller's own variable, so any value it writes is seen by the caller
		/// after the return.
		/// </summary>
		public delegate int CallbackS10F1( int eqid , int end_status , ref int ack, uint upara ) ;
		public delegate int CallbackS10F3( int eqid , int end_status , ref int ack, uint upara ) ;
		public delegate int CallbackS10F5( int eqid , int end_status , ref int ack, uint upara ) ;
		/// <summary>
		/// CallbackS14F9 and CallbackS14F11 take the same TOBJ_S14_ERR_INFO. Passing a struct by
		/// ref avoids copying it, and any field the handler changes is changed in the caller's
		/// copy.
		/// </summary>
		public delegate int CallbackS14F9( int eqid , int end_status , ref TOBJ_S14_ERR_INFO errinfo, uint upara ) ;
		public delegate int CallbackS14F11( int eqid , int end_status , ref TOBJ_S14_ERR_INFO errinfo, uint upara ) ;
		/// <summary>
		/// Several payload structs carry the next even number in their names: S14F19 gets
		/// TS14F20_ERR_INFO, S15F7 gets TRCP_S15F8_INFO, S15F9 gets TRCP_S15F10_INFO, S15F17 gets
		/// TRCP_S15F18_INFO, S5F5 gets TAL_S5F6_LIST and S3F35 gets TS3F36_ERR_INFO.
		/// </summary>
		public delegate int CallbackS14F19( int eqid , int end_status , ref TS14F20_ERR_INFO errinfo, uint upara ) ;
		/// <summary>
		/// Shares the S14F19 number but takes TRACT_ERR_INFO instead of TS14F20_ERR_INFO, so the
		/// two cannot be swapped. Choose between them by payload type.
		/// </summary>
		public delegate int CallbackS14F19_Rtc( int eqid , int end_status , ref TRACT_ERR_INFO errinfo, uint upara ) ;
		public delegate int CallbackS14F21( int eqid , int end_status , ref int dataack, uint upara ) ;
		/// <summary>
		/// TRCP_ERR_INFO is shared by S15F3, S15F5, S15F13 and S15Fx, so these four have the same
		/// signature.
		/// </summary>
		public delegate int CallbackS15F3( int eqid , int end_status , ref TRCP_ERR_INFO errinfo, uint upara ) ;
		public delegate int CallbackS15F5( int eqid , int end_status , ref TRCP_ERR_INFO errinfo, uint upara ) ;
		public delegate int CallbackS15F7( int eqid , int end_status , ref TRCP_S15F8_INFO errinfo, uint upara ) ;
		public delegate int CallbackS15F9( int eqid , int end_status , ref TRCP_S15F10_INFO errinfo, uint upara ) ;
		public delegate int CallbackS15F13( int eqid , int end_status , ref TRCP_ERR_INFO errinfo, uint upara ) ;
		public delegate int CallbackS15F17( int eqid , int end_status , ref TRCP_S15F18_INFO errinfo, uint upara ) ;
		public delegate int CallbackS15Fx( int eqid , int end_status , ref TRCP_ERR_INFO errinfo, uint upara ) ;
		public delegate int CallbackS16F5( int eqid , int end_status , ref TPRJ_CMD_ERR_INFO errinfo, uint upara ) ;
		/// <summary>
		/// S16F11, S16F15 and S16F17 share TPRJ_ERR_INFO. S16F19 takes TPRJ_STATE_LIST, even though
		/// its parameter is still named errinfo.
		/// </summary>
		public delegate int CallbackS16F11( int eqid , int end_status , ref TPRJ_ERR_INFO errinfo, uint upara ) ;
		public delegate int CallbackS16F15( int eqid , int end_status , ref TPRJ_ERR_INFO errinfo, uint upara ) ;
		public delegate int CallbackS16F17( int eqid , int end_status , ref TPRJ_ERR_INFO errinfo, uint upara ) ;
		public delegate int CallbackS16F19( int eqid , int end_status , ref TPRJ_STATE_LIST errinfo, uint upara ) ;
		public delegate int CallbackS16F21( int eqid , int end_status , ref int prjpace, uint upara ) ;
		public delegate int CallbackS16F27( int eqid , int end_status , ref TCJ_CMD_ERR_INFO errinfo, uint upara ) ;
		public delegate int CallbackS1F11( int eqid , int end_status , ref TSV_NAME_LIST namelist, uint upara ) ;
		public delegate int CallbackS1F15( int eqid , int end_status , ref int ack, uint upara ) ;
		public delegate int CallbackS1F17( int eqid , int end_status , ref int ack, uint upara ) ;
		/// <summary>
		/// CallbackS1F3 and CallbackS2F13 receive the same TV_VALUE_LIST payload type.
		/// </summary>
		public delegate int CallbackS1F3( int eqid , int end_status , ref TV_VALUE_LIST vlist, uint upara ) ;
		public delegate int CallbackS2F13( int eqid , int end_status, ref TV_VALUE_LIST vlist, uint upara );
		public delegate int CallbackS2F15( int eqid , int end_status, ref int ack, uint upara );
		public delegate int CallbackS2F23( int eqid , int end_status , ref int ack, uint upara );
		public delegate int CallbackS2F29( int eqid , int end_status , ref TEC_NAME_LIST name_list, uint upara );
		public delegate int CallbackS2F31( int eqid , int end_status , ref int ack, uint upara );
		public delegate int CallbackS2F33( int eqid , int end_status , ref int ack, uint upara );
		public delegate int CallbackS2F35( int eqid , int end_status , ref int ack, uint upara );
		public delegate int CallbackS2F37( int eqid , int end_status , ref int ack, uint upara );
		/// <summary>
		/// TRCMD_HERR_INFO here and TERCMD_HERR_INFO in CallbackS2F49 are different types despite
		/// the close names.
		/// </summary>
		public delegate int CallbackS2F41( int eqid , int end_status , ref TRCMD_HERR_INFO erinfo, uint upara );
		public delegate int CallbackS2F43( int eqid , int end_status , ref TSPOOL_ERR_INFO erinfo, uint upara );
		/// <summary>
		/// S2F45 gets an error list (TLIMIT_ERR_LIST), while S2F47 gets TLIMIT_RSP_LIST. The two
		/// are separate types.
		/// </summary>
		public delegate int CallbackS2F45( int eqid , int end_status , ref TLIMIT_ERR_LIST erlist, uint upara );
		public delegate int CallbackS2F47( int eqid , int end_status , ref TLIMIT_RSP_LIST list, uint upara );
		public delegate int CallbackS2F49( int eqid , int end_status , ref TERCMD_HERR_INFO erinfo, uint upara );

		/************ S3 *************/
		public delegate int CallbackS3F17( int eqid , int end_status , ref TCACT_ERR_INFO erinfo, uint upara );
		/// <summary>
		/// S3F17, S3F23 and S3F25 share TCACT_ERR_INFO. S3F27 takes TACCESS_ERR_INFO instead.
		/// </summary>
		public delegate int CallbackS3F23( int eqid , int end_status , ref TCACT_ERR_INFO erinfo, uint upara );
		public delegate int CallbackS3F25( int eqid , int end_status , ref TCACT_ERR_INFO erinfo, uint upara );
		public delegate int CallbackS3F27( int eqid , int end_status , ref TACCESS_ERR_INFO erinfo, uint upara );
		public delegate int CallbackS3F35( int eqid , int end_status , ref TS3F36_ERR_INFO erinfo, uint upara );

		public delegate int CallbackS5F3( int eqid , int end_status , ref int ack, uint upara );
		public delegate int CallbackS5F5( int eqid , int end_status , ref TAL_S5F6_LIST list, uint upara );
		public delegate int CallbackS6F15( int eqid , int end_status , ref TCE_CONTENT info, uint upara );
		public delegate int CallbackS6F19( int eqid , int end_status , ref TRP_CONTENT info, uint upara );
		public delegate int CallbackS6F23( int eqid , int end_status , ref int ack, uint upara );
		public delegate int CallbackS7F1( int eqid , int end_status , ref int ack, uint upara );
		public delegate int CallbackS7F3( int eqid , int end_status , ref int ack7, uint upara );
		public delegate int CallbackS7F5( int eqid , int end_status , ref TPP_INFO info, uint upara );
		public delegate int CallbackS7F17( int eqid , int end_status , ref int ack7, uint upara );
		public delegate int CallbackS7F19( int eqid , int end_status , ref TPPID_LIST list, uint upara );
		public delegate int CallbackS7F23( int eqid , int end_status , ref int ack7, uint upara );
		public delegate int CallbackS7F25( int eqid , int end_status , ref TFPP_INFO info, uint upara );
		/// <summary>
		/// The parameter is named dummy, but the ref still requires the caller to pass an assigned
		/// int variable.
		/// </summary>
		public delegate int CallbackS7F27( int eqid , int end_status , ref int dummy, uint upara );
		public delegate int CallbackS7F29( int eqid , int end_status , ref int ppgnt, uint upara );

		/// <summary>
		/// The message comes as a raw address. The PtrA form below receives it as a ref
		/// PrilavelMessage instead.
		/// </summary>
		public delegate int CallbackSendPrimary( int eqid, int end_status, IntPtr rmsg, uint upara ) ;
		/// <summary>
		/// Both the message and upara are raw IntPtr values here.
		/// </summary>
		public delegate int CallbackSendPrimaryPtr( int eqid, int end_status, IntPtr rmsg, IntPtr upara ) ;
		/// <summary>
		/// The message arrives as a ref DshMessage struct rather than an address, and upara is an
		/// IntPtr.
		/// </summary>
		public delegate int CallbackSendPrimaryPtrA( int eqid, int end_status, ref DshMessage rmsg, IntPtr upara ) ;
		/// <summary>
		/// Only two parameters: there is no end_status and no upara. CallbackSendResponse has this
		/// exact signature but is a separate type.
		/// </summary>
		public delegate int CallbackSendResponsePtr( int eqid, ref DshMessage rmsg ) ;
		public delegate int CallbackSendResponsePtrA( int eqid, int end_status, ref DshMessage rmsg, IntPtr upara ) ;
		public delegate int CallbackSendResponse( int eqid, ref DshMessage rmsg ) ;
		/// <summary>
		/// The uint-upara counterpart of CallbackSendResponsePtrA.
		/// </summary>
		public delegate int CallbackSendResponseA( int eqid, int end_status, ref DshMessage rmsg, uint upara ) ;

		/// <summary>
		/// The only delegate here that returns void, so a handler cannot report a status back. It
		/// gets a UInt32 trid alongside the message smsg, which is passed by ref.
		/// </summary>
		public delegate void PrilavelMsgPollEventHandler ( int eqid, UInt32 trid, ref DshMessage smsg ) ;

		/// <summary>
		/// An id takes the place of a payload struct. CallbackNotifyEvent and CallbackNotifyAlarm
		/// have identical signatures but are different types.
		/// </summary>
		public delegate int CallbackNotifyEvent( int eqid , int end_status , uint id , uint upara );
		public delegate int CallbackNotifyAlarm( int eqid , int end_status , uint id , uint upara );

		/// <summary>
		/// The IntPtr family starts here. IntPtr is pointer-sized (8 bytes in a 64-bit process),
		/// while uint is always 32 bits, so a full address can round-trip through upara only in
		/// these Ptr forms.
		/// </summary>
		public delegate int CallbackDefaultPtr(int eqid, int end_status, IntPtr upara) ;
		public delegate int CallbackAckPtr(int eqid, int end_status, int[] ack, IntPtr upara);
		public delegate int CallbackBytePtr(int eqid, int end_status, byte[] ptr, IntPtr upara);
		public delegate int CallbackIntPtrPtr(int eqid, int end_status, IntPtr ptr, IntPtr upara);
		public delegate int CallbackS10F1Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS10F3Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS10F5Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		/// <summary>
		/// Some Ptr forms break the CallbackXPtr naming: GemS14F9PtrCallback, GemS15F3PtrCallback,
		/// GemS15F13PtrCallback and GemS15F17PtrCallback, plus S2F49CallbackPtr, S3F23CallbackPtr
		/// and S3F27CallbackPtr. A search for CallbackS14F9Ptr finds nothing.
		/// </summary>
		public delegate int GemS14F9PtrCallback(int eqid, int end_status, ref TOBJ_S14_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS14F11Ptr(int eqid, int end_status, ref TOBJ_S14_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS14F19Ptr(int eqid, int end_status, ref TS14F20_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS14F19_RtcPtr(int eqid, int end_status, ref TRACT_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS14F21Ptr(int eqid, int end_status, ref int dataack, IntPtr upara);
		public delegate int GemS15F3PtrCallback(int eqid, int end_status, ref TRCP_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS15F5Ptr(int eqid, int end_status, ref TRCP_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS15F7Ptr(int eqid, int end_status, ref TRCP_S15F8_INFO errinfo, IntPtr upara);
		public delegate int CallbackS15F9Ptr(int eqid, int end_status, ref TRCP_S15F10_INFO errinfo, IntPtr upara);
		public delegate int GemS15F13PtrCallback(int eqid, int end_status, ref TRCP_ERR_INFO errinfo, IntPtr upara);
		public delegate int GemS15F17PtrCallback(int eqid, int end_status, ref TRCP_S15F18_INFO errinfo, IntPtr upara);
		public delegate int CallbackS15FxPtr(int eqid, int end_status, ref TRCP_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS16F5Ptr(int eqid, int end_status, ref TPRJ_CMD_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS16F11Ptr(int eqid, int end_status, ref TPRJ_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS16F15Ptr(int eqid, int end_status, ref TPRJ_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS16F17Ptr(int eqid, int end_status, ref TPRJ_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS16F19Ptr(int eqid, int end_status, ref TPRJ_STATE_LIST errinfo, IntPtr upara);
		public delegate int CallbackS16F21Ptr(int eqid, int end_status, ref int prjpace, IntPtr upara);
		public delegate int CallbackS16F27Ptr(int eqid, int end_status, ref TCJ_CMD_ERR_INFO errinfo, IntPtr upara);
		public delegate int CallbackS1F11Ptr(int eqid, int end_status, ref TSV_NAME_LIST namelist, IntPtr upara);
		public delegate int CallbackS1F15Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS1F17Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS1F3Ptr(int eqid, int end_status, ref TV_VALUE_LIST vlist, IntPtr upara);
		public delegate int CallbackS2F13Ptr(int eqid, int end_status, ref TV_VALUE_LIST vlist, IntPtr upara);
		public delegate int CallbackS2F15Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS2F23Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS2F29Ptr(int eqid, int end_status, ref TEC_NAME_LIST name_list, IntPtr upara);
		public delegate int CallbackS2F31Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS2F33Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS2F35Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS2F37Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS2F41Ptr(int eqid, int end_status, ref TRCMD_HERR_INFO erinfo, IntPtr upara);
		public delegate int CallbackS2F43Ptr(int eqid, int end_status, ref TSPOOL_ERR_INFO erinfo, IntPtr upara);
		public delegate int CallbackS2F45Ptr(int eqid, int end_status, ref TLIMIT_ERR_LIST erlist, IntPtr upara);
		public delegate int CallbackS2F47Ptr(int eqid, int end_status, ref TLIMIT_RSP_LIST list, IntPtr upara);
		public delegate int S2F49CallbackPtr(int eqid, int end_status, ref TERCMD_HERR_INFO erinfo, IntPtr upara);
		/************ S3 *************/
		public delegate int CallbackS3F17Ptr(int eqid, int end_status, ref TCACT_ERR_INFO erinfo, IntPtr upara);
		public delegate int S3F23CallbackPtr(int eqid, int end_status, ref TCACT_ERR_INFO erinfo, IntPtr upara);
		public delegate int CallbackS3F25Ptr(int eqid, int end_status, ref TCACT_ERR_INFO erinfo, IntPtr upara);
		public delegate int S3F27CallbackPtr(int eqid, int end_status, ref TACCESS_ERR_INFO erinfo, IntPtr upara);
		public delegate int CallbackS3F35Ptr(int eqid, int end_status, ref TS3F36_ERR_INFO erinfo, IntPtr upara);
		public delegate int CallbackS5F3Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS5F5Ptr(int eqid, int end_status, ref TAL_S5F6_LIST list, IntPtr upara);
		public delegate int CallbackS6F15Ptr(int eqid, int end_status, ref TCE_CONTENT info, IntPtr upara);
		public delegate int CallbackS6F19Ptr(int eqid, int end_status, ref TRP_CONTENT info, IntPtr upara);
		public delegate int CallbackS6F23Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS7F1Ptr(int eqid, int end_status, ref int ack, IntPtr upara);
		public delegate int CallbackS7F3Ptr(int eqid, int end_status, ref int ack7, IntPtr upara);
		public delegate int CallbackS7F5Ptr(int eqid, int end_status, ref TPP_INFO info, IntPtr upara);
		public delegate int CallbackS7F17Ptr(int eqid, int end_status, ref int ack7, IntPtr upara);
		public delegate int CallbackS7F19Ptr(int eqid, int end_status, ref TPPID_LIST list, IntPtr upara);
		public delegate int CallbackS7F23Ptr(int eqid, int end_status, ref int ack7, IntPtr upara);
		public delegate int CallbackS7F25Ptr(int eqid, int end_status, ref TFPP_INFO info, IntPtr upara);
		public delegate int CallbackS7F27Ptr(int eqid, int end_status, ref int dummy, IntPtr upara);
		public delegate int CallbackS7F29Ptr(int eqid, int end_status, ref int ppgnt, IntPtr upara);

		/// <summary>
		/// Ptr forms of the two notify delegates, which again take an id rather than a payload.
		/// </summary>
		public delegate int CallbackNotifyEventPtr(int eqid, int end_status, uint id, IntPtr upara);
		public delegate int CallbackNotifyAlarmPtr(int eqid, int end_status, uint id, IntPtr upara);

		#endregion

	}

}
