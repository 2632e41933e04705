/*
 * Holds an S2F44 reply: an overall rsack value plus a growing list of PrilavelSpoolRspUnit
 * entries, each a PrilavelSpoolUnit with its own strack. Add copies the stream, strack and
 * function numbers of the given unit into a new entry, so later changes to the argument do not
 * reach the stored list.
 */
using System;

namespace ObdeLia
{
    /**
    \brief S2F44 応答情報クラス
        リセット応答とストリーム／ファンクションの一覧を保持する
    \note
      - [TraceNo: 160]
    */
    public class DshSpoolRsp:IDisposable
    {
        //--------------------------------------
        //          public
        //--------------------------------------
        public int rsack;   // リセット応答値 (0:成功、0以外:失敗)
        /// <summary>
        /// Number of entries in list, kept equal to its length by Add and clear.
        /// </summary>
        public int count;	// spool count
        /// <summary>
        /// Null until the first clear or Add.
        /// </summary>
        public PrilavelSpoolRspUnit[] list=null;
        //--------------------------------------
        //          private
        //--------------------------------------
        private bool disposed=false;

        // constructor
        public DshSpoolRsp()
        {
            new_up();
        }
        // constructor 
        public DshSpoolRsp(int rsack)
        {
            this.rsack=rsack;
            new_up();
        }
        // destructor
        ~DshSpoolRsp()
        {
            Dispose();
            PrilavelDebug.OutLogN(160,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(160,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(160,1);
        }

        /**
        \brief 
            SPOOLRSP class counter reset
        \return 
        \note 
        \sa
        */
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(160);
        }
        /**
        \brief
            SPOOLRSP class counter get
        \return 
        \note 
        \sa
        */
        public static int get_trace_count(ref int nc,ref int dc,ref int fc)
        {
            return PrilavelDebug.get_trace_count(160,ref nc,ref dc,ref fc);
        }

        /*****************************************************************************/
        // メンバクリア
        //
        public void clear()
        {
            // Initialize
            count=0;
            // Array.Resize on a null list creates an empty array, so clear also works on a fresh
            // instance.
            Array.Resize(ref list,0);
        }
        /*****************************************************************************/
        // メンバに追加する
        //
        public void Add(PrilavelSpoolRspUnit uclass)
        {
            // Append to Array
            Array.Resize(ref list,count+1);
            list[count]=new PrilavelSpoolRspUnit();
            list[count].strack=uclass.strack;
            list[count].stream=uclass.stream;

            // Reads uclass.func_list up to uclass.count; with count 0 and a null func_list the
            // loop does not run.
            for(int j=0 ; j<uclass.count ; j++){
                // Add to Array
                list[count].add_func(uclass.func_list[j]);
            }
            // After each Add, count equals list.Length.
            count++;
        }
    }

    /**
    \brief S2F44 応答定義クラス
    \note
      - [TraceNo: 163]
    */
    public class PrilavelSpoolRspUnit:PrilavelSpoolUnit,IDisposable
    {
        //--------------------------------------
        //          public
        //--------------------------------------
        public int strack;  // リセット定義の応答値 (0:成功、0以外:失敗)

        // constructor
        public PrilavelSpoolRspUnit()
        {
        }
        // constructor
        public PrilavelSpoolRspUnit(int strack)
        {
            // Both constructors run the base PrilavelSpoolUnit parameterless constructor, so each
            // instance is logged under 163 and stream stays 0 until set.
            this.strack=strack;
        }
    }
}
