/*
 * Works out, for a soffit obstruction, the minimum sprinkler-to-soffit distance "A" and the
 * section reference and message text to report to the user. The constructor does all the work: it
 * takes the soffit depth, subtracts the deflector-to-ceiling distance to get "B", then branches on
 * the shared StandardData sprinkler type, orientation and unit. Each of the twelve leaf methods
 * looks up the obstruction rule for the soffit again and applies its own B and width thresholds.
 * It returns a tuple that Init copies into Result. StandardData must be set up before
 * construction, since all three choices are read from it only there and in the three dispatchers.
 */
using StandardUtils;
using System;
using System.ComponentModel.Design.Serialization;
using PelnoFen.Enums;

namespace CeilingApps {
	/// <summary>
	/// Stateless apart from Result, so each soffit to check needs a new instance.
	/// </summary>
	public class NFPA13 {
		/// <summary>
		/// Set once at the end of Init; it stays null if Init throws for an unsupported sprinkler
		/// or soffit type.
		/// </summary>
		public Result Result { get; private set; }

		/// <summary>
		/// All evaluation happens here, so a constructed object always carries a finished Result.
		/// </summary>
		public NFPA13(Soffit soffit) {
			Init(soffit);
		}

		private void Init(Soffit soffit) {
			var obstructionRule = Standard.GetObstructionRule(soffit);
			obstructionRule.NFPA_Section = obstructionRule.NFPA_Section.Replace("\n", ", ");

			// B is the soffit depth left below the sprinkler deflector, rounded to 2 decimals. A
			// negative B means the deflector sits below the soffit bottom, and zero means they are
			// level; every leaf method branches on these cases first.
			double B = 0;
			// In Imperial mode Depth is overwritten with Depth * 12 before B is taken. The later
			// Width/Depth checks in the sidewall methods, and the rule lookups they repeat,
			// therefore see the multiplied value, and the imperial thresholds (14, 18, 21, 24, 30,
			// 35) are inch figures per the messages.
			if(StandardData.Unit == Unit.Imperial) {
				soffit.Depth = soffit.Depth * 12;
				// Example: stored Depth 1.5 becomes 18; with a DeflectorToCeiling of 4 that gives
				// B = 14, which is still inside the "B > 14" limit of the sidewall methods.
				B = Math.Round(soffit.Depth - StandardData.DeflectorToCeiling, 2);
			} else
				B = Math.Round(soffit.Depth - StandardData.DeflectorToCeiling, 2);

			double A = 0;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			// Only three sprinkler types have a rule set. Each helper takes B first and the soffit
			// second, while the leaf methods they call take the soffit first.
			switch(StandardData.SprinklerType) {
				case SprinklerType.Extended:
					(A, resultSection, resultMessage) = GetDataForExtendedSprinkler(B, soffit);
					break;
				case SprinklerType.ResidentialUpright:
					(A, resultSection, resultMessage) = GetDataForResidentialSprinkler(B, soffit);
					break;
				case SprinklerType.StandardSpray:
					(A, resultSection, resultMessage) = GetDataForStandardSpraySprinkler(B, soffit);
					break;
				// Custom and any unlisted type throw, so callers must catch this or filter the
				// type before constructing.
				case SprinklerType.Custom:
				default:
					throw new NotImplementedException("sprinkler type not supported yet");
			}


			// The short section reference goes to Message and the full explanation goes to
			// LongMessage. An empty Message therefore marks results where no table section was
			// cited.
			Result = new Result() {
				AValue = A,
				Message = resultSection,
				LongMessage = resultMessage
			};
		}

		#region Extended
		/// <summary>
		/// Picks the extended-coverage leaf method by orientation, then by unit. Any orientation
		/// other than Pendent or Sidewall, or any unit other than Metric or Imperial, falls through
		/// and returns A = 0 with two empty strings instead of throwing.
		/// </summary>
		private (double A, string resultSection, string resultMessage) GetDataForExtendedSprinkler(double B, Soffit soffit) {

			(double A, string resultSection, string resultMessage) returnValue = (0, string.Empty, string.Empty);
			var sprinklerOrientation = StandardData.SprinklerOrientation;

			// returnValue keeps its (0, "", "") start value unless one of the four inner cases
			// matches.
			switch(sprinklerOrientation) {
				case SprinklerOrientation.Pendent:
					switch(StandardData.Unit) {
						case Unit.Metric:
							returnValue = (ExtendedMetricPendent(soffit, B));
							break;
						case Unit.Imperial:
							returnValue = ExtendedImperialPendent(soffit, B);
							break;
					}
					break;
				case SprinklerOrientation.Sidewall:
					switch(StandardData.Unit) {
						case Unit.Metric:
							returnValue = ExtendedMetricSidewall(soffit, B);
							break;
						case Unit.Imperial:
							returnValue = ExtendedImperialSidewall(soffit, B);
							break;
					}

					break;
			}

			return returnValue;
		}

