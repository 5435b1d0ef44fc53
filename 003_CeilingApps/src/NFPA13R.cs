/*
 * Runs the same soffit-distance check as NFPA13D under a second rule set, with the same flow. Init
 * converts the Imperial depth to inches, computes B and routes residential sprinklers by
 * orientation and unit to one of four methods. Each method combines the GetObstructionRule table
 * entry with B, the soffit width and the soffit type. The rule sets differ in thresholds: metric
 * pendent keeps the width formula up to 800 mm rather than 760 mm. Both sidewall methods also add
 * an adjacent-soffit case where a small width and depth need no protection and A becomes 0.
 */
using System;

namespace CeilingApps
{
    public class NFPA13R
    {
        /// <summary>
        /// Assigned only in Init. ORC and ECSR sprinklers leave A at 0 with empty texts.
        /// </summary>
        public Result Result { get; private set; }


        /// <summary>
        /// The calculation runs eagerly, and the given Soffit's Depth may be rescaled as part of
        /// it.
        /// </summary>
        public NFPA13R(Soffit soffit)
        {
            Init(soffit);

        }

        /// <summary>
        /// Same order as NFPA13D: derive B from StandardData, dispatch on sprinkler type, then
        /// build Result from the returned tuple.
        /// </summary>
        private void Init(Soffit soffit)
        {
            double distanceBetweenDistanceToObstructionAndSprinkler = 0;
            //convert foot to inch if necessary
            if (StandardUtils.StandardData.Unit == PelnoFen.Enums.Unit.Imperial)
            {
                // In-place conversion of the shared Soffit. A later reader of soffit.Depth,
                // including the sidewall methods below, sees inches, not feet.
                soffit.Depth *= 12;
                // For example, depth 1.5 ft becomes 18 in; minus a 6 in deflector distance gives B
                // = 12 in, under the 14 in limit used below.
                distanceBetweenDistanceToObstructionAndSprinkler = Math.Round(soffit.Depth - StandardUtils.StandardData.DeflectorToCeiling, 2);
            }
            else
            {
                // Metric depth and deflector distance are subtracted directly. For example, 400 −
                // 100 gives B = 300 mm.
                distanceBetweenDistanceToObstructionAndSprinkler = Math.Round(soffit.Depth - StandardUtils.StandardData.DeflectorToCeiling, 2);
            }

            double allowedOtherMinimumDistance = 0;
            string shortMessage = string.Empty;
            string completeMessage = string.Empty;
            switch (StandardUtils.StandardData.SprinklerType)
            {
                case PelnoFen.Enums.SprinklerType.Residential:
                    (allowedOtherMinimumDistance, shortMessage, completeMessage) = GetDataForResidentialSprinkler(distanceBetweenDistanceToObstructionAndSprinkler, soffit);
                    break;
                // ORC and ECSR fall through with no calculation, so Result carries zero and empty
                // strings.
                case PelnoFen.Enums.SprinklerType.ORC:
                case PelnoFen.Enums.SprinklerType.ECSR:
                    break;
                default:
                    // Unsupported sprinkler types throw before Result is set.
                    throw new NotImplementedException("sprinkler type not supported yet");
            }

            // Fills three of Result's properties; the others stay at their defaults.
            Result = new Result()
            {
                AValue = allowedOtherMinimumDistance,
                Message = shortMessage,
                LongMessage = completeMessage,
            };
        }

        /// <summary>
        /// calculate data for residential sprinkler
        /// </summary>
        private (double, string, string) GetDataForResidentialSprinkler(double distanceBetweenDistanceToObstructionAndSprinkler, Soffit soffit)
        {
            (double, string, string) res = (0, string.Empty, string.Empty);

            // Dispatch by orientation and unit. Combinations not listed return (0, empty, empty).
            switch (StandardUtils.StandardData.SprinklerOrientation)
            {
                case PelnoFen.Enums.SprinklerOrientation.Pendent:
                    switch (StandardUtils.StandardData.Unit)
                    {
                        case PelnoFen.Enums.Unit.Metric:
                            res = ResidentialMetricPendent(soffit, distanceBetweenDistanceToObstructionAndSprinkler);
                            break;
                        case PelnoFen.Enums.Unit.Imperial:
                            res = ResidentialImperialPendent(soffit, distanceBetweenDistanceToObstructionAndSprinkler);
                            break;
                    }
                    break;
                case PelnoFen.Enums.SprinklerOrientation.Sidewall:
                    switch (StandardUtils.StandardData.Unit)
                    {
                        case PelnoFen.Enums.Unit.Metric:
                            res = ResidentialMetricSidewall(soffit, distanceBetweenDistanceToObstructionAndSprinkler);
                            break;
                        case PelnoFen.Enums.Unit.Imperial:
                            res = ResidentialImperialSidewall(soffit, distanceBetweenDistanceToObstructionAndSprinkler);
                            break;
                    }
                    break;
            }
            return res;

        }

       



