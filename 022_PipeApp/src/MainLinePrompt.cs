/*
 * Asks the user to pick a line or polyline as the main pipe and converts the pick into a point on
 * a recognised pipe. It reads both endpoints of the picked entity and asks PipeFinder which pipes
 * touch each endpoint. It then returns the midpoint of the first pipe found at both ends. The
 * result is the origin when no pipe is shared by both ends. A cancelled or failed pick throws,
 * which ends the caller's selection loops.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using System;

namespace PipeApp
{
    internal class MainLinePrompt
    {
        public static Point3d Prompt()
        {
            var ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            Database db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;

            PromptEntityOptions options = new PromptEntityOptions("select top pipe");

            options.SetRejectMessage("Selected object is not a pipe");
            // Passing true also allows subclasses of these entity types.
            options.AddAllowedClass(typeof(Line), true);
            options.AddAllowedClass(typeof(Polyline), true);

            PromptEntityResult result = ed.GetEntity(options);

            if (result.Status != PromptStatus.OK)
                throw new Exception("error fetching pipe");


            Point3d pickedPoint1 = new Point3d(), pickedPoint2 = new Point3d();

            using (var tr = db.TransactionManager.StartTransaction())
            {
                // A DXF name other than LINE is read as a polyline, since only lines and polylines
                // pass the filter above.
                if (result.ObjectId.ObjectClass.DxfName == "LINE")
                {
                    Line line = tr.GetObject(result.ObjectId, OpenMode.ForRead) as Line;

                    pickedPoint1 = line.StartPoint;
                    pickedPoint2 = line.EndPoint;
                }
                else
                {
                    var line = tr.GetObject(result.ObjectId, OpenMode.ForRead) as Polyline;

                    pickedPoint1 = line.StartPoint;
                    pickedPoint2 = line.EndPoint;


                }

                tr.Commit();
            }

            PipeFinder pipeFinder = new PipeFinder();
            var pipes = pipeFinder.FindPipe(pickedPoint1);
            var pipes2 = pipeFinder.FindPipe(pickedPoint2);

            //find the common pipe
            foreach (IPipe pipe in pipes)
            {
                foreach (IPipe pipe2 in pipes2)
                {
                    // A pipe found at both endpoints is the picked pipe. Its midpoint lies on the
                    // line away from the joint, so a point-on-line test can pick it out.
                    if (Check.AreTheSameLine(pipe.PipeLine, pipe2.PipeLine))
                    {
                        return pipe.PipeLine.GetPointAtDist((pipe.PipeLine.Length)/2);
                    }
                }
            }

            return Point3d.Origin;
        }
    }
}
