using Autodesk.AutoCAD.DatabaseServices;
using StandardUtils;

namespace Design_Assistant
{
    /// <summary>
    /// Runs the ceiling-pocket test once at construction and, when it applies, asks the user through
    /// a modal dialog whether to apply it. The pocket is the part of the room that no soffit lowers,
    /// as deep as the soffits.
    /// </summary>
    public class CeilingPocket
    {
        public bool IsApplicable { get; private set; }
        public bool Apply { get; set; }

        public CeilingPocket(WallsAndSoffits wallsAndSoffits)
        {
            Init(wallsAndSoffits);
        }

        private void Init(WallsAndSoffits wallsAndSoffits)
        {
            // A room without soffits has no pocket, so the rule is not tested.
            if (wallsAndSoffits.SoffitStructures == null || wallsAndSoffits.SoffitStructures.Count == 0)
                return;

            using var pocket = wallsAndSoffits.RoomWalls.Region.Clone() as Region;
            foreach (var soffitStructure in wallsAndSoffits.SoffitStructures)
            {
                using var soffitRegion = soffitStructure.Region.Clone() as Region;
                pocket.BooleanOperation(BooleanOperationType.BoolSubtract, soffitRegion);
            }

            var pocketRule = new CeilingPocketRule(pocket.Area * InputData.SoffitHeight, InputData.SoffitHeight);
            if (!pocketRule.IsApplicable)
                return;

            IsApplicable = true;
            var form = new InformationForm("Ceiling Pocket Rule", pocketRule.Result, Design_Assistant.Properties.Resources.Small_Room);
            form.ShowDialog();
            // A dialog closed without a choice leaves Apply null, which is treated as declining
            // the rule.
            Apply = form.Apply ?? false;
        }
    }
}
