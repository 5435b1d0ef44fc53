/*
 * Makes the user pick a sprinkler block when an instance is constructed, then snaps later points
 * into line with that sprinkler along X or Y. If the pick is cancelled or fails,
 * FixedSprinklerPosition stays null and GetAlignment returns its input unchanged. Creating an
 * instance therefore always prompts in the active document's editor.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System;

namespace Design_Assistant
{
    public class PreivousPendentSprinklerAligner : IPreviousSprinklerAligner
    {
        public Point3d? FixedSprinklerPosition { get; protected set; }

        public PreivousPendentSprinklerAligner()
        {
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            PromptEntityOptions pto = new PromptEntityOptions("select sprinkler");
            pto.SetRejectMessage("Only blocks are allowed");
            // Passing false also admits classes derived from BlockReference.
            pto.AddAllowedClass(typeof(BlockReference), false);

            PromptEntityResult per = ed.GetEntity(pto);

            if (per.Status != PromptStatus.OK)
            {
                FixedSprinklerPosition = null;
                return;
            }

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockReference sprinkler = tr.GetObject(per.ObjectId, OpenMode.ForWrite) as BlockReference;
                // Only the block's insertion point is kept; the block reference itself is not
                // held.
                FixedSprinklerPosition = sprinkler.Position;
                tr.Commit();
            }
        }

        public Point3d GetAlignment(Point3d currentPoint)
        {
            if (!FixedSprinklerPosition.HasValue)
            {
                return currentPoint;
            }

            Point3d position = FixedSprinklerPosition.Value;

            double diffX = Math.Abs(currentPoint.X - position.X);
            double diffY = Math.Abs(currentPoint.Y - position.Y);

            // The axis with the smaller offset is snapped. Example: with the fixed sprinkler at
            // (0,0) and the current point at (2,10), diffX 2 is less than diffY 10, so the result
            // is (0,10) on the same vertical line. Equal differences take the else branch and copy
            // the fixed Y.
            if (diffX < diffY)
            {
                return new Point3d(position.X, currentPoint.Y, currentPoint.Z);
            }
            else
            {
                return new Point3d(currentPoint.X, position.Y, currentPoint.Z);
            }
        }
    }
}
