/*
 * Decides whether a pendent sprinkler is needed under a base soffit that carries a sidewall
 * sprinkler. The constructor reads the static StandardData settings and lets one Set*Data method
 * replace the default 8-inch limit and the section label for the chosen standard, edition and
 * sprinkler type. It then compares the given width against that limit. StandardData must be filled
 * before construction, because every branch reads it directly.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

namespace StandardUtils
{
	public class BaseSoffitPendentRequired
	{
		/// <summary>
		/// Stays false, and Result stays empty, unless the width exceeds the limit.
		/// </summary>
		public bool IsRequired;
		public Dictionary<string, string> Result = new Dictionary<string, string>();
		/// <summary>
		/// This is the imperial limit in inches. The Set*Data methods replace it only for metric
		/// units, so imperial callers always compare against 8.
		/// </summary>
		private double _allowedWidth = 8;
		private string _unit = "inch";
		private string _nfpaSection = string.Empty;
		public BaseSoffitPendentRequired(double baseSoffitWidth)
		{
			if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
				_unit = "mm";
			// Any standard outside these three cases keeps the limit of 8 and an empty section
			// label.
			switch (StandardData.StandardName)
			{
			case PelnoFen.Enums.StandardName.NFPA13:
				SetNFPA13Data();
				break;
			case PelnoFen.Enums.StandardName.NFPA13D:
				SetNFPA13DData();
				break;
			case PelnoFen.Enums.StandardName.NFPA13R:
				SetNFPA13RData();
				break;
			}

			// The test is strict: with imperial units a 10-inch soffit sets IsRequired to true,
			// while exactly 8 inches does not. The width is not converted, so it must already be
			// in inches or millimetres to match _unit.
			if (baseSoffitWidth > _allowedWidth)
			{
				IsRequired = true;
				string res = $"According to NFPA {_nfpaSection}, Since sidewall sprinkler is installed on a soffit which its width is > {_allowedWidth} {_unit} pendent sprinkler must be installed under base soffit to protect the area beneath it!";
				Result = new Dictionary<string, string> { { "Pendent sprinkler required for base soffit", res } };
			}

		}

		/// <summary>
		/// For imperial units only the section label changes; metric uses 203 mm in every edition.
		/// </summary>
		private void SetNFPA13RData()
		{
			_nfpaSection = "6.4.6.3.8";
			if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
				_allowedWidth = 203;
		}

		private void SetNFPA13DData()
		{
			_nfpaSection = "8.2.5.5";
			switch (StandardData.StandardEdition)
			{
			case PelnoFen.Enums.StandardEdition._2013:
				if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
					_allowedWidth = 203;
				_nfpaSection = "8.2.5.6";
				break;
			case PelnoFen.Enums.StandardEdition._2016:
			case PelnoFen.Enums.StandardEdition._2019:
			case PelnoFen.Enums.StandardEdition._2022:
			case PelnoFen.Enums.StandardEdition._2025:
				if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
					_allowedWidth = 200;
				break;
			}
		}

		/// <summary>
		/// Picks the section label by sprinkler type and edition; the metric limit is 203 mm for
		/// 2013 and 200 mm for later editions.
		/// </summary>
		private void SetNFPA13Data()
		{
			switch (StandardData.SprinklerType)
			{
			case PelnoFen.Enums.SprinklerType.StandardSpray:
				switch (StandardData.StandardEdition)
				{
				case PelnoFen.Enums.StandardEdition._2013:
					_nfpaSection = "8.7.4.1.3";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
						_allowedWidth = 203;
					break;
				case PelnoFen.Enums.StandardEdition._2016:
					_nfpaSection = "8.7.4.1.4";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
						_allowedWidth = 200;
					break;
				case PelnoFen.Enums.StandardEdition._2019:
				case PelnoFen.Enums.StandardEdition._2022:
					_nfpaSection = "10.3.5.1.4";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
						_allowedWidth = 200;
					break;
				case PelnoFen.Enums.StandardEdition._2025:
					_nfpaSection = "10.3.5.1.3";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
						_allowedWidth = 200;
					break;
				}
				break;
			case PelnoFen.Enums.SprinklerType.ExtendedCoveragePendent:
				switch (StandardData.StandardEdition)
				{
				case PelnoFen.Enums.StandardEdition._2013:
					_nfpaSection = "8.9.4.1.3";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
						_allowedWidth = 203;
					break;
				case PelnoFen.Enums.StandardEdition._2016:
					_nfpaSection = "8.9.4.1.3";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
						_allowedWidth = 200;
					break;
				case PelnoFen.Enums.StandardEdition._2019:
				case PelnoFen.Enums.StandardEdition._2022:
				case PelnoFen.Enums.StandardEdition._2025:
					_nfpaSection = "11.3.5.1.3";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
						_allowedWidth = 200;
					break;
				}
				break;
			case PelnoFen.Enums.SprinklerType.ResidentialSidewall:
				switch (StandardData.StandardEdition)
				{
				case PelnoFen.Enums.StandardEdition._2013:
					_nfpaSection = "8.10.4.3";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
						_allowedWidth = 203;
					break;
				case PelnoFen.Enums.StandardEdition._2016:
					_nfpaSection = "8.10.4.3";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
						_allowedWidth = 200;
					break;
				case PelnoFen.Enums.StandardEdition._2019:
				case PelnoFen.Enums.StandardEdition._2022:
				case PelnoFen.Enums.StandardEdition._2025:
					_nfpaSection = "12.1.8.3";
					if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
						_allowedWidth = 200;
					break;
				}
				break;
			default:
				// Any other sprinkler type, such as ESFR or CMSA, makes the constructor throw.
				throw new ArgumentException($"{StandardData.SprinklerType.ToString()} dose not have sidewall orientation");
			}
		}
	}
}
