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
        Joist
    }
}
