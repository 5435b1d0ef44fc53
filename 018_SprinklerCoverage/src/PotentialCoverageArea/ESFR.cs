/*
 * Returns the PCAGeometric limits for ESFR sprinklers from the pendent spacing string alone.
 * Coverage strings are ignored, and only the pendent orientation is accepted.
 */
using PelnoFen.Enums;
using System;

namespace PotentialCoverageArea
{
    public class ESFR
    {

        public static PCAGeometric GetResult(SprinklerOrientation sprinklerOrientation, string pendentCoverage, string sidewallCoverage, string pendentSpacing, string sidewallSpacing)
        {
            if (sprinklerOrientation == SprinklerOrientation.Pendent)
            {
                switch (pendentSpacing)
                {
                    case "3.7":
                        // A non-zero Radius makes PCA cut the square's corners with arcs; the
                        // Radius 0 entries give a plain square.
                        return new PCAGeometric { MaxArea = 9300000, MaxSpacing = 3700, Radius = 2197 };
                    case "3":
                        return new PCAGeometric { MaxArea = 9300000, MaxSpacing = 3000, Radius = 0 };
                    case "12":
                        return new PCAGeometric { MaxArea = 14400, MaxSpacing = 144, Radius = 86.5 };
                    case "10":
                        return new PCAGeometric { MaxArea = 14400, MaxSpacing = 120, Radius = 0 };
                    default:
                        throw new Exception("Sprinkler data is incorrect");
                }
            }
            else
            {
                // Every non-pendent orientation ends here.
                throw new ArgumentNullException("ESFR cant be sidewall");
            }
        }

    }
}
