/*
 * Holds the unit system that pipe sizing reads when choosing metric output.
 */
using PelnoFen.Enums;

namespace PipeScheduling
{

    public static class InputData
    {
        public static Unit Unit { get; set; }
    }
}
