/*
 * Looks up residential sprinkler dimensions in a fixed table, choosing first by orientation and
 * then by the spacing string; the coverage arguments are never read. Every row has Radius 0, so
 * PCA draws a plain square for pendent heads and a plain rectangle for sidewall heads.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;

namespace PotentialCoverageArea
{
    public class Residential
    {
        public PCAGeometric Result { get; private set; }

        /// <summary>
        /// Returns a new PCAGeometric on each call. The method throws an Exception for a key
        /// outside the table, including the constructor's default "dontConsider". It also throws
        /// for any orientation other than Pendent and Sidewall.
        /// </summary>
        public static PCAGeometric GetResult(SprinklerOrientation sprinklerOrientation, string pendentCoverage, string sidewallCoverage, string pendentSpacing, string sidewallSpacing)
        {
            switch (sprinklerOrientation)
            {
                case SprinklerOrientation.Pendent:
                    // Pendent rows set MaxArea to MaxSpacing squared and leave Width at 0, which
                    // DrawPolyLinePendent never reads. For example, "16 x 16" gives 192 × 192 =
                    // 36864.
                    switch (pendentSpacing)
                    {
                        case "20 x 20":
                            return new PCAGeometric() { MaxArea = 57600, MaxSpacing = 240, Radius = 0 };
                        case "18 x 18":
                            return new PCAGeometric() { MaxArea = 46656, MaxSpacing = 216, Radius = 0 };
                        case "16 x 16":
                            return new PCAGeometric() { MaxArea = 36864, MaxSpacing = 192, Radius = 0 };
                        case "14 x 14":
                            return new PCAGeometric() { MaxArea = 28224, MaxSpacing = 168, Radius = 0 };
                        case "12 x 12":
                            return new PCAGeometric() { MaxArea = 20736, MaxSpacing = 144, Radius = 0 };
                        // The decimal keys carry spacings in the thousands, and MaxArea is again
                        // the square, such as 5500 × 5500 = 30250000. Some literals are that
                        // square as written by a double, for example 3.720999999999999E+07 for
                        // 6100 squared.
                        case "6.1 x 6.1":
                            return new PCAGeometric() { MaxArea = 3.720999999999999E+07, MaxSpacing = 6100, Radius = 0 };
                        case "5.5 x 5.5":
                            return new PCAGeometric() { MaxArea = 30250000, MaxSpacing = 5500, Radius = 0 };
                        case "4.9 x 4.9":
                            return new PCAGeometric() { MaxArea = 2.4010000000000004E+07, MaxSpacing = 4900, Radius = 0 };
                        case "4.3 x 4.3":
                            return new PCAGeometric() { MaxArea = 18490000, MaxSpacing = 4300, Radius = 0 };
                        case "3.6 x 3.6":
                            return new PCAGeometric() { MaxArea = 12960000, MaxSpacing = 3600, Radius = 0 };
                        default:
                            throw new Exception("Sprinkler data is incorrect");
                    }
                case SprinklerOrientation.Sidewall:
                    switch (sidewallSpacing)
                    {
                        // Sidewall rows set MaxArea to MaxSpacing × Width. Where the two values in
                        // a key differ, Width is the smaller dimension; for example, "16 x 20"
                        // gives Width 192, MaxSpacing 240 and MaxArea 46080. DrawPolyLineSidewall
                        // lays Width across the base and MaxSpacing away from it.
                        case "18 x 20":
                            return new PCAGeometric() { MaxArea = 51840, MaxSpacing = 240, Radius = 0, Width = 216 };
                        case "18 x 18":
                            return new PCAGeometric() { MaxArea = 46656, MaxSpacing = 216, Radius = 0, Width = 216 };
                        case "16 x 20":
                            return new PCAGeometric() { MaxArea = 46080, MaxSpacing = 240, Radius = 0, Width = 192 };
                        case "16 x 18":
                            return new PCAGeometric() { MaxArea = 41472, MaxSpacing = 216, Radius = 0, Width = 192 };
                        case "16 x 16":
                            return new PCAGeometric() { MaxArea = 36864, MaxSpacing = 192, Radius = 0, Width = 192 };
                        case "14 x 14":
                            return new PCAGeometric() { MaxArea = 28224, MaxSpacing = 168, Radius = 0, Width = 168 };
                        case "12 x 12":
                            return new PCAGeometric() { MaxArea = 20736, MaxSpacing = 144, Radius = 0, Width = 144 };

                        case "5.5 x 6.1":
                            return new PCAGeometric() { MaxArea = 33550000, MaxSpacing = 6100, Radius = 0, Width = 5500 };
                        case "5.5 x 5.5":
                            return new PCAGeometric() { MaxArea = 30250000, MaxSpacing = 5500, Radius = 0, Width = 5500 };
                        case "4.9 x 6.1":
                            return new PCAGeometric() { MaxArea = 29890000, MaxSpacing = 6100, Radius = 0, Width = 4900 };
                        case "4.9 x 5.5":
                            return new PCAGeometric() { MaxArea = 2.6950000000000004E+07, MaxSpacing = 5500, Radius = 0, Width = 4900 };
                        case "4.9 x 4.9":
                            return new PCAGeometric() { MaxArea = 2.4010000000000004E+07, MaxSpacing = 4900, Radius = 0, Width = 4900 };
                        case "4.3 x 4.3":
                            return new PCAGeometric() { MaxArea = 18490000, MaxSpacing = 4300, Radius = 0, Width = 4300 };
                        case "3.6 x 3.6":
                            return new PCAGeometric() { MaxArea = 12960000, MaxSpacing = 3600, Radius = 0, Width = 3600 };

                        default:
                            throw new Exception("Sprinkler data is incorrect");
                    }
                default:
                    throw new Exception("Sprinkler data incorect");
            }
        }
    }
}
