/*
 * Generates candidate rectangular sprinkler grids for a room from a Sprinkler's spacing, coverage,
 * type and unit. The constructor first derives a LayoutCriteria in drawing units (millimetres or
 * inches). It then concatenates three searches: one steps the sprinkler count along X and fits Y,
 * one steps the count along Y and fits X, and one lowers a spacing value in metre or foot steps
 * and rounds the other spacing. Each search keeps only grids whose spacing product stays within
 * the allowed coverage. The combined result is stored in the public LayoutOptions list in the
 * order the searches run.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using PelnoFen.Enums;
using Unit = PelnoFen.Enums.Unit;


namespace sprinklerArrange
{
    public class SprinklerLayoutOptions
    {
        /// <summary>
        /// Set by the constructor to the combined list of all three searches; callers read it after
        /// construction.
        /// </summary>
        public List<LayoutOptions> LayoutOptions = new List<LayoutOptions>();
        /// <summary>
        /// LayoutAreaPoints must hold at least two points. Their X and Y differences, rounded to
        /// whole drawing units and made positive, give the room's two side lengths, so the first
        /// two points act as opposite corners. The criteria are computed first because every search
        /// depends on them.
        /// </summary>
        public SprinklerLayoutOptions(Sprinkler sprinkler)
        {
            var layoutCriteria = FindSpacingAndCoverage(sprinkler);
            List<LayoutOptions> layoutOptions = new List<LayoutOptions>();
            double lenghtInXAxis = Math.Abs(Math.Round(sprinkler.LayoutAreaPoints[0].X - sprinkler.LayoutAreaPoints[1].X));
            double lenghtInYAxis = Math.Abs(Math.Round(sprinkler.LayoutAreaPoints[0].Y - sprinkler.LayoutAreaPoints[1].Y));
            // Call the function to add layout options in X-axis
            layoutOptions.AddRange(AddLayoutOptionsInX(lenghtInYAxis, lenghtInXAxis, layoutCriteria, sprinkler));
            // Call the function to add layout options in Y-axis
            layoutOptions.AddRange(AddLayoutOptionsInY(lenghtInYAxis, lenghtInXAxis, layoutCriteria, sprinkler));
            //Round off the Spacing and Coverage and then add the layout options.
            layoutOptions.AddRange(RoundedSAndLOptions(layoutCriteria, sprinkler, lenghtInXAxis, lenghtInYAxis));
            LayoutOptions = layoutOptions;
        }

        /// <summary>
        /// Unlike the other two searches, this one keeps spacing and area in the user's units
        /// (metres or feet) and multiplies by 1000 or 12 only to count sprinklers and measure wall
        /// distances. It starts X at the largest allowed spacing and lowers it by one step each
        /// pass, rounding Y to fit the allowed area.
        /// </summary>
        List<LayoutOptions> RoundedSAndLOptions(LayoutCriteria layoutCriteria, Sprinkler sprinkler, double lenghtInXAxis, double lenghtInYAxis)
        {
            int sprNum1, sprNum2;
            List<LayoutOptions> layoutOptions = new List<LayoutOptions>();
            double allowedSpacing = 0;
            double allowedCoverage = 0;
            double allowedArea = 0;
            // With no coverage string, Spacing must contain at least two numbers; for example "15
            // x 15" gives area 225 and spacing 15. Unlike FindSpacingAndCoverage, the values are
            // not converted here.
            if (sprinkler.Coverage == null)
            {
                List<double> spacingNumbers = DistinctNumber(sprinkler.Spacing);
                allowedArea = (spacingNumbers[0] * spacingNumbers[1]);
                allowedSpacing = spacingNumbers.Max();
            }
            else
            {
                // A string that fails to parse leaves the value at 0.
                double.TryParse(sprinkler.Spacing, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out allowedSpacing);
                double.TryParse(sprinkler.Coverage, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out allowedArea);
            }
            double distSpacingX = allowedSpacing;
            double distSpacingY = allowedSpacing;

            double unitPlus = 0;
            // unitPlus is the rounding step, 0.1 m or 0.5 ft. When the allowed spacing reaches the
            // room's X side, X spacing shrinks to that side and the area is recomputed. For
            // example, a 3000 by 8000 mm room with spacing 4.6 gives X 3.0 and area 3.0 × 4.6 =
            // 13.8.
            switch (sprinkler.Unit)
            {
                case Unit.m_mm:
                    unitPlus = 0.1;
                    if (allowedSpacing * 1000 >= lenghtInXAxis)
                    {
                        if (allowedSpacing * 1000 >= lenghtInYAxis)
                        {
                            distSpacingX = lenghtInXAxis / 1000;
                            distSpacingY = lenghtInYAxis / 1000;
                            allowedArea = distSpacingX * distSpacingY;
                        }
                        else
                        {
                            distSpacingX = lenghtInXAxis / 1000;
                            allowedArea = distSpacingX * allowedSpacing;
                        }
                    }
                    break;
                case Unit.ft_in:
                    if (allowedSpacing * 12 >= lenghtInXAxis)
                    {
                        if (allowedSpacing * 12 >= lenghtInYAxis)
                        {
                            distSpacingX = lenghtInXAxis / 12;
                            distSpacingY = lenghtInYAxis / 12;
                            allowedArea = distSpacingX * distSpacingY;
                        }
                        else
                        {
                            distSpacingX = lenghtInXAxis / 12;
                            allowedArea = distSpacingX * allowedSpacing;
                        }
                    }
                    unitPlus = 0.5;
                    break;
            }
            double xSpacing = distSpacingX;
            // Lengths and Coverage are both in drawing units here. For example, 10000 × 8000 mm
            // over 20,900,000 mm² is 3.83, so at least 4 sprinklers are needed.
            double NeededSprinkler = Math.Ceiling((lenghtInYAxis * lenghtInXAxis / layoutCriteria.Coverage));
            // allowedArea / allowedSpacing is the X spacing at which Y would reach allowedSpacing.
            // The search stops at or below it, or below MinSpacing (in drawing units), after at
            // least one pass.
            do
            {
                double ySpacing = allowedArea / xSpacing;
                //roundYSpacing
                if (Math.Ceiling(ySpacing) * xSpacing <= allowedArea)
                {
                    ySpacing = Math.Ceiling(ySpacing);
                }
                else
                {
                    ySpacing = Math.Floor(ySpacing) + unitPlus;
                }
                if (sprinkler.Unit == Unit.m_mm)
                {
                    // Counts are ceilings, so no interval along a side is longer than the spacing;
                    // for example, 10000 mm at 4600 gives 3 heads.
                    sprNum1 = (int)Math.Ceiling(Math.Abs(lenghtInXAxis / (xSpacing * 1000)));
                    sprNum2 = (int)Math.Ceiling(Math.Abs(lenghtInYAxis / (ySpacing * 1000)));
                    double xDistFromWall = 0;
                    double yDistFromWall = 0;

                    // The wall distance is half of what remains after sprNum − 1 full spacings:
                    // 10000 mm with 3 heads at 4600 gives (10000 − 9200) / 2 = 400. An exact fit
                    // gives half a spacing.
                    if (Math.Abs(lenghtInXAxis % (xSpacing * 1000)) == 0)
                    {
                        xDistFromWall = xSpacing * 1000 / 2;
                    }
                    else
                    {
                        xDistFromWall = (lenghtInXAxis - (sprNum1 - 1) * (xSpacing * 1000)) / 2;
                    }
                    if (Math.Abs(lenghtInYAxis % (ySpacing * 1000)) == 0)
                    {
                        yDistFromWall = ySpacing * 1000 / 2;
                    }
                    else
                    {
                        yDistFromWall = (lenghtInYAxis - (sprNum2 - 1) * (ySpacing * 1000)) / 2;
                    }
                    // A grid is kept only if it reaches the needed count, sits more than 100 mm
                    // from each wall, and its spacing product stays within the allowed area.
                    // Distances are stored in millimetres.
                    if (sprNum1 * sprNum2 >= NeededSprinkler && xDistFromWall > 100 && yDistFromWall > 100 && xSpacing * ySpacing <= allowedArea)
                    {
                        layoutOptions.Add(new LayoutOptions
                        {
                            sprNumInXAxis = sprNum1,
                            sprNumInYAxis = sprNum2,
                            sprDistInXAxis = xSpacing * 1000,
                            sprDistinYAxis = ySpacing * 1000,
                            DistFromWallInXdirection = xDistFromWall,
                            DistFromWallInYdirection = yDistFromWall,
                            TotalSprinklers = sprNum1 * sprNum2

                        });
                    }
                    //roundOff
                    xSpacing -= unitPlus;
                }
                else
                {
                    // These are the same steps as the metric branch, using 12 inches per foot; any
                    // wall distance under 4 in is raised to 4.
                    sprNum1 = (int)Math.Ceiling(Math.Abs(lenghtInXAxis / (xSpacing * 12)));
                    sprNum2 = (int)Math.Ceiling(Math.Abs(lenghtInYAxis / (ySpacing * 12)));

                    double xDistFromWall = 0;
                    double yDistFromWall = 0;

                    if (Math.Abs(lenghtInXAxis % (xSpacing * 12)) == 0)
                    {
                        xDistFromWall = xSpacing * 12 / 2;
                    }
                    else
                    {
                        xDistFromWall = (lenghtInXAxis - (sprNum1 - 1) * (xSpacing * 12)) / 2;
                    }
                    if (xDistFromWall < 4)
                    {
                        xDistFromWall = 4;
                    }

                    if (Math.Abs(lenghtInYAxis % (ySpacing * 12)) == 0)
                    {
                        yDistFromWall = ySpacing * 12 / 2;
                    }
                    else
                    {
                        yDistFromWall = (lenghtInYAxis - (sprNum2 - 1) * (ySpacing * 12)) / 2;
                    }
                    if (yDistFromWall < 4)
                    {
                        yDistFromWall = 4;
                    }

                    // A grid is kept only with at least NeededSprinkler heads, both wall distances
                    // above 4 in, and a spacing product within allowedArea.
                    if (sprNum1 * sprNum2 >= NeededSprinkler && xDistFromWall > 4 && yDistFromWall > 4 && xSpacing * ySpacing <= allowedArea)
                    {
                        layoutOptions.Add(new LayoutOptions
                        {

                            sprNumInXAxis = sprNum1,
                            sprNumInYAxis = sprNum2,
                            sprDistInXAxis = xSpacing * 12,
                            sprDistinYAxis = ySpacing * 12,
                            DistFromWallInXdirection = Math.Abs(xDistFromWall),
                            DistFromWallInYdirection = Math.Abs(yDistFromWall),
                            TotalSprinklers = sprNum1 * sprNum2
                        });
                    }
                    //roundOff
                    xSpacing -= unitPlus;

                }
            } while (xSpacing > allowedArea / allowedSpacing && xSpacing * (sprinkler.Unit == Unit.m_mm ? 1000 : 12) > layoutCriteria.MinSpacing);
            return layoutOptions;
        }
        /// <summary>
        /// Starts from the fewest X sprinklers that keep X spacing within MaxSpacing, then adds one
        /// per pass until X spacing drops below MinSpacing. Extended and Residential fix the Y
        /// count from MaxSpacing alone. Other types derive Y from Coverage divided by X spacing.
        /// Wall distances are always half the spacing.
        /// </summary>
        List<LayoutOptions> AddLayoutOptionsInX(double lenghtInYAxis, double lenghtInXAxis, LayoutCriteria layoutCriteria, Sprinkler sprinkler)
        {
            // Validate and return valid options
            List<LayoutOptions> layoutOptions = new List<LayoutOptions>();
            double ySpacing;
            // The ceiling of side over MaxSpacing is the smallest count whose even spacing does
            // not exceed MaxSpacing.
            int sprNumInForX = (int)Math.Ceiling(Math.Abs(lenghtInXAxis) / layoutCriteria.MaxSpacing);
            double xSpacing = Math.Abs(lenghtInXAxis / sprNumInForX);

            if (sprinkler.sprinklerType == SprinklerType.Extended || sprinkler.sprinklerType == SprinklerType.Residential)
            {
                do
                {
                    int sprNumInForY = (int)Math.Ceiling(Math.Abs(lenghtInYAxis / layoutCriteria.MaxSpacing));
                    ySpacing = Math.Abs(lenghtInYAxis / sprNumInForY);
                    if (ySpacing > layoutCriteria.MaxSpacing) { break; }
                    if (xSpacing * ySpacing <= layoutCriteria.Coverage)
                    {
                        layoutOptions.Add(new LayoutOptions
                        {
                            sprNumInXAxis = sprNumInForX,
                            sprNumInYAxis = sprNumInForY,
                            sprDistInXAxis = xSpacing,
                            sprDistinYAxis = ySpacing,
                            DistFromWallInXdirection = xSpacing / 2,
                            DistFromWallInYdirection = ySpacing / 2,
                            TotalSprinklers = sprNumInForX * sprNumInForY
                        });
                    }
                    sprNumInForX = sprNumInForX + 1;
                    xSpacing = Math.Abs(lenghtInXAxis / sprNumInForX);
                } while (xSpacing >= layoutCriteria.MinSpacing);

            }
            else
            {
                do
                {
                    // Uses the widest Y spacing the coverage allows, then rounds the count up so Y
                    // divides the side evenly. Because later passes only narrow X, Y widens, so
                    // exceeding MaxSpacing ends the search. For example, X 10000 and Y 8000 mm
                    // with Coverage 20,900,000 give 3 × 2 at 3333 by 4000. The next pass needs Y
                    // 8360, so it uses 1 head at 8000, which exceeds MaxSpacing 4600 and breaks.
                    ySpacing = layoutCriteria.Coverage / xSpacing;
                    int sprNumInForY = (int)Math.Ceiling(Math.Abs(lenghtInYAxis / ySpacing));
                    ySpacing = Math.Abs(lenghtInYAxis / sprNumInForY);
                    if (ySpacing > layoutCriteria.MaxSpacing) { break; }
                    if (xSpacing * ySpacing <= layoutCriteria.Coverage)
                    {
                        layoutOptions.Add(new LayoutOptions
                        {
                            sprNumInXAxis = sprNumInForX,
                            sprNumInYAxis = sprNumInForY,
                            sprDistInXAxis = xSpacing,
                            sprDistinYAxis = ySpacing,
                            DistFromWallInXdirection = xSpacing / 2,
                            DistFromWallInYdirection = ySpacing / 2,
                            TotalSprinklers = sprNumInForX * sprNumInForY
                        });
                    }
                    sprNumInForX = sprNumInForX + 1;
                    xSpacing = Math.Abs(lenghtInXAxis / sprNumInForX);
                } while (xSpacing >= layoutCriteria.MinSpacing);
            }

            return layoutOptions;
        }

        /// <summary>
        /// Mirrors AddLayoutOptionsInX with the axes swapped: the Y count grows each pass until Y
        /// spacing falls below MinSpacing. In the Extended and Residential branch the X count comes
        /// from MaxSpacing alone and no MaxSpacing check breaks the loop, so passes run down to
        /// MinSpacing, keeping those whose product fits Coverage.
        /// </summary>
        List<LayoutOptions> AddLayoutOptionsInY(double lenghtInYAxis, double lenghtInXAxis, LayoutCriteria layoutCriteria, Sprinkler sprinkler)
        {
            // Validate and return valid options
            List<LayoutOptions> layoutOptions = new List<LayoutOptions>();
            double xSpacing;
            int sprNumInForY = (int)Math.Ceiling(Math.Abs(lenghtInYAxis) / layoutCriteria.MaxSpacing);
            double ySpacing = Math.Abs(lenghtInYAxis / sprNumInForY);

            if (sprinkler.sprinklerType == SprinklerType.Extended || sprinkler.sprinklerType == SprinklerType.Residential)
            {
                do
                {
                    int sprNumInForX = (int)Math.Ceiling(Math.Abs(lenghtInXAxis / layoutCriteria.MaxSpacing));
                    xSpacing = Math.Abs(lenghtInXAxis / sprNumInForX);

                    if (xSpacing * ySpacing <= layoutCriteria.Coverage)
                    {
                        layoutOptions.Add(new LayoutOptions
                        {
                            sprNumInXAxis = sprNumInForX,
                            sprNumInYAxis = sprNumInForY,
                            sprDistInXAxis = xSpacing,
                            sprDistinYAxis = ySpacing,
                            DistFromWallInXdirection = xSpacing / 2,
                            DistFromWallInYdirection = ySpacing / 2,
                            TotalSprinklers = sprNumInForX * sprNumInForY
                        });
                    }
                    sprNumInForY = sprNumInForY + 1;
                    ySpacing = Math.Abs(lenghtInYAxis / sprNumInForY);
                } while (ySpacing >= layoutCriteria.MinSpacing);
            }
            else
            {
                do
                {
                    // Takes the widest X the coverage allows for this Y, then re-spreads it evenly
                    // over the side; rounding the count up can only shrink X.
                    xSpacing = layoutCriteria.Coverage / ySpacing;
                    int sprNumInForX = (int)Math.Ceiling(Math.Abs(lenghtInXAxis / xSpacing));
                    xSpacing = Math.Abs(lenghtInXAxis / sprNumInForX);
                    if (xSpacing > layoutCriteria.MaxSpacing) { break; }
                    if (xSpacing * ySpacing <= layoutCriteria.Coverage)
                    {
                        layoutOptions.Add(new LayoutOptions
                        {
                            sprNumInXAxis = sprNumInForX,
                            sprNumInYAxis = sprNumInForY,
                            sprDistInXAxis = xSpacing,
                            sprDistinYAxis = ySpacing,
                            DistFromWallInXdirection = xSpacing / 2,
                            DistFromWallInYdirection = ySpacing / 2,
                            TotalSprinklers = sprNumInForX * sprNumInForY
                        });
                    }
                    sprNumInForY = sprNumInForY + 1;
                    ySpacing = Math.Abs(lenghtInYAxis / sprNumInForY);
                } while (ySpacing >= layoutCriteria.MinSpacing);
            }

            return layoutOptions;
        }

        /// <summary>
        /// Builds the criteria in drawing units used by AddLayoutOptionsInX, AddLayoutOptionsInY
        /// and the needed-count in RoundedSAndLOptions. Minimum spacing is set per type in feet: 6
        /// for Standard, 8 for the others.
        /// </summary>
        LayoutCriteria FindSpacingAndCoverage(Sprinkler sprinkler)
        {
            // Populate a LayoutCriteria object with the values
            double maxSpacing = 0;
            double minSpacing = 0;
            double coverage = 0;

            // This is the same parsing as in RoundedSAndLOptions, so both start from identical
            // allowed values.
            if (sprinkler.Coverage == null)
            {
                List<double> spacingNumbers = DistinctNumber(sprinkler.Spacing);
                coverage = (spacingNumbers[0] * spacingNumbers[1]);
                maxSpacing = spacingNumbers.Max();
            }
            else
            {
                double.TryParse(sprinkler.Spacing, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out maxSpacing);
                double.TryParse(sprinkler.Coverage, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out coverage);

            }

            switch (sprinkler.sprinklerType)
            {
                case SprinklerType.Standard:
                    minSpacing = 6;
                    break;
                case SprinklerType.Extended:
                    minSpacing = 8;
                    break;
                case SprinklerType.Residential:
                    minSpacing = 8;
                    break;
                case SprinklerType.CMSA:
                    minSpacing = 8;
                    break;
                case SprinklerType.ESFR:
                    minSpacing = 8;
                    break;
            }

            // Converts to drawing units: m² to mm² by 1,000,000 and m to mm by 1000, with the
            // foot-based minimum scaled by 304.8 mm per foot; ft² to in² by 144 and ft to in by
            // 12. For example, 20.9 m² becomes 20,900,000 mm².
            switch (sprinkler.Unit)
            {
                case Unit.m_mm:
                    coverage = coverage * 1000000;
                    maxSpacing = maxSpacing * 1000;
                    minSpacing = minSpacing * 304.8;
                    break;
                case Unit.ft_in:
                    coverage = coverage * 144;
                    maxSpacing = maxSpacing * 12;
                    minSpacing = minSpacing * 12;
                    break;

            }

            // Return the LayoutCriteria object
            return new LayoutCriteria
            {
                Coverage = coverage,
                MaxSpacing = maxSpacing,
                MinSpacing = minSpacing,
            };
        }

        /// <summary>
        /// Returns every signed decimal number in the string in order of appearance, duplicates
        /// included; "4.6x4.6" gives [4.6, 4.6], and an empty match list is returned when no digits
        /// appear.
        /// </summary>
        List<double> DistinctNumber(String spacing)
        {  // It is a regular expression to find out the number
            var regex = new Regex(@"[-+]?[0-9]*\.?[0-9]+");
            var match = regex.Matches(spacing);
            List<double> spacingNumbers = new List<double>();
            foreach (var item in match)
            {
                double a = System.Double.Parse(item.ToString(), CultureInfo.InvariantCulture);
                spacingNumbers.Add(a);
            }
            return spacingNumbers;
        }
    }
}
