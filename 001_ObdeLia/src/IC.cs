namespace ObdeLia
{
    /// <summary>
    /// SECS-II item format codes by item name (the same numbers as HSMS.F_*).
    /// </summary>
    public static class IC
    {
        public const int L = HSMS.F_L;
        public const int B = HSMS.F_B;
        public const int BOOLEAN = HSMS.F_BOOLEAN;
        public const int A = HSMS.F_A;
        public const int I8 = HSMS.F_I8;
        public const int I1 = HSMS.F_I1;
        public const int I2 = HSMS.F_I2;
        public const int I4 = HSMS.F_I4;
        public const int F8 = HSMS.F_F8;
        public const int F4 = HSMS.F_F4;
        public const int U8 = HSMS.F_U8;
        public const int U1 = HSMS.F_U1;
        public const int U2 = HSMS.F_U2;
        public const int U4 = HSMS.F_U4;
    }
}
