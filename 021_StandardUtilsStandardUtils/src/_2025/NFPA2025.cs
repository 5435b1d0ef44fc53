/*
 * Routes an obstruction check to the rule class that matches the current standard, sprinkler type
 * and orientation, all read from StandardData. NFPA 13 branches first on sprinkler type, while
 * NFPA 13D and 13R go straight to the orientation test. The chosen NFPARule receives the
 * obstruction and B unchanged, and its result is returned as is.
 */
using System;

namespace StandardUtils.StandardUtils._2025
{
	class NFPA2025
	{
		public static NFPAResult GetResult(IObstruction obstruction, double bValue)
		{
			NFPAResult nfpaResult = new NFPAResult();
			switch (StandardData.StandardName)
			{
				#region NFPA 13
				case PelnoFen.Enums.StandardName.NFPA13:
					switch (StandardData.SprinklerType)
					{
						case PelnoFen.Enums.SprinklerType.ExtendedCoveragePendent:
							// Pendent orientation picks the pendent class. For any other
							// orientation, a DC_Obstruction goes to the Adjacent class and every
							// other obstruction type goes to the Front class.
							if (StandardData.SprinklerOrientation == PelnoFen.Enums.SprinklerOrientation.Pendent)
								nfpaResult = NFPA13.ExtendedCoveragePendent.NFPARule(obstruction, bValue);
							else if (obstruction.Type == PelnoFen.Enums.ObstructionType.DC_Obstruction)
							{
								nfpaResult = NFPA13.ExtendedCoverageSidewallAdjacent.NFPARule(obstruction, bValue);
							}
							else
								nfpaResult = NFPA13.ExtendedCoverageSidewallFront.NFPARule(obstruction, bValue);

							break;
						case PelnoFen.Enums.SprinklerType.ResidentialSidewall:
							if (StandardData.SprinklerOrientation == PelnoFen.Enums.SprinklerOrientation.Pendent)
								nfpaResult = NFPA13.ResidentaiPendent.NFPARule(obstruction, bValue);
							else if (obstruction.Type == PelnoFen.Enums.ObstructionType.DC_Obstruction)
							{
								nfpaResult = NFPA13.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
							}
							else
								nfpaResult = NFPA13.ResidentialSidewallFront.NFPARule(obstruction, bValue);

							break;
						case PelnoFen.Enums.SprinklerType.StandardSpray:
							if (StandardData.SprinklerOrientation == PelnoFen.Enums.SprinklerOrientation.Pendent)
								nfpaResult = NFPA13.StandardSprayPendent.NFPARule(obstruction, bValue);
							else if (obstruction.Type == PelnoFen.Enums.ObstructionType.DC_Obstruction)
							{
								nfpaResult = NFPA13.StandardSpraySidewallAdjacent.NFPARule(obstruction, bValue);
							}
							else
								nfpaResult = NFPA13.StandardSpraySidewallFront.NFPARule(obstruction, bValue);

							break;
						// ESFR and CMSA ignore orientation and obstruction type here; each goes to
						// a single lookup.
						case PelnoFen.Enums.SprinklerType.QuickResponseESFR:
							nfpaResult = NFPA13.ESFR.NFPARule(obstruction, bValue);
							break;
						case PelnoFen.Enums.SprinklerType.CMSA:
							nfpaResult = NFPA13.CMSA.NFPARule(obstruction, bValue);
							break;
						// Any other sprinkler type under NFPA 13 throws a plain Exception instead
						// of returning a result.
						default: throw new Exception("sprinkler does not exist");
				}

				break;
				#endregion
				#region NFPA 13D
				case PelnoFen.Enums.StandardName.NFPA13D:

				if (StandardData.SprinklerOrientation == PelnoFen.Enums.SprinklerOrientation.Pendent)
					nfpaResult = NFPA13D.ResidentialPendent.NFPARule(obstruction, bValue);
				else if (obstruction.Type == PelnoFen.Enums.ObstructionType.DC_Obstruction)
				{
					nfpaResult = NFPA13D.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
				}
				else
					nfpaResult = NFPA13D.ResidentialSidewallFront.NFPARule(obstruction, bValue);

				break;
				#endregion
				#region NFPA 13R
				// NFPA 13R repeats the 13D pattern with its own classes. A StandardName matching
				// none of the three cases returns an empty NFPAResult whose section text is null.
				case PelnoFen.Enums.StandardName.NFPA13R:
				if (StandardData.SprinklerOrientation == PelnoFen.Enums.SprinklerOrientation.Pendent)
					nfpaResult = NFPA13R.ResidentialPendent.NFPARule(obstruction, bValue);
				else if (obstruction.Type == PelnoFen.Enums.ObstructionType.DC_Obstruction)
				{
					nfpaResult = NFPA13R.ResidentialSidewallAdjacent.NFPARule(obstruction, bValue);
				}
				else
					nfpaResult = NFPA13R.ResidentialSidewallFront.NFPARule(obstruction, bValue);


				break;
				#endregion
			}
			return nfpaResult;
		}
	}
}
