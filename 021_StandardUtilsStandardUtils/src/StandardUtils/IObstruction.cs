using PelnoFen.Enums;
using PelnoFen.Enums.BRAVOTRAObjects;
using PelnoFen;


namespace StandardUtils
{
    /// <summary>
    /// Size and category of an obstruction; Width and Depth carry no unit of their own.
    /// </summary>
    public interface IObstruction
    {
        public double Width { get; set; }
        public double Depth { get; set; }
        public ObstructionType Type { get; set; }
        

    }
    /// <summary>
    /// Rule categories that can apply to an obstruction, with non meaning none applies.
    /// </summary>
    public enum RuleType
    {
        non,CanIgnore, CanMitigate, BeamRuleTable,PendentRequired
    }
}
