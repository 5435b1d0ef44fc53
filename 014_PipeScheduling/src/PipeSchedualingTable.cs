/*
 * Maps the number of sprinklers a pipe feeds to a nominal pipe size in inches, converted to
 * millimetres when the unit is metric.
 */
using PelnoFen.Enums;

namespace PipeScheduling
{
    static class PipeSchedualingTable
    {
        public static double GetSize(int NOFS)
        {
            double pipeSize;
            // Upper bounds are inclusive: 7 sprinklers falls in the ≤10 band and gives 2, or 50.8
            // in metric. Zero or negative counts give 1.
            if (NOFS <= 2)
            {
                pipeSize = 1;
            }
            else if (NOFS <= 3)
            {
                pipeSize = 1.25;
            }
            else if (NOFS <= 5)
            {
                pipeSize = 1.5;
            }

            else if (NOFS <= 10)
            {
                pipeSize = 2;
            }
            else if (NOFS <= 30)
            {
                pipeSize = 2.5;
            }
            else if (NOFS <= 60)
            {
                pipeSize = 3;
            }
            else if (NOFS <= 100)
            {
                pipeSize = 3.5;
            }
            else
            {
                pipeSize = 4;
            }

            if (InputData.Unit == Unit.Metric)
            {
                pipeSize *= 25.4;
            }

            return pipeSize;
        }
    }
}
