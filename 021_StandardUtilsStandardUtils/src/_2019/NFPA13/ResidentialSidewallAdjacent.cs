/*
 * Works out a distance A between a residential sidewall sprinkler and an adjacent obstruction,
 * using three rules in a fixed order. NFPARule first tries CanIgnore, which gives A = 0 for a
 * Width up to 24 in or 600 mm. It then tries the width formula A = (D − 8) + B, or (D − 200) + B
 * in metric, for widths up to 30 in or 750 mm. Only when neither applies does it look B up in a
 * banded table. Every step reads the global StandardData.Unit, and each helper reports through an
 * NFPAResult that the caller returns unchanged.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13
{
    internal class ResidentialSidewallAdjacent
    {
        #region Calculate Max Spacing
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // The ignore test must run first because the formula band begins where the ignore
            // limit ends; swapping them would change no result only because the width ranges do
            // not overlap.
            if(CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }
            if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
            {
                return result;
            }
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }
        #endregion

        #region Mitigate Based On Formula
        /// <summary>
        /// Fig 12.1.11.1.4(b)
        /// </summary>
        /// <param name="obstruction"></param>
        /// <param name="bValue"></param>
        /// <returns></returns>
        static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            // The result is created empty so that the out value exists when no width band matches;
            // A and NFPA_Section are filled only on a match.
            result = new NFPAResult();
            if (StandardData.Unit == Unit.Imperial)
            {
                // Widths up to 24 in were already handled by CanIgnore, so this band covers only
                // (24, 30] in; wider obstructions go to the table.
                if (obstruction.Width > 24 && obstruction.Width <= 30)
                {
                    // e.g. D = 30 in and B = 1 in gives A = 23 in, rounded to two decimals, while
                    // the text lines show the unrounded sum.
                    result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                    result.NFPA_Section = $"Fig 12.1.11.1.4(b) and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {bValue} in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";
                    return true;
                }
            }
            else
            {
                if (obstruction.Width > 600 && obstruction.Width <= 750)
                {
                    // e.g. D = 650 mm and B = 25 mm gives A = 475 mm.
                    result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                    result.NFPA_Section = $"Fig 12.1.11.1.4(b) and A≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm\n" +
                        $"B = {bValue} mm\n" +
                        $"A ≥ ({obstruction.Width}- 200) + {bValue} mm\n" +
                        $"A ≥ {obstruction.Width - 200 + bValue} mm";
                    return true;
                }
            }
            return false;
        }
        #endregion

        #region Can Ignore
        /// <summary>
        /// Fig 12.1.11.1.4(c)
        /// </summary>
        /// <param name="obstruction"></param>
        /// <param name="bValue"></param>
        /// <returns></returns>
        static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult output)
        {
            // bValue is not read; the decision rests on Width alone, unlike the front-facing
            // variants, which also test Depth.
            output = new NFPAResult()
            {
                A = 0,
                RuleType = RuleType.CanIgnore,
                NFPA_Section = "Fig 12.1.11.1.4(c)"
            };
            if (StandardData.Unit == Unit.Imperial)
            {
                output.NFPA_Section += "\nD ≤ 24 in";
                return (obstruction.Width <= 24);
            }
            output.NFPA_Section += "\nD ≤ 600 mm";
            return (obstruction.Width <= 600);
        }
        #endregion

        #region Grab Beam Rule Result
        static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
            };
            // Only the Metric and Imperial cases set A; for any other unit value A keeps its
            // default and RuleType stays BeamRuleTable.
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // A negative B is outside every band and yields PendentRequired.
                    if (bValue >= 0 && bValue <= (25))
                    {
                        // Metric results are millimetres, unscaled; e.g. bValue = 150 mm falls in
                        // (125, 175] and gives 1400.
                        result.A = 450;
                    }
                    else if (bValue > 25 && bValue <= (75))
                    {
                        result.A = 900;
                    }
                    else if (bValue > 75 && bValue <= (125))
                    {
                        result.A = 1200;
                    }
                    else if (bValue > 125 && bValue <= (175))
                    {
                        result.A = 1400;
                    }
                    else if (bValue > 175 && bValue <= (225))
                    {
                        result.A = 1800;
                    }
                    else if (bValue > 225 && bValue <= (275))
                    {
                        result.A = 2000;
                    }
                    else if (bValue > 275 && bValue <= (350))
                    {
                        result.A = 2100;
                    }
                    else
                    {
                        // A bValue above 350 mm, or below 0, gets RuleType PendentRequired
                        // together with this fixed large A.
                        result.RuleType = RuleType.PendentRequired;
                        result.A = 1.382840872971012e+307;
                    }
                    break;
                case Unit.Imperial:
                    // Imperial values are feet, with bands open on the left and closed on the
                    // right, so bValue = 3 gives 3 ft, not 4.
                    if (bValue >= 0 && bValue <= (1))
                    {
                        result.A = 1.5;
                    }
                    else if (bValue > 1 && bValue <= (3))
                    {
                        result.A = 3;
                    }
                    else if (bValue > 3 && bValue <= (5))
                    {
                        result.A = 4;
                    }
                    else if (bValue > 5 && bValue <= (7))
                    {
                        result.A = 4.5;
                    }
                    else if (bValue > 7 && bValue <= (9))
                    {
                        result.A = 6;
                    }
                    else if (bValue > 9 && bValue <= (11))
                    {
                        result.A = 6.5;
                    }
                    else if (bValue > 11 && bValue <= (14))
                    {
                        result.A = 7;
                    }
                    else
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    // Converts feet to inches for every imperial outcome; e.g. bValue = 8 in gives
                    // 6 ft, so A = 72.
                    result.A *= 12;
                    break;
            }
            return result;
        }
        #endregion
    }
}
