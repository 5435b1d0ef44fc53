/*
 * Decides from the global input whether the should-not-reduce case applies. It adds a
 * unit-dependent clearance to the soffit height, then compares the sum with a limit picked by unit
 * system and by whether the sprinkler is pendent.
 */
using Autodesk.AutoCAD.Colors;
using PelnoFen;

namespace Design_Assistant
{
    static internal class ShouldNotReduce
    {
        public static bool ShouldNotReduceApplicable
        {
            get
            {
                // Clearance is 25 in metric and 1 otherwise.
                double ceilingClearance;
                if (InputData.Unit == PelnoFen.Enums.Unit.Metric)
                {
                    ceilingClearance = 25;
                }
                else
                {
                    ceilingClearance = 1;
                }

                // Example: metric, pendent, SoffitHeight 70 gives x = 95, within 100, so true;
                // SoffitHeight 80 gives 105 and falls through to false.
                var x = InputData.SoffitHeight + ceilingClearance;
                
                if (InputData.Unit == PelnoFen.Enums.Unit.Metric)
                {
                    if (InputData.SprinklerType == PelnoFen.Enums.SprinklerType.Pendent)
                    {
                        if (x <= 100)
                        {
                            return true;                            
                        }
                    }
                    else
                    {
                        // Any non-pendent type uses the larger limit: 300 in metric, 12 otherwise.
                        if (x <= 300)
                        {
                            return true;
                        }
                    }
                }
                else
                {
                    if (InputData.SprinklerType == PelnoFen.Enums.SprinklerType.Pendent)
                    {
                        if (x <= 4)
                        {
                            return true;
                        }
                    }
                    else
                    {
                        if (x <= 12)
                        {
                            return true;
                        }
                    }
                }                
                return false;
            }
        }
    }
}
