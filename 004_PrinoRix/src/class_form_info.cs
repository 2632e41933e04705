using System.Windows.Forms;

namespace PrinoRix
{
    //
    //   Form の管理
    //       Form が閉じられたとき, ポインタを登録解除
    //
    internal class class_form_info
    {
        public const int FX_MAX = 27;
        public const int FX_MAX_EQ = 8;           // 装置数

        // Form情報テーブル
        private static Form[,] form_tab = new Form[FX_MAX_EQ, FX_MAX];

        //
        // Form の登録解除
        //
        public static void reset_form_info(int eq, int fx)
        {
            if (fx < 0 || fx >= FX_MAX) return;
            form_tab[eq, fx] = null;
        }
    }
}
