/*
 * Returns the pendent coverage geometry for the ESFR type, chosen only by PendentSpacing from
 * InputData; any other orientation throws, and so does an unlisted spacing.
 */
using System;
using PelnoFen.Enums;

namespace ShadowCalculator {
    public class ESFR {
        public static PCAGeometric GetResult() {
            if(AutomaticBeamRule.InputData.SprinklerOrientation == SprinklerOrientation.Pendent) {
                switch(AutomaticBeamRule.InputData.PendentSpacing) {
                    case "3.7": return new PCAGeometric { MaxArea = 9300000, MaxSpacing = 3700, Radius = 2197 };
                    // Radius 0 makes PCA draw a plain square with side MaxSpacing, here 3000; the
                    // 3.7 and 12 entries get arc-cut corners instead.
                    case "3": return new PCAGeometric { MaxArea = 9300000, MaxSpacing = 3000, Radius = 0 };
                    case "12": return new PCAGeometric { MaxArea = 14400, MaxSpacing = 144, Radius = 86.5 };
                    case "10": return new PCAGeometric { MaxArea = 14400, MaxSpacing = 120, Radius = 0 };
                    default: throw new Exception("Sprinkler data is incorrect");
                }
            } else {
                throw new ArgumentNullException("ESFR cant be sidewall");
            }
        }
    }
}
