/*
 * Three names numbered 0 to 2; WaterBased is the default value.
 */
namespace PelnoFen.Enums
{
    public enum ValveCategoryName
    {
        WaterBased,
        ValveAndEquipments,
        PortableFireExtinguishers
    }
}
