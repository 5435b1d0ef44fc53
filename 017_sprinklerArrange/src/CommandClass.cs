/*
 * Runs the NSLG command, which steps through initialization, room corners, the pendent block, the
 * config form and the option listing, then loops drawing previews. The picked block's definition
 * and X scale go into the Sprinkler. Its attribute values go into the static InputData dictionary,
 * which every drawn grid shares. SprinklerLayoutOptions builds the candidate grids and
 * RemoveDuplicateOptions filters them. Each number the user picks erases the previous preview's
 * object ids before drawing the new option.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using NorbeDor;
using PelnoFen.Enums;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

[assembly: CommandClass(typeof(sprinklerArrange.CommandClass))]

namespace sprinklerArrange
{
    /// <summary>
    /// The sprinkler layout guide: a rectangular room, a pendent block and the layout criteria give
    /// the candidate grids; each option chosen is drawn in place of the one before.
    /// </summary>
    public class CommandClass
    {
        [CommandMethod("NSLG")]
        public void SprinklerLayoutGuide()
        {
            // If initialization throws, the command ends without a message.
            try { Initialize.INITIALIZE(AppsNames.Other); } catch { return; }
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;

            PromptPointResult first = ed.GetPoint("\nFirst corner of the room: ");
            if (first.Status != PromptStatus.OK) return;
            // GetCorner rubber-bands a rectangle from the first point, so the two corners may come
            // in any order.
            PromptPointResult second = ed.GetCorner("\nOpposite corner: ", first.Value);
            if (second.Status != PromptStatus.OK) return;
            PromptEntityOptions blockOptions = new PromptEntityOptions("\nSelect the pendent block: ");
            blockOptions.SetRejectMessage("\nNot a block.");
            // With exactMatch true, only plain BlockReference entities pass; types derived from it
            // are rejected with the message above.
            blockOptions.AddAllowedClass(typeof(BlockReference), true);
            PromptEntityResult picked = ed.GetEntity(blockOptions);
            if (picked.Status != PromptStatus.OK) return;

            // The grid repeats the picked block: its definition, scale and attribute values.
            Sprinkler sprinkler = new Sprinkler { Orientation = SprinklerOrientation.Pendent, LayoutAreaPoints = [first.Value, second.Value] };
            using (Transaction tr = doc.TransactionManager.StartTransaction())
            {
                BlockReference pendent = (BlockReference)tr.GetObject(picked.ObjectId, OpenMode.ForRead);
                sprinkler.PendentBlockRef = pendent.BlockTableRecord;
                // Only the X scale is kept, so a block with unequal axis scales is repeated at its
                // X scale.
                sprinkler.Scale = pendent.ScaleFactors.X;
                // Keyed by tag; two attributes with the same tag make ToDictionary throw.
                sprinkler_layout_guide.InputData.SrpinklerAttribute = pendent.AttributeCollection.Cast<ObjectId>()
                    .Select(id => (AttributeReference)tr.GetObject(id, OpenMode.ForRead)).ToDictionary(a => a.Tag, a => a.TextString);
                tr.Commit();
            }
            if (Application.ShowModalDialog(new SprinklerConfigForm(sprinkler)) != DialogResult.OK) return;

            List<LayoutOptions> options = new RemoveDuplicateOptions(new SprinklerLayoutOptions(sprinkler).LayoutOptions).Options;
            if (options.Count == 0) { ed.WriteMessage("\nNo layout fits the room."); return; }
            // Divides spacing area into display units, using 144 square inches per square foot or
            // 1,000,000 square mm per square metre. For example, 3600 x 3600 mm gives 12,960,000 /
            // 1,000,000 = 12.96, and 144 x 144 in gives 20,736 / 144 = 144.
            double areaUnit = sprinkler.Unit == Unit.Feet ? 144 : 1000000;
            for (int i = 0; i < options.Count; i++)
            {
                LayoutOptions o = options[i];
                ed.WriteMessage($"\n{i + 1}: {o.sprNumInXAxis} x {o.sprNumInYAxis} = {o.TotalSprinklers} sprinklers, spacing {o.sprDistInXAxis:0.##} x {o.sprDistinYAxis:0.##}, " +
                    $"coverage {o.sprDistInXAxis * o.sprDistinYAxis / areaUnit:0.##}, from walls {o.DistFromWallInXdirection:0.##} x {o.DistFromWallInYdirection:0.##}");
            }

            // Each option chosen replaces the preview; Enter keeps the last, Esc erases it.
            Options preview = new Options();
            while (true)
            {
                // The limits make GetInteger re-prompt outside 1 to Count, so chosen.Value - 1 is
                // always a valid index.
                PromptIntegerOptions choice = new PromptIntegerOptions($"\nOption to draw [1-{options.Count}] <keep>: ") { AllowNone = true, LowerLimit = 1, UpperLimit = options.Count };
                PromptIntegerResult chosen = ed.GetInteger(choice);
                // Enter returns before the erase, keeping the current preview.
                if (chosen.Status == PromptStatus.None) return;
                // This runs for a new pick and for Esc alike; on Esc it removes the preview and
                // the next line ends the command.
                Options.Erase(doc, preview.ObjIdCol);
                if (chosen.Status != PromptStatus.OK) return;
                preview.ObjIdCol = Options.Draw(doc, options[chosen.Value - 1], sprinkler);
            }
        }
    }
}
