/*
 * Prompts for two points in the active drawing and adds a line between them to the current space,
 * returning it. While the second point is picked, a dashed rubber band is drawn from the first. If
 * either prompt ends without a point, the method returns null and nothing is added.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace PlanPrep
{
    /// <summary>
    /// Lets the user draw a line: it is added to the current space and returned, or null when either
    /// point is cancelled.
    /// </summary>
    public static class UserDraw
    {
        public static Line Line()
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            PromptPointResult first = ed.GetPoint("\nSpecify first point of the cutting line: ");
            if (first.Status != PromptStatus.OK)
            {
                return null;
            }
            PromptPointOptions options = new PromptPointOptions("\nSpecify second point: ");
            options.UseBasePoint = true;
            // The base point anchors the rubber band at the first point, so the user sees the line
            // before picking its end.
            options.BasePoint = first.Value;
            options.UseDashedLine = true;
            PromptPointResult second = ed.GetPoint(options);
            if (second.Status != PromptStatus.OK)
            {
                return null;
            }

            Line line = new Line(first.Value, second.Value);
            using (Transaction tr = doc.TransactionManager.StartTransaction())
            {
                BlockTableRecord space = (BlockTableRecord)tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite);
                // The line takes its layer, color and linetype from the working database before it
                // is appended.
                line.SetDatabaseDefaults();
                space.AppendEntity(line);
                tr.AddNewlyCreatedDBObject(line, true);
                // Without the commit, disposing the transaction aborts it and the line is not
                // added.
                tr.Commit();
            }
            return line;
        }
    }
}
