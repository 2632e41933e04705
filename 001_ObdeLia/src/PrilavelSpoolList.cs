/*
 * Decodes a received S2F43 message into a list of PrilavelSpoolUnit entries, one per stream with
 * its function numbers. decode asks dsh_lib.DshDecodeS2F43 to fill a native TSPOOL_INFO, then
 * walks its array of stream pointers and each stream's function array with Marshal. It appends the
 * results through add_stream and PrilavelSpoolUnit.add_func, then frees the native structure.
 * count tracks the length of list, which clear shrinks to zero.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /**
    \brief ホストからS2F43を受信した時のデコードをして解析する
        Spoolに入っているストリームとファンクションを取得できる
    \note
      - [TraceNo: 159]
    */
    public class PrilavelSpoolList:IDisposable
    {
        //--------------------------------------
        //          public
        //--------------------------------------
        public int count;	//  spool count
        public PrilavelSpoolUnit[] list=null;
        //--------------------------------------
        //          private
        //--------------------------------------
        private bool disposed=false;

        // constructor
        public PrilavelSpoolList()
        {
            new_up();
        }
        // destructor
        ~PrilavelSpoolList()
        {
            Dispose();
            PrilavelDebug.OutLogN(159,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(159,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(159,1);
        }

        /**
        \brief 
            SPOOLLIST class counter reset
        \return 
        \note 
        \sa
        */
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(159);
        }
        /**
        \brief
            SPOOLLIST class counter get
        \return 
        \note 
        \sa
        */
        public static int get_trace_count(ref int nc,ref int dc,ref int fc)
        {
            return PrilavelDebug.get_trace_count(159,ref nc,ref dc,ref fc);
        }

        /*****************************************************************************/
        // メンバクリア
        //
        public void clear()
        {
            // Initialize
            count=0;
            // Array.Resize with a null list creates an empty array, so list is non-null after the
            // first clear or add_stream.
            Array.Resize(ref list,0);
        }
        /*****************************************************************************/
        // メンバに追加する
        //
        public void add_stream(int stream)
        {
            // Append to Array
            Array.Resize(ref list,count+1);
            // The list grows by one element per call, so after each call count equals list.Length.
            list[count]=new PrilavelSpoolUnit(stream);
            count++;
        }
        /*****************************************************************************/
        // デコード
        //
        public int decode(ref DshMessage smsg)
        {
            TSPOOL_INFO spl;
            spl=new TSPOOL_INFO();

            // FMTデコード
            int stat=dsh_lib.DshDecodeS2F43(ref smsg,ref spl);
            // A decode failure returns -1 without touching the members.
            if(stat<0) return(-1);

            // ﾒﾝﾊﾞへ展開
            if(spl.s_count>0){
                // Spool Stream List
                IntPtr[] st_ptr=new IntPtr[spl.s_count];
                // stre_list points to s_count native pointers, one per TSTRE_INFO; they are copied
                // out first and each is then read with PtrToStructure.
                Marshal.Copy(spl.stre_list,st_ptr, 0, spl.s_count);
                TSTRE_INFO stream;

                // Copy to Members
                for(int i=0; i<spl.s_count ; i++){
                    stream=(TSTRE_INFO) Marshal.PtrToStructure(st_ptr[i], typeof(TSTRE_INFO));
                    add_stream(stream.stream);
                
                    // Spool Function List
                    if(stream.f_count>0){
                        int[] list_ptr=new int[stream.f_count];
                        // func_list holds f_count ints; with f_count 2 and values 1 and 3, the
                        // stream gains count 2 and func_list {1, 3}.
                        Marshal.Copy(stream.func_list,list_ptr, 0, stream.f_count);
                        for(int j=0 ; j<stream.f_count ; j++){
                            list[i].add_func(list_ptr[j]);
                        }
                    }
                }
            }
            // FMTを捨てる
            dsh_lib.DshFreeTSPOOL_INFO(ref spl);
            // Members added by this call stay in list after the native copy is freed, since every
            // value was copied into managed arrays.
            return(0);
        }
    }
}
