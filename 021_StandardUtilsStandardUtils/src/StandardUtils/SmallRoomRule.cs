/*
 * Applies the small room rule only for NFPA 13 standard spray sprinklers at the listed coverage
 * and spacing values. It then checks the room area against an edition-specific limit and reports
 * the minimum sprinkler count. Each failed check returns early with IsApplicable false and Result
 * empty.
 */
using PelnoFen.Enums;
using System;
using System.Collections.Generic;

namespace StandardUtils
{
	public class SmallRoomRule
	{
		public bool IsApplicable = true;
		public Dictionary<string, string> Result = new Dictionary<string, string>();
		private string _compartmentSection = "   ***   ";
		private string _nfpaSection = "   ***   ";
		/// <summary>
		/// These initializers read StandardData.Unit when the object is created, so the unit must
		/// be set before construction.
		/// </summary>
		private string _unit = StandardData.Unit == Unit.Imperial ? "ft²" : "m²" ;
		private double _area = StandardData.Unit == Unit.Imperial ? 800 : 74;
		public SmallRoomRule(double roomArea, string coverage, string spacing)
		{
			if (StandardData.SprinklerType != SprinklerType.StandardSpray)
			{
				IsApplicable = false;
			}

			if (StandardData.StandardName != StandardName.NFPA13)
			{
				IsApplicable = false;
			}

			
			if (!IsApplicable)
				return;

			if (StandardData.Unit == Unit.Metric)
			{
				// Matching is by exact string, so "20.90" or "4.60" fail; coverage and spacing
				// must be formatted exactly as listed.
				IsApplicable = (coverage == "18.6" || coverage == "20.9") && spacing == "4.6";
			}
			else
			{
				IsApplicable = (coverage == "225" || coverage == "200") && spacing == "15";
			}

			if (!IsApplicable)
				return;

			switch (StandardData.StandardEdition)
			{
				case StandardEdition._2013:
					_compartmentSection = "3.3.6";
					_nfpaSection = "8.6.2.1.2.1";
					if (StandardData.Unit == Unit.Metric)
						_area = 74.3;

					break;
				case StandardEdition._2016:
					_compartmentSection = "3.3.6";
					_nfpaSection = "8.6.2.1.2.1";

					break;
				case StandardEdition._2019:
					_compartmentSection = "3.3.38";
					_nfpaSection = "10.2.4.1.2.1";

					break;
				case StandardEdition._2022:
					_compartmentSection = "3.3.40";
					_nfpaSection = "10.2.4.1.2.1";

					break;
				case StandardEdition._2025:
					_compartmentSection = "3.3.43";
					_nfpaSection = "10.2.4.1.2.1";

					break;
			}
			// Area arrives in mm² or in² and is divided by 10^6 or 144. Example: an imperial
			// 115,200 in² gives 800 ft², which passes the inclusive 800 limit. With coverage 225
			// the count is Math.Ceiling(800 / 225) = 4.
			int iU1 = StandardData.Unit == Unit.Metric ? 1000000 : 144;
			roomArea = roomArea / iU1;
			IsApplicable = roomArea <= _area ;
			if (!IsApplicable)
				return;

			// Double.Parse uses the invariant culture, and the coverage has already been restricted
			// to the listed values.
			double c = Double.Parse(coverage, System.Globalization.CultureInfo.InvariantCulture);
			string res = $"The area of the room is {Math.Round(roomArea, 2)} {_unit}.\n\n" +
				$"If this room qualifies as a 'compartment' according to NFPA 13 {_compartmentSection}," +
				$" and if the construction is unobstructed, then the 'small room rule' can be applied. " +
				$"To meet the requirements of section {_nfpaSection}, the minimum number of sprinkler(s) to protect this room is :" +
				$"{Math.Ceiling(roomArea / c)}";
			Result = new Dictionary<string, string> { { "Small Room Rule", res } };

		}
	}
}
