/*
 * Builds a list of spool streams to send, one PrilavelSpoolUnit per add_list call, each holding a
 * stream number and its function numbers. add_list grows the array by one and copies the given
 * functions in; clear empties it and resets count.
 */
using System;

namespace ObdeLia
{
    /**
    \brief Spool送信リスト情報クラス
    \note
      - [TraceNo: 162]
    */
    public class PrilavelSpoolSend:IDisposable
    {
        //--------------------------------------
        //          public
        //--------------------------------------
        public int  count;	//  spool count
        /// <summary>
        /// Null until the first clear or add_list.
        /// </summary>
        public PrilavelSpoolUnit[] list=null;
        //--------------------------------------
        //          private
        //--------------------------------------
        private bool disposed=false;

        // constructor
        public PrilavelSpoolSend()
		{
            new_up();
		}
        // destructor
        ~PrilavelSpoolSend()
        {
            Dispose();
            PrilavelDebug.OutLogN(162,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(162,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(162,1);
        }

        /**
        \brief 
            SPOOLSEND class counter reset
        \return 
        \note 
        \sa
        */
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(162);
        }
        /**
        \brief
            SPOOLSEND class counter get
        \return 
        \note 
        \sa
        */
        public static int get_trace_count(ref int nc,ref int dc,ref int fc)
        {
            return PrilavelDebug.get_trace_count(162,ref nc,ref dc,ref fc);
        }

        /*****************************************************************************/
        // メンバクリア
        //
        public void clear()
        {
            // 初期化
            count=0;
            // Array.Resize on null creates an empty array, so clear also works before any
            // add_list.
            Array.Resize(ref list,0);
        }
        /*****************************************************************************/
        // メンバに追加する
        //
        public void add_list(int s,int f_count,int[] f_list)
        {
            // 配列を拡張
            Array.Resize(ref list,count+1);

            // メンバ格納
            list[count]=new PrilavelSpoolUnit(s);
            // Copies the first f_count values, so f_list must have at least that many; f_count 0
            // leaves the unit with count 0 and a null func_list.
            for(int i=0 ; i<f_count ; i++){
                list[count].add_func(f_list[i]);
            }
            // count matches list.Length after each call.
            count++;
        }
    }
}
