/*
 * Holds one stream number and the function numbers registered for it, growing func_list by one per
 * add_func. Constructors, Dispose and the finalizer log to PrilavelDebug under 163, shared with
 * PrilavelSpoolRspUnit.
 */
using System;

namespace ObdeLia
{
    /**
    \brief Spool 定義クラス
    \note
      - [TraceNo: 163]
    */
    public class PrilavelSpoolUnit:IDisposable
    {
        //--------------------------------------
        //          public
        //--------------------------------------
        public int stream;
        /// <summary>
        /// Number of entries in func_list; add_func and clear keep it equal to the array length.
        /// </summary>
        public int count;
        /// <summary>
        /// Null until the first add_func or clear; after clear it is an empty array, not null.
        /// </summary>
        public int[] func_list=null;
        //--------------------------------------
        //          private
        //--------------------------------------
        private bool disposed=false;

        // constructor
        public PrilavelSpoolUnit()
        {
            new_up();
        }
        // constructor
        public PrilavelSpoolUnit(int s)
        {
            stream=s;
            new_up();
        }
        // destructor
        ~PrilavelSpoolUnit()
        {
            Dispose();
            PrilavelDebug.OutLogN(163,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(163,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(163,1);
        }

        /**
        \brief 
            SPOOLUNIT class counter reset
        \return 
        \note 
        \sa
        */
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(163);
        }
        /**
        \brief
            SPOOLUNIT class counter get
        \return 
        \note 
        \sa
        */
        public static int get_trace_count(ref int nc,ref int dc,ref int fc)
        {
            return PrilavelDebug.get_trace_count(163,ref nc,ref dc,ref fc);
        }

        /*****************************************************************************/
        // メンバクリア
        //
        public void clear()
        {
            Array.Resize(ref func_list,0);
            count=0;
        }

        /*****************************************************************************/
        // メンバに追加する
        //
        public void add_func(int func)
        {
            // Append to Array
            Array.Resize(ref func_list,count+1);
            // With count 2 and func_list {1, 3}, add_func(5) resizes to three slots, stores 5 at
            // index 2, then raises count to 3; a repeated function number is stored again.
            func_list[count++]=func;
        }
    }
}
