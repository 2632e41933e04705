using System; 

namespace ObdeLia
{
	/// <summary>
	///  回覆給 S3F27 的訊息 (給 S3F28 的資料格式)
	/// </summary> 

	public class PortAccessResponder : IDisposable
	{
		public int eqid;

		/// <summary>
		/// A single message and buffer are shared by all response calls on this instance.
		/// </summary>
		private DshMessage prmsg = new DshMessage();
		private byte[] text_ptr = new byte[1034];
		private bool disposed = false;

		/// <summary>
		/// Constructor, without information
		/// </summary> 

		public PortAccessResponder() {
			new_up();
		}

		/// <summary>
		/// Constructor, with information
		/// </summary>
		/// <param name="eqid" type="int">The device identifier of device driver</param>

		public PortAccessResponder(int eqid) 
		{
			this.eqid = eqid;
			new_up();
		}

		~PortAccessResponder() {
      Dispose();
      PrilavelDebug.OutLogN(137, -1);
    }
    /// <summary>
		///  to release resource
		/// </summary>

    public void Dispose() {
      if(!disposed) {
        GC.SuppressFinalize(this);
        disposed = true;
        PrilavelDebug.OutLogN(137, 0);
      }
     }
		/// <summary>
		/// To add new count
		/// </summary>

		private void new_up() {
			PrilavelDebug.OutLogN(137, 1);
		}
		public static void reset_count() {
			PrilavelDebug.reset_trace_count(137);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
			return PrilavelDebug.get_trace_count(137, ref nc, ref dc, ref fc);
		}

		//--------------------------------------------------------

		/// <summary>
		/// Response S3F28 message
		/// </summary>
		/// <param name="trid" type="uint">The transaction identifier</param>
		/// <param name="rsp_class" type="PrilavelPortAccessRsp">The information for S3F28 response</param>
		/// <returns>int > 0 for ok else for error</returns>

		public int response(uint trid, ref DshPortAccessRsp rsp_class) {
			// Stream 3, function 28, built into the 1034-byte buffer that is passed again to the
			// reply builder.
			dsh_lib.DshSetupMsgForSend(ref prmsg, 3, 28, 0, text_ptr, 1034);
			TACCESS_ERR_INFO einfo = new TACCESS_ERR_INFO();
			int count = rsp_class.count;
			dsh_lib.DshInitTACCESS_ERR_INFO(ref einfo,
                                     rsp_class.caack,
                                     count);

			for(int i = 0; i < count; i++) {
				dsh_lib.DshPutTACCESS_ERR_INFO(ref einfo, 
										rsp_class.list[i].port,
                    rsp_class.list[i].errcode,
                    rsp_class.list[i].errtext);
			}
			dsh_lib.DshMakeS3F27Response(ref einfo, ref prmsg, text_ptr, 1034);
			// Unlike PortActionResponder, this does not wait for the reply to be sent.
			int ret = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, 
                        callback_def.cback_rsp);
			dsh_lib.DshFreeTACCESS_ERR_INFO(ref einfo);

			// Returns the result of PrilavelResponseSxFy.
			return ret;
		}
	}
}
