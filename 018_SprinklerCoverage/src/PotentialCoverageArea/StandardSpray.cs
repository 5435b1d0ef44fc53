/*
 * Looks up standard-spray limits by coverage string: pendent sprinklers by pendent coverage, every
 * other orientation by sidewall coverage. Spacing strings are not read. Entries with a non-zero
 * Radius make PCA replace the outline's corners with arcs of that radius; Radius 0 entries give a
 * plain square or rectangle.
 */
using PelnoFen.Enums;
using System;

namespace PotentialCoverageArea
{
    public class StandardSpray
    {
        public static PCAGeometric GetResult(SprinklerOrientation sprinklerOrientation, string pendentCoverage
                                        , string sidewallCoverage, string pendentSpacing, string sidewallSpacing)
        {
            if (sprinklerOrientation == SprinklerOrientation.Pendent)
            {
                // For whole-number keys, MaxArea is the key times 144: "200" gives 28 800 with
                // MaxSpacing 180, so DM in PCA is 160 and each corner is cut back by 10. Decimal
                // keys scale by a million, as "12.1" gives 12 100 000.
                switch (pendentCoverage)
                {
                    case "225":
                        // Radius 0 fits this entry: 180 × 180 already equals 32 400, so the corner
                        // cut delta would be 0.
                        return new PCAGeometric { MaxArea = 32400, MaxSpacing = 180, Radius = 0 };
                    case "200":
                        return new PCAGeometric { MaxArea = 28800, MaxSpacing = 180, Radius = 120 };
                    case "168":
                        return new PCAGeometric { MaxArea = 24192, MaxSpacing = 180, Radius = 111.5 };
                    case "130":
                        return new PCAGeometric { MaxArea = 18720, MaxSpacing = 180, Radius = 101 };
                    case "100":
                        return new PCAGeometric { MaxArea = 14400, MaxSpacing = 144, Radius = 86.5 };
                    case "90":
                        return new PCAGeometric { MaxArea = 12960, MaxSpacing = 144, Radius = 83 };
                    case "20.9":
                        return new PCAGeometric { MaxArea = 20900000, MaxSpacing = 4600, Radius = 2962 };
                    case "18.6":
                        return new PCAGeometric { MaxArea = 18600000, MaxSpacing = 4600, Radius = 3060 };
                    case "15.6":
                        return new PCAGeometric { MaxArea = 15600000, MaxSpacing = 4600, Radius = 2829 };
                    case "12.1":
                        return new PCAGeometric { MaxArea = 12100000, MaxSpacing = 4600, Radius = 2579 };
                    case "9.3":
                        return new PCAGeometric { MaxArea = 9300000, MaxSpacing = 3700, Radius = 2197 };
                    case "8.4":
                        return new PCAGeometric { MaxArea = 8400000, MaxSpacing = 3700, Radius = 2112 };
                    default:
                        throw new Exception("Sprinkler data is incorrect");
                }
            }
            else
            {
                // This branch is taken for any orientation that is not pendent, not only sidewall.
                switch (sidewallCoverage)
                {
                    case "196":
                        return new PCAGeometric { MaxArea = 28224, MaxSpacing = 168, Radius = 0, Width = 168 };
                    case "120":
                        // Width differs from MaxSpacing and Radius is set, so PCA draws the cut
                        // sidewall shape: the sides run 17280 / 168 ≈ 102.86 deep, with arcs
                        // reaching up to MaxSpacing 144.
                        return new PCAGeometric { MaxArea = 17280, MaxSpacing = 144, Radius = 159.5, Width = 168 };
                    case "100":
                        return new PCAGeometric { MaxArea = 14400, MaxSpacing = 120, Radius = 0, Width = 120 };
                    case "80":
                        return new PCAGeometric { MaxArea = 11520, MaxSpacing = 120, Radius = 150, Width = 120 };
                    case "18.2":
                        // With Radius 0 the sidewall drawing uses only Width and MaxSpacing, so a
                        // MaxArea below their product, such as 18 200 000 against 4300 × 4300 = 18
                        // 490 000, does not change the outline.
                        return new PCAGeometric { MaxArea = 18200000, MaxSpacing = 4300, Radius = 0, Width = 4300 };
                    case "11.1":
                        return new PCAGeometric { MaxArea = 11100000, MaxSpacing = 3700, Radius = 4219, Width = 4300 };
                    case "9.3":
                        return new PCAGeometric { MaxArea = 9300000, MaxSpacing = 3000, Radius = 0, Width = 3000 };
                    case "7.4":
                        return new PCAGeometric { MaxArea = 7400000, MaxSpacing = 3000, Radius = 4019, Width = 3000 };
                    default:
                        throw new Exception("Sprinkler data is incorrect");
                }
            }
        }
    }
}
