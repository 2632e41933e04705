namespace PrinoRix
{
    //
    // WpUnload のメッセージ番号 / CEID / SVID
    //
    internal class wp_msg
    {
        public const int WM_MONITOR_DISP_STATE = 3003;
        public const int WM_DISP_EM_UNLOAD_COUNT = 3004;
        public const int WM_DISP_CYCLE_TIME_SEC = 3006;
        public const int WM_WP_POD_PRESENCE = 3013;
        public const int WM_WP_SETPREASS_ANKER2 = 3022;
        public const int WM_WP_CLOSE_COMP = 3027;
        public const int WM_WP_UNLOAD_START = 3028;
        public const int WM_UPDATE_IND_PORT_NO = 3030;
        public const int WM_UPDATE_NEXT_DOCK_ID = 3031;
        public const int WM_UPDATE_WORK_ID = 3032;
        public const int MSG_ALL_END = 32768;

        public const uint CE_LoadTransferBlocked = 15792;
        public const uint CE_CloseFoup = 15828;
        public const uint CE_CarComplete = 15829;
        public const uint CE_ReadyToUnload = 15856;
        public const uint CE_MaterialRemoved = 15858;
        public const uint CE_LoadNotAssociated = 15861;

        public const uint SV_CST_LOAD_PORT_ASSOCIATION_STATE = 8204;
    }
}
