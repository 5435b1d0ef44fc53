/*
 * Checks whether a ceiling pocket is small enough for the ceiling pocket rule and builds a message
 * about it. The constructor converts the raw volume to m³ or ft³. One Get*Data method then sets
 * the allowed depth, allowed volume, section label and extra wording for the current standard,
 * edition and sprinkler type. Both measurements are tested against those limits, and every setting
 * comes from the static StandardData, which must be set first.
 */
using System;
using System.Collections.Generic;

namespace StandardUtils
{
	public class CeilingPocketRule
	{
		private string _nfpaSection = "   ***   ";
		private string _additionalInfo = "   ***   ";
		public bool IsApplicable;
		/// <summary>
		/// Both limits start at zero, so if the standard matches none of the cases, only a pocket
		/// of zero depth and zero volume passes.
		/// </summary>
		private double _pocketVolume = 0;
		private double _pocketDepth = 0;
		private string _unitLength;
		private string _unitVolume;
		public Dictionary<string, string> Result = new Dictionary<string, string>();
		public CeilingPocketRule(double pocketVolume, double pocketDepth)
		{
			if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
			{
				_unitVolume = "m³";
				_unitLength = "mm";
				// Metric volume arrives in cubic millimetres: 2,830,000,000 mm³ divided by 10^9
				// gives 2.83 m³, rounded to two decimals.
				pocketVolume = Math.Round(pocketVolume / 1000000000, 2);
			}
			else
			{
				_unitVolume = "ft³";
				_unitLength = "inch";
				// Imperial volume arrives in cubic inches: 172,800 in³ divided by 1728 gives 100
				// ft³, rounded to a whole number.
				pocketVolume = Math.Round(pocketVolume / 1728, 0);
			}
			SetAllowedPocketDepthAndVolum(pocketVolume, pocketDepth);

			// Both tests are inclusive, and depth is compared without conversion, so it must
			// already be in mm or inches. Example: NFPA 13 standard spray, 2022 edition, metric,
			// 850 mm deep and 25 m³ gives true against limits of 900 mm and 28 m³.
			IsApplicable = pocketDepth <= _pocketDepth && pocketVolume <= _pocketVolume;
			// _additionalInfo is spliced in right after the finish wording; its leading space
			// keeps the sentence readable when it is set.
			string res = $"The ceiling pocket has a volume of {pocketVolume} {_unitVolume} and depth of {pocketDepth} {_unitLength}. " +
				$"According to section {_nfpaSection} if the finishing of the pocket is noncombustible or " +
				$"limited combostible {_additionalInfo}, the ceiling pocket rule is applicable!";

			Result = new Dictionary<string, string> { { "Ceiling pocket applicable", res} };
		}

		private void SetAllowedPocketDepthAndVolum(double pocketVolume, double pocketDepth)
		{
			switch (StandardData.StandardName)
			{
				case PelnoFen.Enums.StandardName.NFPA13:
					GetNFPA13Data();
				break;
				case PelnoFen.Enums.StandardName.NFPA13D:
					GetNFPA13DData();
				break;
				case PelnoFen.Enums.StandardName.NFPA13R:
					GetNFPA13RData();
				break;
			}
		}

		private void GetNFPA13RData()
		{
			// Imperial limits are 12 inches and 100 ft³ in every edition. The switch below changes
			// only the metric values, and only for 2013 and 2016.
			_additionalInfo = string.Empty;
			if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
			{
				_pocketDepth = 300;
				_pocketVolume = 2.8;

			}
			else
			{
				_pocketDepth = 12;
				_pocketVolume = 100;

			}

			switch (StandardData.StandardEdition)
			{
				case PelnoFen.Enums.StandardEdition._2013:
				case PelnoFen.Enums.StandardEdition._2016:
					_nfpaSection = "6.2.3.5.2";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
					{
						_pocketDepth = 305;
						_pocketVolume = 2.83;

					}
					break;
				case PelnoFen.Enums.StandardEdition._2019:
				case PelnoFen.Enums.StandardEdition._2022:
					_nfpaSection = "6.2.3.4.2";

					break;
				case PelnoFen.Enums.StandardEdition._2025:
					_nfpaSection = "6.2.3.5.2";
					break;
			}
		}
		private void GetNFPA13DData()
		{
			_additionalInfo = string.Empty;
			// With a maximal depth limit, only the volume decides applicability under this
			// standard.
			_pocketDepth = double.MaxValue;
			_nfpaSection = "8.3.7";
			if (StandardData.Unit == PelnoFen.Enums.Unit.Imperial)
			{
				_pocketVolume = 100;
			}
			else
			{
				if (StandardData.StandardEdition == PelnoFen.Enums.StandardEdition._2013)
					_pocketVolume = 2.83;
				else
					_pocketVolume = 2.8;
			}
		}

