/*
 * Declares a width, depth and type contract for obstructions, together with an enum of rule
 * outcomes that checks can report.
 */
using PelnoFen.Enums;
using PelnoFen.Enums.BRAVOTRAObjects;
using PelnoFen;


namespace StandardUtils
{
    public interface IObstruction
    {
        public double Width { get; set; }
        public double Depth { get; set; }
        public ObstructionType Type { get; set; }
        

    }
    public enum RuleType
    {
        /// <summary>
        /// Because non is listed first, it is the zero value a RuleType field holds before anything
        /// assigns it.
        /// </summary>
        non,CanIgnore, CanMitigate, BeamRuleTable,PendentRequired,
        // Results that 002's and 019's own checks test for.
        OutOfRules, NfpaSection18, ObstructionHeightLessThan450_8_6_4_3_2,
        MaxHorizontalDistance38_8_6_1_2_1, Allowed, NotAllowed, Sprinkler_To_Wall,
        Sprinkler_CentrelineColumn
    }
}
