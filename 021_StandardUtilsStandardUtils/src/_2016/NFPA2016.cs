/*
 * Chooses which rule class answers for an obstruction, based on settings held in the shared
 * StandardData. It checks the standard name first, then the sprinkler type under NFPA 13, then the
 * sprinkler orientation and the obstruction type. The chosen class's NFPARule receives the
 * obstruction and B unchanged, and its NFPAResult is returned as is. StandardData must therefore
 * be filled in before GetResult is called.
 */
using StandardUtils.StandardUtils._2016.NFPA13;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2016
{
    public class NFPA2016
    {
        /// <summary>
        /// Gets back the A rule after the application of the NFPA Standard
        /// </summary>
        public static NFPAResult GetResult(IObstruction obstruction, double bValue)
        {
            // Stays as this default-constructed result for any StandardName without a case below,
            // since the outer switch has no default.
            NFPAResult result = new NFPAResult();

            switch (StandardData.StandardName)
            {
                case StandardName.NFPA_13:
                    {
                        // Within NFPA 13, a sprinkler type with no case throws instead of
                        // returning a default result.
                        switch (StandardData.SprinklerType)
                        {
                            case SprinklerType.ExtendedCoverage:
                                {
                                    // Pendent sprinklers use one class for every obstruction type.
                                    // For any other orientation, a Soffit goes to
                                    // ExtendedCoverageSidewallFront and every other obstruction
                                    // type goes to ExtendedCoverageSidewallAdjacent.
                                    if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendent)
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
                                }
                            // Residential and standard spray repeat the same three-way split by
                            // orientation and obstruction type, each with its own classes.
                            case SprinklerType.Residential:
                                {
                                    if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendent)
                                    {
                                        result = NFPA13.ResidentialPendent.NFPARule(obstruction, bValue);
                                    }
                                    else if (obstruction.Type == ObstructionType.Soffit)
                                    {
                                        result = NFPA13.ResidentialSidewallFront.NFPARule(obstruction, bValue);
                                    }
                                    else
                                    {
                                        result = NFPA13.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                                    }
                                    break;
                                }
                            case SprinklerType.StandardSpray:
                                {
                                    if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendent)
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
                                }
                            // ESFR and CMSA do not branch on orientation or obstruction type; each
                            // goes straight to its own rule class.
                            case SprinklerType.ESFR:
                                {
                                    result = ESFR.NFPARule(obstruction, bValue);
                                    break;
                                }
                            case SprinklerType.CMSA:
                                {
                                    result = CMSA.NFPARule(obstruction, bValue);
                                    break;
                                }
                            default:
                                {
                                    // Raised for a SprinklerType value with no case here, so
                                    // adding a type means adding a case.
                                    throw new Exception("sprinkler does not exist");
                                }
                        }
                        break;
                    }
                // NFPA 13D and 13R have no sprinkler type switch; they route only by orientation
                // and obstruction type, whatever the sprinkler type is.
                case StandardName.NFPA_13D:
                    {
                        if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendent)
                        {
                            result = NFPA13D.ResidentialPendent.NFPARule(obstruction, bValue);
                        }
                        else if (obstruction.Type == ObstructionType.Soffit)
                        {
                            result = NFPA13D.ResidentialSidewallFront.NFPARule(obstruction, bValue);
                        }
                        else
                        {
                            result = NFPA13D.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
                        }
                        break;
                    }
                case StandardName.NFPA_13R:
                    {
                        if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendent)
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
            }

            return result;
        }
    }
}
