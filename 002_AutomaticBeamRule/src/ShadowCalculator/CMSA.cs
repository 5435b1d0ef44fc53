/*
 * Looks up the coverage geometry for the CMSA sprinkler type in the shared
 * AutomaticBeamRule.InputData. It keys first on pendent spacing and, for two of the spacings, also
 * on pendent coverage. PCA's constructor calls it and turns the result into an outline.
 */
using System;
using PelnoFen.Enums;

namespace ShadowCalculator;

public class CMSA {
    public static PCAGeometric GetResult() {
        // Sidewall orientation is rejected before any lookup, so every returned result describes a
        // pendent outline.
        if(AutomaticBeamRule.InputData.SprinklerOrientation == SprinklerOrientation.Sidewall) {
            throw new ArgumentNullException("CMSA cant be sidewall");
        }

        switch(AutomaticBeamRule.InputData.PendentSpacing) {
            case "12":
                switch(AutomaticBeamRule.InputData.PendentCoverage) {
                    // Radius 97 is non-zero, so PCA cuts the square's corners: 18720/144 gives
                    // flats 130 across, and each corner is cut by (144 - 130)/2 = 7.
                    case "130": return new PCAGeometric { MaxArea = 18720, MaxSpacing = 144, Radius = 97 };
                    case "100": return new PCAGeometric { MaxArea = 14400, MaxSpacing = 144, Radius = 86.5 };
                    default: throw new Exception("Sprinkler data incorrect");
                }
            case "10":
                return new PCAGeometric { MaxArea = 14400, MaxSpacing = 120, Radius = 0 };
            case "3.7":
                switch(AutomaticBeamRule.InputData.PendentCoverage) {
                    case "12.1": return new PCAGeometric { MaxArea = 12100000, MaxSpacing = 3700, Radius = 2464 };
                    case "9.3": return new PCAGeometric { MaxArea = 9300000, MaxSpacing = 3700, Radius = 2197 };
                    default: throw new Exception("Sprinkler data incorrect");
                }
            case "3":
                return new PCAGeometric { MaxArea = 9300000, MaxSpacing = 3000, Radius = 0 };
            default:
                throw new NotImplementedException();
        }
    }
}
