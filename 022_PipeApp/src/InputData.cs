using PelnoFen.Enums;

namespace PipeApp
{
    /// <summary>
    /// What RiserSetupForm's "Done" gathers for the connections that follow: their type, size, riser length,
    /// label rotation (radians, two decimals) and text height, the unit, and the flexible hose's pressure drop
    /// or equivalent length (null when not asked).
    /// </summary>
    public static class InputData
    {
        public static Unit Unit { get; set; }
        public static ConnectionType ConnectionType { get; set; }
        public static string ZConnectionSize { get; set; }
        public static double RiserLenght { get; set; }
        public static double RotationAngle { get; set; }
        public static double TextHeight { get; set; }
        public static double? PressureDrop { get; set; }
        public static double? EQ_Length { get; set; }
    }
}
