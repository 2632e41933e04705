namespace ObdeLia
{
    /// <summary>
    /// Status variable ids of the load port and its carrier.
    /// </summary>
    public static class DshSVID
    {
        public const uint TRANSFERSTATUS = 8199;
        public const uint PORTID = 8200;
        public const uint CARRIERID = 8201;
        public const uint CARIDSTATUS = 8202;
        public const uint SLOTMAPSTATUS = 8203;
        public const uint PORTASSOCIATION = 8204;
        public const uint CARACCESSINGSTATUS = 8205;
    }
}
