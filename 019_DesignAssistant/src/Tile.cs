/*
 * Lets the user pick three points that define a tile outline, and keeps the outline as a closed
 * four-vertex polyline of width 10. OSOPTIONS is cleared for the picks, and the saved value is
 * restored, with a regen, in the finally block. Cancelling any prompt leaves Polyline unchanged.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Design_Assistant
{
    class Tile
    {
        public Polyline Polyline { get; set; }
        public void Define()
        {
            object os = Application.GetSystemVariable("OSOPTIONS");
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            try
            {
                Application.SetSystemVariable("OSOPTIONS", 0);

                ed.Regen();

                PromptPointOptions ppo = new PromptPointOptions("\nSelect first tile point");
                PromptPointResult ppr = ed.GetPoint(ppo);
                if (ppr.Status != PromptStatus.OK)
                    return;

                Polyline pl = new Polyline();
                pl.ConstantWidth = 10;
                pl.AddVertexAt(0, ppr.Value.Convert2d(), 0, 0, 0);

                ppo.UseBasePoint = true;
                ppo.BasePoint = ppr.Value;
                ppo.UseDashedLine = true;
                ppr = ed.GetPoint(ppo);
                if (ppr.Status != PromptStatus.OK)
                    return;

                pl.AddVertexAt(1, ppr.Value.Convert2d(), 0, 0, 0);

                // The first edge is added to the current space before the third pick and flushed
                // to the screen so the user sees it while picking. If the third prompt is
                // cancelled, the transaction is disposed uncommitted and the edge is discarded.
                var db = ed.Document.Database;
                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    BlockTableRecord ms = tr.GetObject(ed.Document.Database.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                    ms.AppendEntity(pl);
                    tr.AddNewlyCreatedDBObject(pl, true);
                    db.TransactionManager.QueueForGraphicsFlush();
                    pl.UpgradeOpen();
                    // The fourth vertex is the third point moved by the vector from the second
                    // point back to the first, which makes a parallelogram. Picks (0,0), (100,0),
                    // (100,50) give v = (-100,0) and a fourth vertex at (0,50).
                    Vector2d v = pl.GetPoint2dAt(1).GetVectorTo(pl.GetPoint2dAt(0));
                    ppo.BasePoint = ppr.Value;
                    ppr = ed.GetPoint(ppo);
                    if (ppr.Status != PromptStatus.OK)
                        return;
                    pl.AddVertexAt(2, ppr.Value.Convert2d(), 0, 0, 0);
                    db.TransactionManager.QueueForGraphicsFlush();
                    pl.AddVertexAt(3, ppr.Value.Convert2d() + v, 0, 0, 0);
                    pl.Closed = true;
                    tr.Commit();
                    Polyline = pl;
                }
            }
            finally
            {
                Application.SetSystemVariable("OSOPTIONS", os);
                ed.Regen();
            }
        }

    }
}
