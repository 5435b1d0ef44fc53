/*
 * Static settings shared for the whole session. The commands and the entity appender read them, so
 * values carry over from one command run to the next until they are overwritten.
 */
using Autodesk.AutoCAD.DatabaseServices;
using PelnoFen;
namespace SprinklerCoverage;

public static class InputData
{
    public static Enums.Unit Unit { get;  set; }
    public static Enums.SprinklerType SprinklerType { get; set; }
    public static string PendentCoverage { get;  set; }
    public static string PendentSpacing { get;  set; }
    public static LineWeight LineWeight { get; set; }
    public static bool UseLineWeight { get; set; }
    public static bool ShowActulaSprinklerShare { get; set; }
    public static bool ShowBoundingBox { get; set; }
    public static bool ShowSxL { get; set; }
    public static bool MergeHatches { get; set; }

}