		/// <summary>
		/// Extended-coverage sidewall check in inches/feet. A front soffit is judged on its width
		/// and depth; an adjacent soffit is judged on B only once Width is positive.
		/// </summary>
		private (double A, string resultSection, string resultMessage) ExtendedImperialSidewall(Soffit soffit, double B) {
			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			// The rule's A is divided by 12 so the value shown with "ft" and returned as A is in
			// feet. For example, a rule value of 30 becomes 2.5.
			var A = obstructionRule.A / 12d;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			switch(soffit.Type) {
				case ObstructionType.FrontSoffit:
					// When B is zero or negative, only the fixed minimum-distance message is
					// produced. resultSection stays empty and A keeps the rule value.
					if(B == 0)
						resultMessage = $"According to {tableSection}, the sidewall sprinkler shall be installed a minimum of 8 ft from the soffit.";
					else if(B < 0)
						resultMessage = $"The sprinkler is installed below the soffit level; in accordance with {tableSection}, the sidewall sprinkler shall be installed a minimum of 8 ft from the soffit. {Environment.NewLine}";
					else if(soffit.Width <= 24 && soffit.Depth <= 24) {
						// Reached for a soffit at most 24 wide and 24 deep (Depth already
						// multiplied in Init). In this branch A keeps the rule value rather than
						// being reset to 0.
						resultSection = tableSection ?? "";
						resultMessage = $"In accordance with {tableSection}, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.";
					} else {
						resultSection = tableSection ?? "";
						// For B above 14 the message states that no A applies. The returned A is
						// still the rule value, so callers should read the message as well as the
						// number.
						if(B > 14)
							resultMessage = $"According\u200A\u200A\u200Ato\u200A\u200A\u200ATable\u200A {tableSection},\u200A\u200A\u200Athere\u200A\u200A\u200Ais\u200A\u200A\u200Ano\u200A\u200Avalue\u200A\u200Afor\u200A\u200A\"A\"\u200A\u200Awhen\u200A\u200A\"B\"\u200A\u200Aexceeds\u200A\u200A14 in.,\u200A\u200A\u200A\u200Aso\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Aarea\u200A\u200A\u200A\u200Aunder\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Asoffit\u200A\u200A\u200A\u200Amust\u200A\u200A\u200A\u200Abe\u200A\u200A\u200A\u200Aprotected.\u200A\u200A\u200A\u200A(E.g.,\u200A\u200A\u200Aby\u200A\u200A\u200Ainstalling\u200A\u200A\u200Aa pendent sprinkler under the soffit.) {Environment.NewLine}";
						else
							resultMessage =
								$"In accordance with {tableSection} the minimum distance between the sprinkler and the face of the face of the soffit shall be {A} ft or more, otherwise the area under the soffit " +
								$"shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember the wall behind the soffit shall be within the coverage of sprinkler per the manufacturer's listing.{Environment.NewLine}";
					}
					break;
				// For an adjacent soffit, B <= 0 gives the below-soffit message. Otherwise a
				// message is produced only when Width is positive.
				case ObstructionType.AdjacentSoffit:
					if(B <= 0)
						resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
					else if(soffit.Width > 0) {
						// When Width is zero or negative and B is positive, neither branch runs.
						// The method then returns the rule A with an empty section and an empty
						// message.
						if(B > 14)
							resultMessage = $"According\u200A\u200A\u200Ato\u200A\u200A\u200ATable\u200A\u200A {tableSection},\u200A\u200A\u200Athere\u200A\u200A\u200Ais\u200A\u200A\u200Ano\u200A\u200Avalue\u200A\u200Afor\u200A\u200A\"A\"\u200A\u200Awhen\u200A\u200A\"B\"\u200A\u200Aexceeds\u200A\u200A14 in.,\u200A\u200A\u200A\u200Aso\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Aarea\u200A\u200A\u200A\u200Aunder\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Asoffit\u200A\u200A\u200A\u200Amust\u200A\u200A\u200A\u200Abe\u200A\u200A\u200A\u200Aprotected.\u200A\u200A\u200A\u200A(E.g.,\u200A\u200A\u200Aby\u200A\u200A\u200Ainstalling\u200A\u200A\u200Aa pendent sprinkler under the soffit.)";
						else
							resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the face of the soffit shall be {A} ft or more , otherwise the area under the soffit " +
								$"shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
								$"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.";

						// The section is assigned after the message, so it is set for both the
						// over-limit and the within-limit adjacent cases.
						resultSection = tableSection ?? "";
					}
					break;
				default:
					// Any soffit type other than front or adjacent aborts the whole evaluation
					// from the constructor.
					throw new NullReferenceException("Soffit type must be either adjacent or front");
			}
			return (A, resultSection, resultMessage);
		}

