/*
 * Routes an obstruction check to the rule class for the active standard, sprinkler type and
 * orientation, and returns that class's NFPAResult. The choice is made entirely from the shared
 * StandardData settings, so they must be set before GetResult runs. For sidewall sprinklers,
 * obstruction.Type further picks the adjacent or front rule. The chosen class's NFPARule does all
 * the work, and this method only forwards obstruction and B.
 */
using PelnoFen.Enums;
using StandardUtils.StandardUtils._2022.NFPA13;
using System;

namespace StandardUtils.StandardUtils._2022
{
    internal  class NFPA2022
    {
        /// <summary>
        /// Returns whatever the selected rule produced. If the standard name matches no case, it
        /// returns the empty NFPAResult made at the start.
        /// </summary>
        public static NFPAResult GetResult(IObstruction obstruction, double bValue)
        {

            NFPAResult result = new NFPAResult();

            switch (StandardData.StandardName)
            {
                case StandardName.NFPA13:
                    // Under NFPA 13 the sprinkler type comes first; orientation is checked next,
                    // but only for the types that have separate pendent and sidewall rules.
                    switch (StandardData.SprinklerType)
                    {
                        case SprinklerType.Extended:
                            // Any orientation other than Pendant is treated as sidewall.
                            if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendant)
                            {
                                result = NFPA13.ExtendedCoveragePendent.NFPARule(obstruction, bValue);
                            }
                            else
                            {
                                // An adjacent soffit takes the adjacent rule; every other
                                // obstruction is in front of the sprinkler.
                                if (obstruction.Type == ObstructionType.AdjacentSoffit)
                                {
                                    result = NFPA13.ExtendedCoverageSidewallAdjacent.NFPARule(obstruction, bValue);
                                }
                                else
                                {
                                    result = NFPA13.ExtendedCoverageSidewallFront.NFPARule(obstruction, bValue);
                                }
                            }

                            break;
                        case SprinklerType.Residential:
                            if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendant)
                            {
                                result = NFPA13.ResidentaiPendent.NFPARule(obstruction, bValue);
                            }
                            else
                            {
                                if (obstruction.Type == ObstructionType.AdjacentSoffit)
                                {
                                    result = NFPA13.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                                }
                                else
                                {
                                    result = NFPA13.ResidentialSidewallFront.NFPARule(obstruction, bValue);
                                }
                            }
                            break;
                        case SprinklerType.Standard:
                            if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendant)
                            {
                                result = NFPA13.StandardSprayPendent.NFPARule(obstruction, bValue);
                            }
                            else
                            {
                                if (obstruction.Type == ObstructionType.AdjacentSoffit)
                                {
                                    result = NFPA13.StandardSpraySidewallAdjacent.NFPARule(obstruction, bValue);
                                }
                                else
                                {
                                    result = NFPA13.StandardSpraySidewallFront.NFPARule(obstruction, bValue);
                                }
                            }
                            break;
                        case SprinklerType.ESFR:
                            // ESFR and CMSA have a single rule each, so orientation and
                            // obstruction type do not affect the routing.
                            result = NFPA13.ESFR.NFPARule(obstruction, bValue);
                            break;
                        case SprinklerType.CMSA:
                            result = NFPA13.CMSA.NFPARule(obstruction, bValue);
                            break;
                        default:
                            // An unlisted sprinkler type stops the check with an exception instead
                            // of returning an empty result.
                            throw new Exception("sprinkler does not exist");
                    }
                    break;
                case StandardName.NFPA13D:

                    // NFPA 13D does not check the sprinkler type; only orientation and obstruction
                    // type decide the rule.
                    if(StandardData.SprinklerOrientation == SprinklerOrientation.Pendant)
                    {
                        result = NFPA13D.ResidentialPendent.NFPARule(obstruction, bValue);
                    }
                    else
                    {
                        // NFPA 13D and 13R: a deep beam or a front soffit goes to the front rule,
                        // and everything else goes to the adjacent rule.
                        if (obstruction.Type == ObstructionType.DeepBeam || obstruction.Type == ObstructionType.FrontSoffit)
                        {
                            result = NFPA13D.ResidentialSidewallFront.NFPARule(obstruction, bValue);
                        }
                        else
                        {
                            result = NFPA13D.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                        }
                    }
                break;

                    case StandardName.NFPA13R:
                    // NFPA 13R is routed the same way as 13D, using the 13R rule classes.
                    if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendant)
                    {
                        result = NFPA13R.ResidentialPendent.NFPARule(obstruction, bValue);
                    }
                    else
                    {
                        if (obstruction.Type == ObstructionType.DeepBeam || obstruction.Type == ObstructionType.FrontSoffit)
                        {
                            result = NFPA13R.ResidentialSidewallFront.NFPARule(obstruction, bValue);
                        }
                        else
                        {
                            result = NFPA13R.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                        }
                    }
                    break;
            }

            return result;
        }
    }
}
