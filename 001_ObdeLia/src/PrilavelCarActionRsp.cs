using System; 
using System. Text; 

namespace ObdeLia
{
	/// <summary>
	///  The control CAR action response class
	/// </summary>
	public class DshCarActionRsp: IDisposable
	{
		public int caack;
		public PrilavelObjError [] list;
		public int count;
		private bool disposed = false;

		/// <summary>
		///  Constructor, without data
		/// </summary>
		public DshCarActionRsp() {
			new_up();
		}

		/// <summary>
		///  Constructor, with data
		/// </summary>
		/// <param name="caack" type="int"> </param> 

		public DshCarActionRsp(int caack) {
			this.caack = caack;
			new_up();
		}

		~DshCarActionRsp() {
      Dispose();
      PrilavelDebug.OutLogN(7, -1);
    }
    /// <summary>
		/// To release resources
		/// </summary>

    public void Dispose() {
      if(!disposed) {
	      // Each held error is disposed, and count is reset so the list is not walked again.
	      for(int i = 0; i < count; i++) {
		      list[i].Dispose();
	      }
	      count = 0;
        GC.SuppressFinalize(this);
        disposed = true;
        PrilavelDebug.OutLogN(7, 0);
      }
     }
		/// <summary>
		/// To add new count
		/// </summary>

		private void new_up() {
			PrilavelDebug.OutLogN(7, 1);
		}
		public static void reset_count() {
			PrilavelDebug.reset_trace_count(7);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
			return PrilavelDebug.get_trace_count(7, ref nc, ref dc, ref fc);
		}
		//--------------------------------------------------------

		/// <summary>
		/// To release resources in class
		/// </summary>

		public void free() {
			clear();
		}

		/// <summary>
		/// Frees each error, then shrinks list to an empty array, so list is never null after a
		/// clear.
		/// </summary>
		public void clear() {
			for(int i = 0; i < count; i++) {
				list[i].free();
			}
			count = 0;
			Array.Resize<PrilavelObjError>(ref list, 0);
		}

		/// <summary>
		/// Replaces list with count empty slots that are still null; callers must fill them before
		/// clear or Dispose reaches them.
		/// </summary>
		public void set_count(int count) {
			this.count = count;
			list = new PrilavelObjError[count];
		}

		public void add_error(int code, string text) {
			// The array grows by one for each add, so n adds cost n copies; for example, 3 errors
			// means three resizes.
			Array.Resize<PrilavelObjError>(ref list, count + 1);
			list[count++] = new PrilavelObjError(code, text);
		}
	}
}
