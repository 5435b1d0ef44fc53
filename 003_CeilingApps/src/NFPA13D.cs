/*
 * Works out, for a residential sprinkler near a soffit, the minimum distance "A" from the soffit
 * face and the advice text to show, and stores them in Result. The constructor runs Init. Init
 * converts the soffit depth to inches for Imperial units, derives "B" (how far the soffit reaches
 * below the deflector) and dispatches on sprinkler type. Residential sprinklers are routed by
 * orientation and unit to one of four methods. Each asks StandardUtils.Standard.GetObstructionRule
 * for the table section and tabulated A, then keeps or overrides A and picks messages from B, the
 * soffit width and, for sidewall, the soffit type. Every setting comes from the shared
 * StandardUtils.StandardData, which must be filled before construction.
 */
using System;

namespace CeilingApps
{
    public class NFPA13D
    {
        /// <summary>
        /// Assigned once, by Init during construction. For ORC and ECSR sprinklers it holds A = 0
        /// and empty messages.
        /// </summary>
        public Result Result { get; private set; }


        public NFPA13D(Soffit soffit)
        {
            // All the work happens here, so Result is ready as soon as the object exists. The
            // passed Soffit is modified in place (see Init).
            Init(soffit);

        }

        /// <summary>
        /// Computes B, picks the calculation by sprinkler type and packs the returned tuple into
        /// Result. StandardData is read only at this point, so changing those settings later does
        /// not update an existing instance.
        /// </summary>
        private void Init(Soffit soffit)
        {
            double distanceBetweenDistanceToObstructionAndSprinkler = 0;
            //convert foot to inch if necessary
            if (StandardUtils.StandardData.Unit == PelnoFen.Enums.Unit.Imperial)
            {
                // Overwrites the caller's Soffit.Depth, so a Soffit should go through one Imperial
                // calculation only; a second pass multiplies again (1 ft becomes 12, then 144).
                // DeflectorToCeiling is subtracted without conversion, so it must already be in
                // inches.
                soffit.Depth *= 12;
                // B is soffit depth minus deflector-to-ceiling distance, rounded to 2 places. For
                // example, a depth of 1 ft becomes 12 in; with a 4 in deflector distance, B = 8.
                // Zero or a negative value means the deflector sits at or below the soffit bottom.
                distanceBetweenDistanceToObstructionAndSprinkler = Math.Round(soffit.Depth - StandardUtils.StandardData.DeflectorToCeiling, 2);
            }
            else
            {
                // Metric values are used as given. The methods below print B-related limits in mm
                // (350), so millimetres are expected here.
                distanceBetweenDistanceToObstructionAndSprinkler = Math.Round(soffit.Depth - StandardUtils.StandardData.DeflectorToCeiling, 2);
            }

            // These defaults reach Result unchanged when the sprinkler type is ORC or ECSR.
            double allowedOtherMinimumDistance = 0;
            string shortMessage = string.Empty;
            string completeMessage = string.Empty;
            switch (StandardUtils.StandardData.SprinklerType)
            {
                case PelnoFen.Enums.SprinklerType.Residential:
                    (allowedOtherMinimumDistance, shortMessage, completeMessage) = GetDataForResidentialSprinkler(distanceBetweenDistanceToObstructionAndSprinkler, soffit);
                    break;
                // ORC and ECSR are accepted without any calculation, giving A = 0 and empty
                // strings in Result.
                case PelnoFen.Enums.SprinklerType.ORC:
                case PelnoFen.Enums.SprinklerType.ECSR:
                    break;
                // Any other type throws out of the constructor, so no object with a Result is
                // produced.
                default:
                    throw new NotImplementedException("sprinkler type not supported yet");
            }

            // Only AValue, Message and LongMessage are filled. BValue, ShortMessage and
            // AllowedOtherMinimumDistance keep their defaults.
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

            // Chooses one of four calculations by orientation, then by unit. Any orientation or
            // unit outside these cases leaves res at (0, empty, empty).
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
        /// Imperial pendent: B is in inches and A is returned in feet. B ≤ 0 yields only the long
        /// note. A width of 30 or less replaces A with a width-based formula. Wider soffits keep
        /// the table A and switch to the protect-under-soffit advice once B exceeds 14.
        /// </summary>
        private (double, string, string) ResidentialImperialPendent(Soffit soffit, double distanceBetweenDistanceToObstructionAndSprinkler)
        {
            // Table lookup used by all four methods. It supplies the section reference
            // (NFPA_Section) and the tabulated A that serves as the default result.
            var res1 = StandardUtils.Standard.GetObstructionRule(soffit, limitToObstructionProtection: true);
            // Turns a multi-line section reference into one line so it reads inline inside the
            // sentences below.
            var rule = res1.NFPA_Section.Replace("\n", ", ");
            // The table A is divided by 12, so it is treated as inches. For example, A = 18
            // becomes 1.5 ft.
            var allowedOtherMinimumDistance = res1.A / 12d;//feet

            string shortMessage = string.Empty;
            string completeMessage = string.Empty;


            // B at or below zero: no extra protection. shortMessage stays empty, and the returned
            // A is still the converted table value.
            if (distanceBetweenDistanceToObstructionAndSprinkler <= 0)
            {
                completeMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit. Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
            }
            else if (soffit.Width <= 30)
            {
                // Narrow soffit: A = (width − 8 + B) / 12, rounded to 2 places. For example, width
                // 24 and B 6 give 22 / 12 = 1.83 ft. The message then shows 21.96 in, because the
                // inch figure is rebuilt from the rounded feet.
                allowedOtherMinimumDistance = Math.Round((soffit.Width - 8 + distanceBetweenDistanceToObstructionAndSprinkler) / 12, 2);
                shortMessage = rule ?? "";
                completeMessage = $"In accordance with {rule}, if the sprinkler is installed minimum {Math.Round(allowedOtherMinimumDistance * 12, 3)} in ({Math.Round(allowedOtherMinimumDistance, 3)} ft)" +
                    $" away from the soffit, no additional protection is required for the area under the soffit. " +
                    $"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
            }
            else if (soffit.Width > 30)
            {
                // Set before the B test, so both wide-soffit outcomes carry the section reference
                // as the short message.
                shortMessage = rule ?? "";
                // Beyond 14 in of B the advice is to protect below the soffit. The returned A
                // stays the table value; only the text changes.
                if (distanceBetweenDistanceToObstructionAndSprinkler > 14)
                {
                    completeMessage = "According to " + rule + ", there is no value for A” when “B” exceeds 14 in., so the area under the soffit must be protected. " +
                    "(E.g., by installing a pendent sprinkler under the soffit.) ";
                }
                else
                {
                    completeMessage = $"In accordance with {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} ft or more , " +
                      $"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
                      $"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                }
            }


            return (allowedOtherMinimumDistance, shortMessage, completeMessage);
        }

        /// <summary>
        /// Metric counterpart of the Imperial pendent logic in millimetres: width limit 760, offset
        /// 200, B limit 350, and the table A used without conversion.
        /// </summary>
        private (double, string, string) ResidentialMetricPendent(Soffit soffit, double distanceBetweenDistanceToObstructionAndSprinkler)
        {
            var res1 = StandardUtils.Standard.GetObstructionRule(soffit, limitToObstructionProtection: true);
            var rule = res1.NFPA_Section.Replace("\n", ", ");
            var allowedOtherMinimumDistance = res1.A;//mm

            string shortMessage = string.Empty;
            string completeMessage = string.Empty;

        
            // The same below-soffit-level case as the Imperial version. This text ends with a
            // CRLF.
            if (distanceBetweenDistanceToObstructionAndSprinkler <= 0)
            {
                completeMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit. Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.\r\n";
            }
            else if (soffit.Width <= 760)
            {
                // For example, width 600 mm and B 100 mm give 600 − 200 + 100 = 500 mm.
                allowedOtherMinimumDistance = Math.Round(soffit.Width - 200 + distanceBetweenDistanceToObstructionAndSprinkler, 2);
                shortMessage = rule ?? "";
                completeMessage = $"In accordance with {rule}, if the sprinkler is installed minimum {allowedOtherMinimumDistance} mm away from" +
                    $" the soffit, no additional protection is required for the area under the soffit. Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
            }
            else if (soffit.Width > 760)
            {
                shortMessage = rule ?? "";
                
                // B above 350 mm: the message calls for protection under the soffit, while the
                // returned A keeps the table figure.
                if (distanceBetweenDistanceToObstructionAndSprinkler > 350)
                {
                    completeMessage = "According\u200A\u200A\u200Ato\u200A " + rule + ",\u200A\u200A\u200Athere\u200A\u200A\u200Ais\u200A\u200A\u200Ano\u200A\u200Avalue\u200A\u200Afor\u200A\u200A\"A\"\u200A\u200Awhen\u200A\u200A\"B\"\u200A\u200Aexceeds\u200A\u200A350 mm,\u200A\u200A\u200A\u200Aso\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Aarea\u200A\u200A\u200A\u200Aunder\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Asoffit\u200A\u200A\u200A\u200Amust\u200A\u200A\u200A\u200Abe\u200A\u200A\u200A\u200Aprotected.\u200A\u200A\u200A\u200A" +
                        "(E.g.,\u200A\u200A\u200Aby\u200A\u200A\u200Ainstalling\u200A\u200A a pendent sprinkler under the soffit.) \r\n";
                }
                else
                {
                    completeMessage = $"In accordance with {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} mm or more , " +
                      $"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
                      $"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                }
            }

            return (allowedOtherMinimumDistance, shortMessage, completeMessage);
        }

        /// <summary>
        /// Metric sidewall branches first on soffit type. For Adjacent, B = 0 and B &lt; 0 each
        /// produce a fixed 2400 mm spacing note; positive B is judged against the 350 mm limit. For
        /// Front, B ≤ 0 needs no protection; otherwise the 350 mm limit chooses between the table A
        /// and protecting under the soffit.
        /// </summary>
        private (double, string, string) ResidentialMetricSidewall(Soffit soffit, double distanceBetweenDistanceToObstructionAndSprinkler)
        {
            var res1 = StandardUtils.Standard.GetObstructionRule(soffit, limitToObstructionProtection: true);
            var rule = res1.NFPA_Section.Replace("\n", ", ");
            var allowedOtherMinimumDistance = res1.A;//mm

            string shortMessage = string.Empty;
            string completeMessage = string.Empty;

            switch (soffit.Type)
            {
                case PelnoFen.Enums.ObstructionType.Adjacent:
                    // Deflector exactly level with the soffit bottom: only the spacing rule is
                    // reported, and shortMessage stays empty.
                    if (distanceBetweenDistanceToObstructionAndSprinkler == 0)
                    {
                        completeMessage = "According to " + rule + ", the sidewall sprinkler shall be installed a minimum of 2400 mm from the soffit. \r\n";
                    }
                    else if (distanceBetweenDistanceToObstructionAndSprinkler < 0)
                    {
                        completeMessage = "The sprinkler is installed below the soffit level; in accordance with " + rule
                            + ", the sidewall sprinkler shall be installed a minimum of 2400 mm from the soffit. \r\n";
                    }
                    else
                    {
                        if (distanceBetweenDistanceToObstructionAndSprinkler > 350)
                        {
                            completeMessage = "According to " + rule + ", there is no value for \"A\" when \"B\" exceeds 350 mm., so the area under the soffit must be protected. " +
                        "(E.g., by installing a pendent sprinkler under the soffit.)";
                        }
                        else
                        {
                            completeMessage = $"In accordance with {rule} the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} mm or more, otherwise the area under the soffit shall be protected " +
                                $"(E.g., by installing a pendent sprinkler under the soffit)." +
                                $" Remember the wall behind the soffit shall be within the coverage of sprinkler per the manufacturer’s listing.";
                        }
                        // Set only for positive B, so the two non-positive adjacent cases return
                        // an empty short message.
                        shortMessage = rule ?? "";
                    }
                    break;
                case PelnoFen.Enums.ObstructionType.Front:
                    // Unlike the pendent logic, there is no width test here; any positive B goes
                    // straight to the 350 mm limit.
                    if (distanceBetweenDistanceToObstructionAndSprinkler <= 0)
                    {
                        completeMessage = "The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit. Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.\r\n";
                    }
                    else if (distanceBetweenDistanceToObstructionAndSprinkler > 350)
                    {
                        completeMessage = "According to " + rule + ", there is no value for A” when “B” exceeds 350 mm., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.) ";
                    }
                    else
                    {
                        completeMessage = $"In accordance with {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} mm or more, " +
                            $" , otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                    }

                    shortMessage = rule ?? "";

                    break;
                default:
                    // Any soffit type other than Adjacent or Front throws, which also aborts the
                    // constructor.
                    throw new NullReferenceException("Soffit type must be either adjacent or front");

            }
            return (allowedOtherMinimumDistance, shortMessage, completeMessage);
        }



        /// <summary>
        /// Imperial sidewall uses the same branching as the metric one, with 8 ft spacing, a 14 in
        /// B limit and the table A converted to feet.
        /// </summary>
        private (double, string, string) ResidentialImperialSidewall(Soffit soffit, double distanceBetweenDistanceToObstructionAndSprinkler)
        {
            var res1 = StandardUtils.Standard.GetObstructionRule(soffit, limitToObstructionProtection: true);
            var rule = res1.NFPA_Section.Replace("\n", ", ");
            // No branch below overrides this, so every outcome of this method returns the table A
            // in feet.
            var allowedOtherMinimumDistance = res1.A / 12d;//feet

            string shortMessage = string.Empty;
            string completeMessage = string.Empty;

            switch (soffit.Type)
            {
                case PelnoFen.Enums.ObstructionType.Adjacent:
                    if (distanceBetweenDistanceToObstructionAndSprinkler == 0)
                    {
                        completeMessage = "According to " + rule + ", the sidewall sprinkler shall be installed a minimum of 8 ft from the soffit. \r\n";
                    }
                    else if (distanceBetweenDistanceToObstructionAndSprinkler < 0)
                    {
                        completeMessage = "The sprinkler is installed below the soffit level; in accordance with " + rule
                            + ", the sidewall sprinkler shall be installed a minimum of 8 ft from the soffit. \r\n";
                    }
                    else if (distanceBetweenDistanceToObstructionAndSprinkler > 14)
                    {
                        completeMessage = $"According to {rule}, there is no value for A” when “B” exceeds 14 in., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.) ";
                    }
                    else
                    {
                        completeMessage = $"In accordance with {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} ft or more, " +
                            $" , otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                    }

                    shortMessage = rule ?? "";
                    break;
                case PelnoFen.Enums.ObstructionType.Front:
                    if (distanceBetweenDistanceToObstructionAndSprinkler <= 0)
                    {
                        completeMessage = "The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit. Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                    }
                    else if (soffit.Width > 0)
                    {

                        // Reached only when the soffit width is positive. With width zero or less
                        // and positive B, both messages stay empty and only the table A is
                        // returned.
                        if (distanceBetweenDistanceToObstructionAndSprinkler > 14)
                        {
                            completeMessage = "According to " + rule + ", there is no value for A” when “B” exceeds 14 in., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.) ";
                        }
                        else
                        {
                            completeMessage = $"In accordance with {rule}, the minimum distance between the sprinkler and the face of the soffit shall be {allowedOtherMinimumDistance} ft or more, " +
                            $" , otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
                        }
                        shortMessage = rule ?? "";
                    }

                    break;
                default:
                    throw new NullReferenceException("Soffit type must be either adjacent or front");

            }
            return (allowedOtherMinimumDistance, shortMessage, completeMessage);
        }


    }
}
