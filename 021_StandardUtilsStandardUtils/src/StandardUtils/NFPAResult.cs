/*
 * Carries an obstruction lookup's outcome back to Standard.GetObstructionRule for text formatting.
 */
using PelnoFen.Enums;

namespace StandardUtils
{
	public class NFPAResult
	{
		public string NFPA_Section { get; set; }
		public double A { get; set; }
		public RuleType RuleType { get; set; }
		public string B { get; set; }
	}
}
