/*
 * Queues native pointers in a fixed-size ring buffer guarded by one lock. put writes at the write
 * index and get reads at the read index, both wrapping to 0 at size, while count tracks the
 * entries. clear, also run from the finalizer, drains the buffer and releases each non-zero
 * pointer with Marshal.FreeCoTaskMem, so queued pointers must come from that allocator.
 */
using System;

using System.Threading;
using System.Runtime.InteropServices;

namespace PrinoRix
{
	public class DshList
	{
		private int size;
		private IntPtr[] list;
		private int count = 0, pptr = 0, gptr = 0;

		public DshList(int size)
		{
			this.size = size;
			Array.Resize(ref list, size);
		}
		~DshList()
		{
			clear();		// clear memory pointer in list.
		}

		private Object syncObject = new Object();

		/// <summary>
		/// Returns 0 when the pointer is stored and -1 once count has reached size, leaving the
		/// pointer with the caller.
		/// </summary>
		public int put(IntPtr ptr)
		{
			int rv = 0;

			Monitor.Enter(syncObject);
			try
			{
				if (count < size)
				{
					if (pptr >= size) pptr = 0;
					list[pptr++] = ptr;
					count++;
				}
				else rv = -1;
			}
			finally
			{
				Monitor.Exit(syncObject);
			}

			return rv;
		}

		/// <summary>
		/// Returns a zero pointer when empty, so a stored zero pointer can't be told apart from an
		/// empty queue.
		/// </summary>
		public IntPtr get()
		{
			IntPtr rv = (IntPtr)0;

			Monitor.Enter(syncObject);
			try
			{
				if (count > 0)
				{
					if (gptr >= size) gptr = 0;
					rv = list[gptr++];
					count--;
				}
			}
			finally
			{
				Monitor.Exit(syncObject);
			}

			return rv;
		}

		public void clear()
		{
			while (count > 0)
			{
				IntPtr ptr = get();
				if (ptr != (IntPtr)0) Marshal.FreeCoTaskMem(ptr);
			}
		}

		public int examine()
		{
			return count;
		}
	}
}
