/*
 * Lets the user draw one column as a rectangle by picking two opposite corners. The prompts run in
 * order, first point then a dashed rubber-band corner, and the result is a new closed four-vertex
 * polyline whose corners are sorted to lower-left and upper-right. status reports Keyword, Cancel
 * or OK, and null is returned for anything but OK.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace GardaVik.Column
{
    class ColumnCreator
    {
        public static Polyline CreateColumn(out PromptStatus status, bool _enableShowForm, out bool showForm)
        {
            showForm = false;
            status = PromptStatus.Cancel;
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptPointOptions pPtOpts = new PromptPointOptions("\nEnter first corner:");
            // The "Show Form" keyword is offered only when enabled, and choosing it ends the
            // prompt with showForm set to true.
            if (_enableShowForm)
            {
                pPtOpts.Keywords.Add("Show Form");
                pPtOpts.AppendKeywordsToMessage = true;
                pPtOpts.Keywords[0].Enabled = true;
            }
            
            pPtOpts.AppendKeywordsToMessage = true;
            PromptPointResult prPt1Res = ed.GetPoint(pPtOpts);
            if (prPt1Res.Status == PromptStatus.Keyword)
            {
                showForm = true;              
                status = PromptStatus.Keyword;
                return null;
            }
            if (prPt1Res.Status != PromptStatus.OK)
            {
                status = PromptStatus.Cancel;
                return null;
            }
            Point3d pt1 = prPt1Res.Value;
            PromptCornerOptions pCornerOpts = new PromptCornerOptions("\nEnter second corner: ", pt1);
            pCornerOpts.UseDashedLine = true;
            PromptPointResult prPt2Res = ed.GetCorner(pCornerOpts);
            if (prPt2Res.Status != PromptStatus.OK)
            {
                status = PromptStatus.Cancel;
                return null;
            }
            Point3d pt2 = prPt2Res.Value;
            // Sorting the corners keeps the vertex order the same whichever way the user drags:
            // pt1 (5,1) and pt2 (2,4) give p1 (2,1) and p2 (5,4), so the vertices run (2,1),
            // (5,1), (5,4), (2,4).
            Point2d p1 = new Point2d(pt1.X < pt2.X ? pt1.X : pt2.X, pt1.Y < pt2.Y ? pt1.Y : pt2.Y);
            Point2d p2 = new Point2d(pt1.X > pt2.X ? pt1.X : pt2.X, pt1.Y > pt2.Y ? pt1.Y : pt2.Y);
            Polyline polyline = new Polyline();
            polyline.AddVertexAt(0, p1, 0, 0, 0);
            polyline.AddVertexAt(1, new Point2d(p2.X, p1.Y), 0, 0, 0);
            polyline.AddVertexAt(2, p2, 0, 0, 0);
            polyline.AddVertexAt(3, new Point2d(p1.X, p2.Y), 0, 0, 0);
            polyline.Closed = true;
            status = PromptStatus.OK;
            return polyline;
        }
    }
}
