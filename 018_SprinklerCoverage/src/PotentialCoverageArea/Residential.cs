/*
 * Looks up residential sprinkler limits, using the pendent spacing string for pendent sprinklers
 * and the sidewall spacing string for sidewall ones. Coverage strings are not read. Every entry
 * has Radius 0, so PCA draws each one as a square or rectangle without arcs. An unknown key or any
 * other orientation throws.
 */
using PelnoFen.Enums;
using System;

namespace PotentialCoverageArea
{
    public class Residential
    {
        public PCAGeometric Result { get; private set; }
        public static PCAGeometric GetResult(SprinklerOrientation sprinklerOrientation, string pendentCoverage, string sidewallCoverage, string pendentSpacing, string sidewallSpacing)
        {
            switch (sprinklerOrientation)
            {
                case SprinklerOrientation.Pendent:
                    // Each pendent entry is square, with MaxArea equal to MaxSpacing squared: "20
                    // x 20" gives 240 × 240 = 57 600, and "3.6 x 3.6" gives 3600 × 3600 = 12 960
                    // 000. The keys and values match Extended's pendent table.
                    switch (pendentSpacing)
                    {
                        // Keys must match exactly, so "20x20" or "20 X 20" falls through to the
                        // default and throws.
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
                        default:
                            throw new Exception("Sprinkler data is incorrect");
                    }
                case SprinklerOrientation.Sidewall:
                    // The key's first number gives Width and its second gives MaxSpacing, and
                    // MaxArea is their product: "18 x 20" gives 216 × 240 = 51 840, and "5.5 x
                    // 6.1" gives 5500 × 6100 = 33 550 000.
                    switch (sidewallSpacing)
                    {
                        case "18 x 20":
                            // Width is smaller than MaxSpacing here, so PCA uses its general
                            // branch and draws a rectangle 216 wide that reaches 240 from the
                            // base.
                            return new PCAGeometric { MaxArea = 51840, MaxSpacing = 240, Radius = 0, Width = 216 };
                        case "18 x 18":
                            // Square keys set Width equal to MaxSpacing, which sends PCA into its
                            // square sidewall branch.
                            return new PCAGeometric { MaxArea = 46656, MaxSpacing = 216, Radius = 0, Width = 216 };
                        case "16 x 20":
                            return new PCAGeometric { MaxArea = 46080, MaxSpacing = 240, Radius = 0, Width = 192 };
                        case "16 x 18":
                            return new PCAGeometric { MaxArea = 41472, MaxSpacing = 216, Radius = 0, Width = 192 };
                        case "16 x 16":
                            return new PCAGeometric { MaxArea = 36864, MaxSpacing = 192, Radius = 0, Width = 192 };
                        case "14 x 14":
                            return new PCAGeometric { MaxArea = 28224, MaxSpacing = 168, Radius = 0, Width = 168 };
                        case "12 x 12":
                            return new PCAGeometric { MaxArea = 20736, MaxSpacing = 144, Radius = 0, Width = 144 };
                        case "5.5 x 6.1":
                            return new PCAGeometric { MaxArea = 33550000, MaxSpacing = 6100, Radius = 0, Width = 5500 };
                        case "5.5 x 5.5":
                            return new PCAGeometric { MaxArea = 30250000, MaxSpacing = 5500, Radius = 0, Width = 5500 };
                        case "4.9 x 6.1":
                            return new PCAGeometric { MaxArea = 29890000, MaxSpacing = 6100, Radius = 0, Width = 4900 };
                        case "4.9 x 5.5":
                            return new PCAGeometric { MaxArea = 26950000, MaxSpacing = 5500, Radius = 0, Width = 4900 };
                        case "4.9 x 4.9":
                            return new PCAGeometric { MaxArea = 24010000, MaxSpacing = 4900, Radius = 0, Width = 4900 };
                        case "4.3 x 4.3":
                            return new PCAGeometric { MaxArea = 18490000, MaxSpacing = 4300, Radius = 0, Width = 4300 };
                        case "3.6 x 3.6":
                            return new PCAGeometric { MaxArea = 12960000, MaxSpacing = 3600, Radius = 0, Width = 3600 };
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
