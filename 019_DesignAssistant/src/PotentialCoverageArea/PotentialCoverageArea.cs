/*
 * Maps the chosen sprinkler spacing and coverage strings to a PCAGeometric holding a maximum area,
 * a maximum spacing, a radius and, for sidewall rows, a width. Each of the three classes has one
 * static GetResult with the same parameter list, and each matches the strings exactly against a
 * fixed set of switch cases, so any unlisted value throws. Imperial and metric rows sit in the
 * same tables: the spacing key is scaled by 12 in one and by 1000 in the other, so "12" gives 144
 * and "3.7" gives 3700.
 */
using Autodesk.AutoCAD.Geometry;
using AcMgdLib.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Exception = System.Exception;
using System;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using System.Drawing;
using Color = Autodesk.AutoCAD.Colors.Color;
using PelnoFen.Enums;

namespace PotentialCoverageArea
{
    /// <summary>
    /// Looks up by pendent spacing first, then by pendent coverage for the "12" and "3.7" rows; the
    /// orientation and both sidewall arguments are not read.
    /// </summary>
    public class CMSA
    {
        public static PCAGeometric GetResult(SprinklerOrientation orientation, string pedentCoverage, string sidewallCoverage, string pendentSpacing, string sidewallSpacing)
        {
            var result = new PCAGeometric();
            switch (pendentSpacing)
            {
                case "12":
                    switch (pedentCoverage)
                    {
                        // MaxArea here is the coverage key times 144: 130 × 144 = 18720 and 100 ×
                        // 144 = 14400.
                        case "130":result.MaxArea = 18720;result.MaxSpacing = 144;result.Radius=97;break;
                        case "100":result.MaxArea = 14400;result.MaxSpacing = 144;result.Radius = 86.5; break;
                        default:throw new Exception("Sprinkler data incorrect");
                    }
                    break;
                // The "10" and "3" rows return fixed values without reading coverage, and they set
                // Radius to 0.
                case "10":
                    result.MaxArea = 14400;
                    result.MaxSpacing = 120;
                    result.Radius = 0;
                    break;
                case "3.7":
                    switch (pedentCoverage)
                    {
                        // Metric rows scale the coverage key by 1,000,000, so 12.1 becomes
                        // 12100000 and 9.3 becomes 9300000.
                        case "12.1":result.MaxArea = 12100000;result.MaxSpacing = 3700;result.Radius = 2464;break;
                        case "9.3":result.MaxArea = 9300000;result.MaxSpacing = 3700;result.Radius = 2197; break;
                        default:throw new Exception("Sprinkler data incorrect");
                    }
                    break;
                case "3":
                    result.MaxArea = 9300000;
                    result.MaxSpacing = 3000;
                    result.Radius = 0;
                    break;
                // An unknown spacing throws NotSupportedException, while an unknown coverage under
                // a known spacing throws a plain Exception.
                default:throw new NotSupportedException();
            }
            return result;
        }
    }

    /// <summary>
    /// Accepts only pendent orientation, and the result depends on pendent spacing alone; both
    /// coverage arguments and the sidewall spacing are ignored.
    /// </summary>
    public class ESFR
    {
        public static PCAGeometric GetResult(SprinklerOrientation sprinklerOrientation, string pendentCoverage, string sidewallCoverage, string pendentSpacing, string sidewallSpacing)
        {
            var result = new PCAGeometric();
            if (sprinklerOrientation == SprinklerOrientation.k_Pendent)
            {
                switch (pendentSpacing)
                {
                    // Each row equals a CMSA row with the same key: "3.7" matches the 9.3 coverage
                    // row, "12" matches the 100 coverage row, and "3" and "10" match exactly.
                    case "3.7":
                        result.MaxArea = 9300000;
                        result.MaxSpacing = 3700;
                        result.Radius = 2197;
                        break;
                    case "3":
                        result.MaxArea = 9300000;
                        result.MaxSpacing = 3000;
                        result.Radius = 0;
                        break;
                    case "12":
                        result.MaxArea = 14400;
                        result.MaxSpacing = 144;
                        result.Radius = 86.5;
                        break;
                    case "10":
                        result.MaxArea = 14400;
                        result.MaxSpacing = 120;
                        result.Radius=0;
                        break;
                    default: throw new Exception("Sprinkler data is incorrect");
                }
            }
            else{
                // Any orientation other than pendent ends here with an ArgumentNullException that
                // carries this message.
                throw new ArgumentNullException("ESFR cant be sidewall");
            }
            return result;
        }
    }

