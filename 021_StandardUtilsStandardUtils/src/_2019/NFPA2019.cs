/*
 * Sends one obstruction and its B value to the rule class for the selected standard, sprinkler
 * type and orientation, all read from the shared StandardData, and returns that class's
 * NFPAResult. Under NFPA 13, the sprinkler type picks a family of rules. Within the first three
 * families, pendent orientation picks the pendent rules, a soffit obstruction picks
 * sidewall-front, and anything else picks sidewall-adjacent; ESFR and CMSA ignore orientation.
 * StandardData has to be set before the call, since nothing about the standard is passed in.
 */
using PelnoFen;
using PelnoFen.Enums;
using StandardUtils.StandardUtils._2019.NFPA13;

namespace StandardUtils.StandardUtils._2019;

internal class NFPA2019
{
    public static NFPAResult GetResult(IObstruction obstruction, double bValue)
    {
        // Returned unchanged when StandardName matches none of the three cases, so an unhandled
        // standard yields a default-constructed result rather than an error.
        var result = new NFPAResult();
        switch (StandardData.StandardName)
        {
            case StandardName.NFPA_13:
                switch (StandardData.SprinklerType)
                {
                    case SprinklerType.Extended_Coverage:
                        // Any orientation other than Pendant is treated as sidewall, and the
                        // obstruction type then chooses front or adjacent.
                        if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendant)
                        {
                            result = ExtendedCoveragePendent.NFPARule(obstruction, bValue);
                        }
                        else if (obstruction.Type == ObstructionType.Soffit)
                        {
                            result = ExtendedCoverageSidewallFront.NFPARule(obstruction, bValue);
                        }
                        else
                        {
                            result = ExtendedCoverageSidewallAdjacent.NFPARule(obstruction, bValue);
                        }

                        break;
                    case SprinklerType.Residential:
                        if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendant)
                        {
                            result = ResidentialPendent.NFPARule(obstruction, bValue);
                        }
                        else if (obstruction.Type == ObstructionType.Soffit)
                        {
                            result = ResidentialSidewallFront.NFPARule(obstruction, bValue);
                        }
                        else
                        {
                            result = ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                        }

                        break;
                    case SprinklerType.Standard:
                        if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendant)
                        {
                            result = StandardSprayPendent.NFPARule(obstruction, bValue);
                        }
                        else if (obstruction.Type == ObstructionType.Soffit)
                        {
                            result = StandardSpraySidewallFront.NFPARule(obstruction, bValue);
                        }
                        else
                        {
                            result = StandardSpraySidewallAdjacent.NFPARule(obstruction, bValue);
                        }

                        break;
                    case SprinklerType.ESFR:
                        result = ESFR.NFPARule(obstruction, bValue);
                        break;
                    case SprinklerType.CMSA:
                        result = CMSA.NFPARule(obstruction, bValue);
                        break;
                    default:
                        // Only an unknown sprinkler type under NFPA 13 throws.
                        throw new Exception("sprinkler does not exist");
                }

                break;
            case StandardName.NFPA_13D:
                 // NFPA 13D and 13R never consult SprinklerType.
                 if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendant)
                {
                    result = NFPA13D.ResidentialPendent.NFPARule(obstruction, bValue);
                }
               else if (obstruction.Type == ObstructionType.AdjacentSoffit)
                {
                    result = NFPA13D.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                }
               else
                {
                    result = NFPA13D.ResidentialSidewallFront.NFPARule(obstruction, bValue);
                }

                 break;
            case StandardName.NFPA_13R:
                if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendant)
                {
                    result = NFPA13R.ResidentialPendent.NFPARule(obstruction, bValue);
                }
                else if (obstruction.Type == ObstructionType.Soffit)
                {
                    result = NFPA13R.ResidentialSidewallFront.NFPARule(obstruction, bValue);
                }
                else
                {
                    result = NFPA13R.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                }

                break;
        }

        return result;
    }
}
