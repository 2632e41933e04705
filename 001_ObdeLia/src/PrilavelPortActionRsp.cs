using System; 
using System. Text; 

namespace ObdeLia
{
	/// <summary>
	///  Port edit action error response count
	/// </summary>
	public class PrilavelPortActionRsp: IDisposable
	{
		public int caack;
		public PrilavelObjError [] list;
		public int count;
		private bool disposed = false;

		/// <summary>
		///  Constructor, without data
		/// </summary>
		public PrilavelPortActionRsp() {
			new_up();
		}

		/// <summary>
		///  Constructor, with data
		/// </summary>
		/// <param name="caack" type="int"> </param> 

		public PrilavelPortActionRsp(int caack) {
			this.caack = caack;
			new_up();
		}

		~PrilavelPortActionRsp() {
      Dispose();
      PrilavelDebug.OutLogN(46, -1);
    }
    /// <summary>
		/// To release resources
		/// </summary>

    public void Dispose() {
      if(!disposed) {
				// clear() already shrinks list to length 0; the resize that follows changes
				// nothing more.
				clear();
	      Array.Resize<PrilavelObjError>(ref list, 0);
        GC.SuppressFinalize(this);
        disposed = true;
        PrilavelDebug.OutLogN(46, 0);
      }
     }
		/// <summary>
		/// To add new count
		/// </summary>

		private void new_up() {
			PrilavelDebug.OutLogN(46, 1);
		}
		public static void reset_count() {
			PrilavelDebug.reset_trace_count(46);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
			return PrilavelDebug.get_trace_count(46, ref nc, ref dc, ref fc);
		}
		//--------------------------------------------------------

		/// <summary>
		/// To release resources in class
		/// </summary>

		public void clear() {
			for(int i = 0; i < count; i++) {
				list[i].free();
			}
			count = 0;
			Array.Resize<PrilavelObjError>(ref list, 0);
		}

		/// <summary>
		/// Fills list with null slots; clear() calls free() on each of the count entries, so each
		/// slot must hold an object first.
		/// </summary>
		public void set_count(int count) {
			this.count = count;
			list = new PrilavelObjError[count];
		}

		public void add_error(int code, string text) {
			// The array grows by one for each added error, and count is both the next index and
			// the length.
			Array.Resize<PrilavelObjError>(ref list, count + 1);
			list[count++] = new PrilavelObjError(code, text);
		}
	}
}
