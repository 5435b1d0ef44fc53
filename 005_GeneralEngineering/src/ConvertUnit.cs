/*
 * Converts a number typed as text between length units (m, mm, ft, in and a feet-and-inches form)
 * and between area units (m², mm², ft², in²), returning strings for display. A single static
 * method parses the input and picks a branch from the two unit names and a direction flag. It then
 * multiplies by a fixed factor, and most results are rounded to two decimals. The first string
 * returned holds the converted value, or the whole feet for a feet-and-inches result, and only the
 * ft-in branches fill the second string with the leftover inches.
 */
using System;

namespace GeneralEngineering
{

    // Helper class; its methods are static so it does not need to be instantiated

    // This file supports translation from any unit to any unit, but for our non computing engineers
    // it only converts from metirc to imperial, and back again.
    // If someone changes the unit of the text box the conversion will not match
    internal class convertUnit
    {

        /// <summary>
        /// Returns calcTwo as the converted value and calcFour as the leftover inches of a
        /// feet-and-inches result. The flag i picks which unit name drives the outer switch, and
        /// any value other than 1 or 2 returns two empty strings. Unknown unit names and unlisted
        /// pairings, such as a length to an area, also leave both strings empty.
        /// </summary>
        public static (string calcTwo, string calcFour) Convert(string input, string originUnit,string originUnit2, string targetUnit, int i)
        {
            // TryParse leaves reSize at 0 when the text is empty or not a number, so such input
            // converts to "0" (or "0" and "0" for ft-in) instead of failing; parsing here and
            // ToString below both follow the current culture's number format.
            double.TryParse(input, out double reSize);
            // These stay empty unless a branch assigns them, which is how an unsupported
            // combination reaches the caller.
            string result = "";
            string result1 = "";

            // We want to carry over old to old unit, same again for feet
            // for everything else, we are converting to metric
            // Just remember that we are aligning in metric first for input purposes.

            if (originUnit != "" && targetUnit != "")
            {
                // With i == 1 the outer switch reads originUnit and the inner one targetUnit, so
                // the input is taken to be in originUnit and is converted into targetUnit; for
                // example, 2 with m to mm gives 2 * 1000 = "2000".
                if (i == 1)
                {   // Switch statement to convert into different units
                    switch (originUnit)
                    {
                        case "m":           //CASE 1
                            switch (targetUnit)
                            {
                                case "mm":
                                    result = Math.Round(reSize * 1000, 2).ToString();
                                    break;
                                case "m":
                                    result = reSize.ToString();
                                    break;

                                case "ft":
                                    // 3.28084 ft per metre, so 2 m gives 6.56168, shown as "6.56".
                                    result = Math.Round(reSize * 3.28084, 2).ToString();
                                    break;
                                case "ft-in":
                                    // Metres are turned into inches and rounded to 2 decimals, and
                                    // the cast to int happens before the division by 12, so the
                                    // division is an integer one that yields whole feet. For 2 m:
                                    // 2 * 39.37 = 78.74 in, (int)78.74 = 78, 78 / 12 = 6 ft, and
                                    // 78.74 - 72 = 6.74 in are left over.
                                    double totalIn = Math.Round(reSize * 39.37, 2);
                                    int totalFt = (int)totalIn / 12;
                                    double totalFti = totalIn - (totalFt * 12);

                                    result = totalFt.ToString();
                                    // The leftover inches are rounded to a whole number with
                                    // midpoints going away from zero, so 6.74 becomes "7" and 2.5
                                    // would become "3". The two-decimal results elsewhere use
                                    // Math.Round's default, which sends a midpoint to the even
                                    // neighbour.
                                    result1 = Math.Round(totalFti, MidpointRounding.AwayFromZero).ToString();
                                    break;
                                case "in":
                                    result = Math.Round(reSize * 39.37, 2).ToString();
                                    break;

                            }      // CASE 2
                            break;
                        case "mm":
                            switch (targetUnit)
                            {
                                case "m":
                                    result = Math.Round(reSize / 1000, 2).ToString();
                                    break;
                                case "mm":
                                    result = reSize.ToString();
                                    break;

                                case "ft":
                                    result = Math.Round(reSize * 0.00328, 2).ToString();
                                    break;
                                case "ft-in":
                                    // Same steps as for metres with a per-millimetre factor: 1000
                                    // mm gives 39.37 in, (int)39.37 / 12 = 3 ft, and the 3.37 left
                                    // over rounds to "3".
                                    double totalIn = Math.Round(reSize * 0.03937, 2);
                                    int totalFt = (int)totalIn / 12;
                                    double totalFti = totalIn - (totalFt * 12);

                                    result = totalFt.ToString();
                                    result1 = Math.Round(totalFti, MidpointRounding.AwayFromZero).ToString();
                                    break;
                                case "in":
                                    result = Math.Round(reSize * 0.03937, 2).ToString();
                                    break;

                            }
                            break;
                        case "ft":
                            switch (targetUnit)
                            {
                                case "m":
                                    result = Math.Round(reSize * 0.3048, 2).ToString();
                                    break;
                                case "mm":
                                    result = Math.Round(reSize * 304.8, 2).ToString();
                                    break;
                                case "ft":
                                    result = reSize.ToString();
                                    break;
                                case "ft-in":
                                    // Here the input is already in feet: the integer part gives
                                    // the whole feet and the fraction times 12 gives the inches.
                                    // So 5.5 ft gives totalAtFt 5 and 5.5 * 12 - 5 * 12 = 6 in,
                                    // returned as "5" and "6".
                                    double totalAtIn = Math.Round(reSize, 2);
                                    int totalAtFt = (int)totalAtIn;
                                    double totalAtIntIn = totalAtIn * 12 - totalAtFt * 12;

                                    result = totalAtFt.ToString();
                                    result1 = Math.Round(totalAtIntIn, MidpointRounding.AwayFromZero).ToString();
                                    break;
                                case "in":
                                    result = Math.Round(reSize * 12, 2).ToString();
                                    break;
                            }
                            break;
                        // The C# or-pattern sends both names into one branch, so a ft-in origin is
                        // read as a plain count of inches; 30 with ft-in to mm gives 30 * 25.4 =
                        // "762".
                        case "in" or "ft-in":       // It doesnt matter because the same thing happens
                            switch(targetUnit)
                            {
                                case "m":
                                    result = Math.Round(reSize * 0.0254, 2).ToString();
                                    break;
                                case "mm":
                                    result = Math.Round(reSize * 25.4, 2).ToString();
                                    break;
                                case "ft":
                                    result = Math.Round(reSize / 12, 2).ToString();
                                    break;
                                case "ft-in":
                                    // The input is rounded to 2 decimals and cast to int before
                                    // the integer division by 12, while the remainder uses the
                                    // unrounded input. So 40.5 in gives 40 / 12 = 3 ft and 40.5 -
                                    // 36 = 4.5 in, which rounds away from zero to "3" and "5".
                                    int totalFt = (int)Math.Round(reSize, 2) / 12;
                                    double totalFti = reSize - (totalFt * 12);

                                    result = totalFt.ToString();
                                    result1 = Math.Round(totalFti, MidpointRounding.AwayFromZero).ToString();
                                    break;
                                case "in":
                                    result = Math.Round(reSize, 2).ToString();
                                    break;
                            }
                            break;

                        // Area factors are the squares of the length factors, so 1 m² = 1000 *
                        // 1000 mm² and 2 m² to mm² gives "2000000".
                        case "m²":
                            switch (targetUnit)
                            {
                                case "mm²":
                                    result = Math.Round(reSize * 1000 * 1000, 2).ToString();
                                    break;
                                case "m²":
                                    result = reSize.ToString();
                                    break;

                                case "ft²":
                                    // 10.7639104 ft² per m², so 3 m² gives 32.29.
                                    result = Math.Round(reSize * 10.7639104, 2).ToString();
                                    break;
                                case "in²":
                                    result = Math.Round(reSize * 1550.0031, 2).ToString();
                                    break;
                            }
                            break;
                        case "mm²":
                            switch (targetUnit) 
                            {
                                case "mm²":
                                    result = Math.Round(reSize, 2).ToString();
                                    break;
                                case "m²":
                                    // This branch and the ft² and in² branches that target m² skip
                                    // Math.Round, so small results keep all their digits; 500 mm²
                                    // gives "0.0005" rather than "0".
                                    result = (reSize / 1000000).ToString();
                                    break;

                                case "ft²":
                                    // 1.076391 * 10^-5 ft² per mm², rounded to 2 decimals, so
                                    // inputs below about 464.5 mm² come out as "0" and 465 mm²
                                    // gives "0.01".
                                    result = Math.Round(reSize * 1.076391 * Math.Pow(10, -5), 2).ToString();
                                    break;
                                case "in²":
                                    result = Math.Round(reSize * 0.00155000031, 2).ToString();
                                    break;
                            }
                            break;
                        case "ft²":
                            switch (targetUnit)
                            {
                                case "mm²":
                                    result = Math.Round(reSize * 92903.04, 2).ToString();
                                    break;
                                case "m²":
                                    // 0.09290304 is 0.3048 squared; without rounding, 1 ft² gives
                                    // "0.09290304".
                                    result = (reSize * 0.09290304).ToString();
                                    break;
                                case "ft²":
                                    result = Math.Round(reSize, 2).ToString();
                                    break;
                                case "in²":
                                    result = Math.Round(reSize * 144, 2).ToString();
                                    break;
                            }
                            break;
                        case "in²":
                            switch (targetUnit)
                            {
                                case "mm²":
                                    result = Math.Round(reSize * 645.16, 2).ToString();
                                    break;
                                case "m²":
                                    result = (reSize * 0.00064516).ToString();
                                    break;

                                case "ft²":
                                    // 0.00694444 is close to 1/144, so 144 in² gives 0.99999936,
                                    // shown as "1" after rounding.
                                    result = Math.Round(reSize * 0.00694444, 2).ToString();
                                    break;
                                case "in²":
                                    result = Math.Round(reSize, 2).ToString();
                                    break;
                            }
                            break;
                    }
                }
                // With i == 2 the outer switch reads targetUnit and the inner one originUnit, and
                // each branch uses the factor that the i == 1 path uses for the same pair in the
                // other order. The value is therefore converted from targetUnit into originUnit;
                // for example, targetUnit m with originUnit mm multiplies by 1000.
                if (i == 2)
                {
                    switch (targetUnit)
                    {
                        case "m":           //CASE 1
                            switch (originUnit)
                            {
                                case "mm":
                                    result = Math.Round(reSize * 1000, 2).ToString();
                                    break;
                                case "m":
                                    result = reSize.ToString();
                                    break;
                                case "ft":
                                    result = Math.Round(reSize * 3.28084, 2).ToString();
                                    break;
                                case "ft-in":
                                    // As on the i == 1 path, the feet and the inches left over.
                                    double totalIn = Math.Round(reSize * 39.37, 2);
                                    int totalFt = (int)totalIn / 12;

                                    result = totalFt.ToString();
                                    result1 = Math.Round(totalIn - (totalFt * 12), MidpointRounding.AwayFromZero).ToString();
                                    break;
                                case "in":
                                    result = Math.Round(reSize * 39.37, 2).ToString();
                                    break;
                            }      // CASE 2
                            break;
                        case "mm":
                            switch (originUnit)
                            {
                                case "m":
                                    result = Math.Round(reSize / 1000, 2).ToString();
                                    break;
                                case "mm":
                                    result = reSize.ToString();
                                    break;
                                case "ft":
                                    result = Math.Round(reSize * 0.00328, 2).ToString();
                                    break;
                                case "ft-in":
                                    double totalIn = Math.Round(reSize * 0.03937, 2);
                                    int totalFt = (int)totalIn / 12;

                                    result = totalFt.ToString();
                                    result1 = Math.Round(totalIn - (totalFt * 12), MidpointRounding.AwayFromZero).ToString();
                                    break;
                                case "in":
                                    result = Math.Round(reSize * 0.03937, 2).ToString();
                                    break;

                            }
                            break;
                        case "ft":
                            switch (originUnit)
                            {
                                case "m":
                                    result = Math.Round(reSize * 0.3048, 2).ToString();
                                    break;
                                case "mm":
                                    result = Math.Round(reSize * 304.8, 2).ToString();
                                    break;
                                case "ft":
                                    result = reSize.ToString();
                                    break;
                                case "ft-in":
                                    // Unlike the feet branch of the i == 1 path, the feet are
                                    // turned into inches first: 5.5 gives 66 in, (int)66 / 12 = 5
                                    // ft and 66 - 60 = 6 in. The result is the same "5" and "6".
                                    double totalIn = Math.Round(reSize * 12, 2);
                                    int totalFt = (int)totalIn / 12;

                                    result = totalFt.ToString();
                                    result1 = Math.Round(totalIn - (totalFt * 12), MidpointRounding.AwayFromZero).ToString();
                                    break;
                                case "in":
                                    result = Math.Round(reSize * 12, 2).ToString();
                                    break;
                            }
                            break;
                        case "in" or "ft-in":
                            switch (originUnit)
                            {
                                case "m":
                                    result = Math.Round(reSize * 0.0254, 2).ToString();
                                    break;
                                case "mm":
                                    result = Math.Round(reSize * 25.4, 2).ToString();
                                    break;
                                case "ft":
                                    result = Math.Round(reSize / 12, 2).ToString();
                                    break;
                                case "ft-in":
                                    // The input is rounded to 2 decimals and cast to int, then
                                    // divided by 12 with integer division, so 30 gives 2 ft and
                                    // 6 in.
                                    int totalFt = (int)Math.Round(reSize, 2) / 12;
                                    result = totalFt.ToString();
                                    result1 = Math.Round(reSize - (totalFt * 12), MidpointRounding.AwayFromZero).ToString();
                                    break;
                                case "in":
                                    result = Math.Round(reSize, 2).ToString();
                                    break;
                            }
                            break;
                        case "m²":
                            switch (originUnit)
                            {
                                case "mm²":
                                    result = Math.Round(reSize * 1000 * 1000, 2).ToString();
                                    break;
                                case "m²":
                                    result = reSize.ToString();
                                    break;
                                case "ft²":
                                    result = Math.Round(reSize * 10.7639104, 2).ToString();
                                    break;
                                case "in²":
                                    result = Math.Round(reSize * 1550.0031, 2).ToString();
                                    break;
                            }
                            break;
                        case "mm²":
                            switch (originUnit)
                            {
                                case "mm²":
                                    result = Math.Round(reSize, 2).ToString();
                                    break;
                                case "m²":
                                    // As on the i == 1 path, the m² results are not rounded, so
                                    // 250000 gives "0.25".
                                    result = (reSize / 1000000).ToString();
                                    break;

                                case "ft²":
                                    result = Math.Round(reSize * 1.076391 * Math.Pow(10, -5), 2).ToString();
                                    break;
                                case "in²":
                                    result = Math.Round(reSize * 0.00155000031, 2).ToString();
                                    break;
                            }
                            break;
                        case "ft²":
                            switch (originUnit)
                            {
                                case "mm²":
                                    result = Math.Round(reSize * 92903.04, 2).ToString();
                                    break;
                                case "m²":
                                    result = (reSize * 0.09290304).ToString();
                                    break;
                                case "ft²":
                                    result = Math.Round(reSize, 2).ToString();
                                    break;
                                case "in²":
                                    result = Math.Round(reSize * 144, 2).ToString();
                                    break;
                            }
                            break;
                        case "in²":
                            switch (originUnit)
                            {
                                case "mm²":
                                    result = Math.Round(reSize * 645.16, 2).ToString();
                                    break;
                                case "m²":
                                    result = (reSize * 0.00064516).ToString();
                                    break;
                                case "ft²":
                                    result = Math.Round(reSize * 0.00694444, 2).ToString();
                                    break;
                                case "in²":
                                    result = Math.Round(reSize, 2).ToString();
                                    break;
                            }
                            break;
                    }
                }
            }
            // Both strings are always returned, and outside the ft-in branches the second one is
            // still "".
            return(result, result1);
        }
    }
}
