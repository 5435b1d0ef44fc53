using System.Collections.Generic;
using System.Linq;
using PelnoFen.Enums;
using StandardUtils;

namespace Design_Assistant
{
    /// <summary>
    /// Whether a sidewall installed on a soffit needs a pendent under the base soffit, by the
    /// widest base soffit of the room (StandardUtils' BaseSoffitPendentRequired). A pendent, or a
    /// sidewall on a wall, never needs one.
    /// </summary>
    public class CheckBaseSoffit
    {
        public bool IsRequired { get; set; }
        public Dictionary<string, string> Result { get; private set; } = new Dictionary<string, string>();

        public CheckBaseSoffit(WallsAndSoffits wallsAndSoffits)
        {
            if (InputData.SprinklerOrientation != SprinklerOrientation.Sidewall || !wallsAndSoffits.BaseLine.Apply)
                return;

            var baseSoffits = wallsAndSoffits.SoffitStructures.SelectMany(s => s.Soffits)
                .Where(s => s.Type == ObstructionType.BaseSoffit).ToList();
            if (baseSoffits.Count == 0)
                return;

            var rule = new BaseSoffitPendentRequired(baseSoffits.Max(s => s.Width));
            IsRequired = rule.IsRequired;
            Result = rule.Result;
        }
    }
}
