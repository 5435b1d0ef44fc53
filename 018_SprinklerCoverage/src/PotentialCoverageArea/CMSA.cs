/*
 * Maps control-mode spacing and coverage strings to the PCAGeometric limits that PCA draws from.
 * Only the pendent spacing and pendent coverage strings are read; the orientation and both
 * sidewall strings are ignored.
 */
using PelnoFen.Enums;
using System;

namespace PotentialCoverageArea
{
    public class CMSA //Control Mode Specific Application
    {
        public static PCAGeometric GetResult(SprinklerOrientation orientation, string pedentCoverage, string sidewallCoverage, string pendentSpacing, string sidewallSpacing)
        {
            // Spacing "12" and "3.7" also need a coverage key. "10" and "3" return fixed values
            // with Radius 0, which PCA draws as a plain square. Any key not listed throws.
            switch (pendentSpacing)
            {
                case "12":
                    switch (pedentCoverage)
                    {
                        case "130":
                            // MaxArea here is the coverage key times 144, so 130 × 144 = 18720,
                            // while MaxSpacing stays 144 for both coverages.
                            return new PCAGeometric { MaxArea = 18720, MaxSpacing = 144, Radius = 97 };
                        case "100":
                            return new PCAGeometric { MaxArea = 14400, MaxSpacing = 144, Radius = 86.5 };
                        default:
                            throw new Exception("Sprinkler data incorrect");
                    }
                case "10":
                    return new PCAGeometric { MaxArea = 14400, MaxSpacing = 120, Radius = 0 };
                case "3.7":
                    switch (pedentCoverage)
                    {
                        case "12.1":
                            // Decimal keys scale the area by a million: "12.1" gives 12 100 000,
                            // with MaxSpacing 3700 and corner arcs of radius 2464.
                            return new PCAGeometric { MaxArea = 12100000, MaxSpacing = 3700, Radius = 2464 };
                        case "9.3":
                            return new PCAGeometric { MaxArea = 9300000, MaxSpacing = 3700, Radius = 2197 };
                        default:
                            throw new Exception("Sprinkler data incorrect");
                    }
                case "3":
                    return new PCAGeometric { MaxArea = 9300000, MaxSpacing = 3000, Radius = 0 };
                default:
                    throw new Exception("Sprinkler data incorrect");
            }
        }
    }
}
