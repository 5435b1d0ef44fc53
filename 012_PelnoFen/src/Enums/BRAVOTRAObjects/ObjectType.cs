namespace PelnoFen.Enums.BRAVOTRAObjects
{
    /// <summary>
    /// Undefined is value 0, so an unset object type reads as Undefined.
    /// </summary>
    public enum ObjectType
    {
        Undefined,
        Oven,
        CeilingFan,
        LightCircleHiWatt,
        LightCircleLowWatt,
        LighRectangleHiWatt,
        LighRectangleLowWatt,
        DiffuserWall,
        DiffuserCeilingCirlce,
        DiffuserCeilingRectangle,
        RecessedFirePlace,
        OpenFirePlace,
        CableTray,
        Pipe,
        Truss,
        Joist,

        // Kinds of their own: 011's door opening and control sphere, 019's layout objects, 002's
        // exchange-data and equipment kinds.
        DoorOpening, ControlSphere, Sprinkler, Obstacle, ClearArea, AnyObject, DrycoterminusArea,
        T_ACOUSTIC, T_WINDOW, T_SECONDLAW, T_SKYLIGHTE, T_RELATEDOBJECTS, T_MEP, Machine,
        Chimney, RectangularAnchor, CircularAnchor, ReactangularDuct, RectangularAirConditiong,
        CircularHighCapacityCoolingTower, CircularLowCapacityCoolingTower,
        RectangularHighCapacityCoolingTower, RectangularLowCapacityCoolingTower,

        // The same sixteen kinds as 011's object form, 021's object messages and 021's clearance
        // table name them (the clearance table's circular, rectangular and trapezoid kinds match
        // the form's circles, rectangles and wall-mounted pieces).
        UNDEFINED = Undefined,
        OVEN_WALL = Oven, Appliance = Oven,
        CEILING_FAN = CeilingFan, LargeWattage = CeilingFan,
        HIGH_WATTAGE_MED_EXHAUST = LightCircleHiWatt, HWLightingCircle = LightCircleHiWatt,
        HighWattage = LightCircleHiWatt,
        LOW_WATTAGE_MED_EXHAUST = LightCircleLowWatt, LWLightingCircle = LightCircleLowWatt,
        LowWattage = LightCircleLowWatt,
        HIGH_WATTAGE_MED_RECTANGULAR = LighRectangleHiWatt, HWLightingSquare = LighRectangleHiWatt,
        RectangleHiWattage = LighRectangleHiWatt,
        LOW_WATTAGE_MED_RECTANGULAR = LighRectangleLowWatt, LWLightingSqaure = LighRectangleLowWatt,
        RoundLoHiWattage = LighRectangleLowWatt,
        DEFUSER_RECTANGULAR_WALL = DiffuserWall, WallMountedDiffuser = DiffuserWall,
        Obstruction = DiffuserWall,
        DEFUSER_CIRCULAR = DiffuserCeilingCirlce, HighCeilingDiffuserCircle = DiffuserCeilingCirlce,
        RoundDiffuser = DiffuserCeilingCirlce,
        DEFUSER_RECTANGULAR = DiffuserCeilingRectangle,
        HighCeilingDiffuserSquare = DiffuserCeilingRectangle, Diffuser = DiffuserCeilingRectangle,
        FIREPLACE_RECESSED = RecessedFirePlace, RecessedFireplace = RecessedFirePlace,
        TrapezoidalSmall = RecessedFirePlace,
        FIREPLACE_OPEN = OpenFirePlace, OpenFireplace = OpenFirePlace, MediumSize = OpenFirePlace,
        CABLE_TRAY = CableTray, PIPE = Pipe, TEE_TRUSS = Truss, TEE_JOIST = Joist
    }
}
