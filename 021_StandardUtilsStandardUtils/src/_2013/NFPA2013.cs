/*
 * Serves as the entry point that turns an obstruction and its B value into a required-distance
 * result for the 2013 rules. It reads the shared StandardData settings (standard name, sprinkler
 * type and orientation) to pick one rule class. For sidewall orientations, it also uses the
 * obstruction's type to choose between the adjacent and front tables. Those settings must be set
 * before GetResult is called, and the chosen rule's NFPAResult is returned unchanged.
 */
using PelnoFen;
using StandardUtils.StandardUtils._2013.NFPA13;
using StandardUtils.StandardUtils._2013.NFPA13D;
using StandardUtils.StandardUtils._2013.NFPA13R;

namespace StandardUtils.StandardUtils._2013
{
    public static class NFPA2013
    {
        public static NFPAResult GetResult(IObstruction obstruction, double bValue)
        {
            // Stays a freshly constructed result if StandardData.StandardName matches none of the
            // three cases below, because that switch has no default.
            var result = new NFPAResult();

            switch (StandardData.StandardName)
            {
                case Enums.StandardName.NFPA13:
                    switch (StandardData.SprinklerType)
                    {
                        case Enums.SprinklerType.ExtendedCoverage:
                            // Only Pendent goes to the pendent rule; every other orientation is
                            // treated as sidewall.
                            if (StandardData.SprinklerOrientation == Enums.SprinklerOrientation.Pendent)
                            {
                                result = NFPA13.ExtendedCoveragePendent.NFPARule(obstruction, bValue);
                            }
                            else
                            {
                                // A Sidewall obstruction uses the adjacent table, and every other
                                // obstruction type uses the front rule.
                                if (obstruction.Type == Enums.ObstructionType.Sidewall)
                                {
                                    result = NFPA13.ExtendedCoverageSidewalAdjacent.NFPARule(obstruction, bValue);
                                }
                                else
                                {
                                    result = NFPA13.ExtendedCoverageSidewalFront.NFPARule(obstruction, bValue);
                                }
                            }

                            break;
                        case Enums.SprinklerType.Residential:
                            if (StandardData.SprinklerOrientation == Enums.SprinklerOrientation.Pendent)
                            {
                                result = NFPA13.ResidentialPendent.NFPARule(obstruction, bValue);
                            }
                            else
                            {
                                if (obstruction.Type == Enums.ObstructionType.Sidewall)
                                {
                                    result = NFPA13.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                                }
                                else
                                {
                                    result = NFPA13.ResidentialSidewallFront.NFPARule(obstruction, bValue);
                                }
                            }

                            break;
                        case Enums.SprinklerType.Standard:
                            if (StandardData.SprinklerOrientation == Enums.SprinklerOrientation.Pendent)
                            {
                                result = NFPA13.StandardSprayPendent.NFPARule(obstruction, bValue);
                            }
                            else
                            {
                                if (obstruction.Type == Enums.ObstructionType.Sidewall)
                                {
                                    result = NFPA13.StandardSpraySidewallAdjacent.NFPARule(obstruction, bValue);
                                }
                                else
                                {
                                    result = NFPA13.StandardSpraySidewallFront.NFPARule(obstruction, bValue);
                                }
                            }

                            break;
                        // ESFR and CMSA ignore both orientation and obstruction type; each has a
                        // single table.
                        case Enums.SprinklerType.ESFR:
                            result = NFPA13.ESFR.NFPARule(obstruction, bValue);
                            break;

                        case Enums.SprinklerType.CMSA:
                            result = NFPA13.CMSA.NFPARule(obstruction, bValue);
                            break;
                        // Unlike an unknown standard name, an unknown sprinkler type under NFPA13
                        // throws instead of returning an empty result.
                        default:
                            throw new System.Exception("sprinkler does not exist");
                    }
                    break;
                // NFPA13D has no sprinkler-type switch, so residential rules are always applied.
                // The namespace prefix picks these classes over NFPA13's classes with the same
                // names.
                case Enums.StandardName.NFPA13D:

                    if (StandardData.SprinklerOrientation == Enums.SprinklerOrientation.Pendent)
                    {
                        result = NFPA13D.ResidentialPendent.NFPARule(obstruction, bValue);
                    }
                    else
                    {
                        if (obstruction.Type == Enums.ObstructionType.Sidewall)
                        {
                            result = NFPA13D.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                        }
                        else
                        {
                            result = NFPA13D.ResidentialSidewallFront.NFPARule(obstruction, bValue);
                        }
                    }

                    break;

                // NFPA13R follows the same orientation and obstruction-type split as NFPA13D, but
                // uses NFPA13R's own classes.
                case Enums.StandardName.NFPA13R:

                    if (StandardData.SprinklerOrientation == Enums.SprinklerOrientation.Pendent)
                    {
                        result = NFPA13R.ResidentialPendent.NFPARule(obstruction, bValue);
                    }
                    else
                    {
                        if (obstruction.Type == Enums.ObstructionType.Sidewall)
                        {
                            result = NFPA13R.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                        }
                        else
                        {
                            result = NFPA13R.ResidentialSidewallFront.NFPARule(obstruction, bValue);
                        }
                    }

                    break;
            }

            return result;
        }
    }
}
