namespace PelnoFen.Enums
{
    /// <summary>
    /// Value 4 is skipped: Beam is 5, WideBeam 6, BeamOnWall 7, Column 8.
    /// </summary>
    public enum ObstructionType
    {
        None,
        BaseSoffit,
        FrontSoffit,
        AdjacentSoffit,
        Beam=5,
        WideBeam,
        BeamOnWall,
        Column,

        // Kinds of their own.
        StandardBeam, DeepBeam, BeamAndDecking, Obstruction, Wall, WallMountedItem,
        FC_OBStruction, OneWayObstruction, TwoWayObstruction, Runner, RunnerTee,
        SolidSteelJoist, TrussJoist, TwoByFourVertical, TwoByFourHorizontal, CABLE_TRAY,
        CABLE_TRAY_VERTICAL, RoundHiWattage, RoundLoHiWattage, True, Drop, Return, FirstSoffit,
        AbsoluteSoffit, OrthogonalNeighbourDependentSoffit, AngledNeighbourDependentSoffit,

        // A soffit in front of a sidewall head and one along its wall, as 003 and the rule editions
        // spell them: each edition sends one of these to its Front or its Adjacent table.
        Front = FrontSoffit, Soffit = FrontSoffit,
        Adjacent = AdjacentSoffit, Sidewall = AdjacentSoffit, DC_Obstruction = AdjacentSoffit,
        BeamOverWall = BeamOnWall, COLUMN = Column, BasePart = BaseSoffit
    }
}