    /// <summary>
    /// Picks a table by orientation: pendent rows use square spacing keys, while sidewall rows use
    /// width-by-length keys and also set Width; Radius is 0 in every row.
    /// </summary>
    public class Extended
    {
        public static PCAGeometric GetResult(SprinklerOrientation sprinklerOrientation, string pendentCoverage, string sidewallCoverage, string pendentSpacing, string sidewallSpacing)
        {
            PCAGeometric result=new PCAGeometric();
            switch (sprinklerOrientation)
            {
                case SprinklerOrientation.k_Pendent:
                    switch (pendentSpacing)
                    {
                        // Each pendent MaxArea is the square of MaxSpacing, stored with a small
                        // floating-point remainder, e.g. 6100 × 6100 = 37210000; imperial keys
                        // scale by 12, so "20 x 20" gives 240 and 240² = 57600.
                        case "6.1 x 6.1":
                            result.MaxArea= 37209999.999999993;
                            result.MaxSpacing=6100;
                            result.Radius=0;
                            break;
                        case "5.5 x 5.5":
                            result.MaxArea=30250000;
                            result.MaxSpacing=5500;
                            result.Radius=0;
                            break;
                        case "4.9 x 4.9":
                            result.MaxArea=24010000.000000004;
                            result.MaxSpacing=4900;
                            result.Radius=0;
                            break;
                        case "4.3 x 4.3":
                            result.MaxArea=18490000;
                            result.MaxSpacing=4300;
                            result.Radius=0;
                            break;
                        case "3.6 x 3.6":
                            result.MaxArea=12960000;
                            result.MaxSpacing=3600;
                            result.Radius=0;
                            break;
                        case "20 x 20":
                            result.MaxArea=57600;
                            result.MaxSpacing=240;
                            result.Radius=0;
                            break;
                        case "18 x 18":
                            result.MaxArea=46656;
                            result.MaxSpacing=216;
                            result.Radius=0;
                            break;
                        case "16 x 16":
                            result.MaxArea=36864;
                            result.MaxSpacing=192;
                            result.Radius=0;
                            break;
                        case "14 x 14":
                            result.MaxArea= 28224;
                            result.MaxSpacing=168;
                            result.Radius=0;
                            break;
                        case "12 x 12":
                            result.MaxArea=20736;
                            result.MaxSpacing=144;
                            result.Radius=0;
                            break;
                        default: throw new Exception("Sprinkler data is incorrect");
                    }
                    break;
                // Only this branch reads sidewallSpacing, and it ignores pendentSpacing, just as
                // the pendent branch ignores sidewallSpacing.
                case SprinklerOrientation.k_Sidewall:
                    switch (sidewallSpacing)
                    {
                        // The first number in the key sets Width and the second sets MaxSpacing,
                        // and MaxArea is their product: "16 x 20" gives 192 × 240 = 46080.
                        case "16 x 20": result.MaxArea=46080; result.MaxSpacing=240; result.Radius=0;result.Width = 192; break;
                        case "16 x 18": result.MaxArea=41472; result.MaxSpacing=216; result.Radius=0;result.Width =192; break;
                        case "16 x 16": result.MaxArea=36864; result.MaxSpacing=192; result.Radius=0;result.Width =192; break;
                        case "16 x 22": result.MaxArea=50688; result.MaxSpacing=264; result.Radius=0;result.Width =192; break;
                        case "16 x 24": result.MaxArea=55296; result.MaxSpacing=288; result.Radius=0;result.Width =192; break;
                        // Metric rows follow the same rule, so "4.9 x 5.5" gives 4900 × 5500 =
                        // 26950000, with the stored values differing only by floating-point
                        // remainders.
                        case "4.9 x 4.9": result.MaxArea= 24010000.000000004; result.MaxSpacing=4900; result.Radius=0;result.Width =4900; break;
                        case "4.9 x 5.5": result.MaxArea=26950000.000000004; result.MaxSpacing=5500; result.Radius=0;result.Width =4900; break;
                        case "4.9 x 6.1": result.MaxArea=29890000.0; result.MaxSpacing=6100; result.Radius=0; result.Width= 4900; break;
                        case "4.9 x 6.7": result.MaxArea=32830000.000000007; result.MaxSpacing=6700; result.Radius=0; result.Width = 4900; break;
                        case "4.9 x 7.3": result.MaxArea=35770000.0; result.MaxSpacing=7300; result.Radius=0; result.Width =4900; break;
                        default: throw new Exception("Sprinkler data is incorrect");
                    }
                    break;
                // Any orientation value other than pendent or sidewall throws here.
                default:throw new Exception("Sprinkler data incorect");
            }
            return result;
        }
    }
}
