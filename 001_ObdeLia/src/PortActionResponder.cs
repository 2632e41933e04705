using System; 

namespace ObdeLia
{
	/// <summary>
	///  回覆給 S3F25 的訊息 (給 S3F26 的資料格式)
	/// </summary> 

	public class PortActionResponder : IDisposable
	{
		public int eqid;

		/// <summary>
		/// One message object and buffer are reused by every response call, so calls on the same
		/// instance must not overlap.
		/// </summary>
		private DshMessage prmsg = new DshMessage();
		private byte[] text_ptr = new byte[1034];
		private bool disposed = false;

		/// <summary>
		/// Constructor, without information
		/// </summary> 

		public PortActionResponder() {
			new_up();
		}

		/// <summary>
		/// Constructor, with information
		/// </summary>
		/// <param name="eqid" type="int">The device identifier of device driver</param>

		public PortActionResponder(int eqid) 
		{
			this.eqid = eqid;
			new_up();
		}

		~PortActionResponder() {
      Dispose();
      PrilavelDebug.OutLogN(135, -1);
    }
    /// <summary>
		///  to release resource
		/// </summary>

    public void Dispose() {
      if(!disposed) {
        GC.SuppressFinalize(this);
        disposed = true;
        PrilavelDebug.OutLogN(135, 0);
      }
     }
		/// <summary>
		/// To add new count
		/// </summary>

		private void new_up() {
			PrilavelDebug.OutLogN(135, 1);
		}
		public static void reset_count() {
			PrilavelDebug.reset_trace_count(135);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
			return PrilavelDebug.get_trace_count(135, ref nc, ref dc, ref fc);
		}

		//--------------------------------------------------------

		/// <summary>
		/// Response S3F26 message
		/// </summary>
		/// <param name="trid" type="uint">The transaction identifier</param>
		/// <param name="rsp_class" type="PrilavelPortActionRsp">The information for S3F26 response</param>
		/// <returns>int > 0 for ok else for error</returns>

		public int response(uint trid, ref PrilavelPortActionRsp rsp_class) {
			// Stream 3, function 26, built into the shared 1034-byte buffer; the same size is
			// passed again when the reply is made.
			dsh_lib.DshSetupMsgForSend(ref prmsg, 3, 26, 0, text_ptr, 1034);
			TCACT_ERR_INFO einfo = new TCACT_ERR_INFO();
			int count = rsp_class.count;
			dsh_lib.DshInitTCACT_ERR_INFO(ref einfo,
                                     rsp_class.caack,
                                     count);

			for(int i = 0; i < count; i++) {
				dsh_lib.DshPutTCACT_ERR_INFO(ref einfo, i,
                                      rsp_class.list[i].errcode,
                                      rsp_class.list[i].errtext);
			}
			dsh_lib.DshMakeS3F25Response(ref einfo, ref prmsg, text_ptr, 1034);
			// The reply is the S3F26 for the S3F25 received under trid. The native error info is
			// freed only after the send has completed.
			int ret = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, 
                        callback_def.cback_rsp);

			// 等待送完才離開  (要送出訊息才離開 trid 才會正確)
			DshEngine.wait_rsp_sent(trid);

			dsh_lib.DshFreeTCACT_ERR_INFO(ref einfo);
			return ret;
		}
	}
}
