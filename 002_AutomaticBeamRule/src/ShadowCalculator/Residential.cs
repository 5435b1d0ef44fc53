/*
 * Supplies the coverage geometry for the residential type from the shared input data: pendent
 * orientation is keyed on PendentSpacing, any other orientation on SidewallSpacing. Each key's two
 * figures set the spacing and area, and for sidewall also the width. Whole-number keys are scaled
 * by 12 per dimension and decimal keys by 1000. Radius is zero in every case, so PCA draws only
 * plain squares or rectangles. PCA's constructor calls GetResult, and an unrecognised key throws.
 */
using System;
using PelnoFen.Enums;

namespace ShadowCalculator;

public class Residential {
    public PCAGeometric Result {
        get;
        private set;
    }

    public static PCAGeometric GetResult() {
        // Every listed case sets each value the return reads, and an unlisted key throws before
        // the return.
        double? maximumArea = null;
        double maximumSpacing = double.NaN;
        double? radius = null;
        double? width = null;

        // Only Pendent reads the pendent key; every other orientation goes to the sidewall table.
        if(AutomaticBeamRule.InputData.SprinklerOrientation == SprinklerOrientation.Pendent) {
            switch(AutomaticBeamRule.InputData.PendentSpacing) {
                case "20 x 20":
                // 20 x 20 gives spacing 20*12 = 240 and area 57600, which PCA draws as a square
                // with side 240 centred on the origin.
                maximumArea = 20 * 20 * (12 * 12);
                maximumSpacing = 20 * 12;
                radius = 0;
                break;
                case "18 x 18":
                maximumArea = 18 * 18 * (12 * 12);
                maximumSpacing = 18 * 12;
                radius = 0;
                break;
                case "16 x 16":
                maximumArea = 16 * 16 * (12 * 12);
                maximumSpacing = 16 * 12;
                radius = 0;
                break;
                case "14 x 14":
                maximumArea = 14 * 14 * (12 * 12);
                maximumSpacing = 14 * 12;
                radius = 0;
                break;
                case "12 x 12":
                maximumArea = 12 * 12 * (12 * 12);
                maximumSpacing = 12 * 12;
                radius = 0;
                break;
                case "6.1 x 6.1":
                // Decimal keys use 1000 per dimension: 6.1 x 6.1 gives spacing 6100 and an area of
                // about 37,210,000.
                maximumArea = 6.1 * 6.1 * (1000 * 1000);
                maximumSpacing = 6.1 * 1000;
                radius = 0;
                break;
                case "5.5 x 5.5":
                maximumArea = 5.5 * 5.5 * (1000 * 1000);
                maximumSpacing = 5.5 * 1000;
                radius = 0;
                break;
                case "4.9 x 4.9":
                maximumArea = 4.9 * 4.9 * (1000 * 1000);
                maximumSpacing = 4.9 * 1000;
                radius = 0;
                break;
                case "4.3 x 4.3":
                maximumArea = 4.3 * 4.3 * (1000 * 1000);
                maximumSpacing = 4.3 * 1000;
                radius = 0;
                break;
                case "3.6 x 3.6":
                maximumArea = 3.6 * 3.6 * (1000 * 1000);
                maximumSpacing = 3.6 * 1000;
                radius = 0;
                break;
                default:
                throw new Exception("Sprinkler data is incorrect");
            }

            // Width stays 0 for pendent results, and PCA's pendent drawing never reads it.
            return new PCAGeometric { MaxArea = maximumArea ?? 0, MaxSpacing = maximumSpacing, Radius = radius ?? 0 };
        } else {
            switch(AutomaticBeamRule.InputData.SidewallSpacing) {
                case "18 x 20":
                // The first figure becomes Width and the second becomes MaxSpacing: 18 x 20 gives
                // Width 216, MaxSpacing 240 and area 51840, so PCA draws a rectangle 216 wide and
                // 240 deep.
                maximumArea = 18 * 20 * (12 * 12);
                maximumSpacing = 20 * 12;
                radius = 0;
                width = 18 * 12;
                break;
                case "18 x 18":
                // Square keys set Width equal to MaxSpacing, which takes PCA's equal-sides branch.
                maximumArea = 18 * 18 * (12 * 12);
                maximumSpacing = 18 * 12;
                radius = 0;
                width = 18 * 12;
                break;
                case "16 x 20":
                maximumArea = 16 * 20 * (12 * 12);
                maximumSpacing = 20 * 12;
                radius = 0;
                width = 16 * 12;
                break;
                case "16 x 18":
                maximumArea = 16 * 18 * (12 * 12);
                maximumSpacing = 18 * 12;
                radius = 0;
                width = 16 * 12;
                break;
                case "16 x 16":
                maximumArea = 16 * 16 * (12 * 12);
                maximumSpacing = 16 * 12;
                radius = 0;
                width = 16 * 12;
                break;
                case "14 x 14":
                maximumArea = 14 * 14 * (12 * 12);
                maximumSpacing = 14 * 12;
                radius = 0;
                width = 14 * 12;
                break;
                case "12 x 12":
                // 12 x 12 is the smallest whole-number entry: spacing and width are 144, and the
                // area is 20736.
                maximumArea = 12 * 12 * (12 * 12);
                maximumSpacing = 12 * 12;
                radius = 0;
                width = 12 * 12;
                break;
                case "5.5 x 6.1":
                // The area multiplies the figures in reverse order, which gives the same product;
                // Width takes 5.5 and MaxSpacing takes 6.1, both scaled by 1000.
                maximumArea = 6.1 * 5.5 * (1000 * 1000);
                maximumSpacing = 6.1 * 1000;
                radius = 0;
                width = 5.5 * 1000;
                break;
                case "5.5 x 5.5":
                maximumArea = 5.5 * 5.5 * (1000 * 1000);
                maximumSpacing = 5.5 * 1000;
                radius = 0;
                width = 5.5 * 1000;
                break;
                // 4.9 x 6.1 gives Width 4900, MaxSpacing 6100 and an area of about 29,890,000.
                case "4.9 x 6.1":
                maximumArea = 4.9 * 6.1 * (1000 * 1000);
                maximumSpacing = 6.1 * 1000;
                radius = 0;
                width = 4.9 * 1000;
                break;
                case "4.9 x 5.5":
                maximumArea = 4.9 * 5.5 * (1000 * 1000);
                maximumSpacing = 5.5 * 1000;
                radius = 0;
                width = 4.9 * 1000;
                break;
                case "4.9 x 4.9":
                maximumArea = 4.9 * 4.9 * (1000 * 1000);
                maximumSpacing = 4.9 * 1000;
                radius = 0;
                width = 4.9 * 1000;
                break;
                case "4.3 x 4.3":
                maximumArea = 4.3 * 4.3 * (1000 * 1000);
                maximumSpacing = 4.3 * 1000;
                radius = 0;
                width = 4.3 * 1000;
                break;
                case "3.6 x 3.6":
                maximumArea = 3.6 * 3.6 * (1000 * 1000);
                maximumSpacing = 3.6 * 1000;
                radius = 0;
                width = 3.6 * 1000;
                break;
                default:
                throw new Exception("Sprinkler data is incorrect");
            }

            // The sidewall result carries Width so that PCA can draw a rectangle that is not
            // square.
            return new PCAGeometric { MaxArea = maximumArea ?? 0, MaxSpacing = maximumSpacing, Radius = radius ?? 0, Width = width ?? maximumSpacing };
        }
    }
}
