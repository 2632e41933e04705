/*
 * Holds one carrier slot's state, id, material and substrate ids and location, and logs its
 * lifecycle to PrilavelDebug under key 8: 1 when constructed, 0 on the first Dispose, -1 when
 * finalized. The static members reset and read the key-8 counters.
 */
using System;

//class: Carrier Slot

namespace ObdeLia
{
    public class PrilavelCarSlot : IDisposable
    {
        private int stateValue;
        public int state
        {
            get { return stateValue; }
            set { stateValue = value; }
        }

        private int slotId;
        public int id
        {
            get { return slotId; }
            set { slotId = value; }
        }

        private string materialId;
        public string mid
        {
            get { return materialId; }
            set { materialId = value; }
        }

        private string substrateId;
        public string substid
        {
            get { return substrateId; }
            set { substrateId = value; }
        }

        private string locationValue;
        public string location
        {
            get { return locationValue; }
            set { locationValue = value; }
        }

        private bool disposed = false;

        //初始化
        public PrilavelCarSlot()
        {
			// The parameterless form leaves the strings null rather than empty until they are
			// assigned or cleared.
			new_up();
        }

        /// <summary>
        /// The substrate id comes before the material id in the arguments.
        /// </summary>
        public PrilavelCarSlot(int slotid, string substid, string mid, string loc)
        {
            state = 0;
            id = slotid;
            this.substid = substid;
            this.mid = mid;
            location = loc;
			new_up();
        }

        //解構
        ~PrilavelCarSlot()
        {
            // Dispose runs first, so a slot finalized without disposal logs 0 and then -1.
            Dispose();
			PrilavelDebug.OutLogN(8, -1);
        }

        public void Dispose()
        {
            // The flag turns repeat calls into no-ops, so the clearing and the 0 log happen once.
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
	            PrilavelDebug.OutLogN(8, 0);
            }
        }

        private void new_up()
        {
			PrilavelDebug.OutLogN(8, 1);
        }
		
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(8);
        }
        /// <summary>
        /// Fills the three ref counters for key 8 and returns the result from PrilavelDebug.
        /// </summary>
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(8, ref nc, ref dc, ref fc);
        }
		
        /// <summary>
        /// Only the strings are emptied; id and state keep their values.
        /// </summary>
        public void clear()
        {
            mid = "";
            substid = "";
            location = "";
        }
    }
}