		/// <summary>
		/// Metric counterpart of the extended sidewall check: the same branch order, with 600 in
		/// place of 24 and 350 in place of 14, and A left in millimetres.
		/// </summary>
		private (double A, string resultSection, string resultMessage) ExtendedMetricSidewall(Soffit soffit, double B) {
			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			// No unit conversion is applied here; the rule's A is reported directly with "mm".
			double A = obstructionRule.A;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			switch(soffit.Type) {
				case ObstructionType.FrontSoffit:
					if(B == 0)
						resultMessage = $"According to {tableSection}, the sidewall sprinkler shall be installed a minimum of 8 ft from the soffit.";
					else if(B < 0)
						resultMessage = $"The sprinkler is installed below the soffit level; in accordance with {tableSection}, the sidewall sprinkler shall be installed a minimum of 8 ft from the soffit. {Environment.NewLine}";
					else if(soffit.Width <= 600 && soffit.Depth <= 600) {
						// Unlike the imperial sidewall branch, A is zeroed here, so a small front
						// soffit returns 0 as its distance.
						A = 0;
						resultSection = tableSection ?? "";
						resultMessage = $"In accordance with {tableSection}, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
					} else {
						resultSection = tableSection ?? "";
						// B above 350 means no A is available, but the rule value is still
						// returned in A.
						if(B > 350)
							resultMessage = $"According to {tableSection}, there is no value for \"A\" when \"B\" exceeds 350 mm., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.)";
						else
							resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} mm or more " +
								$"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
								$"Remember the wall behind the soffit shall be within the coverage of sprinkler.";
					}
					break;
				case ObstructionType.AdjacentSoffit:
					// Uses B <= 0 for the below-soffit case, so B exactly 0 gets the no-protection
					// message here but the 8 ft message in the front-soffit case.
					if(B <= 0)
						resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
					else if(soffit.Width > 0) {
						// When Width is not positive, no message or section is produced. In this
						// branch resultSection is never assigned, so even the over-limit and
						// within-limit adjacent messages come back with an empty section.
						if(B > 350)
							resultMessage = $"According\u200A\u200A\u200Ato\u200A\u200A\u200ATable\u200A \u200A{tableSection},\u200A\u200A\u200Athere\u200A\u200A\u200Ais\u200A\u200A\u200Ano\u200A\u200Avalue\u200A\u200Afor\u200A\u200A\"A\"\u200A\u200Awhen\u200A\u200A\"B\"\u200A\u200Aexceeds 350 mm.,\u200A\u200A\u200A\u200Aso\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Aarea\u200A\u200A\u200A\u200Aunder\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Asoffit\u200A\u200A\u200A\u200Amust\u200A\u200A\u200A\u200Abe\u200A\u200A\u200A\u200Aprotected.\u200A\u200A\u200A\u200A(E.g.,\u200A\u200A\u200Aby\u200A\u200A\u200Ainstalling\u200A\u200A\u200Aa pendent sprinkler under the soffit.)";
						else
							resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the face of the soffit shall be {A} mm or more, " +
								$"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
								$"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.";
					}
					break;
				default:
					throw new NullReferenceException("Soffit type must be either adjacent or front");
			}
			return (A, resultSection, resultMessage);
		}

		/// <summary>
		/// Extended-coverage pendent check in inches/feet. The case depends on the soffit width
		/// band (up to 24, over 24 up to 30, over 30) and on B; the soffit type is not consulted.
		/// </summary>
		private (double A, string resultSection, string resultMessage) ExtendedImperialPendent(Soffit soffit, double B) {
			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			// Rule A in inches becomes feet; this value survives only into the width-over-30
			// branch and the fall-through cases.
			var A = obstructionRule.A / 12d;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			// Zero or negative B means the deflector is at or below the soffit bottom, so only the
			// advisory text is returned, with no section.
			if(B <= 0)
				resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.";
			else if(soffit.Width <= 24 && B >= 18) {
				// A width of at most 24 with B of at least 18 needs no distance, so A is 0.
				A = 0;
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with {tableSection}, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
			} else if((soffit.Width > 24 && soffit.Width <= 30) || (soffit.Width <= 24 && B < 18)) {
				// A is computed as (Width - 8 + B) inches converted to feet. Example: Width 20, B
				// 10 gives 22 in, so A = 22 / 12 rounded to 1.83 ft. This branch also catches
				// every width of 24 or less with B under 18.
				A = Math.Round(((soffit.Width - 8 + B) / 12d), 2);
				// The same sum kept in inches for the message. It is rounded to 2 places here and
				// again to 3 places in the text, so the 3-place rounding never adds digits.
				var distance = Math.Round(soffit.Width - 8 + B, 2);
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with {tableSection}, " +
					$"if the sprinkler is installed minimum {Math.Round(distance, 3)} in ({Math.Round(A, 3)} ft) away from the face of the soffit, " +
					$"no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.";
			} else if(soffit.Width > 30) {
				// For widths over 30, B above 21 has no tabulated A. Otherwise the rule's A in
				// feet is quoted.
				if(B > 21)
					resultMessage = $"According\u200A\u200A\u200Ato\u200A\u200A\u200ATable\u200A\u200A {tableSection},\u200A\u200A\u200Athere\u200A\u200A\u200Ais\u200A\u200A\u200Ano\u200A\u200Avalue\u200A\u200Afor\u200A\u200A\"A\"\u200A\u200Awhen\u200A\u200A\"B\"\u200A\u200Aexceeds\u200A\u200A21 in.,\u200A\u200A\u200A\u200Aso\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Aarea\u200A\u200A\u200A\u200Aunder\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Asoffit\u200A\u200A\u200A\u200Amust\u200A\u200A\u200A\u200Abe\u200A\u200A\u200A\u200Aprotected.\u200A\u200A\u200A\u200A(E.g.,\u200A\u200A\u200Aby\u200A\u200A\u200Ainstalling\u200A\u200A\u200Aa pendent sprinkler under the soffit.)";
				else
					resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} ft or more ," +
						$" otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit)." +
						$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.";
				// The section is set for both outcomes of the width-over-30 case. A width that is
				// NaN matches no branch and returns empty strings with the rule A.
				resultSection = tableSection ?? "";
			}

