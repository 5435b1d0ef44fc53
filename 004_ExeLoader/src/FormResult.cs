/*
 * A plain settable property bag for the choices that drive the reference lookups;
 * FillSubtitleInPanel reads every property except Occupancy.
 */
using ExeLoader.Enums;
using CategoryNumber = SprinklerVELRIVIO.Enums.CategoryNumber;

namespace ExeLoader
{
    public class FormResult
    {
        public NFPACode NFPACode { get; set; }
        public Edition Edition { get; set; }
        public SprinklerOrientation SprinklerOrientation { get; set; }
        public SprinklerType SprinklerType { get; set; }
        public string Occupancy { get; set; }
        public CategoryNumber CategoryNumber { get; set; }
    }
}
