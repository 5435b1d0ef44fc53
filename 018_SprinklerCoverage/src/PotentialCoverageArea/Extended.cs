/*
 * Looks up extended-coverage limits: pendent sprinklers by their pendent spacing string, sidewall
 * sprinklers by their sidewall spacing string. Coverage strings are never read. Every entry has
 * Radius 0, so PCA draws these as squares or rectangles without arcs. Unknown keys and any other
 * orientation throw.
 */
using PelnoFen.Enums;
using System;

namespace PotentialCoverageArea
{
    public class Extended
    {
        public static PCAGeometric GetResult(SprinklerOrientation sprinklerOrientation, string pendentCoverage
                                    , string sidewallCoverage, string pendentSpacing, string sidewallSpacing)
        {
            switch (sprinklerOrientation)
            {
                case SprinklerOrientation.Pendent:
                    // Every pendent entry is square, with MaxArea equal to MaxSpacing squared:
                    // "6.1 x 6.1" gives 6100 × 6100 = 37 210 000. Whole-number keys are multiplied
                    // by 12 and decimal keys by 1000 to reach MaxSpacing, as "20 x 20" gives 240.
                    switch (pendentSpacing)
                    {
                        case "6.1 x 6.1":
                            return new PCAGeometric { MaxArea = 37210000, MaxSpacing = 6100, Radius = 0 };
                        case "5.5 x 5.5":
                            return new PCAGeometric { MaxArea = 30250000, MaxSpacing = 5500, Radius = 0 };
                        case "4.9 x 4.9":
                            return new PCAGeometric { MaxArea = 24010000, MaxSpacing = 4900, Radius = 0 };
                        case "4.3 x 4.3":
                            return new PCAGeometric { MaxArea = 18490000, MaxSpacing = 4300, Radius = 0 };
                        case "3.6 x 3.6":
                            return new PCAGeometric { MaxArea = 12960000, MaxSpacing = 3600, Radius = 0 };
                        case "20 x 20":
                            return new PCAGeometric { MaxArea = 57600, MaxSpacing = 240, Radius = 0 };
                        case "18 x 18":
                            return new PCAGeometric { MaxArea = 46656, MaxSpacing = 216, Radius = 0 };
                        case "16 x 16":
                            return new PCAGeometric { MaxArea = 36864, MaxSpacing = 192, Radius = 0 };
                        case "14 x 14":
                            return new PCAGeometric { MaxArea = 28224, MaxSpacing = 168, Radius = 0 };
                        case "12 x 12":
                            return new PCAGeometric { MaxArea = 20736, MaxSpacing = 144, Radius = 0 };
                        default:
                            throw new Exception("Sprinkler data is incorrect");
                    }
                case SprinklerOrientation.Sidewall:
                    // The key's first number sets Width and its second sets MaxSpacing, and
                    // MaxArea is Width × MaxSpacing: "16 x 20" gives 192 × 240 = 46 080. PCA draws
                    // this as a rectangle Width wide and MaxSpacing deep, with the base midpoint
                    // at the sprinkler.
                    switch (sidewallSpacing)
                    {
                        case "16 x 20":
                            return new PCAGeometric { MaxArea = 46080, MaxSpacing = 240, Radius = 0, Width = 192 };
                        case "16 x 18":
                            return new PCAGeometric { MaxArea = 41472, MaxSpacing = 216, Radius = 0, Width = 192 };
                        case "16 x 16":
                            // Width equals MaxSpacing here, so PCA takes its square sidewall
                            // branch, which yields the same outline as its general rectangle
                            // branch.
                            return new PCAGeometric { MaxArea = 36864, MaxSpacing = 192, Radius = 0, Width = 192 };
                        case "16 x 22":
                            return new PCAGeometric { MaxArea = 50688, MaxSpacing = 264, Radius = 0, Width = 192 };
                        case "16 x 24":
                            return new PCAGeometric { MaxArea = 55296, MaxSpacing = 288, Radius = 0, Width = 192 };
                        case "4.9 x 4.9":
                            return new PCAGeometric { MaxArea = 24010000, MaxSpacing = 4900, Radius = 0, Width = 4900 };
                        case "4.9 x 5.5":
                            return new PCAGeometric { MaxArea = 26950000, MaxSpacing = 5500, Radius = 0, Width = 4900 };
                        case "4.9 x 6.1":
                            return new PCAGeometric { MaxArea = 29890000, MaxSpacing = 6100, Radius = 0, Width = 4900 };
                        case "4.9 x 6.7":
                            return new PCAGeometric { MaxArea = 32830000, MaxSpacing = 6700, Radius = 0, Width = 4900 };
                        case "4.9 x 7.3":
                            return new PCAGeometric { MaxArea = 35770000, MaxSpacing = 7300, Radius = 0, Width = 4900 };
                        default:
                            throw new Exception("Sprinkler data is incorrect");
                    }
                default:
                    // Reached for any orientation other than pendent or sidewall.
                    throw new Exception("Sprinkler data incorect");
            }
        }
    }
}