		private void GetNFPA13Data()
		{
			switch (StandardData.SprinklerType)
			{
				// Extended-coverage pendent and standard spray share the same limits: 36 inches
				// and 1000 ft³, or 900 mm and 28 m³, with 914 mm and 28.3 m³ for 2013 metric.
				case PelnoFen.Enums.SprinklerType.ExtendedCoveragePendent:
					_additionalInfo = " and sprinklers are quick response";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Imperial)
					{
						_pocketDepth = 36;
						_pocketVolume = 1000;

					}
					else
					{
						_pocketDepth = 900;
						_pocketVolume = 28;

					}

					switch (StandardData.StandardEdition)
					{
						case PelnoFen.Enums.StandardEdition._2013:
							_nfpaSection = "8.8.7";
							if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
							{
								_pocketDepth = 914;
								_pocketVolume = 28.3;

							}
							break;
						case PelnoFen.Enums.StandardEdition._2016:
							_nfpaSection = "8.8.7";
							break;
						case PelnoFen.Enums.StandardEdition._2019:
							_nfpaSection = "11.2.8";

							break;
						case PelnoFen.Enums.StandardEdition._2022:
						case PelnoFen.Enums.StandardEdition._2025:
							_nfpaSection = "11.2.7";

							break;
					}
					break;
				// Residential sidewall uses the smaller limits that NFPA 13R also uses, with the
				// same 2013 metric override.
				case PelnoFen.Enums.SprinklerType.ResidentialSidewall:
					_additionalInfo = string.Empty;
					if (StandardData.Unit == PelnoFen.Enums.Unit.Imperial)
					{
						_pocketDepth = 12;
						_pocketVolume = 100;
					}
					else
					{
						_pocketDepth = 300;
						_pocketVolume = 2.8;
					}
					switch (StandardData.StandardEdition)
					{
						case PelnoFen.Enums.StandardEdition._2013:
							_nfpaSection = "8.10.8";
							if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
							{
								_pocketDepth = 305;
								_pocketVolume = 2.83;

							}
							break;
						case PelnoFen.Enums.StandardEdition._2016:
							_nfpaSection = "8.10.8";
							break;
						case PelnoFen.Enums.StandardEdition._2019:
						case PelnoFen.Enums.StandardEdition._2022:
						case PelnoFen.Enums.StandardEdition._2025:
							_nfpaSection = "12.1.12";
							break;
					}
					break;
				case PelnoFen.Enums.SprinklerType.StandardSpray:
					_additionalInfo = " and sprinklers are quick response";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Imperial)
					{
						_pocketDepth = 36;
						_pocketVolume = 1000;
					}
					else
					{
						_pocketDepth = 900;
						_pocketVolume = 28;
					}

					switch (StandardData.StandardEdition)
					{
						case PelnoFen.Enums.StandardEdition._2013:
							_nfpaSection = "8.6.7";
							if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
							{
								_pocketDepth = 914;
								_pocketVolume = 28.3;

							}
							break;
						case PelnoFen.Enums.StandardEdition._2016:
							_nfpaSection = "8.6.7";

							break;
						case PelnoFen.Enums.StandardEdition._2019:
						case PelnoFen.Enums.StandardEdition._2022:
							_nfpaSection = "10.2.9";

							break;
						case PelnoFen.Enums.StandardEdition._2025:
							_nfpaSection = "10.2.10";

							break;
					}
					break;
				default:
					// Other sprinkler types make the constructor throw before IsApplicable or
					// Result is set.
					throw new ArgumentException($"Ceilng pocked does not apply for {StandardData.SprinklerType} sprinkler");
			}
		}


	}
}
