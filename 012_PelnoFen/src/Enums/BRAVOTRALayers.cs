namespace PelnoFen.Enums
{
    /// <summary>
    /// Values pin their numbers: BRAVOTRAObjects is -1 and BRAVOTRAConnections 10, so
    /// BRAVOTRADesignArea is 11.
    /// </summary>
    public enum BRAVOTRALayers
    {
        None,
        BRAVOTRAWall,
        BRAVOTRAColumn,
        BRAVOTRALayout,
        BRAVOTRASoffit,
        BRAVOTRABeam,
        BRAVOTRAPrettyPipe,
        BRAVOTRAMainPipe,
        BRAVOTRABranchPipe,
        BRAVOTRA3dPipe,
        BRAVOTRAObjects = -1,
        BRAVOTRAConnections = 10,
        BRAVOTRADesignArea,
        BRAVOTRAResults,
        General,
        Pendents,
        Obstructions,
        WetPipe,
        DryPipe
    }
}