        /// <summary>
        /// Imperial pendent. It matches its NFPA13D counterpart except that shortMessage for wide
        /// soffits is assigned after the B test; the outcome is the same.
        /// </summary>
        private (double, string, string) ResidentialImperialPendent(Soffit soffit, double distanceBetweenDistanceToObstructionAndSprinkler)
        {
            // Supplies the section text and the tabulated A in inches for this soffit. Called with
            // limitToObstructionProtection set, like every method here.
            var res1 = StandardUtils.Standard.GetObstructionRule(soffit, limitToObstructionProtection: true);
            var rule = res1.NFPA_Section.Replace("\n", ", ");
            // Inches to feet. For example, a tabulated 24 becomes 2 ft.
            var allowedOtherMinimumDistance = res1.A / 12d;//feet

            string shortMessage = string.Empty;
            string completeMessage = string.Empty;


            // No protection needed when B is not positive. The short message stays empty, and A
            // stays the converted table value.
            if (distanceBetweenDistanceToObstructionAndSprinkler <= 0)
            {
                completeMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit. Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
            }
            else if (soffit.Width <= 30)
            {
                // For example, width 30 and B 10 give (30 − 8 + 10) / 12 = 2.67 ft; the text then
                // shows 32.04 in, derived from the rounded 2.67.
                allowedOtherMinimumDistance = Math.Round((soffit.Width - 8 + distanceBetweenDistanceToObstructionAndSprinkler) / 12, 2);
                shortMessage = rule ?? "";
                completeMessage = $"In accordance with {rule}, if the sprinkler is installed minimum {Math.Round(allowedOtherMinimumDistance * 12, 3)} in ({Math.Round(allowedOtherMinimumDistance, 3)} ft) " +
                    $"away from the face of the soffit, no additional protection is required for the area under the soffit. " +
                    $"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
            }
            else if (soffit.Width > 30)
            {
                // A wide soffit with more than 14 in of B has no table A, so only the protection
                // advice is given.
                if (distanceBetweenDistanceToObstructionAndSprinkler > 14)
                {
                    completeMessage = "According to " + rule + ", there is no value for A” when “B” exceeds 14 in., so the area under the soffit must be protected. " +
                    "(E.g., by installing a pendent sprinkler under the soffit.) ";
                }
                else
                {
                    completeMessage = $"In accordance with {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} ft or more , otherwise the area under the soffit shall be protected" +
                      $" (E.g., by installing a pendent sprinkler under the soffit)." +
                      $" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                }
                // Both wide-soffit outcomes get the section reference as the short message.
                shortMessage = rule ?? "";
            }


            return (allowedOtherMinimumDistance, shortMessage, completeMessage);
        }

        /// <summary>
        /// Metric pendent. The width formula applies up to 800 mm here, against 760 mm in NFPA13D,
        /// so widths between those limits get a computed A under this rule set only.
        /// </summary>
        private (double, string, string) ResidentialMetricPendent(Soffit soffit, double distanceBetweenDistanceToObstructionAndSprinkler)
        {
            var res1 = StandardUtils.Standard.GetObstructionRule(soffit, limitToObstructionProtection: true);
            var rule = res1.NFPA_Section.Replace("\n", ", ");
            // The table A is used directly in millimetres.
            var allowedOtherMinimumDistance = res1.A;//mm

            string shortMessage = string.Empty;
            string completeMessage = string.Empty;


            // Not-positive B: informational text only, with the table A returned.
            if (distanceBetweenDistanceToObstructionAndSprinkler <= 0)
            {
                completeMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit. Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
            }
            else if (soffit.Width <= 800)
            {
                // For example, width 780 and B 150 give 780 − 200 + 150 = 730 mm. In NFPA13D the
                // same soffit would be above its 760 limit and use the table A instead.
                allowedOtherMinimumDistance = Math.Round(soffit.Width - 200 + distanceBetweenDistanceToObstructionAndSprinkler, 2);
                shortMessage = rule ?? "";
                completeMessage = $"In accordance with {rule}, if the sprinkler is installed minimum {allowedOtherMinimumDistance} mm away from" +
                    $" the face of the soffit, no additional protection is required for the area under the soffit. " +
                    $"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
            }
            else if (soffit.Width > 800)
            {
                // Over 350 mm of B, the soffit area must be protected; the returned A remains the
                // table value.
                if (distanceBetweenDistanceToObstructionAndSprinkler > 350)
                {
                    completeMessage = "According to " + rule + ", there is no value for A” when “B” exceeds 350 mm., so the area under the soffit must be protected. " +
                        "(E.g., by installing a pendent sprinkler under the soffit.) ";
                }
                else
                {
                    completeMessage = $"In accordance with {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} mm or more , otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit)." +
                      $" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                }
                shortMessage = rule ?? "";
            }

            return (allowedOtherMinimumDistance, shortMessage, completeMessage);
        }

        /// <summary>
        /// Metric sidewall. For Adjacent soffits a non-positive B gives the 2400 mm spacing note; a
        /// soffit with both width and depth at most 760 needs nothing (A = 0); otherwise B is
        /// compared with 350. For Front soffits with positive B and positive width, the 350 limit
        /// decides.
        /// </summary>
        private (double, string, string) ResidentialMetricSidewall(Soffit soffit, double distanceBetweenDistanceToObstructionAndSprinkler)
        {
            var res1 = StandardUtils.Standard.GetObstructionRule(soffit, limitToObstructionProtection: true);
            var rule = res1.NFPA_Section.Replace("\n", ", ");
            var allowedOtherMinimumDistance = res1.A;//mm

            string shortMessage = string.Empty;
            string completeMessage = string.Empty;

            // Soffit type selects the rule family. Only Adjacent and Front are handled.
            switch (soffit.Type)
            {
                case PelnoFen.Enums.ObstructionType.Adjacent:
                    // The B = 0 and B < 0 cases produce the same spacing requirement and differ
                    // only in wording; neither sets shortMessage.
                    if (distanceBetweenDistanceToObstructionAndSprinkler == 0)
                    {
                        completeMessage = "According to " + rule + ", the sidewall sprinkler shall be installed a minimum of 2400 mm from the soffit.";
                    }
                    else if (distanceBetweenDistanceToObstructionAndSprinkler < 0)
                    {
                        completeMessage = "The sprinkler is installed below the soffit level; in accordance with " + rule
                            + ", the sidewall sprinkler shall be installed a minimum of 2400 mm from the soffit.";
                    }
                    else if (soffit.Width <= 760 && soffit.Depth <= 760)
                    {
                        // Small adjacent soffit: the distance is forced to 0 instead of the table
                        // A. For example, width 700 and depth 500 qualify, while width 700 and
                        // depth 800 do not.
                        allowedOtherMinimumDistance = 0;
                        shortMessage = rule ?? "";
                        completeMessage = "In accordance with " + rule + ", no additional protection is required for the area under the soffit. " +
                            "Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed the maximum allowable coverage per the manufacturer’s listing.";
                    }
                    else
                    {
                        // Larger adjacent soffits: B over 350 removes the table A, so protection
                        // is advised.
                        if (distanceBetweenDistanceToObstructionAndSprinkler > 350)
                        {
                            completeMessage = "According to " + rule + ", there is no value for A when B exceeds 350 mm., so the area under the soffit must be protected. " +
                        "(E.g., by installing a pendent sprinkler under the soffit.)";
                        }
                        else
                        {
                            completeMessage = $"In accordance with {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} mm or more " +
                                $"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
                                $"Remember the wall behind the soffit shall be within the coverage of sprinkler per the manufacturer’s listing.";
                        }
                        // Set for both larger-soffit outcomes, but not for the non-positive B
                        // cases.
                        shortMessage = rule ?? "";
                    }
                    break;
                case PelnoFen.Enums.ObstructionType.Front:
                    // A Front soffit with B ≤ 0 needs no protection. The message ends with a CRLF.
                    if (distanceBetweenDistanceToObstructionAndSprinkler <= 0)
                    {
                        completeMessage = "The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit. Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.\r\n";
                    }
                    else if (soffit.Width > 0)
                    {
                        if (distanceBetweenDistanceToObstructionAndSprinkler > 350)
                        {
                            // The Front texts prefix the section with "Table", unlike the other
                            // branches.
                            completeMessage = "According to Table " + rule + ", there is no value for A” when “B” exceeds 350 mm., so the area under the soffit must be protected. " +
                          "(E.g., by installing a pendent sprinkler under the soffit.) ";
                        }
                        else
                        {
                            completeMessage = $"In accordance with Table {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} mm or more, " +
                                $"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                        }

                        shortMessage = rule ?? "";
                    }

                    break;
                default:
                    // Unknown soffit types throw and abort the constructor.
                    throw new NullReferenceException("Soffit type must be either adjacent or front");

            }
            return (allowedOtherMinimumDistance, shortMessage, completeMessage);
        }


        /// <summary>
        /// Imperial sidewall. It has the same structure as the metric one, with 8 ft spacing, a 14
        /// in B limit, a 30-unit small-soffit test and the table A in feet.
        /// </summary>
        private (double, string, string) ResidentialImperialSidewall(Soffit soffit, double distanceBetweenDistanceToObstructionAndSprinkler)
        {
            var res1 = StandardUtils.Standard.GetObstructionRule(soffit, limitToObstructionProtection: true);
            var rule = res1.NFPA_Section.Replace("\n", ", ");
            // Default result in feet, replaced only by the small-adjacent case.
            var allowedOtherMinimumDistance = res1.A / 12d;//feet

            string shortMessage = string.Empty;
            string completeMessage = string.Empty;

            switch (soffit.Type)
            {
                case PelnoFen.Enums.ObstructionType.Adjacent:
                    // The deflector is level with the soffit bottom, so only the 8 ft spacing note
                    // is given and the short message stays empty.
                    if (distanceBetweenDistanceToObstructionAndSprinkler == 0)
                    {
                        completeMessage = "According to " + rule + ", the sidewall sprinkler shall be installed a minimum of 8 ft from the soffit. \r\n";
                    }
                    else if (distanceBetweenDistanceToObstructionAndSprinkler < 0)
                    {
                        completeMessage = "The sprinkler is installed below the soffit level; in accordance with " + rule
                            + ", the sidewall sprinkler shall be installed a minimum of 8 ft from the soffit. \r\n";
                    }
                    else if (soffit.Width <= 30 && soffit.Depth <= 30)
                    {
                        // Depth here is already in inches after Init's conversion, so the ≤ 30
                        // test compares inches. For example, a 2 ft soffit depth is 24 in and
                        // qualifies when the width is also ≤ 30.
                        allowedOtherMinimumDistance = 0;
                        shortMessage = rule ?? "";
                        completeMessage = "In accordance with " + rule + ", no additional protection is required for the area under the soffit. " +
                            "Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.\r\n";
                    }
                    else
                    {
                        // Above 14 in of B there is no table A, so protection under the soffit is
                        // advised.
                        if (distanceBetweenDistanceToObstructionAndSprinkler > 14)
                        {
                            completeMessage = $"According to {rule}, there is no value for A” when “B” exceeds 14 in., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.) ";
                        }
                        else
                        {
                            completeMessage = $"In accordance with {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} ft or more, " +
                                $"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                        }

                        shortMessage = rule ?? "";
                    }
                    break;
                case PelnoFen.Enums.ObstructionType.Front:
                    if (distanceBetweenDistanceToObstructionAndSprinkler <= 0)
                    {
                        completeMessage = "The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit. Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                    }
                    else if (soffit.Width > 0)
                    {

                        // Runs only for a positive width. Otherwise, with positive B, this method
                        // returns the table A with both messages empty.
                        if (distanceBetweenDistanceToObstructionAndSprinkler > 14)
                        {
                            completeMessage = "According to " + rule + ", there is no value for A” when “B” exceeds 14 in., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.) ";
                        }
                        else
                        {
                            completeMessage = $"In accordance with {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} ft or more, " +
                            $"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                        }
                        shortMessage = rule ?? "";
                    }

                    break;
                default:
                    throw new NullReferenceException("Soffit type must be either adjacent or front");

            }
            // The returned A is in feet in every branch, or 0 for the small adjacent soffit.
            return (allowedOtherMinimumDistance, shortMessage, completeMessage);
        }


    }
}
