/*
 * Distances in drawing units, chosen by Unit, used for snapping and for point equality.
 */
namespace TalsaNix {
    internal static class CONSTANTS {
        public static double METRIC_TOLERANCE { get; } = 50;
        public static double IMPERIAL_TOLERANCE { get; } = 5;
    }
}
