namespace ObdeLia
{
    /// <summary>
    /// Collection event ids of the carrier load sequence.
    /// </summary>
    public static class DshCEID
    {
        public const uint ReadyToLoad = 15600;
        public const uint LoadTransferBlocked = 15792;
        public const uint LoadMaterialArrived = 15793;
        public const uint LoadWaitingForHost = 15794;
        public const uint LoadAssociated = 15795;
        public const uint IdVerifyOK = 15796;
        public const uint OpenFoup = 15797;
        public const uint SlotMapVerifyOK = 15798;
        public const uint SubstAtSource = 15799;
        public const uint SubstOccupied = 15800;
    }
}
