/*
 * Prompts for a sprinkler block when an instance is constructed, just as the pendent variant does.
 * Once a sprinkler is picked, GetAlignment ignores the point it is given and returns the picked
 * sprinkler's position.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace Design_Assistant
{
    internal class PreivousSidewallSprinklerAligner : IPreviousSprinklerAligner
    {
        public Point3d? FixedSprinklerPosition { get; protected set; }

        public PreivousSidewallSprinklerAligner()
        {
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            PromptEntityOptions pto = new PromptEntityOptions("select sprinkler");
            pto.SetRejectMessage("Only blocks are allowed");
            pto.AddAllowedClass(typeof(BlockReference), false);

            PromptEntityResult per = ed.GetEntity(pto);

            if (per.Status != PromptStatus.OK)
            {
                // A cancelled or failed pick leaves no position, so GetAlignment falls back to the
                // point it is given.
                FixedSprinklerPosition = null;
                return;
            }

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockReference sprinkler = tr.GetObject(per.ObjectId, OpenMode.ForWrite) as BlockReference;
                FixedSprinklerPosition = sprinkler.Position;
                tr.Commit();
            }
        }

        public Point3d GetAlignment(Point3d currentPosition)
        {
            if (!FixedSprinklerPosition.HasValue)
            {
                return currentPosition;
            }
            // The block's full insertion point is returned, including its Z, whereas the pendent
            // variant keeps the current point's Z.
            return FixedSprinklerPosition.Value;
        }
    }
}
