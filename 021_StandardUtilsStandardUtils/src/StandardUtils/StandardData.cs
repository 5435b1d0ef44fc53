/*
 * Holds the design settings as static properties that every rule class reads, and offers the entry
 * point that turns an obstruction into a clearance result. SetStandardData must run before any
 * rule is built or any obstruction is checked. GetObstructionRule computes B, passes it to the
 * matching edition's GetResult, and then appends B, A and a verdict to the section text.
 */
using PelnoFen.Enums;
using System;

namespace StandardUtils
{
	public static class StandardData
	{
		public static Unit Unit { get; set; }
		public static StandardName StandardName { get; set; }
		public static StandardEdition StandardEdition { get; set; }
		public static SprinklerType SprinklerType { get; set; }
		public static SprinklerOrientation SprinklerOrientation { get; set; }
		public static double DeflectorToCeiling { get; set; } = 0;

	}

	public static class Standard
	{
		public static void SetStandardData(
			double deflectorHeight, SprinklerOrientation sprinklerOrientation, Unit unit,
			StandardEdition edition, StandardName standardName, SprinklerType sprinklerType
			)
		{
			StandardData.DeflectorToCeiling = deflectorHeight;
			StandardData.SprinklerOrientation = sprinklerOrientation;
			StandardData.Unit = unit;
			StandardData.StandardName = standardName;
			StandardData.StandardEdition = edition;
			StandardData.SprinklerType = sprinklerType;
		}

		public static NFPAResult GetObstructionRule(IObstruction obstacle, bool limitToObstructionProtection = false)
		{
			NFPAResult nfpaResult = new NFPAResult();
			if (!limitToObstructionProtection)
			{
				if (StandardData.SprinklerOrientation == SprinklerOrientation.Pendent)
				{
					// Unless limitToObstructionProtection is set, a pendent sprinkler facing any
					// type other than the three listed overwrites the shared DeflectorToCeiling
					// with 25 mm or 1 inch. That value persists for later calls until
					// SetStandardData runs again.
					if (obstacle.Type != ObstructionType.FC_OBStruction &&
						obstacle.Type != ObstructionType.TwoWayObstruction &&
						obstacle.Type != ObstructionType.OneWayObstruction)
						StandardData.DeflectorToCeiling = StandardData.Unit == Unit.Metric ? 25 : 1;
				}
			}

			// Example: metric, obstruction depth 300 and deflector distance 25 give B = 275. A
			// result below zero returns at once with A = 0 and no table lookup.
			double B = obstacle.Depth - StandardData.DeflectorToCeiling;
			B = StandardData.Unit == Unit.Metric ? Math.Round(B) : Math.Round(B, 2);
			if (B < 0)
				return new NFPAResult { A = 0,NFPA_Section = "Deflector below obstruction" };
			switch (StandardData.StandardEdition)
			{
				case StandardEdition._2013:
					nfpaResult = StandardUtils._2013.NFPA2013.GetResult(obstacle, B);
					break;
				case StandardEdition._2016:
					nfpaResult = StandardUtils._2016.NFPA2016.GetResult(obstacle, B);
					break;
				case StandardEdition._2019:
					nfpaResult = StandardUtils._2019.NFPA2019.GetResult(obstacle, B);
					break;
				case StandardEdition._2022:
					nfpaResult = StandardUtils._2022.NFPA2022.GetResult(obstacle, B);
					break;
				case StandardEdition._2025:
					nfpaResult = StandardUtils._2025.NFPA2025.GetResult(obstacle, B);
					break;
			}
			int iU1 = 1;
			string u = "mm";
			// Imperial A holds inches, so dividing by 12 shows feet: a table A of 24 prints as "A
			// ≥ 2 ft".
			if (StandardData.Unit == Unit.Imperial)
			{
				nfpaResult.B = $"\nB = {Math.Round(B, 1)} in";
				u = "ft";
				iU1 = 12;
			}
			else
			{
				nfpaResult.B = $"\nB = {Math.Round(B),0} mm";
			}

			// Only table results print B and A; the A of a PendentRequired result is never shown.
			if (nfpaResult.RuleType == RuleType.BeamRuleTable)
			{

				nfpaResult.NFPA_Section += nfpaResult.B;
				nfpaResult.NFPA_Section += $"\nA ≥ {nfpaResult.A / iU1} {u}";

			}
			else if (nfpaResult.RuleType == RuleType.PendentRequired)
			{
				nfpaResult.NFPA_Section += $"\nSprinkler shall be installed under obstruction!";
			}
			else if (nfpaResult.RuleType == RuleType.CanIgnore)
			{
				nfpaResult.NFPA_Section += $"\nNo Protection required under obstruction!";

			}
			return nfpaResult;
		}
	}
}
