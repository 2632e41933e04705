namespace PrinoRix
{
    // class_form_info.FX_* の番号
    internal enum type_win_idx
    {
        fSpool = 17
    }
}
