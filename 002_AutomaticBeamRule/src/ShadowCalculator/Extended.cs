/*
 * Builds the coverage geometry for the extended-coverage type from a spacing string in the shared
 * input data, using PendentSpacing for pendent and SidewallSpacing for any other orientation. Each
 * recognised key sets area, spacing and radius, and for sidewall also width, and the values are
 * packed into a PCAGeometric that PCA turns into an outline. Radius is zero in every case, so PCA
 * draws only plain squares or rectangles for this type. Unrecognised keys throw.
 */
using System;
using PelnoFen.Enums;

namespace ShadowCalculator;

public class Extended {
    public static PCAGeometric GetResult() {
        // Each listed case assigns every value the return reads; an unlisted key throws before the
        // return is reached.
        double? maximumArea = null;
        double maximumSpacing = double.NaN;
        double? radius = null;
        double? width = null;

        if(AutomaticBeamRule.InputData.SprinklerOrientation == SprinklerOrientation.Pendent) {
            switch(AutomaticBeamRule.InputData.PendentSpacing) {
                case "6.1 x 6.1":
                // Keys with decimal figures are scaled by 1000 per dimension: 6.1 x 6.1 gives
                // spacing 6100 and an area of 6.1*6.1*1,000,000, about 37,210,000.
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
                case "20 x 20":
                // Whole-number keys are scaled by 12 per dimension: 20 x 20 gives spacing 240 and
                // area 400*144 = 57600, computed in integer arithmetic before it is widened to
                // double.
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
                default:
                throw new Exception("Sprinkler data is incorrect");
            }
            // Width is left at 0 for pendent results, and PCA's pendent drawing reads only
            // spacing, area and radius.
            return new PCAGeometric { MaxArea = maximumArea ?? 0, MaxSpacing = maximumSpacing, Radius = radius ?? 0 };
        } else {
            // Any orientation other than pendent is handled by the sidewall table here.
            switch(AutomaticBeamRule.InputData.SidewallSpacing) {
                case "16 x 20":
                // The first figure of a sidewall key becomes Width and the second becomes
                // MaxSpacing: 16 x 20 gives Width 192, MaxSpacing 240 and area 46080, so PCA draws
                // a rectangle 192 wide and 240 deep.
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
                case "16 x 22":
                maximumArea = 16 * 22 * (12 * 12);
                maximumSpacing = 22 * 12;
                radius = 0;
                width = 16 * 12;
                break;
                case "16 x 24":
                maximumArea = 16 * 24 * (12 * 12);
                maximumSpacing = 24 * 12;
                radius = 0;
                width = 16 * 12;
                break;
                case "4.9 x 4.9":
                // For a square key, Width equals MaxSpacing, which sends PCA into its equal-sides
                // rectangle branch.
                maximumArea = 4.9 * 4.9 * (1000 * 1000);
                maximumSpacing = 4.9 * 1000;
                radius = 0;
                width = 4.9 * 1000;
                break;
                case "4.9 x 5.5":
                maximumArea = 4.9 * 5.5 * (1000 * 1000);
                maximumSpacing = 5.5 * 1000;
                radius = 0;
                width = 4.9 * 1000;
                break;
                case "4.9 x 6.1":
                // Metric sidewall keys follow the same rule with the factor 1000: 4.9 x 6.1 gives
                // Width 4900, MaxSpacing 6100 and an area of about 29,890,000.
                maximumArea = 4.9 * 6.1 * (1000 * 1000);
                maximumSpacing = 6.1 * 1000;
                radius = 0;
                width = 4.9 * 1000;
                break;
                case "4.9 x 6.7":
                maximumArea = 4.9 * 6.7 * (1000 * 1000);
                maximumSpacing = 6.7 * 1000;
                radius = 0;
                width = 4.9 * 1000;
                break;
                case "4.9 x 7.3":
                maximumArea = 4.9 * 7.3 * (1000 * 1000);
                maximumSpacing = 7.3 * 1000;
                radius = 0;
                width = 4.9 * 1000;
                break;
                default:
                throw new Exception("Sprinkler data is incorrect");
            }
            return new PCAGeometric { MaxArea = maximumArea ?? 0, MaxSpacing = maximumSpacing, Radius = radius ?? 0, Width = width ?? maximumSpacing };
        }
    }
}