			return (A, resultSection, resultMessage);
		}

		/// <summary>
		/// Metric counterpart of the extended pendent check, using the bands 600 and 800 and the
		/// thresholds 450 and 525 in millimetres.
		/// </summary>
		private (double A, string resultSection, string resultMessage) ExtendedMetricPendent(Soffit soffit, double B) {
			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			var A = obstructionRule.A;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;


			// Only a strictly negative B takes this path. B exactly 0 falls to the width checks,
			// where a width of 600 or less with B 0 lands in the formula branch.
			if(B < 0)
				resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
			else if(soffit.Width <= 600 && B >= 450) {
				// A width of at most 600 with B of at least 450 needs no distance, so A is reset
				// to 0.
				A = 0;
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with {tableSection}, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.";
			} else if((soffit.Width > 600 && soffit.Width <= 800) || (soffit.Width <= 600 && B < 450)) {
				// A is Width - 200 + B in millimetres. Example: Width 700, B 300 gives A = 800.
				// For Width 500, B 0 it gives 300.
				A = Math.Round(soffit.Width - 200 + B, 2);
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with {tableSection}, " +
					$"if the sprinkler is installed minimum {A} mm away from the soffit, " +
					$"no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.";
			} else if(soffit.Width > 800) {
				// For widths over 800, B above 525 has no tabulated A. Otherwise the rule's
				// millimetre value is quoted.
				if(B > 525)
					resultMessage = $"According\u200A\u200A\u200Ato\u200A\u200A\u200ATable\u200A {tableSection},\u200A\u200A\u200Athere\u200A\u200A\u200Ais\u200A\u200A\u200Ano \u200Avalue for\u200A\u200A\"A\"\u200A\u200Awhen\u200A\u200A\"B\"\u200A\u200Aexceeds 525 mm.,\u200A\u200A\u200A\u200Aso\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Aarea\u200A\u200A\u200A\u200Aunder\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Asoffit\u200A\u200A\u200A\u200Amust\u200A\u200A\u200A\u200Abe\u200A\u200A\u200A\u200Aprotected.\u200A\u200A\u200A\u200A(E.g.,\u200A\u200A\u200Aby\u200A\u200A\u200Ainstalling\u200A\u200A\u200Aa pendent sprinkler under the soffit.)";
				else
					resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} mm or more, " +
						$"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit)." +
						$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.";
				resultSection = tableSection ?? "";
			}
			return (A, resultSection, resultMessage);
		}
		#endregion

		#region Standard Spray
		/// <summary>
		/// Dispatches standard-spray sprinklers the same way as the extended dispatcher, with the
		/// same fall-through to (0, "", "") for unmatched orientation or unit.
		/// </summary>
		private (double A, string resultSection, string resultMessage) GetDataForStandardSpraySprinkler(double B, Soffit soffit) {

			(double A, string resultSection, string resultMessage) returnValue = (0, string.Empty, string.Empty);
			var sprinklerOrientation = StandardData.SprinklerOrientation;

			switch(sprinklerOrientation) {
				case SprinklerOrientation.Pendent:

					switch(StandardData.Unit) {
						case Unit.Metric:
							returnValue = StandardSprayMetricPendent(soffit, B);
							break;
						case Unit.Imperial:
							returnValue = StandardSprayImperialPendent(soffit, B);
							break;
					}
					break;
				case SprinklerOrientation.Sidewall:

					switch(StandardData.Unit) {
						case Unit.Metric:
							returnValue = StandardSprayMetricSidewall(soffit, B);
							break;
						case Unit.Imperial:
							returnValue = StandardSprayImperialSidewall(soffit, B);
							break;
					}

					break;
			}

			return returnValue;
		}

		/// <summary>
		/// Standard-spray sidewall check in inches/feet. It has the same shape as the extended
		/// version, but with a 4 ft minimum and a 17.5 limit for adjacent soffits.
		/// </summary>
		private (double A, string resultSection, string resultMessage) StandardSprayImperialSidewall(Soffit soffit, double B) {

			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			// Rule A in inches converted to feet, as in the other imperial methods.
			var A = obstructionRule.A / 12d;

			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			switch(soffit.Type) {
				case ObstructionType.FrontSoffit:
					// B level with or below the soffit only produces the 4 ft minimum-distance
					// message. The section stays empty and A keeps the rule value.
					if(B == 0)
						resultMessage = $"According to Table \u200A{tableSection}, the sidewall sprinkler shall be installed a minimum of  4 ft from the soffit. {Environment.NewLine}";
					else if(B < 0)
						resultMessage = $"The sprinkler is installed below the soffit level; in accordance with Table \u200A{tableSection}, the sidewall sprinkler shall be installed a minimum of 4 ft from the soffit. {Environment.NewLine}";
					else if(soffit.Width <= 24 && soffit.Depth <= 24) {
						// Small front soffits (both width and Depth at most 24 after the Init
						// conversion) report A = 0.
						A = 0;
						resultSection = tableSection ?? "";
						resultMessage = $"In accordance with Figure \u200A{tableSection}, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
					} else {
						resultSection = tableSection ?? "";
						// A front soffit with B over 14 has no tabulated A; otherwise the rule
						// value in feet is quoted.
						if(B > 14)
							resultMessage = $"According to Table \u200A{tableSection}, there is no value for \"A\" when \"B\" exceeds 14 in., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.)";
						else
							resultMessage = $"In accordance with table \u200A{tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} ft or more, otherwise the area under the soffit " +
								$"shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
								$"Remember the wall behind the soffit shall be within the coverage of sprinkler.y installing a pendent sprinkler under the soffit.)";
					}
					break;
				case ObstructionType.AdjacentSoffit:
					// For adjacent soffits the only split after B <= 0 is the B limit; Width is
					// not checked here, unlike the extended and residential sidewall methods.
					if(B <= 0)
						resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
					else {
						resultSection = tableSection ?? "";
						// The adjacent limit is 17.5, higher than the front-soffit limit of 14.
						// Example: B = 16 gets the rule A for an adjacent soffit but "no value"
						// for a front soffit.
						if(B > 17.5)
							resultMessage = $"According to Table \u200A{tableSection}, there is no value for \"A\" when \"B\" exceeds 17.5 in., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.)";
						else
							resultMessage = $"In accordance with Table \u200A{tableSection}, the minimum distance between the sprinkler and the face of the face of the soffit shall be {A} ft or more, otherwise the area under the soffit " +
								$"shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
								$"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.";
					}

					break;
				default:
					// Unsupported soffit types abort evaluation.
					throw new NullReferenceException("Soffit type must be either adjacent or front");
			}
			return (A, resultSection, resultMessage);
		}

		/// <summary>
		/// Metric standard-spray sidewall check, with a 1200 mm minimum for a level or lower
		/// sprinkler. The limits are 350 mm for front soffits and 440 mm for adjacent ones.
		/// </summary>
		private (double A, string resultSection, string resultMessage) StandardSprayMetricSidewall(Soffit soffit, double B) {

			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			double A = obstructionRule.A;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			switch(soffit.Type) {
				case ObstructionType.FrontSoffit:
					// B exactly 0 and B negative yield two different message texts but the same
					// empty section.
					if(B == 0)
						resultMessage = $"According to {tableSection}, the sidewall sprinkler shall be installed a minimum of 1200 mm from the face of the soffit.";
					else if(B < 0)
						resultMessage = $"The sprinkler is installed below the soffit level; in accordance with {tableSection}, the sidewall sprinkler shall be installed a minimum of 1200 mm from the soffit. {Environment.NewLine}";
					else if(soffit.Width <= 600 && soffit.Depth <= 600) {
						// Both width and Depth at most 600 gives A = 0 with the table section.
						A = 0;
						resultSection = tableSection ?? "";
						resultMessage = $"In accordance with {tableSection}, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
					} else {
						resultSection = tableSection ?? "";
						// B above 350 on a front soffit has no tabulated A; the rule value is
						// still returned.
						if(B > 350)
							resultMessage = $"According to {tableSection}, there is no value for \"A\" when \"B\" exceeds 350 mm., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.)";
						else
							resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} mm or more, otherwise the area under the soffit " +
								$"shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
								$"Remember the wall behind the soffit shall be within the coverage of sprinkler.y installing a pendent sprinkler under the soffit.)";
					}
					break;
				case ObstructionType.AdjacentSoffit:
					// Only strictly negative B counts as below the soffit here, so B = 0 on an
					// adjacent soffit goes to the 440 check and gets the rule A.
					if(B < 0)
						resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
					else {
						// For adjacent soffits, B above 440 has no tabulated A; 440 or less quotes
						// the rule value.
						if(B > 440)
							resultMessage = $"According to {tableSection}, there is no value for \"A\" when \"B\" exceeds 440 mm., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.)";
						else
							resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the face of the soffit shall be {A} mm or more, otherwise the area under the soffit " +
								$"shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
								$"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.";
						// The section is set after either adjacent outcome.
						resultSection = tableSection ?? "";
					}

					break;
				default:
					throw new NullReferenceException("Soffit type must be either adjacent or front");
			}
			return (A, resultSection, resultMessage);
		}

		/// <summary>
		/// Standard-spray pendent check in inches/feet. It uses the same width bands and formula as
		/// the extended pendent check, but its over-30 limit on B is 35.
		/// </summary>
		private (double A, string resultSection, string resultMessage) StandardSprayImperialPendent(Soffit soffit, double B) {
			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			var A = obstructionRule.A / 12d;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			// Zero or negative B returns only advisory text, with no section and the rule A in
			// feet.
			if(B <= 0)
				resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
			else if(soffit.Width <= 24 && B >= 18) {
				// A width of at most 24 with B of at least 18 needs no distance, so A is 0.
				A = 0;
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with {tableSection}, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
			} else if((soffit.Width > 24 && soffit.Width <= 30) || (soffit.Width <= 24 && B < 18)) {
				// Same formula as the extended version. Example: Width 28, B 12 gives 32 in, so A
				// = 32 / 12 = 2.67 ft.
				A = Math.Round(((soffit.Width - 8 + B) / 12d), 2);
				var distance = Math.Round(soffit.Width - 8 + B, 2);
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with {tableSection}, " +
					$"if the sprinkler is installed minimum {Math.Round(distance, 3)} in (" +
					$"{Math.Round(A, 3)} ft) away from the face of the soffit, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.";
			} else if(soffit.Width > 30) {
				// For widths over 30 the section is set before the B test, so both outcomes carry
				// it. B above 35 has no tabulated A.
				resultSection = tableSection ?? "";
				if(B > 35)
					resultMessage = $"According\u200A\u200A\u200Ato\u200A\u200A\u200ATable \u200A{tableSection},\u200A\u200A\u200Athere\u200A\u200A\u200Ais\u200A \u200Ano \u200A\u200Avalue\u200A\u200Afor\u200A\u200A\"A\"\u200A\u200Awhen\u200A\u200A\"B\"\u200A\u200Aexceeds\u200A\u200A35 in.,\u200A\u200A\u200A\u200Aso\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Aarea\u200A\u200A\u200A\u200Aunder\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Asoffit\u200A\u200A\u200A\u200Amust\u200A\u200A\u200A\u200Abe\u200A\u200A\u200A\u200Aprotected.\u200A\u200A\u200A\u200A(E.g.,\u200A\u200A\u200Aby\u200A\u200A\u200Ainstalling\u200A\u200A\u200Aa pendent sprinkler under the soffit.)";
				else
					resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} ft or more, " +
						$"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
						$"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.)";
			}
			return (A, resultSection, resultMessage);
		}

		/// <summary>
		/// Metric standard-spray pendent check, with the bands 600 and 800 and an over-800 limit of
		/// 875 mm on B.
		/// </summary>
		private (double A, string resultSection, string resultMessage) StandardSprayMetricPendent(Soffit soffit, double B) {

			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			var A = obstructionRule.A;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			// Unlike the extended metric pendent, B = 0 is treated as below the soffit here.
			if(B <= 0)
				resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
			else if(soffit.Width <= 600 && B >= 450) {
				// A width of at most 600 with B of at least 450 gives A = 0.
				A = 0;
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with Figure \u200A{tableSection}, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
			} else if((soffit.Width > 600 && soffit.Width <= 800) || (soffit.Width <= 600 && B < 450)) {
				// A = Width - 200 + B in millimetres. Example: Width 650, B 500 gives A = 950; the
				// 650 width qualifies through the 600–800 band even though B is over 450.
				A = Math.Round(soffit.Width - 200 + B, 2);
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with Figure \u200A{tableSection}, if the sprinkler is installed " +
					$"minimum {A} mm away from the face of the soffit, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.";
			} else if(soffit.Width > 800) {
				resultSection = tableSection ?? "";
				// For widths over 800, B above 875 has no tabulated A. Otherwise the rule's
				// millimetre value is quoted.
				if(B > 875)
					resultMessage = $"According\u200A\u200A\u200Ato\u200A\u200A\u200ATable\u200A{tableSection},\u200A\u200A\u200Athere\u200A\u200A\u200Ais no \u200Avalue\u200A\u200Afor\u200A\u200A\"A\"\u200A\u200Awhen\u200A\u200A\"B\"\u200A\u200Aexceeds 875 mm.,\u200A\u200A\u200A\u200Aso\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Aarea\u200A\u200A\u200A\u200Aunder\u200A\u200A\u200A\u200Athe\u200A\u200A\u200A\u200Asoffit\u200A\u200A\u200A\u200Amust\u200A\u200A\u200A\u200Abe\u200A\u200A\u200A\u200Aprotected.(E.g.,\u200A\u200A\u200Aby\u200A\u200A\u200Ainstalling\u200A\u200A\u200Aa pendent sprinkler under the soffit.)";
				else
					resultMessage = $"In accordance with Table \u200A{tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} mm or more" +
						$", otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). " +
						$"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.)";
			}
			return (A, resultSection, resultMessage);
		}
		#endregion

		#region Residential
		/// <summary>
		/// Dispatches residential upright sprinklers by orientation and unit. As in the other two
		/// dispatchers, unmatched combinations return (0, "", "").
		/// </summary>
		private (double A, string resultSection, string resultMessage) GetDataForResidentialSprinkler(double B, Soffit soffit) {
			(double A, string resultSection, string resultMessage) returnValue = (0, string.Empty, string.Empty);
			var sprinklerOrientation = StandardData.SprinklerOrientation;

			switch(sprinklerOrientation) {
				case SprinklerOrientation.Pendent:

					switch(StandardData.Unit) {
						case Unit.Metric:
							returnValue = ResidentialMetricPendent(soffit, B);
							break;
						case Unit.Imperial:
							returnValue = ResidentialImperialPendent(soffit, B);
							break;
					}
					break;
				case SprinklerOrientation.Sidewall:

					switch(StandardData.Unit) {
						case Unit.Metric:
							returnValue = ResidentialMetricSidewall(soffit, B);
							break;
						case Unit.Imperial:
							returnValue = ResidentialImperialSidewall(soffit, B);
							break;
					}

					break;
			}

			return returnValue;
		}

		/// <summary>
		/// Residential pendent check in inches/feet. It uses the same bands and formula as the
		/// other imperial pendent methods, but for widths over 30 the B limit is 14.
		/// </summary>
		private (double A, string resultSection, string resultMessage) ResidentialImperialPendent(Soffit soffit, double B) {
			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			// Rule A in inches converted to feet.
			var A = obstructionRule.A / 12d;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			if(B <= 0)
				resultMessage =
					$"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
			else if(soffit.Width <= 24 && B >= 18) {
				// A width of at most 24 with B of at least 18 gives A = 0.
				A = 0;
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with {tableSection}, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
			} else if((soffit.Width > 24 && soffit.Width <= 30) || (soffit.Width <= 24 && B < 18)) {
				// A = (Width - 8 + B) / 12 feet. Example: Width 30, B 6 gives 28 in, so A = 2.33
				// ft.
				A = Math.Round(((soffit.Width - 8 + B) / 12d), 2);
				var distance = Math.Round(soffit.Width - 8 + B, 2);
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with {tableSection}, if the sprinkler is " +
					$"installed minimum {Math.Round(distance, 3)} in ({Math.Round(A, 3)} " +
					$" ft) away from the face of the soffit, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum spacing.";
			} else if(soffit.Width > 30) {
				// For widths over 30, B above 14 has no tabulated A. Otherwise the rule value in
				// feet is quoted, and the section is set either way.
				resultSection = tableSection ?? "";
				if(B > 14)
					resultMessage = $"According to {tableSection}, there is no value for A” when “B” exceeds 14 in., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.) ";
				else
					resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} ft or more,"
						+ $" otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
			}
			return (A, resultSection, resultMessage);
		}

		/// <summary>
		/// Residential metric pendent check. Its middle band ends at 750 rather than 800, and for
		/// wider soffits the B limit is 350 mm.
		/// </summary>
		private (double A, string resultSection, string resultMessage) ResidentialMetricPendent(Soffit soffit, double B) {
			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			var A = obstructionRule.A;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			// Zero or negative B returns only advisory text with the rule A.
			if(B <= 0)
				resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
			else if(soffit.Width <= 600 && B >= 450) {
				// A width of at most 600 with B of at least 450 gives A = 0.
				A = 0;
				resultSection = tableSection ?? "";
				resultMessage = $"In accordance with {tableSection}, no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
			} else if((soffit.Width > 600 && soffit.Width <= 750) || (soffit.Width <= 600 && B < 450)) {
				// A = Width - 200 + B in millimetres, for widths over 600 up to 750 or for widths
				// of 600 or less with B under 450. Example: Width 720, B 100 gives A = 620; Width
				// 760 falls to the next branch instead.
				A = Math.Round(soffit.Width - 200 + B, 2);
				// Only this branch puts B into Message, so the reported section reads like
				// "<section> + 100" for B = 100.
				resultSection = $"{tableSection} + {B}";
				resultMessage = $"In accordance with {tableSection}(b) and A≥ (D-200)+B correlation (D = {soffit.Width}, B = {B}, A >= ({soffit.Width} - 200) + {B}), " +
					$"if the sprinkler is installed minimum {A} mm away from the soffit, " +
					$"no additional protection is required for the area under the soffit." +
					$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
			} else if(soffit.Width > 750) {
				// Widths over 750 quote the rule's A unless B exceeds 350. The section is set in
				// both outcomes.
				resultSection = tableSection ?? "";
				if(B > 350)
					resultMessage = $"According to {tableSection}, there is no value for A” when “B” exceeds 350 mm., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.) ";
				else
					resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} mm or more,"
						+ $" otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
			}
			return (A, resultSection, resultMessage);
		}

		/// <summary>
		/// Residential metric sidewall check, with a 2400 mm minimum for a level or lower
		/// front-soffit sprinkler and a 350 mm B limit for both soffit types.
		/// </summary>
		private (double A, string resultSection, string resultMessage) ResidentialMetricSidewall(Soffit soffit, double B) {

			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			// A stays in millimetres as given by the rule.
			var A = obstructionRule.A;
			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			switch(soffit.Type) {
				case ObstructionType.FrontSoffit:
					// B = 0 and B < 0 differ only in wording; neither sets a section.
					if(B == 0)
						resultMessage = $"According to {tableSection}, the sidewall sprinkler shall be installed a minimum of 2400 mm from the soffit. {Environment.NewLine}";
					else if(B < 0)
						resultMessage = $"The sprinkler is installed below the soffit level; in accordance with {tableSection}, the sidewall sprinkler shall be installed a minimum of 2400 mm from the soffit.";
					else if(soffit.Width <= 600 && soffit.Depth <= 600) {
						// A front soffit at most 600 wide and 600 deep gives A = 0.
						A = 0;
						resultSection = tableSection ?? "";
						resultMessage = $"In accordance with {tableSection}, no additional protection is required for the area under the soffit. " +
							$"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed the maximum allowable coverage per the manufacturer’s listing.";
					} else {
						// The section here gets a trailing period, so Message differs in format
						// from the other branches of this method.
						resultSection = tableSection + ".";
						if(B > 350)
							resultMessage = $"According to {tableSection}, there is no value for \"A\" when \"B\" exceeds 350 mm., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.)";
						else
							resultMessage =
								$"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} mm or more, " +
								$"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember the wall behind the soffit shall be within the coverage of sprinkler per the manufacturer’s listing.";
					}
					break;
				case ObstructionType.AdjacentSoffit:
					if(B <= 0)
						resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer's listing.{Environment.NewLine}";
					else if(soffit.Width > 0) {
						// For adjacent soffits, a message is produced only when Width is positive;
						// otherwise A is the rule value and both strings stay empty.
						resultSection = tableSection ?? "";
						if(B > 350)
							resultMessage = $"According to {tableSection}, there is no value for A” when “B” exceeds 350 mm., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.) ";
						else
							resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} mm or more, " +
								$"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
					}
					break;
				default:
					throw new NullReferenceException("Soffit type must be either adjacent or front");
			}
			return (A, resultSection, resultMessage);
		}

		/// <summary>
		/// Residential sidewall check in inches/feet, with an 8 ft minimum for a level or lower
		/// front-soffit sprinkler and a limit of 14 on B for both soffit types.
		/// </summary>
		private (double A, string resultSection, string resultMessage) ResidentialImperialSidewall(Soffit soffit, double B) {

			var obstructionRule = Standard.GetObstructionRule(soffit);
			var tableSection = obstructionRule.NFPA_Section.Replace("\n", ", ");
			// Rule A in inches converted to feet.
			var A = obstructionRule.A / 12d;

			string resultSection = string.Empty;
			string resultMessage = string.Empty;

			switch(soffit.Type) {
				case ObstructionType.FrontSoffit:
					// B level with or below the soffit gives only the 8 ft minimum message and no
					// section.
					if(B == 0)
						resultMessage = $"According to {tableSection}, the sidewall sprinkler shall be installed a minimum of 8 ft from the soffit.";
					else if(B < 0)
						resultMessage = $"The sprinkler is installed below the soffit level; in accordance with {tableSection}, the sidewall sprinkler shall be installed a minimum of 8 ft from the soffit. ";
					else if(soffit.Width <= 24 && soffit.Depth <= 24) {
						// Both width and Depth at most 24 (Depth already multiplied in Init) gives
						// A = 0.
						A = 0;
						resultSection = tableSection ?? "";
						resultMessage = $"In accordance with {tableSection}, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed the maximum allowable coverage per the manufacturer’s listing.";
					} else {
						// The section is set for both front-soffit outcomes; B above 14 has no
						// tabulated A.
						resultSection = tableSection ?? "";
						if(B > 14)
							resultMessage = $"According to {tableSection}, there is no value for \"A\" when \"B\" exceeds 14 in., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.)";
						else
							resultMessage = $"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} ft or more, " +
								$"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). Remember the wall behind the soffit shall be within the coverage of sprinkler per the manufacturer’s listing.";
					}
					break;
				case ObstructionType.AdjacentSoffit:
					if(B <= 0)
						resultMessage = $"The sprinkler is installed below the soffit level; therefore, no additional protection is required for the area under the soffit." +
							$" Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
					else if(soffit.Width > 0) {
						// The interpolated copy of tableSection is set whenever an adjacent soffit
						// has positive Width and positive B.
						resultSection = $"{tableSection}";
						if(B > 14)
							resultMessage = $"According to {tableSection}, there is no value for A” when “B” exceeds 14 in., so the area under the soffit must be protected. (E.g., by installing a pendent sprinkler under the soffit.)";
						else
							resultMessage =
								$"In accordance with {tableSection}, the minimum distance between the sprinkler and the face of the soffit shall be {A} ft or more, "
								+ $"otherwise the area under the soffit shall be protected (E.g., by installing a pendent sprinkler under the soffit). "
								+ $"Remember that the distance between the sprinkler and the wall behind the soffit shall not exceed half of the maximum allowable distance between sprinklers per the manufacturer’s listing.";
					}
					break;
				default:
					// Soffit types other than front or adjacent abort evaluation.
					throw new NullReferenceException("Soffit type must be either adjacent or front");
			}
			// Returns the rule A in feet unless a branch reset it to 0.
			return (A, resultSection, resultMessage);

		}

		#endregion

	}
}
