/*
 * Keeps a table of 128 PrilavelSpoolUnit entries indexed by stream number, each listing function
 * numbers, and moves that table to and from the native GEM spool settings for one eqid. add_func
 * and clear_stream edit the local entry. SetSpoolInfo sends one stream's list with
 * GemSetSpoolInfo, and GetSpoolInfo replaces one entry with what GemGetSpoolInfo returns. The
 * reset overloads only clear the native settings and leave the local table as it is.
 */
using System;

namespace ObdeLia
{
    /**
    \brief 
        スプール対象のストリーム／ファンクションを記録する

    \note
      - [TraceNo: 158]
    */
    public class DshSpool:IDisposable
    {
        // スプール上限
        private const int MAX_S=128;
        // 登録上限
        private const int MAX_COUNT=128;
        // 1系統の場合は、０を指定
        public int eqid=0;
        // 定義
        public PrilavelSpoolUnit[] list=new PrilavelSpoolUnit[MAX_S];
        // 定義
        public bool valid=false;
        //--------------------------------------
        //          private
        //--------------------------------------
        private bool disposed=false;

        // constructor
        public DshSpool()
        {
            // 領域初期化
            clear_all();
            new_up();
        }
        // constructor
        public DshSpool(int eqid)
        {
            this.eqid=eqid;
            // 領域初期化
            clear_all();
            new_up();
        }
        // destructor
        ~DshSpool()
        {
            Dispose();
            PrilavelDebug.OutLogN(158,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                // 領域開放
                clear_all();
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(158,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(158,1);
        }

        /**
        \brief 
            SPOOL class counter reset
        \return 
        \note 
        \sa
        */
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(158);
        }
        /**
        \brief
            SPOOL class counter get
        \return 
        \note 
        \sa
        */
        public static int get_trace_count(ref int nc,ref int dc,ref int fc)
        {
            return PrilavelDebug.get_trace_count(158,ref nc,ref dc,ref fc);
        }

        /*****************************************************************************/
        // 全領域クリア
        //
        public void clear_all()
        {
            // Every slot is replaced with an empty unit for its own stream number, so
            // list[s].stream equals s after this call; Dispose runs it as well.
            for(int i=0; i<MAX_S ; i++){
                list[i]=new PrilavelSpoolUnit(i);
            }
        }

        /*****************************************************************************/
        // ストリーム情報クリア
        //
        public void clear_stream(int s)
        {
            // s must stay within 0..127; only the upper bound is tested here and in the other
            // per-stream methods.
            if(s>=MAX_S) return;
            list[s]=new PrilavelSpoolUnit(s);
        }
        /*****************************************************************************/
        // ファンクション情報追加
        //
        public void add_func(int s,int f)
        {
            if(s>=MAX_S) return;
            list[s].add_func(f);
        }
        /*****************************************************************************/
        // SPOOL情報送信
        //
        public int SetSpoolInfo(int s)
        {
            if(s>=MAX_S) return(-1);
            // Sends the stream's current count and func_list; func_list is null for a stream that
            // has had no functions added.
            return prilavel_api.GemSetSpoolInfo(eqid,s,list[s].count,list[s].func_list);
        }

        /*****************************************************************************/
        // SPOOL情報取得
        //
        public int GetSpoolInfo(int s,int[] flist)
        {
            if(s>=MAX_S) return(-1);

            // get
            int[] tmplist=new int[MAX_S];
            // GemGetSpoolInfo writes function numbers into tmplist, which has room for 128, and
            // its return value is used as their count or as a negative error.
            int status=prilavel_api.GemGetSpoolInfo(eqid,s,tmplist);
            
            // clear
            list[s].clear();
            // The local entry is emptied before the status is checked, so an error leaves list[s]
            // with no functions.
            list[s]=new PrilavelSpoolUnit(s);

            // エラー
            if(status<0){
                return(status);
            }
            // count set
            if(status>0){
                list[s]=new PrilavelSpoolUnit(s);
                // set
                for(int i=0; i<status ; i++){
                    // flist must hold at least status entries; with status 3 and tmplist starting
                    // 1, 3, 5, flist receives 1, 3, 5 and list[s] ends with count 3 and the same
                    // three functions.
                    flist[i]=tmplist[i];

                    // add
                    list[s].add_func(tmplist[i]);
                }
            }

            // return
            return(status);
        }

        /*****************************************************************************/
        // SPOOL情報送信全クリア
        //  GEM用SPOOL情報の初期化
        //
        public void reset()
        {
            // Clears the native spool settings for this eqid only; the local list keeps its
            // entries.
            prilavel_api.GemResetAllSpoolInfo(eqid);
        }

        /*****************************************************************************/
        // SPOOL情報送信クリア
        //  GEM用該当ストリームのSPOOL情報の初期化
        //
        public void reset(int s)
        {
            if(s>=MAX_S) return;
            prilavel_api.GemResetSpoolInfo(eqid,s);
        }
    }
}
