using System;

// SECS-II item format codes (the octal codes written in decimal): L 0, B 8, BOOLEAN 9, A 16, J 17,
// I8 24, I1 25, I2 26, I4 28, F8 32, F4 36, U8 40, U1 41, U2 42, U4 44.
namespace ObdeLia
{
    /// Value formats of trace data and variables.
    public class PRILAVEL_FMT
    {
        public const int MESSAGE = 0;   // nested list
        public const int TF      = 9;
        public const int TEXT    = 16;
        public const int FILE    = 17;
        public const int I8      = 24;
        public const int I1      = 25;
        public const int I2      = 26;
        public const int I4      = 28;
        public const int F8      = 32;
        public const int F4      = 36;
        public const int U8      = 40;
        public const int U1      = 41;
        public const int U2      = 42;
        public const int U4      = 44;
    }

    /// Value formats read by PrilavelDebug; S2/S4/S8 are the signed I2/I4/I8.
    public class PrilavelGemDefine
    {
        public const int RP_TYPE_S1   = 1;  // no SECS-II code; read as a 4-byte int
        public const int RP_TYPE_B    = 8;
        public const int RP_TYPE_BOOL = 9;
        public const int RP_TYPE_A    = 16;
        public const int RP_TYPE_J    = 17;
        public const int RP_TYPE_S8   = 24;
        public const int RP_TYPE_I1   = 25;
        public const int RP_TYPE_S2   = 26;
        public const int RP_TYPE_S4   = 28;
        public const int RP_TYPE_F8   = 32;
        public const int RP_TYPE_F4   = 36;
        public const int RP_TYPE_U8   = 40;
        public const int RP_TYPE_U1   = 41;
        public const int RP_TYPE_U2   = 42;
        public const int RP_TYPE_U4   = 44;
    }

    /// Trace ids of the send classes that name theirs.
    public class _file_
    {
        public const int S2F35_Send = PrilavelDebug.DBG_PrilavelS2F35Send;
        public const int S2F37_Send = PrilavelDebug.DBG_PrilavelS2F37Send;
        public const int S2F41_Send = PrilavelDebug.DBG_PrilavelS2F41Send;
        public const int S2F45_Send = PrilavelDebug.DBG_PrilavelS2F45Send;
        public const int S2F47_Send = PrilavelDebug.DBG_PrilavelS2F47Send;
    }
}
