/*
 * Returns the insertion points of all block references in the drawing whose names appear in either
 * sprinkler block list from BlockDefs.
 */
namespace PipeScheduling
{
    using Autodesk.AutoCAD.ApplicationServices;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.EditorInput;
    using Autodesk.AutoCAD.Geometry;
    using NSVLibUtils;
    using System.Collections.Generic;
    using System.Linq;

    class SprinklerFinder
    {
        internal static IEnumerable<Point3d> FindAllPositions()
        {
            Document doc
            = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;

            var result = new List<Point3d>();

            // The names are joined with commas so the filter accepts any of them.
            string blockNames = string.Join(",", BlockDefs.GetUserSprinklerBlocks().Concat(BlockDefs.GetNSVSprinklerBlocks()));

            SelectionFilter filter = new(new[]
            {
                new TypedValue((int)DxfCode.Start, "INSERT"),
                new TypedValue((int)DxfCode.BlockName, blockNames),
            });

            PromptSelectionResult allSprinklersOnDrawing = ed.SelectAll(filter);

            // With no matching blocks the status is not OK, so an empty list is returned and no
            // node becomes a sprinkler.
            if (allSprinklersOnDrawing.Status != PromptStatus.OK)
            {
                return result;
            }

            using (var tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId sprinklerId in allSprinklersOnDrawing.Value.GetObjectIds())
                {
                    var blockRef = tr.GetObject(sprinklerId, OpenMode.ForRead) as BlockReference;
                    // Position is the block's insertion point, so a node counts as a sprinkler
                    // only when a pipe end lies there.
                    result.Add(blockRef.Position);
                }
                tr.Commit();
            }

            return result;
        }

    }
}
