using System; 

namespace ObdeLia
{
	/// <summary>
	///  One access error response class
	/// </summary>
	public class PrilavelAccessError: IDisposable
	{
		public int port;
		public int errcode;
		public string errtext;
		private bool disposed = false;

		/// <summary>
		///  Constructor, without data
		/// </summary>
		public PrilavelAccessError() {
			new_up();
		}

		/// <summary>
		///  Constructor, with data
		/// </summary>
		/// <param name="port" type="int"> </param> 
		/// <param name="code" type="int"> </param> 
		/// <param name="text" type="string"> </param> 
		public PrilavelAccessError(int port, int code, string text) {
			set_err(port, code, text);
			new_up();
		}

		~PrilavelAccessError() {
      Dispose();
      PrilavelDebug.OutLogN(0, -1);
    }
    /// <summary>
		///  to release resource
		/// </summary>

    public void Dispose() {
      if(!disposed) {
        GC.SuppressFinalize(this);
        disposed = true;
        PrilavelDebug.OutLogN(0, 0);
      }
     }
		/// <summary>
		/// To clear the class
		/// </summary>

		public void clear() {
			// Only the text is reset; port and errcode keep their values.
			errtext = "";
		}

		/// <summary>
		/// To add new count
		/// </summary>

		private void new_up() {
			PrilavelDebug.OutLogN(0, 1);
		}
		public static void reset_count() {
			PrilavelDebug.reset_trace_count(0);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
			return PrilavelDebug.get_trace_count(0, ref nc, ref dc, ref fc);
		}

		//--------------------------------------------------------

		/// <summary>
		/// To set value
		/// </summary>
		/// <param name="port" type="int"> </param> 
		/// <param name="code" type="int"> </param> 
		/// <param name="text" type="string"> </param> 
		public void set_err(int port, int code, string text) {
			this.port = port;
			errcode = code;
			errtext = text;
		}
	}


	/// <summary>
	///  Port access error response class
	/// </summary>
	public class DshPortAccessRsp: IDisposable
	{
		public int caack;
		public PrilavelAccessError [] list;
		public int count = 0;
		private bool disposed = false;

		/// <summary>
		///  Constructor, without data
		/// </summary>
		public DshPortAccessRsp() {
			new_up();
		}

		/// <summary>
		///  Constructor, with data
		/// </summary>
		/// <param name="caack" type="int"> </param> 
		/// <param name="count" type="int"> </param> 
		public DshPortAccessRsp(int caack, int count) {
			this.caack = caack;
			new_up();
		}

		~DshPortAccessRsp() {
      Dispose();
      PrilavelDebug.OutLogN(44, -1);
    }
    /// <summary>
		/// To release resources
		/// </summary>

    public void Dispose() {
      if(!disposed) {
				clear();
        GC.SuppressFinalize(this);
        disposed = true;
        PrilavelDebug.OutLogN(44, 0);
      }
     }
		/// <summary>
		/// To add new count
		/// </summary>

		private void new_up() {
			PrilavelDebug.OutLogN(44, 1);
		}
		public static void reset_count() {
			PrilavelDebug.reset_trace_count(44);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
			return PrilavelDebug.get_trace_count(44, ref nc, ref dc, ref fc);
		}
		//--------------------------------------------------------

		/// <summary>
		/// To release resources in class
		/// </summary>

		public void clear() {
			// Clears each entry's text, then empties list to a zero-length array.
			for(int i = 0; i < count; i++) {
				list[i].clear();
			}
			count = 0;
			Array.Resize<PrilavelAccessError>(ref list, 0);
		}
		/// <summary>
		/// To add one error
		/// </summary>
		/// <param name="port" type="int"> </param> 
		/// <param name="code" type="int"> </param> 
		/// <param name="text" type="string"> </param> 
		public void add_error(int port, int code, string text) {
			// The array grows by one for each added error; count is the next free index.
			Array.Resize<PrilavelAccessError>(ref list, count + 1);
			list[count++] = new PrilavelAccessError(port, code, text);
		}

	}
}
